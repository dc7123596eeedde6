Imports System.Net.Mail

''' <summary>
''' Reports an unhandled error to the user and mails it; also sends the program's other mail.
''' The mail host is the SMTPHost setting of this program.
''' </summary>
Module ErrorHandler

    ''' <summary>Raised before any mail goes out, so that its recipients can be set.</summary>
    Public Event BeforeEmailSend(sender As Object, e As EmailEventArgs)

    Public Sub Report(prmException As Exception, prmOwner As IWin32Window)
        MessageBox.Show(prmOwner, "An unexpected error occurred:" & vbNewLine & vbNewLine & prmException.Message, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Using l_Mail As New MailMessage()
            l_Mail.Subject = My.Application.Info.ProductName & " error report"
            l_Mail.Body = "Program: " & Globals.AppEXEPath & vbNewLine & prmException.ToString()
            Try
                SendEmail(l_Mail)
            Catch ex As Exception
                MessageBox.Show(prmOwner, "The error report could not be sent:" & vbNewLine & ex.Message, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Using
    End Sub

    ''' <summary>Sends a mail from this user and machine; throws when it can't be sent.</summary>
    Friend Sub SendEmail(prmMail As MailMessage)
        prmMail.From = New MailAddress(Environment.UserName & "@" & Environment.MachineName)
        RaiseEvent BeforeEmailSend(Nothing, New EmailEventArgs(prmMail))
        Using l_Client As New SmtpClient(Registry.GetGALSetting(Updater.SettingsName, String.Empty, "SMTPHost", String.Empty))
            l_Client.Timeout = 10000
            l_Client.Send(prmMail)
        End Using
    End Sub

End Module

Public Class EmailEventArgs
    Inherits EventArgs

    Public ReadOnly Property Email As MailMessage

    Public Sub New(prmEmail As MailMessage)
        Email = prmEmail
    End Sub

End Class
