' Stands in for System.Threading.Mutex in the update manager: Mono keeps a named mutex to one
' process, so the name is held as a lock on a file in the temp folder, which other processes see.
Imports System.IO

Namespace Global.OBVOTIX.UpdateManager

    Public Class Mutex

        Private ReadOnly LockPath As String
        Private LockFile As FileStream

        Public Sub New(prmInitiallyOwned As Boolean, prmName As String)
            LockPath = Path.Combine(Path.GetTempPath(), prmName & ".lock")
            If prmInitiallyOwned Then WaitOne(TimeSpan.Zero, False)
        End Sub

        ''' <summary>Takes the lock if no other process holds it; does not wait.</summary>
        Public Function WaitOne(prmTimeout As TimeSpan, prmExitContext As Boolean) As Boolean
            Try
                LockFile = New FileStream(LockPath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
                LockFile.Lock(0, 1)
                Return True
            Catch ex As IOException
                If LockFile IsNot Nothing Then LockFile.Dispose()
                LockFile = Nothing
                Return False
            End Try
        End Function

        ''' <summary>As the framework's, throws when the lock is not held.</summary>
        Public Sub ReleaseMutex()
            If LockFile Is Nothing Then Throw New ApplicationException("Object synchronization method was called from an unsynchronized block of code.")
            LockFile.Dispose()
            LockFile = Nothing
        End Sub

    End Class

End Namespace
