Imports OBVOTIX.Imaging

''' <summary>
''' The administration side of OBVOTIX Imaging: signs the user in, with the licence check, and
''' opens each administration screen for the signed-in user.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' Set only after a successful sign-in; each menu handler below passes it to the screen it
    ''' opens.
    ''' </summary>
    Friend CurrentUser As ImagingUser

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The Windows account name is the imaging user ID, both for the sign-in and for building
        ' CurrentUser.
        Dim l_UserID As String = Environment.UserName
        If LogIn.LogIntoImaging(Nothing, l_UserID, True) Then
            CurrentUser = New ImagingUser(l_UserID)
        Else
            ' Closing during Load when sign-in fails ends the program before any menu can be used.
            Me.Close()
        End If
    End Sub

    Private Sub mnuSystemConfig_Click(sender As Object, e As EventArgs) Handles mnuSystemConfig.Click
        ' Using disposes the dialog once ShowDialog returns, so each click builds a fresh screen.
        Using l_frmSystemConfig As New frmSystemConfig(CurrentUser)
            l_frmSystemConfig.ShowDialog()
        End Using
    End Sub

    Private Sub mnuUsers_Click(sender As Object, e As EventArgs) Handles mnuUsers.Click
        Call New UsersGroups().EditUsers(CurrentUser)
    End Sub

    Private Sub mnuUserGroups_Click(sender As Object, e As EventArgs) Handles mnuUserGroups.Click
        Call New UsersGroups().EditGroups(CurrentUser)
    End Sub

    Private Sub mnuPCJImport_Click(sender As Object, e As EventArgs) Handles mnuPCJImport.Click
        Call New Tools().OpenPCJImport(CurrentUser)
    End Sub

    Private Sub mnuMiscConvert_Click(sender As Object, e As EventArgs) Handles mnuMiscConvert.Click
        Call New Tools().OpenMiscConvert(CurrentUser)
    End Sub

    Private Sub mnuCaseLocks_Click(sender As Object, e As EventArgs) Handles mnuCaseLocks.Click
        Call New CaseLocks().Show(CurrentUser)
    End Sub

    Private Sub mnuCourtSeals_Click(sender As Object, e As EventArgs) Handles mnuCourtSeals.Click
        ' Unlike the other screens, the seal editor is given the program constant rather than
        ' CurrentUser.
        Using l_frmEditSeals As New frmEditSeals(GlobalConstants.jmImagingProgram)
            l_frmEditSeals.ShowDialog()
        End Using
    End Sub

End Class
