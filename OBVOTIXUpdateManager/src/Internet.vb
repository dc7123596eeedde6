Imports System.Net

Module Internet

    ''' <summary>
    ''' True when a web server answers at the host. The InternetCheckHost setting of this program
    ''' (host or host:port) names the server to ask in place of the given host.
    ''' </summary>
    Public Function IsInternetAccessible(prmHost As String) As Boolean
        Dim l_Host As String = Registry.GetGALSetting(Updater.SettingsName, String.Empty, "InternetCheckHost", prmHost)
        Try
            Dim l_Request As WebRequest = WebRequest.Create("http://" & l_Host & "/")
            l_Request.Method = "HEAD"
            l_Request.Timeout = 10000
            l_Request.GetResponse().Close()
            Return True
        Catch ex As WebException
            Return ex.Response IsNot Nothing
        End Try
    End Function

End Module
