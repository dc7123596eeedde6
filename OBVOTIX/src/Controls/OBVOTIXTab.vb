''' <summary>
''' A docking tab control that adds no members to the C1DockingTab it inherits.
''' </summary>
Public Class OBVOTIXTab
    Inherits C1.Win.C1Command.C1DockingTab
End Class
