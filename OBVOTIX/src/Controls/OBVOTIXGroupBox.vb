''' <summary>
''' Plain group box of the control library; it adds nothing to GroupBox.
''' </summary>
Public Class OBVOTIXGroupBox
    Inherits GroupBox
End Class
