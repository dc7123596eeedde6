''' <summary>
''' Plain progress bar of the control library; it adds nothing to ProgressBar.
''' </summary>
Public Class OBVOTIXProgressBar
    Inherits ProgressBar
End Class
