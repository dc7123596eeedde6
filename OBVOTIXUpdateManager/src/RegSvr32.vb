Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Registers and unregisters COM servers. Executables are started with "/RegServer" or
''' "/UnregServer", and an exit code of 0 counts as success. Any other file is loaded into this
''' process and its DllRegisterServer or DllUnregisterServer export is called, where a return of 0
''' counts as success.
''' </summary>
Public Module RegSvr32

    Private Delegate Function DllSelfRegister() As Integer

#Region "Imports (API)"
    Private Declare Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal LibFilePath As String) As IntPtr
    Private Declare Function GetProcAddress Lib "kernel32" (ByVal ModuleHandle As IntPtr, ByVal ProcName As String) As IntPtr
    Private Declare Function FreeLibrary Lib "kernel32" (ByVal ModuleHandle As IntPtr) As Boolean
#End Region

    Private Function RegSvr(ByVal Filename As String, ByVal MethodName As String) As Boolean

        Dim LibHandle As IntPtr
        Dim ProcHandle As IntPtr

        LibHandle = LoadLibrary(Filename)

        If LibHandle <> IntPtr.Zero Then
            Try
                ProcHandle = GetProcAddress(LibHandle, MethodName)

                If ProcHandle <> IntPtr.Zero Then
                    ' The export takes no arguments and returns an Integer. The Finally block
                    ' frees the library only after the call returns, and a failed load or a
                    ' missing export falls through to False.
                    Return CInt(Marshal.GetDelegateForFunctionPointer(ProcHandle, GetType(DllSelfRegister)).DynamicInvoke()) = 0
                End If

            Finally
                FreeLibrary(LibHandle)
            End Try
        End If

        Return False
    End Function

    Private Function RegServerEXE(ByVal Filename As String, ByVal MethodName As String) As Boolean
        Using RegServerProcess As New Process
            With RegServerProcess
                .StartInfo.FileName = Filename
                .StartInfo.Verb = "open"
                .StartInfo.Arguments = MethodName
                .Start()
                ' Blocks until the launched process exits, so the exit code is final when it is
                ' read.
                .WaitForExit()

                Return .ExitCode = 0
            End With
        End Using
    End Function

    Public Function RegServer(ByVal Filename As String) As Boolean

        If Path.GetExtension(Filename).ToUpper = ".EXE" Then
            Return RegServerEXE(Filename, "/RegServer")
        Else
            Return RegSvr(Filename, "DllRegisterServer")
        End If

    End Function

    Public Function UnRegServer(ByVal Filename As String) As Boolean
        If Path.GetExtension(Filename).ToUpper = ".EXE" Then
            Return RegServerEXE(Filename, "/UnregServer")
        Else
            Return RegSvr(Filename, "DllUnregisterServer")
        End If
    End Function

End Module
