Imports OBVOTIX.Connection
Imports OBVOTIX.Imaging

''' <summary>
''' Gives a miscellaneous image group of the user's imaging group (CASEYEAR 0) a case number.
''' </summary>
Friend Class frmMiscConvert
    ''' <summary>
    ''' Received in New and used for the group filter, error reports and the log entry.
    ''' </summary>
    Private CurrentUser As ImagingUser
    ''' <summary>
    ''' One reader serves the grid load, the duplicate check, the update and the document list; each
    ''' Connect replaces the results of the one before.
    ''' </summary>
    Private adoIMGCASE As DataReader

    ''' <summary>
    ''' Lists the user's group's miscellaneous groups: rows with CASEYEAR 0 and a non-empty
    ''' MISCNAME, sorted by name. Each row keeps its IMGGRPID in a hidden column, which btnConvert
    ''' reads back.
    ''' </summary>
    Private Sub LoadGrid()
        Try
            grd.BeginUpdate()
            grd.RemoveNonFixedRows()
            adoIMGCASE.Connect("Select IMGGRPID,MISCNAME From GALIMG.IMGCASE Where GRPID = ? And CASEYEAR = 0 And MISCNAME <> '' Order By MISCNAME", CurrentUser.GroupID)
            Do While adoIMGCASE.Read
                grd.AddItem(adoIMGCASE.GetString("MISCNAME"))
                ' Rows.Count - 1 is the row AddItem has just appended.
                grd.ItemInteger(grd.Rows.Count - 1, "IMGGRPID") = adoIMGCASE.GetInteger("IMGGRPID")
            Loop
            grd.AutoSizeCols()
            grd.ProtectGrid()
            grd.EndUpdate()
        Catch ex As Exception
            Call ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")
        End Try
    End Sub

    Private Function ErrorInFields() As Boolean
        ' A grid row index below Rows.Fixed is a header row, so no group has been chosen.
        If grd.Row < grd.Rows.Fixed Then
            FormFunctions.GiveErrorMessage(grd, "Select the miscellaneous group to convert.")
            Return True
        End If
        ' TryParse only tests the text, and CShort then converts the same text. "2024" passes; "0"
        ' and "-3" fail the > 0 test; "40000" is out of Short's range and fails TryParse.
        If Not Short.TryParse(txtCASEYEAR.Text, Nothing) OrElse CShort(txtCASEYEAR.Text) <= 0 Then
            FormFunctions.GiveErrorMessage(txtCASEYEAR, "Case year must be a number greater than zero.")
            Return True
        End If
        If Not cboCASETYPE.IsItemInList Then
            FormFunctions.GiveErrorMessage(cboCASETYPE, "Invalid case type.")
            Return True
        End If
        ' Same test with Integer's range: "17" passes, while "0" or "abc" is refused.
        If Not Integer.TryParse(txtCASESEQNUM.Text, Nothing) OrElse CInt(txtCASESEQNUM.Text) <= 0 Then
            FormFunctions.GiveErrorMessage(txtCASESEQNUM, "Case sequence must be a number greater than zero.")
            Return True
        End If

        ' Any row in the same group with this year, type and sequence blocks the conversion,
        ' whether it is a case or another converted group.
        adoIMGCASE.Connect("Select IMGGRPID From GALIMG.IMGCASE Where GRPID = ? And CASEYEAR = ? And CASETYPE = ? And CASESEQNUM = ?", CurrentUser.GroupID, txtCASEYEAR.Text, cboCASETYPE.Value, txtCASESEQNUM.Text)
        If adoIMGCASE.HasRows Then
            FormFunctions.GiveErrorMessage(txtCASESEQNUM, "Case " & FormatGALNumbers.FormatCaseNumber(CShort(txtCASEYEAR.Text), cboCASETYPE.Value, CInt(txtCASESEQNUM.Text), , , True) & " already exists.")
            Return True
        End If
        Return False
    End Function

    Private Sub btnConvert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConvert.Click
        If ErrorInFields() Then Return

        Try
            Cursor = Cursors.WaitCursor
            ' The chosen group's key, from the hidden column that LoadGrid filled.
            Dim l_ImgGrpID As Integer = grd.ItemInteger(grd.Row, "IMGGRPID")
            ' Only the case fields change and IMGGRPID stays the same, so the group's IMGGRPDOC
            ' rows still belong to it and only the files need to move.
            adoIMGCASE.Connect("Update GALIMG.IMGCASE Set CASEYEAR = ?,CASETYPE = ?,CASESEQNUM = ? Where IMGGRPID = ?", txtCASEYEAR.Text, cboCASETYPE.Value, txtCASESEQNUM.Text, l_ImgGrpID)
            ' The group's document files move from the group's folder to the case's; a missing file
            ' is skipped.
            adoIMGCASE.Connect("Select DOCID From GALIMG.IMGGRPDOC Where IMGGRPID = ?", l_ImgGrpID)
            Do While adoIMGCASE.Read
                ' Year 0, an empty type and sequence 0 give the location the document had as a
                ' miscellaneous group, matching the CASEYEAR 0 rows in the grid.
                Dim l_MiscPath As String = ImagingStorageSubs.GetDocumentLocation(adoIMGCASE.GetInteger("DOCID"), 0, "", 0, CurrentUser.GroupID)
                If IO.File.Exists(l_MiscPath) Then
                    Dim l_CasePath As String = ImagingStorageSubs.GetDocumentLocation(adoIMGCASE.GetInteger("DOCID"), CShort(txtCASEYEAR.Text), cboCASETYPE.Value, CInt(txtCASESEQNUM.Text), CurrentUser.GroupID)
                    ' Creates the case folder and any missing parents, and does nothing if it
                    ' exists, so that File.Move has a folder to move into.
                    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(l_CasePath))
                    IO.File.Move(l_MiscPath, l_CasePath)
                End If
            Loop
            ' The old miscellaneous name is read from the grid row, which still shows it, both for
            ' the message and for the entry's name field.
            Call ImagingLogEvents.ReportLogEvent(CurrentUser.GroupID, CurrentUser.UserID, ImagingLogEvents.LogEvents.Case_Modified, "Converted from " & grd.ItemString(grd.Row, "MISCNAME"), l_ImgGrpID, CShort(txtCASEYEAR.Text), cboCASETYPE.Value, CInt(txtCASESEQNUM.Text), grd.ItemString(grd.Row, "MISCNAME"), 0, 0)

            ' Convert's Enabled state marks unsaved entries for QuerySave, so it is cleared first.
            btnConvert.Enabled = False
            Me.Close()
        Catch ex As Exception
            Call ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")
        End Try
        ' Reached after a successful convert and after a caught error alike, so the wait cursor
        ' never stays.
        Cursor = Cursors.Default
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub Entry_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles txtCASEYEAR.TextChanged, txtCASESEQNUM.TextChanged, cboCASETYPE.TextChanged
        ' Any edit to the year, type or sequence counts as unsaved work for QuerySave when the
        ' form closes.
        btnConvert.Enabled = True
    End Sub

    Private Sub frmMiscConvert_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Call ScreenPos.CheckScreenPos(Me, False, True, True, True)
    End Sub

    Private Sub frmMiscConvert_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The case types are loaded before the grid so that the combo can check entries against
        ' its list.
        cboCASETYPE.LoadFromRecordSource("Select TYPCTP,TYPDSC From GALCRT.ARYTYP Order By TYPCTP", True)
        Call LoadGrid()
        ' Disabled last, so that the form opens with nothing to save even if loading changed the
        ' entries.
        btnConvert.Enabled = False
    End Sub

    Private Sub frmMiscConvert_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Setting e.Cancel to True keeps the form open.
        e.Cancel = FormFunctions.QuerySave(btnConvert, False)
    End Sub

    Private Sub frmMiscConvert_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Call ScreenPos.SaveScreenPos(Me)
        ' The reader made in New is released only here, after the form has closed.
        adoIMGCASE.Dispose()
    End Sub

    Public Sub New(ByVal prmUser As ImagingUser)
        Call InitializeComponent()

        CurrentUser = prmUser
        adoIMGCASE = New DataReader
    End Sub
End Class
