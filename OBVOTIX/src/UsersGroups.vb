' Opens the group, user and JIMS-user import forms modally, disposing each after it closes.
Imports OBVOTIX.Imaging

Friend Class UsersGroups

    Public Sub EditGroups(ByVal prmUser As ImagingUser)
        Dim l_frmUserGroups As New frmUserGroups(prmUser)
        l_frmUserGroups.ShowDialog()
        l_frmUserGroups.Dispose()
    End Sub

    Public Sub EditUsers(ByVal prmUser As ImagingUser)
        Dim l_frmUsers As New frmUser(prmUser)
        l_frmUsers.ShowDialog()
        l_frmUsers.Dispose()
    End Sub

    Public Function ImportUsers(ByVal prmUser As ImagingUser) As String
        Dim l_frmImportJIMSUsers As New frmImportJIMSUsers(prmUser)
        l_frmImportJIMSUsers.ShowDialog()
        ' ReturnUserID is read after the dialog closes but before Dispose, while the form object
        ' still holds it.
        Dim l_NewUser As String = l_frmImportJIMSUsers.ReturnUserID
        l_frmImportJIMSUsers.Dispose()
        Return l_NewUser
    End Function

End Class
