' This form edits the imaging system settings for a user supplied at construction. Load creates an
' IMGCFG and an ImgCfgXml and fills the controls from them, then disables Save. Every control
' change handler re-enables Save, and FormClosing passes that button to QuerySave to decide
' whether the close is cancelled. Save runs ErrorInFields first, then writes the values into
' IMGCFG. It calls Update before the repository path and printing option are assigned, and calls
' UpdateXML(False) after them. FormClosed disposes both config objects, so they exist only between
' Load and FormClosed.
Imports OBVOTIX.Imaging


Friend Class frmSystemConfig
    Private ImageConfig As IMGCFG
    Private CurrentUser As ImagingUser
    Private LocalConfig As ImgCfgXml


#Region "Screen functions"

    ''' <summary>
    ''' The user is kept for log events and error reports, and Load and Save dereference it, so it
    ''' must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal prmUser As ImagingUser)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        CurrentUser = prmUser

    End Sub

    Private Sub LoadCombo()

        Dim objCty As New ARYCTY
        objCty.LoadNCICCombo(cboCourt)

    End Sub

    ''' <summary>
    ''' Returns True to stop the save. Checks run in order and stop at the first failure: blank
    ''' default path, declined confirmation of a changed default path, nonexistent repository path.
    ''' </summary>
    Private Function ErrorInFields() As Boolean

        If String.IsNullOrEmpty(txtDefaultPath.Text) Then
            FormFunctions.GiveErrorMessage(txtDefaultPath, "Default path cannot be blank.")
            Return True
        End If

        ' Tag holds the default path as loaded in frmSystemConfig_Load, so the warning appears
        ' only when the trimmed text differs from that value.
        If txtDefaultPath.Text.Trim() <> txtDefaultPath.Tag.ToString().Trim() Then

            Dim prompt As String = "WARNING: Changing the repository default path changes the path for ALL computers using PCJIMS Imaging."

            ' The second line is indented by spaces numbering half the prompt's length, to roughly
            ' centre the question under the warning.
            If MsgBox(prompt & vbCr & Space(CInt(prompt.Length / 2)) _
                & "Do you want to continue?", vbYesNo, "PCJIMS Imaging - WARNING") = vbNo Then
                txtDefaultPath.Focus()
                Return True
            End If

        End If

        ' A blank repository path is accepted; only a nonblank one must name an existing
        ' directory.
        If Not String.IsNullOrEmpty(txtRepositoryPath.Text.Trim()) Then
            If Not IO.Directory.Exists(txtRepositoryPath.Text.Trim()) Then
                FormFunctions.GiveErrorMessage(Me.txtRepositoryPath, "Reposistory path for this machine is invalid.")
                Return True
            End If
        End If

        Return False

    End Function

#End Region

#Region "Standard functionality"

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click

        If Not ErrorInFields() Then

            Try

                Dim strJIMS As String = BooleanConversions.ConvertFromBoolean(chkConnectJIMS.Checked, "Y", "N")
                Dim strDefaultPath As String = txtDefaultPath.Text.Trim()
                Dim strRepositoryPath As String = txtRepositoryPath.Text.Trim()

                ' Paths are stored with a trailing backslash, e.g. "D:\Images" becomes
                ' "D:\Images\". The repository path gets one only when nonblank, so blank stays
                ' blank.
                If Not strDefaultPath.Trim().EndsWith("\") Then
                    strDefaultPath = strDefaultPath & "\"
                End If

                If Not strRepositoryPath.Trim().EndsWith("\") And Not String.IsNullOrEmpty(strRepositoryPath) Then
                    strRepositoryPath = strRepositoryPath & "\"
                End If

                'update the db
                ImageConfig.NCICCode = cboCourt.Value
                ImageConfig.ConnectToJIMS = strJIMS
                ImageConfig.DefaultPath = strDefaultPath

                ' The two check boxes combine into one code: neither is 0, e-appeal only is 1,
                ' criminal e-file only is 2, both is 3.
                Dim intAddOns As Integer = 0

                If chkCriminalEFile.Checked = False _
                    And chkEAppeal.Checked = True Then
                    intAddOns = 1
                End If

                If chkCriminalEFile.Checked = True _
                    And chkEAppeal.Checked = False Then
                    intAddOns = 2
                End If

                If chkCriminalEFile.Checked = True _
                    And chkEAppeal.Checked = True Then
                    intAddOns = 3
                End If

                ImageConfig.AddOn = intAddOns
                ' Update runs here, before RepositoryPath and Printing are assigned; UpdateXML
                ' further down is called after them.
                ImageConfig.Update()

                ' Both branches store the same value when the paths match, so the result is always
                ' strRepositoryPath, including an empty string when the field was blank.
                If strRepositoryPath <> strDefaultPath Then
                    ImageConfig.RepositoryPath = strRepositoryPath
                Else
                    ImageConfig.RepositoryPath = strDefaultPath
                End If

                ImageConfig.Printing = optPrint_0.GroupValue

                ImagingLogEvents.ReportLogEvent(CurrentUser.GroupID, CurrentUser.UserID, ImagingLogEvents.LogEvents.SystemConfig_Modified, "", 0, 0, "", 0, "", 0, 0)

                ImageConfig.UpdateXML(False)

                ' Disabling Save before Close lets FormClosing hand QuerySave a disabled button,
                ' marking no unsaved changes.
                btnSave.Enabled = False

                Me.Close()

            Catch ex As Exception

                ' On failure the error is reported and the form stays open with Save still
                ' enabled.
                ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")

            End Try

        End If

    End Sub

    Private Sub btnOpenDefault_Click(sender As System.Object, e As System.EventArgs) Handles btnOpenDefault.Click

        ' The browse result replaces the text, whose TextChanged handler also enables Save.
        txtDefaultPath.Text = FolderFunctions.BrowseForFolder("C\", Me, "PCJIMS Imaging Repository Path")
        btnSave.Enabled = True


    End Sub

    Private Sub btnOpenRepositoryPath_Click(sender As System.Object, e As System.EventArgs) Handles btnOpenRepositoryPath.Click

        txtRepositoryPath.Text = FolderFunctions.BrowseForFolder("C\", Me, "PCJIMS Imaging Repository Path")
        btnSave.Enabled = True

    End Sub

    ''' <summary>
    ''' Each change handler only enables Save, which is how pending edits are tracked for QuerySave.
    ''' </summary>
    Private Sub chkConnectJIMS_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkConnectJIMS.CheckedChanged

        btnSave.Enabled = True

    End Sub

    Private Sub chkCriminalEFile_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkCriminalEFile.CheckedChanged

        btnSave.Enabled = True

    End Sub

    Private Sub cboCourt_SelectionChanged(sender As System.Object, e As System.EventArgs) Handles cboCourt.SelectionChanged

        ' Clears any highlighted text left in the combo after a selection.
        cboCourt.SelectionLength = 0
        cboCourt.SelectionStart = 0
        btnSave.Enabled = True

    End Sub

    Private Sub txtDefaultPath_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtDefaultPath.TextChanged

        btnSave.Enabled = True

    End Sub

    Private Sub txtRepositoryPath_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtRepositoryPath.TextChanged

        btnSave.Enabled = True

    End Sub

    Private Sub chkEAppeal_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkEAppeal.CheckedChanged

        btnSave.Enabled = True

    End Sub

    Private Sub optPrint_0_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optPrint_0.CheckedChanged

        btnSave.Enabled = True

    End Sub

    Private Sub optPrint_1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optPrint_1.CheckedChanged

        btnSave.Enabled = True

    End Sub

    Private Sub optPrint_2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optPrint_2.CheckedChanged

        btnSave.Enabled = True

    End Sub

    Private Sub frmSystemConfig_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        ScreenPos.CheckScreenPos(Me, False, True, True, True)

    End Sub

    ''' <summary>
    ''' LoadCombo runs before cboCourt.Value is set so the list of values is populated first.
    ''' </summary>
    Private Sub frmSystemConfig_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Try

            LoadCombo()
            ImageConfig = New IMGCFG
            LocalConfig = New ImgCfgXml

            lblDBVER.Text = ImageConfig.DBVersion.ToString()

            cboCourt.Value = ImageConfig.NCICCode
            chkConnectJIMS.Value = ImageConfig.ConnectToJIMS
            txtDefaultPath.Text = ImageConfig.DefaultPath
            ' Records the loaded default path for the change check in ErrorInFields.
            txtDefaultPath.Tag = txtDefaultPath.Text

            txtRepositoryPath.Text = LocalConfig.GetCountyConfigValue("RepositoryPath")

            ' With no local repository path, the field shows the default path instead.
            If String.IsNullOrEmpty(txtRepositoryPath.Text) Then
                txtRepositoryPath.Text = txtDefaultPath.Text
            End If

            chkEAppeal.Checked = AddOns.CheckForAddOn(AddOns.ImgAddOn.jmEAppeal)
            chkCriminalEFile.Checked = AddOns.CheckForAddOn(AddOns.ImgAddOn.jmCriminalEFile)

            ' E-appeal stays editable only for user ID "ZED".
            If CurrentUser.UserID <> "ZED" Then
                chkEAppeal.Enabled = False
            End If

            ' Printing is read from the local ImgCfgXml but saved through ImageConfig.Printing.
            optPrint_0.GroupValue = LocalConfig.Printing

            ' Filling the controls fired their change handlers, which enabled Save, so it is
            ' disabled again to show no pending edits.
            btnSave.Enabled = False

        Catch ex As Exception

            ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")

        End Try

    End Sub

    Private Sub frmSystemConfig_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The close is cancelled when QuerySave returns True.
        e.Cancel = FormFunctions.QuerySave(btnSave, False)

    End Sub

    Private Sub frmSystemConfig_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ScreenPos.SaveScreenPos(Me)

        ' Both objects may be Nothing if Load failed before creating them, hence the checks before
        ' Dispose.
        If ImageConfig IsNot Nothing Then
            ImageConfig.Dispose()
            ImageConfig = Nothing
        End If

        If LocalConfig IsNot Nothing Then
            LocalConfig.Dispose()
            LocalConfig = Nothing
        End If

        CurrentUser = Nothing

    End Sub

#End Region

End Class
