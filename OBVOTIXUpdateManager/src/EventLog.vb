Imports System.IO
Imports System.Net.Mail

''' <summary>
''' The update's own event log: a text file in the temp folder, mailed when the update ends.
''' </summary>
Public Class EventLog

    Public ReadOnly Property Filename As String = Path.Combine(Globals.TempPath, Globals.AppName & "_Update.log")

    Public Sub Add(prmText As String)
        SyncLock Me
            File.AppendAllText(Filename, Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & prmText & vbCrLf)
        End SyncLock
    End Sub

    Public Sub Send()
        Try
            Using l_Mail As New MailMessage()
                l_Mail.Subject = Globals.AppProductName & " update log - " & Environment.MachineName
                SyncLock Me
                    l_Mail.Body = File.ReadAllText(Filename)
                End SyncLock
                ErrorHandler.SendEmail(l_Mail)
            End Using
            Add("Log sent.")
        Catch ex As Exception
            Add("Could not send the log:  " & ex.GetBaseException().Message)
        End Try
    End Sub

End Class
