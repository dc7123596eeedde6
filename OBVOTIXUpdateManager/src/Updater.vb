Module Updater

    ''' <summary>The section of this program's own GAL settings (SMTPHost, InternetCheckHost).</summary>
    Friend Const SettingsName As String = "OBVOTIX Update Manager"

    ''' <summary>
    ''' The name of the lock that lets one update of a product run at a time.
    ''' </summary>
    Public Function GetUpdaterMutexName(prmProductName As String) As String
        Return "OBVOTIXUpdateManager_" & prmProductName.Replace(" ", String.Empty)
    End Function

End Module
