Imports System.IO

''' <summary>
''' Where documents lie: the repository path (this computer's in ImgConfig.xml, else
''' GALIMG.IMGCFG's DEFAULTPATH), the group, the case (year, type and sequence, as 24CM15) and
''' DOCID.STOREDTYPE.
''' </summary>
Public Class ImageStorage
    Implements IDisposable

    Private adoIMGDOC As Connection.DataReader

    ''' <summary>
    ''' The folder DecryptDoc copies documents into, ending in a separator.
    ''' </summary>
    Public Property TempLocation As String

    Public Function GetRepositoryPath() As String
        Dim l_Path As String = ImagingFunctions.GetConfigItem("RepositoryPath")
        If String.IsNullOrEmpty(l_Path) Then
            Using l_Config As New IMGCFG
                l_Path = l_Config.DefaultPath
            End Using
        End If
        If Not String.IsNullOrEmpty(l_Path) AndAlso Not l_Path.EndsWith("\") Then l_Path &= "\"
        Return l_Path
    End Function

    ''' <summary>
    ''' prmCreateFolder makes the document's folder when it is missing.
    ''' </summary>
    Public Function GetDocumentPath(ByVal prmDocID As Integer, ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer, ByVal prmCreateFolder As Boolean, ByVal prmGroupID As String) As String
        Return DocumentPath(prmDocID, Trim(prmGroupID) & "\" & prmCaseYear & Trim(prmCaseType) & prmCaseSequence, prmCreateFolder)
    End Function

    ''' <summary>
    ''' A document of no case lies in its group's folder (IMGDOC.GRPID).
    ''' </summary>
    Public Function GetDocumentPath(ByVal prmDocID As Integer, ByVal prmCreateFolder As Boolean) As String
        Return DocumentPath(prmDocID, Nothing, prmCreateFolder)
    End Function

    Private Function DocumentPath(ByVal prmDocID As Integer, ByVal prmFolder As String, ByVal prmCreateFolder As Boolean) As String
        Dim l_Type As String = String.Empty
        If adoIMGDOC Is Nothing Then adoIMGDOC = New Connection.DataReader
        adoIMGDOC.Connect("Select GRPID, STOREDTYPE From GALIMG.IMGDOC Where DOCID = ?", prmDocID)
        If adoIMGDOC.Read() Then
            If prmFolder Is Nothing Then prmFolder = adoIMGDOC.GetString("GRPID").Trim
            l_Type = adoIMGDOC.GetString("STOREDTYPE").Trim.TrimStart("."c)
        End If
        Dim l_Folder As String = GetRepositoryPath() & prmFolder
        If prmCreateFolder Then Directory.CreateDirectory(l_Folder)
        Return l_Folder & "\" & prmDocID & If(l_Type = "", "", "." & l_Type)
    End Function

    ''' <summary>
    ''' Copies the document into TempLocation and gives the copy's path, or "" when it is missing.
    ''' A document stored encrypted can't be read here: the user is told so and "" is given.
    ''' </summary>
    Public Function DecryptDoc(ByVal prmDocPath As String, ByVal prmEncrypted As Boolean) As String
        If Not File.Exists(prmDocPath) Then Return String.Empty
        If prmEncrypted Then
            MsgBox("This document is stored encrypted and can't be read.", MsgBoxStyle.Information, "PCJIMS Imaging - Error")
            Return String.Empty
        End If
        Dim l_Copy As String = TempLocation & Path.GetFileName(prmDocPath)
        File.Copy(prmDocPath, l_Copy, True)
        Return l_Copy
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If adoIMGDOC IsNot Nothing Then adoIMGDOC.Dispose()
        adoIMGDOC = Nothing
    End Sub

End Class
