''' <summary>Radio button standing for ValueWhenTrue among the buttons of its parent.</summary>
Public Class OBVOTIXRadioButton
    Inherits RadioButton

    Public Property ValueWhenTrue As String

    Public Sub New(ByVal prmContainer As ComponentModel.IContainer)
        prmContainer.Add(Me)
    End Sub

    ''' <summary>ValueWhenTrue of the checked sibling, empty when none is; setting it checks the sibling with that value.</summary>
    Public Property GroupValue As String
        Get
            Dim l_Checked = Siblings.FirstOrDefault(Function(b) b.Checked)
            Return If(l_Checked Is Nothing, String.Empty, l_Checked.ValueWhenTrue)
        End Get
        Set(value As String)
            For Each l_Button In Siblings()
                l_Button.Checked = (l_Button.ValueWhenTrue = Trim(value))
            Next
        End Set
    End Property

    Private Function Siblings() As IEnumerable(Of OBVOTIXRadioButton)
        If Parent Is Nothing Then Return {Me}
        Return Parent.Controls.OfType(Of OBVOTIXRadioButton)()
    End Function
End Class
