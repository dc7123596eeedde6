''' <summary>
''' A command line argument that can't be used; Main shows its message and aborts.
''' </summary>
Public Class ParseException
    Inherits Exception

    Public Sub New(prmMessage As String)
        MyBase.New(prmMessage)
    End Sub

End Class
