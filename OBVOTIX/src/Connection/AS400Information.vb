Namespace Connection.AS400

    ''' <summary>
    ''' The AS/400 client's folders on this machine.
    ''' </summary>
    Public NotInheritable Class Information

        ''' <summary>
        ''' The user's IBM i Access (Client Access Express) profile folder.
        ''' </summary>
        Public Shared ReadOnly Property CAEProfilePath As String
            Get
                Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "IBM", "Client Access")
            End Get
        End Property

    End Class

End Namespace
