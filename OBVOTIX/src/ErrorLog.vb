' Reports an unexpected exception to the user and records it three ways: a message box, an entry
' appended to Error.log beside the application, and a timestamped text dump plus screenshot in a
' desktop folder. OpenErrorLog and CloseErrorLog share the module's stream fields, so ReportError
' writes to them only after OpenErrorLog returns True and closes them afterwards. The user may
' then choose to mail the dump and screenshot over SMTP; a successful send deletes both files, and
' otherwise a message says where they were saved.
Option Explicit On
Imports OBVOTIX.FolderFunctions
Imports OBVOTIX.FileHandling
Imports System.Net.Mail
Imports System.IO

Module ErrorLog
	''' <summary>
	''' Set by OpenErrorLog and closed by CloseErrorLog; they are only usable between those two
	''' calls.
	''' </summary>
	Private ErrorStream As FileStream
	Private ErrorStreamWriter As StreamWriter

	''' <summary>
	''' Any failure to open the log is swallowed and reported only as False, so ReportError skips
	''' the log but still writes the desktop dump.
	''' </summary>
	Private Function OpenErrorLog() As Boolean
		Dim LogOpened As Boolean = False
		Dim FilePath As String = App.App.Path & "\Error.log"
		Try
			' An existing log is extended rather than replaced; a missing one is created.
			If System.IO.File.Exists(FilePath) Then
				ErrorStream = New FileStream(FilePath, FileMode.Append, FileAccess.Write)
			Else
				ErrorStream = New FileStream(FilePath, FileMode.Create, FileAccess.Write)
			End If
			ErrorStreamWriter = New StreamWriter(ErrorStream)
			LogOpened = True
		Catch ex As Exception
			'unable to open error log
		End Try
		Return LogOpened
	End Function

	''' <summary>
	''' The writer is closed before its stream so its buffered lines are flushed first; errors on
	''' close are ignored.
	''' </summary>
	Private Sub CloseErrorLog()
		Try
			ErrorStreamWriter.Close()
			ErrorStream.Close()
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' CustomMessage, when given, replaces the exception text in the dialog but is logged in
	''' addition to it, not instead of it.
	''' </summary>
	Public Sub ReportError(ByVal prmException As Exception, Optional ByVal prmUserName As String = "", Optional ByVal prmUserID As String = "", _
	  Optional ByVal CustomMessage As String = "")
		Dim ScreenshotSaved As Boolean
		If String.IsNullOrEmpty(CustomMessage) Then
			MsgBox("Error: " & prmException.Message, MsgBoxStyle.Critical, "PCJIMS Imaging - Error")
		Else
			MsgBox("Error: " & CustomMessage, MsgBoxStyle.Critical, "PCJIMS Imaging - Error")
		End If

		' Read once and reused for the log and the mail subject; the desktop dump's County line
		' uses NCICCode instead.
		Dim CountyName As String = ImagingSharedSubs.GetCountyName
		If OpenErrorLog() Then
			ErrorStreamWriter.WriteLine()
			ErrorStreamWriter.WriteLine("***   Error    ***")
			ErrorStreamWriter.WriteLine("Date & Time:" & Now)
			ErrorStreamWriter.WriteLine("Version: " & App.App.InstalledVersionString)
			ErrorStreamWriter.WriteLine("Windows version: " & WindowsVersion.GetWindowsVersionName)
			ErrorStreamWriter.WriteLine("County: " & CountyName)
			' The user lines appear only when a user ID is given; a name without an ID is not
			' logged.
			If Not String.IsNullOrEmpty(prmUserID) Then
				ErrorStreamWriter.WriteLine("PCJIMS Imaging User ID: " & prmUserID)
				ErrorStreamWriter.WriteLine("PCJIMS Imaging User name: " & prmUserName)
			End If
			If Not String.IsNullOrEmpty(CustomMessage) Then
				ErrorStreamWriter.WriteLine("Error Message: " & CustomMessage)
			End If
			ErrorStreamWriter.WriteLine("Error description: " & prmException.Message)
			ErrorStreamWriter.WriteLine("Source: " & prmException.Source)
			ErrorStreamWriter.WriteLine("Target Site: " & prmException.TargetSite.ToString)
			ErrorStreamWriter.WriteLine("Stack trace: " & prmException.StackTrace)
			ErrorStreamWriter.WriteLine()
			' The first inner exception is written here and again as the first pass of the loop
			' below, which follows InnerException down to the innermost one.
			If prmException.InnerException IsNot Nothing Then
				ErrorStreamWriter.WriteLine("First inner exception: " & prmException.InnerException.ToString)
				ErrorStreamWriter.WriteLine("First inner exception stack trace: " & prmException.InnerException.StackTrace)
			End If
			Dim ex As Exception = prmException.InnerException
			While ex IsNot Nothing
				ErrorStreamWriter.WriteLine()
				ErrorStreamWriter.WriteLine("InnerException: " & ex.ToString)
				ErrorStreamWriter.WriteLine("StackTrace: " & ex.StackTrace)
				ex = ex.InnerException
			End While
			CloseErrorLog()
		End If

		' Dump files go to a fixed subfolder of the desktop folder returned by GetSpecialFolder.
		Dim Pth As String = GetSpecialFolder(System.Environment.SpecialFolder.DesktopDirectory)
		' In case the folder does not exist
		If Not Directory.Exists(Pth & "\OBVOTIX Imaging Dump Files\") Then
			Directory.CreateDirectory(Pth & "\OBVOTIX Imaging Dump Files\")
		End If
		Pth &= "\OBVOTIX Imaging Dump Files\"
		' Both files share this base name so the text and the image pair up; hh is the 12-hour
		' clock, so 14:05:09 gives 020509.
		Dim basename As String = String.Format("OBVOTIXDump_{0:yyyyMMdd}_{0:hhmmss}", Now)
		Dim filename As String = Path.Combine(Pth, basename & ".txt")
		Dim captureFile As String = Path.Combine(Pth, basename & ".jpg")
		' Using closes the dump file before it is attached to the mail below.
		Using sw As New StreamWriter(New FileStream(filename, FileMode.Create, FileAccess.Write))
			sw.WriteLine("                               PCJIMS Imaging Error Log")
			sw.WriteLine()
			sw.WriteLine("Attach this file to an e-mail to: support@vendor.example")
			sw.WriteLine()
			sw.WriteLine("Date & Time:" & Now)
			sw.WriteLine("Version: " & App.App.InstalledVersionString)
			sw.WriteLine("Windows version: " & WindowsVersion.GetWindowsVersionName)
			sw.WriteLine("County: " & ImagingSharedSubs.NCICCode)
			If Not String.IsNullOrEmpty(prmUserID) Then
				sw.WriteLine("User ID: " & prmUserID)
				sw.WriteLine("User name: " & prmUserName)
			End If
			If Not String.IsNullOrEmpty(CustomMessage) Then
				sw.WriteLine("Error Message: " & CustomMessage)
			End If
			sw.WriteLine("Error description: " & prmException.Message)
			sw.WriteLine("Source: " & prmException.Source)
			sw.WriteLine("Stack trace: " & prmException.StackTrace)
			sw.WriteLine()
			If prmException.InnerException IsNot Nothing Then
				sw.WriteLine("First inner exception: " & prmException.InnerException.ToString)
				sw.WriteLine("First inner exception stack trace: " & prmException.InnerException.StackTrace)
			End If
			Dim ex As Exception = prmException.InnerException
			While ex IsNot Nothing
				sw.WriteLine()
				sw.WriteLine("InnerException: " & ex.ToString)
				sw.WriteLine("StackTrace: " & ex.StackTrace)
				ex = ex.InnerException
			End While
		End Using

		' Whether the screenshot file exists decides both the attachment and the wording of the
		' messages.
		ScreenCapture.CaptureScreen(captureFile, 50)
		ScreenshotSaved = File.Exists(captureFile)

		' Answering No leaves both files on the desktop and only tells the user where they are.
		If MsgBox("Would you like to automatically send error information to Contoso?  This will require an available internet connection, which we can bring up for you if needed.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
			Dim mailClient As New SmtpClient
			mailClient.Host = "mx.vendor.example"
			mailClient.Port = 25
			Dim mail As New MailMessage
			mail.From = New MailAddress("clientreporting@vendor.example", "PCJIMS Imaging Client")
			mail.To.Add("imaging@vendor.example")
			mail.Subject = "PCJIMS Imaging Dump - " & CountyName & " - " & prmUserID & " - " & prmUserName
			mail.Body = "Error: " & prmException.Message & vbNewLine & "Stack trace: " & prmException.StackTrace
			mail.Attachments.Add(New Attachment(filename))
			If ScreenshotSaved Then
				mail.Attachments.Add(New Attachment(captureFile))
			End If
			Try
				mailClient.Send(mail)
				' Disposing the message releases the attachments' open file handles, which
				' DeleteFile needs; deleting a screenshot that was never saved does nothing,
				' because File.Delete ignores absent files.
				mail.Dispose()
				DeleteFile(filename)
				DeleteFile(captureFile)
			Catch ex As Exception
				mail.Dispose()
				If ScreenshotSaved Then
					MsgBox("Error sending email - a diagnostic file, " & filename & " has been saved to your desktop, along with an image of the crashed application, " & captureFile & "." & vbNewLine & "Please e-mail them to support@vendor.example.", MsgBoxStyle.Critical, "PCJIMS Imaging - I/O Error")
				Else
					MsgBox("Error sending email - a diagnostic file, " & filename & " has been saved to your desktop." & vbNewLine & "Please e-mail it to support@vendor.example.", MsgBoxStyle.Critical, "PCJIMS Imaging - I/O Error")
				End If
			End Try
			' The client is disposed whether or not the send succeeded.
			mailClient.Dispose()
			mailClient = Nothing
		Else
			If ScreenshotSaved Then
				MsgBox("A diagnostic file, " & filename & " has been saved to your desktop, along with an image of the crashed application, " & captureFile & "." & vbNewLine & "Please e-mail them to support@vendor.example.", MsgBoxStyle.Critical, "PCJIMS Imaging - I/O Error")
			Else
				MsgBox("A diagnostic file, " & filename & " has been saved to your desktop." & vbNewLine & "Please e-mail it to support@vendor.example.", MsgBoxStyle.Critical, "PCJIMS Imaging - I/O Error")
			End If
		End If
	End Sub
End Module
