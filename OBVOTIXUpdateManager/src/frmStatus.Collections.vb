Imports System.IO

Partial Class frmStatus

    ''' <summary>
    ''' All four group collections read the same _FGI file in the temp folder through their own
    ''' FGIFileObject. Groups are created on first lookup.
    ''' </summary>
    Private Sub CreateFileCollections()
        Dim l_FGI As String = Path.Combine(Globals.TempPath, Globals.FGIFile)
        RemoteFiles = New FileGroupCollection(l_FGI)
        UpdateFiles = New FileGroupCollection(l_FGI)
        UnregisterFailedFiles = New FileGroupCollection(l_FGI)
        RegisterFailedFiles = New FileGroupCollection(l_FGI)
        RemoteFileDetails = New UpdateFileCollection()
        UpdateDetails = New UpdateFileCollection()
    End Sub

End Class
