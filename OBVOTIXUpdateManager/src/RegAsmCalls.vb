Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Registers and unregisters a .NET assembly for COM through the framework's RegAsm tool.
''' </summary>
Module RegAsmCalls

    Public Enum RegAsmAction
        Register
        Unregister
    End Enum

    ''' <summary>False when the tool is missing (as under Mono) or fails.</summary>
    Public Function RegAsm(prmFilename As String, prmAction As RegAsmAction) As Boolean
        Dim l_Tool As String = Path.Combine(RuntimeEnvironment.GetRuntimeDirectory(), "RegAsm.exe")
        If Not File.Exists(l_Tool) Then Return False
        Using l_Process As Process = Process.Start(New ProcessStartInfo(l_Tool, """" & prmFilename & """ " & If(prmAction = RegAsmAction.Register, "/codebase", "/unregister")) With {.UseShellExecute = False, .CreateNoWindow = True})
            l_Process.WaitForExit()
            Return l_Process.ExitCode = 0
        End Using
    End Function

End Module
