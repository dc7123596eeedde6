' Maintains the imaging user list in a grid with an edit panel beside it. LoadGrid fills the grid
' from the user table for the current user's group, and selecting a row copies its values into the
' panel through UpdateFormControls, which raises GridClick so the panel's change events do not
' write back. Later edits are written into the ClickedRow cells and flag the row in the MODIFIED
' column with a one-letter action code. On save, ErrorInFields checks the rows, then each flagged
' row goes to IMGUSR as an update, insert or delete and is logged.
Imports C1.Win.C1FlexGrid

Friend Class frmUser
    ''' <summary>
    ''' The user passed to the constructor; it picks the group that is loaded and which controls
    ''' show, and the save refreshes it when that user's own row changes.
    ''' </summary>
    Private CurrentUser As OBVOTIX.Imaging.ImagingUser
    ''' <summary>
    ''' Reused by every LoadGrid call; created in the constructor and closed and disposed when the
    ''' form closes.
    ''' </summary>
    Private adoIMGUSR As OBVOTIX.Connection.DataReader
    ''' <summary>
    ''' Grid row the edit panel currently mirrors; every change handler writes into this row.
    ''' </summary>
    Private ClickedRow As Integer
    ''' <summary>
    ''' True while UpdateFormControls fills the panel, so the change handlers return early instead
    ''' of marking the row modified.
    ''' </summary>
    Private GridClick As Boolean
    ''' <summary>
    ''' Set once on load; when true, imports are allowed and the user ID box stays disabled.
    ''' </summary>
    Private ConnectedToJIMS As Boolean

    ''' <summary>
    ''' Action codes kept in the MODIFIED column; an empty cell means the row is unchanged and the
    ''' save skips it.
    ''' </summary>
    Private Const jmNewRow As String = "N"
    Private Const jmModifiedRow As String = "M"
    Private Const jmDeleteRow As String = "D"

    Private Sub LoadCombos()
        Try
            ' Only the "GAL" user gets the full group list and the GRPID column; everyone else has
            ' the group controls hidden.
            If CurrentUser.UserID = "GAL" Then
                cboGRPID.RecordSource = "Select GRPID From GALIMG.IMGGRP"
                grd.Cols(grd.Cols("GRPID").Index).Visible = True
            Else
                lblImagingGroup.Visible = False
                cboGRPID.Visible = False
            End If

            LoadUserGroupCombo()
        Catch ex As Exception
            Call ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")
        End Try
    End Sub

    Private Sub LoadUserGroupCombo()
        ' Single quotes in the group text are doubled so the value stays inside the SQL literal,
        ' e.g. A'B becomes A''B.
        cboUSRGRPID.LoadFromRecordSource("Select USRGRPID From GALIMG.IMGUSRGRP WHERE GRPID = '" & cboGRPID.Text.Replace("'", "''") & "' order by USRGRPID", True)
        ' Every reload resets the choice to VIEW ONLY, so callers that need a row's own group set
        ' Value again afterwards.
        cboUSRGRPID.Value = "VIEW ONLY"
    End Sub

    Private Sub LoadGrid()
        Try
            ' Redraw is suspended until EndUpdate, and old rows are removed so a reload does not
            ' append duplicates.
            grd.BeginUpdate()
            grd.RemoveNonFixedRows()
            ' Only users of the current user's own group are read, ordered by USRID.
            adoIMGUSR.Connect("Select USRID,GRPID,USRNAME,USRGRPID,ACTIVEFLAG,BOSSFLG From GALIMG.IMGUSR Where GRPID = ? Order By USRID", CurrentUser.GroupID)
            Do While adoIMGUSR.Read
                ' AddItem puts USRID in the new last row, and the following lines fill that same
                ' row by column name.
                grd.AddItem(adoIMGUSR.GetString("USRID"))
                grd.ItemString(grd.Rows.Count - 1, "USRNAME") = adoIMGUSR.GetString("USRNAME")
                grd.ItemString(grd.Rows.Count - 1, "GRPID") = adoIMGUSR.GetString("GRPID")
                grd.ItemString(grd.Rows.Count - 1, "USRGRPID") = adoIMGUSR.GetString("USRGRPID")
                grd.CellCheckedYN(grd.Rows.Count - 1, grd.Cols("ACTIVEFLAG").Index) = adoIMGUSR.GetString("ACTIVEFLAG")
                grd.CellCheckedYN(grd.Rows.Count - 1, "BOSSFLG") = adoIMGUSR.GetString("BOSSFLG")
            Loop
            grd.AutoSizeCols("USRID", "GRPID")
            grd.ProtectGrid()
            grd.EndUpdate()
            grd.Row = grd.Rows.Fixed 'if I leave this out or change it, 'AfterRowColChange' event errors with (0)
            ' Fills the edit panel from the first data row so it matches the selection.
            Call UpdateFormControls(grd.Row)
        Catch ex As Exception
            Call ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")
        End Try
    End Sub

    Private Function ErrorInFields() As Boolean
        Dim BossCount As Integer = 0
        ' Stops at the first flagged row with a blank USRID or USRGRPID and selects it, so the
        ' message points at that row's field.
        For i As Integer = grd.Rows.Fixed To grd.Rows.Count - 1 'unmodified and modified rows
            If Not String.IsNullOrEmpty(grd.ItemString(i, "MODIFIED")) Then
                If String.IsNullOrEmpty(grd.ItemString(i, "USRID")) Then
                    grd.Row = i
                    Call UpdateFormControls(i)
                    Call FormFunctions.GiveErrorMessage(txtUSRID, "User ID cannot be blank.")
                    ErrorInFields = True
                    Exit Function
                End If

                If String.IsNullOrEmpty(grd.ItemString(i, "USRGRPID")) Then
                    grd.Row = i
                    Call UpdateFormControls(i)
                    Call FormFunctions.GiveErrorMessage(cboUSRGRPID, "User group cannot be blank.")
                    ErrorInFields = True
                    Exit Function
                End If
            End If

            ' The office-head count covers every row, flagged or not, and ignores "GAL"; e.g. Y on
            ' rows A, B and "GAL " gives 2, which brings up the prompt.
            If grd.CellCheckedYN(i, "BOSSFLG") = "Y" Then
                If grd.ItemString(i, "USRID").Trim() <> "GAL" Then BossCount += 1
            End If
        Next

        If BossCount > 1 Then
            ' Yes lets the save continue with several office heads; No aborts it.
            If MessageBox.Show("There is more than one user checkmarked as the Office Head." & vbNewLine & "Are you sure you want to save?", "Too many Office Heads", MessageBoxButtons.YesNo) = DialogResult.No Then ErrorInFields = True : Exit Function
        End If

        ErrorInFields = False
    End Function

    Private Sub UpdateFormControls(ByVal Row As Integer)
        GridClick = True
        ClickedRow = Row
        ' The user ID can only be typed when not connected to JIMS.
        txtUSRID.Enabled = (ConnectedToJIMS = False)

        txtUSRNAME.Enabled = True
        ' Users cannot change the active flag on their own row.
        chkACTIVEFLAG.Enabled = (CurrentUser.UserID <> grd.ItemString(Row, "USRID"))
        cboUSRGRPID.Enabled = True
        gbEdit.Text = "Edit User - " & grd.ItemString(Row, "USRID")
        txtUSRID.Text = grd.ItemString(Row, "USRID")
        txtUSRNAME.Text = grd.ItemString(Row, "USRNAME")
        cboGRPID.Value = grd.ItemString(Row, "GRPID")
        ' The user-group list depends on the row's group and resets to VIEW ONLY, so it must be
        ' reloaded before the row's own user group is selected.
        Call LoadUserGroupCombo()
        cboUSRGRPID.Value = grd.ItemString(Row, "USRGRPID")
        chkACTIVEFLAG.Value = grd.CellCheckedYN(Row, 3)
        chkPHB.Value = grd.CellCheckedYN(Row, "BOSSFLG")
        GridClick = False

        ' The "GAL" row is locked whatever the checks above decided.
        If txtUSRID.Text = "GAL" Then
            txtUSRID.Enabled = False
            txtUSRNAME.Enabled = False
            chkACTIVEFLAG.Enabled = False
            cboUSRGRPID.Enabled = False
        End If
    End Sub

    Private Sub mnuFileImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileImport.Click
        ' ImportUsers returns the imported user's ID, or an empty string when nothing should be
        ' selected.
        Dim userID As String = New UsersGroups().ImportUsers(CurrentUser)

        If Not String.IsNullOrEmpty(userID) Then 'get returned userid & select it in grid
            ' LoadGrid rebuilds every row from the database, so MODIFIED flags not yet saved are
            ' dropped before the imported user is found.
            Call LoadGrid()
            grd.Row = grd.FindRow(userID, "USRID", True, False, False)
        End If
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    Private Sub mnuPopUpDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPopUpDelete.Click
        ' The row is hidden rather than removed so the save loop still reaches it and issues the
        ' delete.
        grd.ItemString(grd.Row, "MODIFIED") = jmDeleteRow
        grd.Rows(grd.Row).Visible = False

        btnSave.Enabled = True
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        If ErrorInFields() Then Return

        Try
            Cursor = Cursors.WaitCursor

            For GridRow As Integer = grd.Rows.Fixed To grd.Rows.Count - 1 'unmodified and modified rows
                Dim GroupID As String
                ' "GAL" saves each row under that row's group; any other user's rows are forced
                ' into their own group.
                If CurrentUser.UserID = "GAL" Then
                    GroupID = grd.ItemString(GridRow, "GRPID")
                Else
                    GroupID = CurrentUser.GroupID
                End If

                If Not String.IsNullOrEmpty(grd.ItemString(GridRow, "MODIFIED")) Then
                    ' A new IMGUSR is used for each flagged row and disposed when the row is done.
                    Using l_IMGUSR As New IMGUSR

                        Select Case grd.ItemString(GridRow, "MODIFIED") 'action
                            Case jmModifiedRow
                                l_IMGUSR.Update(grd.ItemString(GridRow, "USRID"), GroupID, grd.ItemString(GridRow, "USRGRPID"), grd.ItemString(GridRow, "USRNAME"), _
                                    grd.CellCheckedYN(GridRow, grd.Cols("ACTIVEFLAG").Index), grd.CellCheckedYN(GridRow, grd.Cols("BOSSFLG").Index))

                                ' Keeps CurrentUser in step when users edit their own row, so
                                ' later log entries and checks use the new values.
                                If grd.ItemString(GridRow, "USRID") = CurrentUser.UserID Then
                                    CurrentUser.UserName = grd.ItemString(GridRow, "USRNAME")
                                    CurrentUser.UserGroupID = grd.ItemString(GridRow, "USRGRPID")
                                    CurrentUser.GroupID = GroupID
                                End If

                                Call ImagingLogEvents.ReportLogEvent(CurrentUser.GroupID, CurrentUser.UserID, ImagingLogEvents.LogEvents.User_Modified, grd.ItemString(GridRow, "USRID"), 0, 0, "", 0, "", 0, 0)
                            Case jmNewRow
                                l_IMGUSR.Insert(grd.ItemString(GridRow, "USRID"), GroupID, grd.ItemString(GridRow, "USRGRPID"), grd.ItemString(GridRow, "USRNAME"), _
                                    grd.CellCheckedYN(GridRow, grd.Cols("ACTIVEFLAG").Index), grd.CellCheckedYN(GridRow, grd.Cols("BOSSFLG").Index))

                                Call ImagingLogEvents.ReportLogEvent(CurrentUser.GroupID, CurrentUser.UserID, ImagingLogEvents.LogEvents.User_Added, grd.ItemString(GridRow, "USRID"), 0, 0, "", 0, "", 0, 0)
                            Case jmDeleteRow
                                l_IMGUSR.Delete(grd.ItemString(GridRow, "USRID"))

                                Call ImagingLogEvents.ReportLogEvent(CurrentUser.GroupID, CurrentUser.UserID, ImagingLogEvents.LogEvents.User_Deleted, grd.ItemString(GridRow, "USRID"), 0, 0, "", 0, "", 0, 0)
                        End Select
                    End Using
                End If
            Next

            ' Save is disabled before Close because FormClosing hands btnSave to QuerySave. If an
            ' exception occurs, rows already processed stay written and the form stays open.
            btnSave.Enabled = False
            Me.Close()
        Catch ex As Exception
            Call ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")
        End Try

        ' Reached on both the success and error paths, so the wait cursor is always cleared.
        Cursor = Cursors.Default
    End Sub

    Private Sub cboGRPID_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboGRPID.SelectionChanged
        If GridClick Then Return

        grd.ItemString(ClickedRow, "GRPID") = cboGRPID.Text
        grd.ItemString(ClickedRow, "MODIFIED") = jmModifiedRow

        ' Keeps the row's user group if the newly chosen group has it; otherwise falls back to
        ' VIEW ONLY.
        Dim UserGroup As String = grd.ItemString(ClickedRow, "USRGRPID")
        Call LoadUserGroupCombo()
        cboUSRGRPID.Value = UserGroup
        If cboUSRGRPID.IsItemInList = False Then cboUSRGRPID.Value = "VIEW ONLY"

        grd.AutoSizeCol("GRPID")
        btnSave.Enabled = True
    End Sub

    Private Sub cboUSRGRPID_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboUSRGRPID.SelectionChanged
        If GridClick Then Return

        ' Each handler below copies its control's value into ClickedRow and flags the row as
        ' modified.
        grd.ItemString(ClickedRow, "USRGRPID") = cboUSRGRPID.Text
        grd.ItemString(ClickedRow, "MODIFIED") = jmModifiedRow

        btnSave.Enabled = True
    End Sub

    Private Sub txtUSRNAME_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtUSRNAME.TextChanged
        If GridClick Then Return

        grd.ItemString(ClickedRow, "MODIFIED") = jmModifiedRow
        grd.ItemString(ClickedRow, "USRNAME") = txtUSRNAME.Text
        btnSave.Enabled = True
    End Sub

    Private Sub chkACTIVEFLAG_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkACTIVEFLAG.CheckedChanged
        If GridClick Then Return

        grd.CellCheckedYN(ClickedRow, grd.Cols("ACTIVEFLAG").Index) = chkACTIVEFLAG.Value
        grd.ItemString(ClickedRow, "MODIFIED") = jmModifiedRow
        btnSave.Enabled = True
    End Sub

    Private Sub txtUSRID_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtUSRID.TextChanged
        If GridClick Then Return

        grd.ItemString(ClickedRow, "USRID") = txtUSRID.Text
        grd.ItemString(ClickedRow, "MODIFIED") = jmModifiedRow
        btnSave.Enabled = True
    End Sub

    Private Sub chkPHB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPHB.CheckedChanged
        If GridClick Then Return

        grd.CellCheckedYN(ClickedRow, "BOSSFLG") = chkPHB.Value
        grd.ItemString(ClickedRow, "MODIFIED") = jmModifiedRow
        btnSave.Enabled = True
    End Sub

    Private Sub mnuPopUp_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuPopUp.Opening
        ' Delete is offered for neither the user's own row nor the "GAL" row.
        mnuPopUpDelete.Enabled = (grd.ItemString(grd.Row, "USRID") <> CurrentUser.UserID And grd.ItemString(grd.Row, "USRID") <> "GAL")
    End Sub

    Private Sub grd_AfterRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs) Handles grd.AfterRowColChange
        If grd.Row > 0 Then 'bug if row = 0
            Call UpdateFormControls(grd.Row)
        End If
    End Sub

    Private Sub grd_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grd.MouseDown
        ' A right-click on a data row selects it first, so the popup's Delete acts on the row
        ' under the mouse.
        If grd.MouseRow >= grd.Rows.Fixed And e.Button = Windows.Forms.MouseButtons.Right Then
            grd.Row = grd.MouseRow
        End If
    End Sub

    Private Sub frmUser_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Call ScreenPos.CheckScreenPos(Me, False, True, True, True)
    End Sub

    Private Sub frmUser_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' JIMS counts as connected only when ConnectToJIMS returns "Y".
        ConnectedToJIMS = (ImagingSharedSubs.ConnectToJIMS() = "Y")
        mnuFileImport.Enabled = ConnectedToJIMS

        grd.HighLightActiveAxis = OBVOTIXGrid.HighLightActiveAxisEnum.Row

        ' Combos are loaded first because LoadGrid ends in UpdateFormControls, which sets their
        ' values.
        Call LoadCombos()
        Call LoadGrid()

        ' Only "GAL" can see and edit the office-head flag.
        If CurrentUser.UserID = "GAL" Then
            chkPHB.Visible = True
            chkPHB.Enabled = True
            grd.ColHidden("BOSSFLG") = False
        End If

        ' The form opens with nothing pending to save.
        btnSave.Enabled = False
    End Sub

    Private Sub frmUser_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Call ScreenPos.SaveScreenPos(Me)

        adoIMGUSR.Close()
        adoIMGUSR.Dispose()
        adoIMGUSR = Nothing
        CurrentUser = Nothing
    End Sub

    Private Sub frmUser_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' QuerySave decides from btnSave whether closing goes ahead.
        e.Cancel = FormFunctions.QuerySave(btnSave, False)
    End Sub

    ''' <summary>
    ''' The reader is created here because Load calls LoadGrid, which needs it.
    ''' </summary>
    Public Sub New(ByVal FormUser As OBVOTIX.Imaging.ImagingUser)
        Call InitializeComponent()

        CurrentUser = FormUser
        adoIMGUSR = New OBVOTIX.Connection.DataReader
    End Sub
End Class
