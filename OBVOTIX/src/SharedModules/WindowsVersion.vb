''' <summary>
''' Names the running Windows release from its version numbers, falling back to the system's own
''' version string on other platforms or unlisted versions.
''' </summary>
Public Module WindowsVersion

    ''' <summary>
    ''' The Windows release, or the system's own description elsewhere (Mono on Linux).
    ''' </summary>
    Public Function GetWindowsVersionName() As String
        Dim l_OS As OperatingSystem = Environment.OSVersion
        If l_OS.Platform = PlatformID.Win32NT Then
            ' Major * 10 + Minor gives one key per release: version 6.1 gives 61, Windows 7, and
            ' 10.0 gives 100.
            Select Case l_OS.Version.Major * 10 + l_OS.Version.Minor
                Case 51 : Return "Windows XP"
                Case 60 : Return "Windows Vista"
                Case 61 : Return "Windows 7"
                Case 62 : Return "Windows 8"
                Case 63 : Return "Windows 8.1"
                ' Windows 10 and 11 share version 10.0, so only the build tells them apart.
                Case 100 : Return If(l_OS.Version.Build >= 22000, "Windows 11", "Windows 10")
            End Select
        End If
        Return l_OS.VersionString
    End Function

End Module
