Imports System.IO

Module MergeDirectory

    Public Sub MergeDirectories(SourcePath As String, DestPath As String, Optional Overwrite As Boolean = False)
        Dim src As New IO.DirectoryInfo(SourcePath)
        If src.Exists Then
            Dim PrevPath As String
            IO.Directory.CreateDirectory(DestPath)

            For Each f As IO.FileInfo In src.GetFiles
                PrevPath = Path.Combine(DestPath, f.Name)
                If Overwrite Then
                    IO.File.Delete(PrevPath)
                    IO.File.Move(f.FullName, PrevPath)
                ElseIf Not IO.File.Exists(PrevPath) Then
                    IO.File.Move(f.FullName, PrevPath)
                Else
                    IO.File.Delete(f.FullName)
                End If
            Next
            For Each d As IO.DirectoryInfo In src.GetDirectories
                PrevPath = Path.Combine(DestPath, d.Name)
                If Not Directory.Exists(PrevPath) Then Directory.CreateDirectory(PrevPath)

                MergeDirectories(d.FullName, PrevPath, Overwrite)
            Next

            src.Delete()
        End If
    End Sub

End Module
