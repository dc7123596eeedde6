' Serves as the program's entry point. It installs process-wide exception handlers, then either
' runs the main form or, when command-line arguments are given, opens the imaging viewer for one
' request and exits. A non-numeric first argument selects an archived-document view. A numeric one
' makes the remaining arguments be read by position, with the layout chosen by module code,
' argument count and sometimes whether an argument is numeric. Both handlers pass the error to
' HandleException and then end the application, and Main's Finally always calls ShutDown.
Imports OBVOTIX.Imaging

Public Module StartUp

    ''' <summary>
    ''' Receives exceptions from any thread that nothing else caught.
    ''' </summary>
    Private Sub AppDomain_CurrentDomain_UnhandledException( _
    ByVal sender As Object, _
    ByVal e As System.UnhandledExceptionEventArgs)
        Dim ex As Exception
        ' ExceptionObject is typed Object and need not be an Exception, so other objects are
        ' wrapped with their text so the logger always receives an Exception.
        If e.ExceptionObject IsNot Nothing Then
            If TypeOf e.ExceptionObject Is Exception Then
                ex = DirectCast(e.ExceptionObject, Exception)
            Else
                ex = New Exception( _
                    "AppDomain.CurrentDomain.UnhandledException: " + _
                    e.ExceptionObject.ToString)
            End If
        Else
            ex = New Exception( _
                "AppDomain.CurrentDomain.UnhandledException: " + _
                "An error occurred, but no ExceptionObject was given.")
        End If
        HandleException(ex)
        ' After logging, the application is ended instead of continuing in an unknown state.
        ShutDown()
    End Sub

    Private Sub Application_ThreadException( _
    ByVal sender As Object, _
    ByVal e As System.Threading.ThreadExceptionEventArgs)
        ' Fires for exceptions on the Windows Forms UI thread. ExitThread ends only this thread's
        ' message loop, and Main's Finally then completes the shutdown.
        HandleException(e.Exception)
        System.Windows.Forms.Application.ExitThread()
    End Sub

    Public Sub HandleException(ByVal ex As System.Exception)
        ' Only the exception is supplied; the other three arguments are passed as empty strings.
        ErrorLog.ReportError(ex, "", "", "")
    End Sub

    Private Sub ShutDown()
        ' ShutDown can run twice, from the unhandled-exception handler and from Main's Finally.
        ' Removing a handler that is already gone does nothing, and unhooking first keeps errors
        ' raised while exiting from re-entering these handlers.
        RemoveHandler AppDomain.CurrentDomain.UnhandledException, _
            AddressOf AppDomain_CurrentDomain_UnhandledException
        RemoveHandler Application.ThreadException, _
            AddressOf Application_ThreadException
        System.Windows.Forms.Application.Exit()
    End Sub

    ''' <summary>
    ''' Windows Forms and the COM components it hosts require a single-threaded apartment on the
    ''' main thread.
    ''' </summary>
    <STAThread()>
    Sub Main(args() As String)
        Try
            'Register the Error Handler
            AddHandler AppDomain.CurrentDomain.UnhandledException, _
                AddressOf AppDomain_CurrentDomain_UnhandledException
            ' Both handlers are attached before any window is created, so failures during startup
            ' are also reported.
            AddHandler Application.ThreadException, _
                New System.Threading.ThreadExceptionEventHandler( _
                    AddressOf Application_ThreadException)

            ' Must run before any control is created for visual styles to apply to it.
            System.Windows.Forms.Application.EnableVisualStyles()

            Dim strPropagateXML As String = String.Empty
            ' GetUpperBound(0) is -1 for an empty array, so this tests for at least one argument.
            ' The Select Case below also uses the upper bound, so Case 6 means seven arguments.
            If args.GetUpperBound(0) > -1 Then
                Dim strInvID As String = String.Empty
                Dim strClientNo As String = String.Empty
                Dim lngHWND As Long = 0

                ' One viewer serves both branches and is disposed after its display call returns.
                Dim imgVwr As New ImagingViewer()
                'validation test for  (pcjpimg) display archived docs (only imgid and Xml propogation are passed in)
                If Not NumericFunctions.IsNumber(args(0)) Then
                    strInvID = args(0)
                    strPropagateXML = args(1)
                    imgVwr.DisplayImageViewerArchive(strInvID, strPropagateXML)
                    imgVwr.Dispose()
                Else
                    'input parameters for imaging viewer controls
                    Dim intImaged As Short = CShort(args(0))
                    ' The first three arguments keep the same meaning in every numeric layout: the
                    ' imaged flag, the module code and the version.
                    Dim strModule As String = args(1)
                    Dim intVersion As Integer = CInt(args(2))
                    Dim intUser As Integer

                    Dim intDocCode As Short
                    Dim intParent As Integer
                    Dim bytRouting As Short
                    Dim lngID1 As Integer
                    Dim lngID2 As Integer

                    ' The CA module ignores the argument count and reads only the invoice ID, from
                    ' args(4), so it needs at least five arguments.
                    If (strModule = "CA") Then
                        strClientNo = ""
                        intDocCode = 0
                        strInvID = args(4)
                    Else
                        Select Case args.GetUpperBound(0)
                            'one ddt doc is passed in with known file name and filingtype from the calling module
                            Case 6
                                ' Cases 6 to 8 share the same first four fields, and each larger
                                ' count adds one trailing field: routing, then the second ID. For
                                ' example, with eight arguments the upper bound is 7, so routing
                                ' comes from args(7).
                                strClientNo = args(3)
                                intDocCode = CShort(args(4))
                                strInvID = args(5)
                                lngID1 = CInt(args(6))
                            Case 7
                                strClientNo = args(3)
                                intDocCode = CShort(args(4))
                                strInvID = args(5)
                                lngID1 = CInt(args(6))
                                bytRouting = CShort(args(7))
                            Case 8
                                strClientNo = args(3)
                                intDocCode = CShort(args(4))
                                strInvID = args(5)
                                lngID1 = CInt(args(6))
                                bytRouting = CShort(args(7))
                                lngID2 = CInt(args(8))
                            Case 9
                                'when intImaged = 1, we know its the clerk bulk import calling since the clerk modules call be instantiated due to drb calls
                                'here each document known only from a single file name. there is an issue for the ddt submit calls since these calls are grouped by
                                'jid/fil seq no but the file type may be different. Failure to validation file type in GetNextImage will wilt pass in the first doc in the recordset group
                                If intImaged > 0 Then
                                    strClientNo = ""
                                    intDocCode = 0
                                    strInvID = args(4)
                                    lngID1 = CInt(args(5))
                                    bytRouting = CShort(args(6))
                                    lngID2 = CInt(args(7))
                                    intUser = CInt(args(8))
                                    lngHWND = CLng(args(9))
                                Else
                                    strClientNo = ""
                                    intDocCode = 0
                                    strInvID = args(3)
                                    lngID1 = CInt(args(4))
                                    bytRouting = CShort(args(5))
                                    lngID2 = CInt(args(6))
                                    intUser = CInt(args(7))
                                    lngHWND = CLng(args(8))
                                    intParent = CInt(args(9))
                                End If
                            Case 10
                                ' A numeric args(3) means there is no client number: the document
                                ' code comes first and the parent is last. For example, "5224"
                                ' there sets the document code to 5224 and reads the invoice ID
                                ' from args(4).
                                If NumericFunctions.IsNumber(args(3)) Then
                                    strClientNo = ""
                                    intDocCode = CShort(args(3))
                                    strInvID = args(4)
                                    lngID1 = CInt(args(5))
                                    bytRouting = CShort(args(6))
                                    lngID2 = CInt(args(7))
                                    intUser = CInt(args(8))
                                    lngHWND = CLng(args(9))
                                    intParent = CInt(args(10))
                                Else
                                    strClientNo = args(3)
                                    intDocCode = CShort(args(4))
                                    strInvID = args(5)
                                    lngID1 = CInt(args(6))
                                    bytRouting = CShort(args(7))
                                    lngID2 = CInt(args(8))
                                    intUser = CInt(args(9))
                                    lngHWND = CLng(args(10))
                                End If
                            Case 11
                                'here one doc is known only from an invid and document code.  however, the 
                                'file name is passed. internal imaging viewer module calls pass in the docfil
                                'and a rout of 2
                                strClientNo = args(3)
                                ' With twelve arguments every field is present, in the same order
                                ' as the non-numeric branch of Case 10, plus a trailing parent.
                                intDocCode = CShort(args(4))
                                strInvID = args(5)
                                lngID1 = CInt(args(6))
                                bytRouting = CShort(args(7))
                                lngID2 = CInt(args(8))
                                intUser = CInt(args(9))
                                lngHWND = CLng(args(10))
                                intParent = CInt(args(11))
                        End Select
                        ' Any count not listed above leaves every field at its default (empty text
                        ' or zero), and a zero or negative handle leaves the viewer's parent
                        ' unset.
                        If lngHWND > 0 Then
                            imgVwr.ParentHandle = CType(lngHWND, IntPtr)
                        End If
                    End If
                    ' The routing number is cast straight to the Routing enum. In the CA path,
                    ' routing, both IDs, user and parent all reach the viewer as 0.
                    imgVwr.DisplayImageViewer(strInvID, intImaged, strModule, intVersion, strClientNo, intDocCode, lngID1, CType(bytRouting, ExternalGlobalConstants.Routing), lngID2, intUser, intParent)
                    imgVwr.Dispose()
                End If
            Else
                ' With no arguments, runs the main form's message loop until it closes, and then
                ' Finally shuts down.
                Application.Run(New frmMain())
            End If
        Catch ex As Exception
            ' Parsing errors also end up here; for example, CShort("abc") throws
            ' InvalidCastException, which is logged before shutdown.
            HandleException(ex)
        Finally
            ' Runs on every path, so the process exits even after the viewer has returned
            ' normally.
            ShutDown()
        End Try
    End Sub

End Module
