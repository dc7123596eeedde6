' Stands in for System.Threading.Mutex in the update manager: Mono keeps a named mutex to one
' process, so the name is held as a lock on a file in the temp folder, which other processes see.
Imports System.IO

Namespace Global.OBVOTIX.UpdateManager

    Public Class Mutex

        Private ReadOnly l_Filename As String
        Private l_File As FileStream

        Public Sub New(prmInitiallyOwned As Boolean, prmName As String)
            l_Filename = Path.Combine(Path.GetTempPath(), prmName & ".lock")
            If prmInitiallyOwned Then WaitOne(TimeSpan.Zero, False)
        End Sub

        ''' <summary>Takes the lock if no other process holds it; does not wait.</summary>
        Public Function WaitOne(prmTimeout As TimeSpan, prmExitContext As Boolean) As Boolean
            Try
                l_File = New FileStream(l_Filename, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
                l_File.Lock(0, 1)
                Return True
            Catch ex As IOException
                If l_File IsNot Nothing Then l_File.Dispose()
                l_File = Nothing
                Return False
            End Try
        End Function

        ''' <summary>As the framework's, throws when the lock is not held.</summary>
        Public Sub ReleaseMutex()
            If l_File Is Nothing Then Throw New ApplicationException("Object synchronization method was called from an unsynchronized block of code.")
            l_File.Dispose()
            l_File = Nothing
        End Sub

    End Class

End Namespace
