Imports System.Threading

''' <summary>
''' Entry point that loads the globals, lets only one updater per product run at a time, and runs
''' the status form under global exception handlers. A ParseException from argument parsing or
''' global loading shows a message and ends the run before any handler or mutex exists. The named
''' mutex is tried without waiting, and the handlers are added just before the message loop.
''' ShutDown undoes both and is reached from the Finally block and from either unhandled-exception
''' handler.
''' </summary>
Module Main

    ''' <summary>
    ''' Owned for the whole message loop and released only in ShutDown.
    ''' </summary>
    Private ApplicationMutex As Mutex

    <STAThread()>
    Public Sub Main()

        Try
            'Parse the command line arguments
            ParseCommandLineArguments()

            'Load global variables
            LoadGlobalVariables()

        Catch ex As ParseException
            MsgBox(ex.Message & vbCrLf & vbCrLf & "Aborting...", MsgBoxStyle.Critical, My.Application.Info.ProductName)
            Exit Sub
        End Try

        ApplicationMutex = New Mutex(False, Updater.GetUpdaterMutexName(AppProductName))
        ' A zero timeout makes WaitOne return at once. If another process holds the mutex for the
        ' same product name, this instance exits without running the form.
        If Not ApplicationMutex.WaitOne(TimeSpan.Zero, False) Then
            MsgBox("Only one instance of this application may run at a time.", MsgBoxStyle.OkOnly, "Multiple Instances")
            Application.Exit()
            Exit Sub
        End If

        Try
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf AppDomain_CurrentDomain_UnhandledException
            AddHandler Application.ThreadException, AddressOf Application_ThreadException
            AddHandler ErrorHandler.BeforeEmailSend, AddressOf ErrorHandler_BeforeEmailSend

            Application.EnableVisualStyles()
            Application.Run(New frmStatus)
        Catch ex As Exception
            HandleException(ex)
        Finally
            ' Runs after a normal close and after a reported exception alike, so the handlers are
            ' removed and the mutex is released on every path past the mutex check.
            ShutDown()
        End Try
    End Sub

    Public Sub HandleException(ex As Exception)
        ErrorHandler.Report(ex, Nothing)
    End Sub

    Private Sub ShutDown()
        RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf AppDomain_CurrentDomain_UnhandledException
        RemoveHandler Application.ThreadException, AddressOf Application_ThreadException
        RemoveHandler ErrorHandler.BeforeEmailSend, AddressOf ErrorHandler_BeforeEmailSend

        ' Setting the field to Nothing after releasing it means a second ShutDown call, for
        ' example from a handler and then the Finally block, does not release the mutex twice.
        If ApplicationMutex IsNot Nothing Then ApplicationMutex.ReleaseMutex()
        ApplicationMutex = Nothing
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Turns whatever the runtime passes into an Exception before reporting it. A non-Exception
    ''' object is wrapped using its ToString, and a missing object gets a fixed message.
    ''' </summary>
    Private Sub AppDomain_CurrentDomain_UnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
        Dim ex As Exception
        If e.ExceptionObject IsNot Nothing Then
            If TypeOf e.ExceptionObject Is Exception Then
                ex = DirectCast(e.ExceptionObject, Exception)
            Else
                ex = New Exception("AppDomain.CurrentDomain.UnhandledException: " & e.ExceptionObject.ToString())
            End If
        Else
            ex = New Exception("AppDomain.CurrentDomain.UnhandledException: An error occurred, but no ExceptionObject was given.")
        End If

        HandleException(ex)
        ShutDown()
    End Sub

    Private Sub Application_ThreadException(sender As Object, e As ThreadExceptionEventArgs)
        HandleException(e.Exception)
        ShutDown()
    End Sub

    ''' <summary>
    ''' Replaces every recipient of an outgoing error email with the single support address.
    ''' </summary>
    Private Sub ErrorHandler_BeforeEmailSend(sender As Object, e As EmailEventArgs)
        e.Email.To.Clear()
        e.Email.To.Add(New Net.Mail.MailAddress("support@updates.example"))
    End Sub

End Module
