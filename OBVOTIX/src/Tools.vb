' Opens the import and misc-conversion forms modally for a user, disposing each once it closes.
Imports OBVOTIX.Imaging

Friend Class Tools

    Public Sub OpenPCJImport(ByVal prmUser As ImagingUser)

        Dim l_PCJImportForm As New frmPCJImport(prmUser)
        l_PCJImportForm.ShowDialog()
        l_PCJImportForm.Dispose()

    End Sub

    Public Sub OpenMiscConvert(ByVal prmUser As ImagingUser)

        Dim l_MiscConvertForm As New frmMiscConvert(prmUser)
        l_MiscConvertForm.ShowDialog()
        l_MiscConvertForm.Dispose()

    End Sub

End Class
