' Opens the case-lock form modally for the given imaging user.
Imports OBVOTIX.Imaging

Friend Class CaseLocks

    Public Sub Show(ByVal prmUser As ImagingUser)
        Dim l_frmCaseLocks As New frmCaseLocks(prmUser)
        l_frmCaseLocks.ShowDialog()
    End Sub

End Class
