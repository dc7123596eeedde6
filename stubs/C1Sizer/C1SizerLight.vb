' Stands in for ComponentOne C1SizerLight (C1.Win.C1Sizer): keeps a form's controls in proportion
' to the form as it is resized, and their fonts too when ResizeFonts is set.
Namespace C1.Win.C1Sizer
    Public Class C1SizerLight
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        Private BaseSize As Size
        Private BaseBounds As New List(Of Tuple(Of Control, Rectangle, Single))

        Public Property ResizeFonts As Boolean = True

        Public Sub New(ByVal prmContainer As System.ComponentModel.IContainer)
            prmContainer.Add(Me)
        End Sub

        Public Sub SetAutoResize(ByVal prmForm As Form, ByVal prmValue As Boolean)
            If prmValue Then
                AddHandler prmForm.Load, AddressOf Form_Load
                AddHandler prmForm.Resize, AddressOf Form_Resize
            Else
                RemoveHandler prmForm.Load, AddressOf Form_Load
                RemoveHandler prmForm.Resize, AddressOf Form_Resize
            End If
        End Sub

        ''' <summary>Takes the form's size and its controls' bounds and font sizes as the base.</summary>
        Private Sub Form_Load(sender As Object, e As EventArgs)
            BaseSize = CType(sender, Form).ClientSize
            BaseBounds.Clear()
            AddControls(CType(sender, Control))
        End Sub

        ''' <summary>Parents come before their children; only designer containers are entered.</summary>
        Private Sub AddControls(ByVal prmParent As Control)
            For Each l_Control As Control In prmParent.Controls
                If l_Control.Dock = DockStyle.None Then BaseBounds.Add(Tuple.Create(l_Control, l_Control.Bounds, l_Control.Font.Size))
                If TypeOf l_Control Is GroupBox OrElse TypeOf l_Control Is Panel OrElse TypeOf l_Control Is TabControl Then AddControls(l_Control)
            Next
        End Sub

        Private Sub Form_Resize(sender As Object, e As EventArgs)
            Dim l_Form As Form = sender
            If BaseSize.Width = 0 OrElse BaseSize.Height = 0 OrElse l_Form.WindowState = FormWindowState.Minimized Then Return
            Dim l_X As Double = l_Form.ClientSize.Width / BaseSize.Width
            Dim l_Y As Double = l_Form.ClientSize.Height / BaseSize.Height

            For Each l_Item In BaseBounds
                Dim l_Bounds As Rectangle = l_Item.Item2
                l_Item.Item1.SetBounds(CInt(l_Bounds.X * l_X), CInt(l_Bounds.Y * l_Y), CInt(l_Bounds.Width * l_X), CInt(l_Bounds.Height * l_Y))
                If ResizeFonts Then l_Item.Item1.Font = New Font(l_Item.Item1.Font.FontFamily, CSng(l_Item.Item3 * Math.Min(l_X, l_Y)), l_Item.Item1.Font.Style)
            Next
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
