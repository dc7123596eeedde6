''' <summary>Check box whose Value is ValueWhenTrue or ValueWhenFalse.</summary>
Public Class OBVOTIXCheckBox
    Inherits CheckBox

    ''' <summary>
    ''' Texts that Value returns for the checked and unchecked states.
    ''' </summary>
    Public Property ValueWhenTrue As String = "Y"
    Public Property ValueWhenFalse As String = "N"

    Public Sub New(ByVal prmContainer As ComponentModel.IContainer)
        prmContainer.Add(Me)
    End Sub

    Public Property Value As String
        Get
            Return If(Checked, ValueWhenTrue, ValueWhenFalse)
        End Get
        Set(value As String)
            ' The trimmed value must equal ValueWhenTrue exactly, case included. " Y" checks the
            ' box; "y" or any other text unchecks it.
            Checked = (Trim(value) = ValueWhenTrue)
        End Set
    End Property
End Class
