' Stands in for ComponentOne C1DockingTab (C1.Win.C1Command): a WinForms tab control that sizes
' its tabs by TabSizeMode and draws them in the colours of its VisualStyle and of each page's TabForeColor.
Namespace C1.Win.C1Command
    Public Enum TabSizeModeEnum
        Normal
        FitToLargest
    End Enum

    Public Enum VisualStyle
        Custom
        Office2010Black
    End Enum

    Public Class C1DockingTab
        Inherits TabControl
        Implements System.ComponentModel.ISupportInitialize

        ''' <summary>FitToLargest gives every tab the width of the widest caption.</summary>
        Public Property TabSizeMode As TabSizeModeEnum
        ''' <summary>
        ''' Stored but never used in layout or drawing here, whereas ComponentOne's C1DockingTab
        ''' uses it to space its tabs.
        ''' </summary>
        Public Property TabsSpacing As Integer
        Public Property VisualStyle As VisualStyle
        Public Property VisualStyleBase As VisualStyle

        Public Sub New()
            DrawMode = TabDrawMode.OwnerDrawFixed
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            If TabSizeMode = TabSizeModeEnum.FitToLargest AndAlso TabCount > 0 Then
                Dim l_Width As Integer = TabPages.Cast(Of TabPage).Max(Function(p) TextRenderer.MeasureText(p.Text, Font).Width) + 12
                SizeMode = System.Windows.Forms.TabSizeMode.Fixed
                If ItemSize.Width <> l_Width Then ItemSize = New Size(l_Width, Math.Max(ItemSize.Height, Font.Height + 6))
            End If
            MyBase.OnLayout(e)
        End Sub

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            Dim l_Page As C1DockingTabPage = TryCast(TabPages(e.Index), C1DockingTabPage)
            Dim l_Back As Color = If(e.Index = SelectedIndex, SystemColors.Window, If(VisualStyle = VisualStyle.Office2010Black, Color.Silver, SystemColors.Control))

            Using l_Brush As New SolidBrush(l_Back)
                e.Graphics.FillRectangle(l_Brush, e.Bounds)
            End Using
            TextRenderer.DrawText(e.Graphics, TabPages(e.Index).Text, Font, e.Bounds, If(l_Page Is Nothing, ForeColor, l_Page.TabForeColor))
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
