Namespace Global.OBVOTIXSharedModules

    ''' <summary>
    ''' The database server's date and time, so that every workstation stamps rows alike.
    ''' </summary>
    Public Module GetAS400DateModule

        Public Function GetAS400Date() As Date
            Return GetAS400TimeStamp(Nothing).Date
        End Function

        ''' <summary>
        ''' Runs the query on prmReader when one is given, else on a reader of its own.
        ''' </summary>
        Public Function GetAS400TimeStamp(ByVal prmReader As OBVOTIX.Connection.DataReader) As Date
            Dim l_Reader As OBVOTIX.Connection.DataReader = If(prmReader, New OBVOTIX.Connection.DataReader)
            Try
                l_Reader.Connect("Select LOCALTIMESTAMP As SERVERTIME")
                l_Reader.Read()
                Return CDate(l_Reader("SERVERTIME"))
            Finally
                If prmReader Is Nothing Then l_Reader.Dispose()
            End Try
        End Function

    End Module

End Namespace
