''' <summary>
''' An error whose message is meant for the user as it stands.
''' </summary>
Public Class GALException
    Inherits Exception

    Public Sub New(ByVal prmMessage As String)
        MyBase.New(prmMessage)
    End Sub

End Class
