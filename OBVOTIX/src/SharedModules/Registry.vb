Imports Microsoft.Win32

''' <summary>
''' Settings of the maker's programs, kept in the registry under SOFTWARE\Talrazo Associates, Ltd
''' (Mono keeps the registry in files: ~/.mono/registry, /etc/mono/registry).
''' </summary>
Public Module Registry

    Public Enum jmSettingType
        CurrentUser
        AllUsersLocalMachine
    End Enum

    Private Const jmGALKey As String = "SOFTWARE\Talrazo Associates, Ltd"

    ''' <summary>
    ''' The value prmKey of the current user's key for prmAppName\prmSection (either may be
    ''' empty), or prmDefault when there is none.
    ''' </summary>
    Public Function GetGALSetting(ByVal prmAppName As String, ByVal prmSection As String, ByVal prmKey As String, ByVal prmDefault As String) As String
        Using l_Key As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(GALKey(prmAppName, prmSection))
            If l_Key Is Nothing Then Return prmDefault
            Return CStr(l_Key.GetValue(prmKey, prmDefault))
        End Using
    End Function

    Public Sub SaveGALSetting(ByVal prmAppName As String, ByVal prmSection As String, ByVal prmKey As String, ByVal prmValue As String)
        SaveRegSetting(jmSettingType.CurrentUser, GALKey(prmAppName, prmSection), prmKey, prmValue)
    End Sub

    Public Sub SaveRegSetting(ByVal prmSettingType As jmSettingType, ByVal prmKeyPath As String, ByVal prmName As String, ByVal prmValue As String)
        Dim l_Root As RegistryKey = If(prmSettingType = jmSettingType.AllUsersLocalMachine, Microsoft.Win32.Registry.LocalMachine, Microsoft.Win32.Registry.CurrentUser)
        Using l_Key As RegistryKey = l_Root.CreateSubKey(prmKeyPath)
            l_Key.SetValue(prmName, prmValue)
        End Using
    End Sub

    Private Function GALKey(ByVal prmAppName As String, ByVal prmSection As String) As String
        Dim l_Key As String = jmGALKey
        If Not String.IsNullOrEmpty(prmAppName) Then l_Key &= "\" & prmAppName
        If Not String.IsNullOrEmpty(prmSection) Then l_Key &= "\" & prmSection
        Return l_Key
    End Function

End Module
