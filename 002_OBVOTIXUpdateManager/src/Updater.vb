Module Updater

    ''' <summary>
    ''' The name of the lock that lets one update of a product run at a time.
    ''' </summary>
    Public Function GetUpdaterMutexName(prmProductName As String) As String
        Return "OBVOTIXUpdateManager_" & prmProductName.Replace(" ", String.Empty)
    End Function

End Module
