''' <summary>Label showing a data value.</summary>
Public Class OBVOTIXDataLabel
    Inherits Label
End Class
