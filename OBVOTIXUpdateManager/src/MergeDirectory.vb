Imports System.IO

''' <summary>
''' Moves a source directory tree into a destination and then removes the source. When a file
''' already exists at the destination, Overwrite decides the outcome. If it is True, the destination
''' file is replaced; if it is False, the destination file is kept and the source copy is deleted. A
''' missing source does nothing.
''' </summary>
Module MergeDirectory

    Public Sub MergeDirectories(SourcePath As String, DestPath As String, Optional Overwrite As Boolean = False)
        Dim src As New IO.DirectoryInfo(SourcePath)
        If src.Exists Then
            Dim DestItemPath As String
            IO.Directory.CreateDirectory(DestPath)

            For Each f As IO.FileInfo In src.GetFiles
                DestItemPath = Path.Combine(DestPath, f.Name)
                If Overwrite Then
                    IO.File.Delete(DestItemPath)
                    IO.File.Move(f.FullName, DestItemPath)
                ElseIf Not IO.File.Exists(DestItemPath) Then
                    IO.File.Move(f.FullName, DestItemPath)
                Else
                    IO.File.Delete(f.FullName)
                End If
            Next
            For Each d As IO.DirectoryInfo In src.GetDirectories
                DestItemPath = Path.Combine(DestPath, d.Name)
                If Not Directory.Exists(DestItemPath) Then Directory.CreateDirectory(DestItemPath)

                MergeDirectories(d.FullName, DestItemPath, Overwrite)
            Next

            ' DirectoryInfo.Delete without recursion works here only because every file was moved
            ' or deleted and every subdirectory was removed by the recursive call.
            src.Delete()
        End If
    End Sub

End Module
