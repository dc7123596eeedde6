''' <summary>Text box of the control library; the designers set FormatString and MinCharsToActivate.</summary>
Public Class OBVOTIXAlphamericBox
    Inherits TextBox

    Public Property FormatString As String
    Public Property MinCharsToActivate As Integer = 1

    Public Sub New(ByVal prmContainer As ComponentModel.IContainer)
        prmContainer.Add(Me)
    End Sub
End Class
