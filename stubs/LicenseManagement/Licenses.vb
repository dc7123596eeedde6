' Stand-in for the court suite's licence server client (LicenseManagement.Licenses). The licence
' server can't be had here, so this stand-in always refuses: no key, setting or caller passes it.
Namespace LicenseManagement

    Public Class Licenses
        Implements IDisposable

        Public Function CheckLicenseStatus(ByVal prmDatabase As Object, ByVal prmProgram As String, ByVal prmUserID As String, ByVal prmPassword As String) As Boolean
            MsgBox("No licence is available for " & prmProgram & ".", MsgBoxStyle.Critical, "Licence")
            Return False
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
