Imports System.IO
Imports System.Text

Namespace Global.OBVOTIX.SharedModules

    ''' <summary>
    ''' Finds the processes that hold files open or mapped, from each process's /proc entries.
    ''' </summary>
    Public Module FileLocks

        ''' <summary>
        ''' readlink writes the link target without a closing null and returns its byte count, or -1
        ''' on failure, which is why the length is passed to GetString.
        ''' </summary>
        Private Declare Function readlink Lib "libc" (prmPath As String, prmBuffer As Byte(), prmSize As Integer) As Integer

        Public Function GetProcessesLockingFile(ParamArray prmFiles As String()) As List(Of Process)
            ' Backslashes become the platform separator and paths are made absolute, so
            ' "bin\app.dll" run from /opt/x becomes "/opt/x/bin/app.dll". The set compares
            ' ordinally and case-sensitively, as /proc targets are.
            Dim l_Files As New HashSet(Of String)(prmFiles.Select(Function(f) Path.GetFullPath(f.Replace("\"c, Path.DirectorySeparatorChar))))
            Dim l_Found As New List(Of Process)
            For Each l_Process As Process In Process.GetProcesses()
                ' The updater's own process is never reported, even if it holds one of the files.
                If l_Process.Id <> Process.GetCurrentProcess().Id AndAlso HoldsAny(l_Process.Id, l_Files) Then l_Found.Add(l_Process)
            Next
            Return l_Found
        End Function

        Private Function HoldsAny(prmId As Integer, prmFiles As HashSet(Of String)) As Boolean
            Dim l_Folder As String = "/proc/" & prmId
            Try
                Dim l_Buffer(4095) As Byte
                ' Each entry under fd is a link whose target is the path of a file the process has
                ' open.
                For Each l_Link As String In Directory.GetFileSystemEntries(l_Folder & "/fd")
                    Dim l_Length As Integer = readlink(l_Link, l_Buffer, l_Buffer.Length)
                    If l_Length > 0 AndAlso prmFiles.Contains(Encoding.UTF8.GetString(l_Buffer, 0, l_Length)) Then Return True
                Next
                ' Mapped files (a running program and its libraries) count too; the path ends each line.
                For Each l_Line As String In File.ReadAllLines(l_Folder & "/maps")
                    ' The first "/" starts the path; anonymous mappings such as "[heap]" have none
                    ' and are skipped.
                    Dim l_Start As Integer = l_Line.IndexOf("/"c)
                    If l_Start >= 0 AndAlso prmFiles.Contains(l_Line.Substring(l_Start)) Then Return True
                Next
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                ' The process ended, or its entries can't be read.
            End Try
            ' False both when nothing matches and when the entries could not be read.
            Return False
        End Function

        Public Function GetProcessDescription(prmProcess As Process) As String
            ' For example, "dotnet (process 4321)".
            Return String.Format("{0} (process {1})", prmProcess.ProcessName, prmProcess.Id)
        End Function

    End Module

End Namespace
