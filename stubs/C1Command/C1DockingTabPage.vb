' Stands in for ComponentOne C1DockingTabPage (C1.Win.C1Command): a tab page of C1DockingTab, whose
' tab caption is drawn in TabForeColor.
Namespace C1.Win.C1Command
    Public Class C1DockingTabPage
        Inherits TabPage

        Public Property TabForeColor As Color = SystemColors.ControlText
    End Class
End Namespace
