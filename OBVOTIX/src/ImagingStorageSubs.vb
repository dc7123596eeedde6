' Helpers for moving documents between the repository, temp folders and disk. The repository
' helpers each create an ImageStorage, set its temp location where a file is produced, make one
' call and dispose it.
Imports System.IO
Imports O2S.Components.PDFView4NET

Module ImagingStorageSubs

    Public Function GetFileFromRepository(ByVal prmDocPath As String, Optional prmEncryptedFile As Boolean = True, Optional prmImgGrpID As Integer = 0, Optional prmAsControl As Boolean = False) As String

        Dim ImageStor As New ImageStorage
        ImageStor.TempLocation = FileHandling.GetTempLocation(prmImgGrpID, prmAsControl)

        ' The temp folder is chosen from the group ID and the control flag before DecryptDoc runs,
        ' and DecryptDoc's result is returned.
        GetFileFromRepository = ImageStor.DecryptDoc(prmDocPath, prmEncryptedFile)
        ImageStor.Dispose()

    End Function

    Public Function GetDocumentLocation(ByVal prmDocID As Integer, ByVal prmCaseYear As Int16, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer, ByVal prmGroupID As String) As String

        Dim ImageStor As New ImageStorage
        Dim l_DocPath As String

        ' A positive case year selects the case-keyed path lookup. Otherwise the path comes from
        ' the document ID alone.
        If prmCaseYear > 0 Then
            l_DocPath = ImageStor.GetDocumentPath(prmDocID, prmCaseYear, prmCaseType, prmCaseSequence, False, prmGroupID)
        Else
            l_DocPath = ImageStor.GetDocumentPath(prmDocID, False)
        End If

        ImageStor.Dispose()

        Return l_DocPath

    End Function

    Public Sub DeleteFromFileSystem(ByVal prmDocPath As String)

        Dim l_DirName As String = Path.GetDirectoryName(prmDocPath)

        ' Errors from both deletes are swallowed. The directory delete is not recursive, so a
        ' folder that still holds files is left in place.
        Try
            FileHandling.DeleteFile(prmDocPath)
        Catch ex As Exception

        End Try

        Try
            IO.Directory.Delete(l_DirName)
        Catch ex As Exception
        End Try


    End Sub

    Public Function GetTempFileLocation(ByVal prmDocPath As String) As String
        Dim ImageStor As New ImageStorage

        ImageStor.TempLocation = FileHandling.GetTempLocation(0, False)
        ' The folder and the extension-less file name are joined by plain concatenation, so no
        ' separator is added between them.
        Dim l_TempLocation As String = ImageStor.TempLocation & Path.GetFileNameWithoutExtension(prmDocPath)
        ImageStor.Dispose()

        Return l_TempLocation

    End Function

    Public Function GetFileSize(ByVal prmFilePath As String) As Long

        If File.Exists(prmFilePath) Then
            Dim DocInfo As New FileInfo(prmFilePath)
            ' When the file does not exist, the function falls through and returns the Long
            ' default of 0.
            Return DocInfo.Length
        End If

    End Function

    Public Function IsPDFEditable(PDFPath As String) As Boolean

        Dim PDFDoc As New PDFDocument
        PDFDoc.Load(PDFPath)

        ' The whole PDF is loaded just to read its modify permission, and it is closed before the
        ' result is returned.
        Dim AllowEdit As Boolean = PDFDoc.SecurityManager.AllowModifyDocument
        PDFDoc.Close()

        Return AllowEdit

    End Function

End Module
