' Stands in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid.C1FlexGrid): rows and named columns that
' hold cell data, check boxes, user data, styles and tree levels. The cells are shown and edited in a
' WinForms DataGridView that the control hosts; the grid's own rows and columns stay the data.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Namespace C1.Win.C1FlexGrid

    Public Class C1FlexGrid
        Inherits UserControl
        Implements ISupportInitialize

        Private Const TreeIndent As Integer = 16

        Private WithEvents View As GridView
        Private ReadOnly propRows As RowCollection
        Private ReadOnly propCols As ColumnCollection
        Private ReadOnly propStyles As New CellStyleCollection()
        Private ReadOnly propTree As New GridTree()
        Private UpdateDepth As Integer
        Private ViewDirty As Boolean
        ''' <summary>Set while code fills the view, so the view's events are not taken as the user's.</summary>
        Private Filling As Boolean
        Private propRow As Integer = -1
        Private propCol As Integer = -1
        Private propMouseRow As Integer = -1
        Private propAllowEditing As Boolean = True
        Private propSelectionMode As SelectionModeEnum
        Private propEditor As Control

        Public FocusRect As FocusRectEnum = FocusRectEnum.Light
        ''' <summary>
        ''' KeyActionTab is never read here, so Tab moves as DataGridView's default does. In
        ''' C1FlexGrid this setting decides where Tab moves the cursor.
        ''' </summary>
        Public KeyActionTab As KeyActionEnum = KeyActionEnum.MoveAcrossOut
        Public KeyActionEnter As KeyActionEnum = KeyActionEnum.MoveDown
        Public UseCompatibleTextRendering As Boolean

        Public Event AfterRowColChange As RangeEventHandler
        Public Event BeforeRowColChange As RangeEventHandler
        Public Event BeforeEdit As RowColEventHandler
        Public Event AfterEdit As RowColEventHandler
        Public Event SetupEditor As RowColEventHandler

        Public Sub New()
            propRows = New RowCollection(Me)
            propCols = New ColumnCollection(Me)
            View = New GridView(Me)
            View.Dock = DockStyle.Fill
            View.AllowUserToAddRows = False
            View.AllowUserToDeleteRows = False
            View.AllowUserToResizeRows = False
            View.RowHeadersVisible = False
            View.MultiSelect = False
            View.EnableHeadersVisualStyles = False
            View.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            ' Mono's combo cell makes the form's binding context on its first edit, which ends that edit.
            View.BindingContext = New BindingContext()
            Controls.Add(View)
            ' The grid starts with a single row in this stub, unlike C1FlexGrid, which starts with
            ' 50 rows and 10 columns.
            propRows.Count = 1
        End Sub

#Region "Layout"

        ''' <summary>Columns of the form "Columns:0{Name:"X";Caption:"Y";Width:60;Visible:False;DataType:System.Boolean;}" (one {} per column, by index).</summary>
        Public WriteOnly Property ColumnInfo() As String
            Set(ByVal value As String)
                ' ColumnInfo can only be written in this stub, and a column reads only the keys
                ' Name, Caption, Width, Visible and DataType. Any other key is ignored. C1FlexGrid
                ' can also read ColumnInfo back as a string, and it applies more column settings
                ' from it.
                BeginUpdate()
                propCols.Clear()
                For Each l_ColMatch As Match In Regex.Matches(value, "(\d+)\{([^}]*)\}")
                    Dim l_Index As Integer = CInt(l_ColMatch.Groups(1).Value)
                    If l_Index >= propCols.Count Then propCols.Add(l_Index - propCols.Count + 1)
                    Dim l_Col As Column = propCols(l_Index)
                    For Each l_Item As Match In Regex.Matches(l_ColMatch.Groups(2).Value, "(\w+):(""[^""]*""|[^;]*);")
                        Dim l_Value As String = l_Item.Groups(2).Value.Trim(""""c)
                        Select Case l_Item.Groups(1).Value
                            Case "Name" : l_Col.Name = l_Value
                            Case "Caption" : l_Col.Caption = l_Value
                            Case "Width" : l_Col.Width = CInt(l_Value)
                            Case "Visible" : l_Col.Visible = CBool(l_Value)
                            Case "DataType" : l_Col.DataType = Type.GetType(l_Value, True)
                        End Select
                    Next
                Next
                EndUpdate()
            End Set
        End Property

        ''' <summary>Styles of the form "Normal{BackColor:Window;ForeColor:WindowText;}" (one {} per style).</summary>
        Public WriteOnly Property StyleInfo() As String
            Set(ByVal value As String)
                Dim l_Colors As New ColorConverter()
                For Each l_StyleMatch As Match In Regex.Matches(value, "(\w+)\{([^}]*)\}")
                    Dim l_Style As CellStyle = propStyles.Add(l_StyleMatch.Groups(1).Value)
                    ' Only BackColor and ForeColor are taken from each style; other attributes,
                    ' such as Font, are ignored here. C1FlexGrid applies the other style
                    ' attributes given in StyleInfo as well. StyleInfo is also write-only in this
                    ' stub, while C1FlexGrid can read it back.
                    For Each l_Item As Match In Regex.Matches(l_StyleMatch.Groups(2).Value, "(\w+):([^;]*);")
                        Dim l_Value As String = l_Item.Groups(2).Value
                        Select Case l_Item.Groups(1).Value
                            Case "BackColor" : l_Style.BackColor = CType(l_Colors.ConvertFromInvariantString(l_Value), Color)
                            Case "ForeColor" : l_Style.ForeColor = CType(l_Colors.ConvertFromInvariantString(l_Value), Color)
                        End Select
                    Next
                Next
                LayoutView()
            End Set
        End Property

        Public ReadOnly Property Rows() As RowCollection
            Get
                Return propRows
            End Get
        End Property

        Public ReadOnly Property Cols() As ColumnCollection
            Get
                Return propCols
            End Get
        End Property

        Public ReadOnly Property Styles() As CellStyleCollection
            Get
                Return propStyles
            End Get
        End Property

        Public ReadOnly Property Tree() As GridTree
            Get
                Return propTree
            End Get
        End Property

        Public Property SelectionMode() As SelectionModeEnum
            Get
                Return propSelectionMode
            End Get
            Set(ByVal value As SelectionModeEnum)
                propSelectionMode = value
                ' Every mode other than Row becomes a single-cell selection here. C1FlexGrid
                ' treats its range, column and list modes each in their own way.
                View.SelectionMode = If(value = SelectionModeEnum.Row, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
            End Set
        End Property

        Public Property AllowEditing() As Boolean
            Get
                Return propAllowEditing
            End Get
            Set(ByVal value As Boolean)
                propAllowEditing = value
                View.ReadOnly = Not value
            End Set
        End Property

        Public Sub BeginUpdate()
            UpdateDepth += 1
        End Sub

        Public Sub EndUpdate()
            If UpdateDepth > 0 Then UpdateDepth -= 1
            If UpdateDepth = 0 AndAlso ViewDirty Then LayoutView()
        End Sub

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        Public Sub AutoSizeCol(ByVal prmCol As Integer)
            FlushView()
            If prmCol < View.Columns.Count AndAlso View.Columns(prmCol).Visible Then
                View.AutoResizeColumn(prmCol, DataGridViewAutoSizeColumnMode.AllCells)
                propCols(prmCol).propWidth = View.Columns(prmCol).Width
            End If
        End Sub

        Public Sub AutoSizeCols()
            For l_Col As Integer = 0 To propCols.Count - 1
                AutoSizeCol(l_Col)
            Next
        End Sub

        Public Sub AutoSizeRow(ByVal prmRow As Integer)
            FlushView()
            If prmRow < propRows.Fixed Then
                ApplyHeaderStyle()
                If propStyles.Fixed.WordWrap Then
                    ' Wrapped captions are measured here and drawn by View_CellPainting.
                    Dim l_Height As Integer = View.Font.Height + 6
                    For Each l_ViewCol As DataGridViewColumn In View.Columns
                        If l_ViewCol.Visible Then l_Height = Math.Max(l_Height, TextRenderer.MeasureText(l_ViewCol.HeaderText, View.Font, New Size(l_ViewCol.Width - 6, 0), TextFormatFlags.WordBreak).Height + 6)
                    Next
                    View.ColumnHeadersHeight = l_Height
                Else
                    View.AutoResizeColumnHeadersHeight()
                End If
            ElseIf prmRow - propRows.Fixed < View.Rows.Count Then
                View.AutoResizeRow(prmRow - propRows.Fixed)
            End If
        End Sub

        ''' <summary>Scrolls the row into view.</summary>
        Public Sub ShowCell(ByVal prmRow As Integer, ByVal prmCol As Integer)
            Try
                ' Only the row is scrolled into view; prmCol is ignored. C1FlexGrid's ShowCell
                ' also scrolls horizontally to bring the column into view.
                If prmRow >= propRows.Fixed AndAlso View.Rows(prmRow - propRows.Fixed).Visible Then
                    View.FirstDisplayedScrollingRowIndex = prmRow - propRows.Fixed
                End If
            Catch ex As InvalidOperationException
                ' The view has no room to scroll yet.
            End Try
        End Sub

#End Region

#Region "Cells"

        Public Function GetData(ByVal prmRow As Integer, ByVal prmCol As Integer) As Object
            If prmRow < propRows.Fixed Then Return propCols(prmCol).Caption
            Dim l_Cell As Cell = Nothing
            If propRows(prmRow).Cells.TryGetValue(propCols(prmCol), l_Cell) Then Return l_Cell.Data
            Return Nothing
        End Function

        ''' <summary>Stores the value converted to the column's DataType (as given when it does not convert).</summary>
        Public Sub SetData(ByVal prmRow As Integer, ByVal prmCol As Integer, ByVal prmValue As Object)
            Dim l_Col As Column = propCols(prmCol)
            If prmRow < propRows.Fixed Then
                l_Col.Caption = CStr(prmValue)
                Return
            End If
            If prmValue Is DBNull.Value Then prmValue = Nothing
            If prmValue IsNot Nothing AndAlso l_Col.DataType IsNot Nothing AndAlso l_Col.DataType IsNot GetType(Object) Then
                If TypeOf prmValue Is String AndAlso CStr(prmValue) = "" AndAlso l_Col.DataType IsNot GetType(String) Then
                    prmValue = Nothing
                Else
                    Try
                        prmValue = Convert.ChangeType(prmValue, l_Col.DataType)
                    Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                    End Try
                End If
            End If
            propRows(prmRow).GetCell(l_Col).Data = prmValue
            CellChanged(prmRow, prmCol)
        End Sub

        Public Function GetDataDisplay(ByVal prmRow As Integer, ByVal prmCol As Integer) As String
            Dim l_Data As Object = GetData(prmRow, prmCol)
            If l_Data Is Nothing Then Return String.Empty
            ' The text is the value's plain ToString here, with no column Format or data map
            ' applied. C1FlexGrid's GetDataDisplay returns the value formatted as the column
            ' specifies.
            Return l_Data.ToString()
        End Function

        Private Function IsBooleanCol(ByVal prmCol As Integer) As Boolean
            Return propCols(prmCol).DataType Is GetType(Boolean)
        End Function

        ''' <summary>For a Boolean column the check state is the cell's value; other cells keep their own.</summary>
        Public Function GetCellCheck(ByVal prmRow As Integer, ByVal prmCol As Integer) As CheckEnum
            If IsBooleanCol(prmCol) Then
                Dim l_Data As Object = GetData(prmRow, prmCol)
                Return If(TypeOf l_Data Is Boolean AndAlso CBool(l_Data), CheckEnum.Checked, CheckEnum.Unchecked)
            End If
            Dim l_Cell As Cell = Nothing
            If prmRow >= propRows.Fixed AndAlso propRows(prmRow).Cells.TryGetValue(propCols(prmCol), l_Cell) Then Return l_Cell.Check
            Return CheckEnum.None
        End Function

        Public Sub SetCellCheck(ByVal prmRow As Integer, ByVal prmCol As Integer, ByVal prmCheck As CheckEnum)
            If IsBooleanCol(prmCol) Then
                SetData(prmRow, prmCol, prmCheck = CheckEnum.Checked)
            Else
                propRows(prmRow).GetCell(propCols(prmCol)).Check = prmCheck
                CellChanged(prmRow, prmCol)
            End If
        End Sub

        Public Function GetUserData(ByVal prmRow As Integer, ByVal prmCol As Integer) As Object
            Dim l_Cell As Cell = Nothing
            If propRows(prmRow).Cells.TryGetValue(propCols(prmCol), l_Cell) Then Return l_Cell.UserData
            Return Nothing
        End Function

        Public Sub SetUserData(ByVal prmRow As Integer, ByVal prmCol As Integer, ByVal prmValue As Object)
            propRows(prmRow).GetCell(propCols(prmCol)).UserData = prmValue
        End Sub

        Public Sub SetCellStyle(ByVal prmRow As Integer, ByVal prmCol As Integer, ByVal prmStyle As CellStyle)
            propRows(prmRow).GetCell(propCols(prmCol)).Style = prmStyle
            CellChanged(prmRow, prmCol)
        End Sub

        ''' <summary>The cell's own style, or Nothing.</summary>
        Public Function GetCellStyle(ByVal prmRow As Integer, ByVal prmCol As Integer) As CellStyle
            Dim l_Cell As Cell = Nothing
            If propRows(prmRow).Cells.TryGetValue(propCols(prmCol), l_Cell) Then Return l_Cell.Style
            Return Nothing
        End Function

        ''' <summary>The style a cell is drawn with: its own, else Normal.</summary>
        Public Overridable Function GetCellStyleDisplay(ByVal prmRow As Integer, ByVal prmCol As Integer) As CellStyle
            ' Only the cell's own style or Normal is used here. C1FlexGrid's GetCellStyleDisplay
            ' also takes row and column styles, and states such as Highlight, into account when it
            ' chooses the style a cell is drawn with.
            Return If(GetCellStyle(prmRow, prmCol), propStyles.Normal)
        End Function

        ''' <summary>Adds a row at the end with the tab-separated items in its first columns.</summary>
        Public Function AddItem(ByVal prmItem As String) As Row
            Return AddItem(prmItem, propRows.Count)
        End Function

        Public Function AddItem(ByVal prmItem As String, ByVal prmIndex As Integer) As Row
            Dim l_Row As Row = propRows.Insert(prmIndex)
            Dim l_Items As String() = prmItem.Split(ControlChars.Tab)
            For l_Col As Integer = 0 To Math.Min(l_Items.Length, propCols.Count) - 1
                SetData(prmIndex, l_Col, l_Items(l_Col))
            Next
            Return l_Row
        End Function

#End Region

#Region "Cursor"

        Public Property Row() As Integer
            Get
                Return propRow
            End Get
            Set(ByVal value As Integer)
                If value <> propRow Then MoveCursor(value, If(propCol < 0, FirstVisibleCol(), propCol))
            End Set
        End Property

        Public Property Col() As Integer
            Get
                Return propCol
            End Get
            Set(ByVal value As Integer)
                If value <> propCol Then MoveCursor(propRow, value)
            End Set
        End Property

        Public ReadOnly Property MouseRow() As Integer
            Get
                Return propMouseRow
            End Get
        End Property

        ''' <summary>The control editing the current cell, while a cell is being edited.</summary>
        Public ReadOnly Property Editor() As Control
            Get
                Return propEditor
            End Get
        End Property

        Private Function FirstVisibleCol() As Integer
            For l_Col As Integer = 0 To propCols.Count - 1
                If propCols(l_Col).Visible Then Return l_Col
            Next
            Return -1
        End Function

        Private Sub MoveCursor(ByVal prmRow As Integer, ByVal prmCol As Integer)
            RaiseEvent BeforeRowColChange(Me, New RangeEventArgs(prmRow, prmCol))
            propRow = prmRow
            propCol = prmCol
            SelectViewCell()
            RaiseEvent AfterRowColChange(Me, New RangeEventArgs(prmRow, prmCol))
        End Sub

#End Region

#Region "View"

        ''' <summary>Called by the rows and columns when the grid's shape changes.</summary>
        Friend Sub ColumnsChanged()
            LayoutView()
        End Sub

        Friend Sub RowsInserted(ByVal prmIndex As Integer, ByVal prmCount As Integer)
            If Not ViewReady() OrElse prmIndex < propRows.Fixed Then
                LayoutView()
                Return
            End If
            Filling = True
            Try
                If prmIndex - propRows.Fixed >= View.Rows.Count Then
                    View.Rows.Add(prmCount)
                Else
                    View.Rows.Insert(prmIndex - propRows.Fixed, prmCount)
                End If
                For l_Row As Integer = prmIndex To prmIndex + prmCount - 1
                    FillViewRow(l_Row)
                Next
            Finally
                Filling = False
            End Try
            SelectViewCell()
        End Sub

        Friend Sub RowsRemoved(ByVal prmIndex As Integer, ByVal prmCount As Integer)
            If propRow >= propRows.Count Then propRow = If(propRows.Count > propRows.Fixed, propRows.Count - 1, -1)
            If Not ViewReady() OrElse prmIndex < propRows.Fixed Then
                LayoutView()
                Return
            End If
            Filling = True
            Try
                If prmCount = View.Rows.Count Then
                    View.Rows.Clear()
                Else
                    For i As Integer = 1 To prmCount
                        View.Rows.RemoveAt(prmIndex - propRows.Fixed)
                    Next
                End If
            Finally
                Filling = False
            End Try
            SelectViewCell()
        End Sub

        Friend Sub RowChanged(ByVal prmRow As Row)
            If Not ViewReady() Then
                LayoutView()
                Return
            End If
            Dim l_Index As Integer = propRows.List.IndexOf(prmRow)
            If l_Index < propRows.Fixed Then Return
            Filling = True
            Try
                FillViewRow(l_Index)
            Finally
                Filling = False
            End Try
        End Sub

        Private Sub CellChanged(ByVal prmRow As Integer, ByVal prmCol As Integer)
            If Not ViewReady() Then
                LayoutView()
                Return
            End If
            Filling = True
            Try
                View.Rows(prmRow - propRows.Fixed).Cells(prmCol).Value = ViewValue(prmRow, prmCol)
            Finally
                Filling = False
            End Try
        End Sub

        ''' <summary>True when the view matches the grid's shape and can take single changes.</summary>
        Private Function ViewReady() As Boolean
            Return UpdateDepth = 0 AndAlso Not ViewDirty AndAlso View.Columns.Count = propCols.Count AndAlso View.Columns.Count > 0
        End Function

        ''' <summary>True when a view cell being drawn is one of the grid's cells.</summary>
        Private Function ViewCellReady(ByVal prmViewRow As Integer, ByVal prmCol As Integer) As Boolean
            Return prmViewRow >= 0 AndAlso prmCol >= 0 AndAlso ViewReady() AndAlso prmViewRow + propRows.Fixed < propRows.Count
        End Function

        Private Sub FlushView()
            If Not ViewDirty Then Return
            Dim l_Depth As Integer = UpdateDepth
            UpdateDepth = 0
            LayoutView()
            UpdateDepth = l_Depth
        End Sub

        ''' <summary>Builds the view's columns and rows anew from the grid.</summary>
        Private Sub LayoutView()
            If UpdateDepth > 0 Then
                ViewDirty = True
                Return
            End If
            ViewDirty = False
            Filling = True
            Try
                View.Rows.Clear()
                View.Columns.Clear()
                View.RowTemplate.Height = propRows.DefaultSize
                View.ColumnHeadersVisible = propRows.Fixed > 0
                ApplyHeaderStyle()
                For Each l_Col As Column In propCols.List
                    View.Columns.Add(NewViewColumn(l_Col))
                Next
                If View.Columns.Count > 0 AndAlso propRows.Count > propRows.Fixed Then
                    View.Rows.Add(propRows.Count - propRows.Fixed)
                    For l_Row As Integer = propRows.Fixed To propRows.Count - 1
                        FillViewRow(l_Row)
                    Next
                End If
            Finally
                Filling = False
            End Try
            SelectViewCell()
        End Sub

        Private Function NewViewColumn(ByVal prmCol As Column) As DataGridViewColumn
            Dim l_ViewCol As DataGridViewColumn
            If prmCol.DataType Is GetType(Boolean) Then
                l_ViewCol = New DataGridViewCheckBoxColumn()
            ElseIf Not String.IsNullOrEmpty(prmCol.ComboList) Then
                Dim l_Combo As New DataGridViewComboBoxColumn()
                For Each l_Item As String In prmCol.ComboList.Split("|"c)
                    If l_Item <> "" Then l_Combo.Items.Add(l_Item)
                Next
                l_Combo.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                l_ViewCol = l_Combo
            Else
                l_ViewCol = New DataGridViewTextBoxColumn()
            End If
            l_ViewCol.HeaderText = prmCol.Caption
            l_ViewCol.Visible = prmCol.Visible
            ' Column headers never sort here. In C1FlexGrid, clicking a column header sorts the
            ' grid by that column unless AllowSorting turns this off.
            l_ViewCol.SortMode = DataGridViewColumnSortMode.NotSortable
            If prmCol.Width > 0 Then l_ViewCol.Width = prmCol.Width
            Return l_ViewCol
        End Function

        Private Sub ApplyHeaderStyle()
            With View.ColumnHeadersDefaultCellStyle
                .BackColor = propStyles.Fixed.BackColor
                .ForeColor = propStyles.Fixed.ForeColor
            End With
        End Sub

        Private Sub FillViewRow(ByVal prmRow As Integer)
            Dim l_ViewRow As DataGridViewRow = View.Rows(prmRow - propRows.Fixed)
            Dim l_Row As Row = propRows(prmRow)
            If l_Row.HeightDisplay = 0 AndAlso l_ViewRow.Cells.Contains(View.CurrentCell) Then View.CurrentCell = Nothing
            l_ViewRow.Visible = l_Row.HeightDisplay > 0
            If l_Row.Height > 0 Then l_ViewRow.Height = l_Row.Height
            For l_Col As Integer = 0 To propCols.Count - 1
                l_ViewRow.Cells(l_Col).Value = ViewValue(prmRow, l_Col)
            Next
        End Sub

        Private Function ViewValue(ByVal prmRow As Integer, ByVal prmCol As Integer) As Object
            If IsBooleanCol(prmCol) Then Return GetCellCheck(prmRow, prmCol) = CheckEnum.Checked
            Return GetDataDisplay(prmRow, prmCol)
        End Function

        ''' <summary>Puts the view's current cell on Row/Col (or on none).</summary>
        Private Sub SelectViewCell()
            If UpdateDepth > 0 OrElse ViewDirty Then Return
            ' A pending edit is committed first, so that it reaches the grid as the user's.
            If View.IsCurrentCellInEditMode Then View.EndEdit()
            Filling = True
            Try
                Dim l_Cell As DataGridViewCell = Nothing
                If propRow >= propRows.Fixed AndAlso propRow < propRows.Count AndAlso View.Columns.Count > 0 Then
                    Dim l_Col As Integer = If(propCol >= 0 AndAlso propCol < View.Columns.Count AndAlso View.Columns(propCol).Visible, propCol, FirstVisibleCol())
                    If l_Col >= 0 AndAlso View.Rows(propRow - propRows.Fixed).Visible Then l_Cell = View.Rows(propRow - propRows.Fixed).Cells(l_Col)
                End If
                View.CurrentCell = l_Cell
                If l_Cell Is Nothing Then View.ClearSelection()
            Catch ex As InvalidOperationException
                ' The view refuses to move while it commits an edit; it keeps its cell.
            Finally
                Filling = False
            End Try
        End Sub

        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            View.BackgroundColor = BackColor
        End Sub

        Protected Overrides Sub OnContextMenuStripChanged(ByVal e As EventArgs)
            MyBase.OnContextMenuStripChanged(e)
            View.ContextMenuStrip = ContextMenuStrip
        End Sub

        Private Sub View_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles View.CellFormatting
            If Not ViewCellReady(e.RowIndex, e.ColumnIndex) Then Return
            Dim l_Row As Integer = e.RowIndex + propRows.Fixed
            For Each l_Style As CellStyle In New CellStyle() {propStyles.Normal, GetCellStyleDisplay(l_Row, e.ColumnIndex)}
                If Not l_Style.BackColor.IsEmpty Then e.CellStyle.BackColor = l_Style.BackColor
                If Not l_Style.ForeColor.IsEmpty Then e.CellStyle.ForeColor = l_Style.ForeColor
            Next
            If Not propStyles.Highlight.BackColor.IsEmpty Then e.CellStyle.SelectionBackColor = propStyles.Highlight.BackColor
            If Not propStyles.Highlight.ForeColor.IsEmpty Then e.CellStyle.SelectionForeColor = propStyles.Highlight.ForeColor
        End Sub

        ''' <summary>
        ''' Draws wrapped captions (Styles.Fixed.WordWrap) and the tree column: a node's text
        ''' indented by its level, with its image in front.
        ''' </summary>
        Private Sub View_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles View.CellPainting
            If e.RowIndex = -1 AndAlso e.ColumnIndex >= 0 AndAlso propStyles.Fixed.WordWrap Then
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.ContentForeground)
                TextRenderer.DrawText(e.Graphics, CStr(e.FormattedValue), e.CellStyle.Font, Rectangle.Inflate(e.CellBounds, -3, -2), e.CellStyle.ForeColor,
                                      TextFormatFlags.WordBreak Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix)
                e.Handled = True
            End If
            If e.ColumnIndex <> propTree.Column OrElse Not ViewCellReady(e.RowIndex, e.ColumnIndex) Then Return
            Dim l_Row As Row = propRows(e.RowIndex + propRows.Fixed)
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.ContentForeground)
            Dim l_X As Integer = e.CellBounds.X + 2
            Dim l_Image As Image = Nothing
            ' A node is only indented by its level, and its image is drawn in front of the text.
            ' No outline lines and no expand or collapse buttons are drawn, so the user cannot
            ' collapse a node here. C1FlexGrid's tree draws these by default.
            If l_Row.IsNode Then
                l_X += l_Row.Node.Level * TreeIndent
                l_Image = l_Row.Node.Image
            End If
            If l_Image IsNot Nothing Then
                e.Graphics.DrawImage(l_Image, l_X, e.CellBounds.Y + (e.CellBounds.Height - l_Image.Height) \ 2, l_Image.Width, l_Image.Height)
                l_X += l_Image.Width + 2
            End If
            Dim l_Selected As Boolean = (e.State And DataGridViewElementStates.Selected) <> 0
            TextRenderer.DrawText(e.Graphics, CStr(e.FormattedValue), e.CellStyle.Font, New Rectangle(l_X, e.CellBounds.Y, Math.Max(0, e.CellBounds.Right - l_X), e.CellBounds.Height),
                                  If(l_Selected, e.CellStyle.SelectionForeColor, e.CellStyle.ForeColor), TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
            e.Handled = True
        End Sub

        Private Sub View_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles View.CurrentCellChanged
            If Filling Then Return
            Dim l_Address As Point = View.CurrentCellAddress
            Dim l_Row As Integer = If(l_Address.Y < 0, -1, l_Address.Y + propRows.Fixed)
            If l_Row = propRow AndAlso l_Address.X = propCol Then Return
            RaiseEvent BeforeRowColChange(Me, New RangeEventArgs(l_Row, l_Address.X))
            propRow = l_Row
            propCol = l_Address.X
            RaiseEvent AfterRowColChange(Me, New RangeEventArgs(l_Row, l_Address.X))
        End Sub

        Private Sub View_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles View.CellBeginEdit
            If Filling Then Return
            ' Check boxes never enter the view's edit mode: ToggleCheck edits them.
            If Not propAllowEditing OrElse IsBooleanCol(e.ColumnIndex) Then
                e.Cancel = True
                Return
            End If
            Dim l_Args As New RowColEventArgs(e.RowIndex + propRows.Fixed, e.ColumnIndex)
            RaiseEvent BeforeEdit(Me, l_Args)
            e.Cancel = l_Args.Cancel
        End Sub

        Private Sub View_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles View.EditingControlShowing
            propEditor = e.Control
            RemoveHandler e.Control.KeyDown, AddressOf Editor_KeyDown
            AddHandler e.Control.KeyDown, AddressOf Editor_KeyDown
            RaiseEvent SetupEditor(Me, New RowColEventArgs(View.CurrentCellAddress.Y + propRows.Fixed, View.CurrentCellAddress.X))
        End Sub

        ''' <summary>Enter in the editor (which Mono's view leaves to the editor) ends the edit like Enter in the view.</summary>
        Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyData <> Keys.Enter Then Return
            e.Handled = True
            e.SuppressKeyPress = True
            EnterKey()
        End Sub

        ''' <summary>Commits the edit and moves down, or across (then to the next row) when KeyActionEnter is MoveAcross.</summary>
        Private Function EnterKey() As Boolean
            View.EndEdit()
            Dim l_Address As Point = View.CurrentCellAddress
            If l_Address.Y < 0 Then Return True
            Dim l_Col As Integer = l_Address.X
            Dim l_Row As Integer = l_Address.Y
            Do
                If KeyActionEnter = KeyActionEnum.MoveAcross AndAlso l_Col < View.Columns.Count - 1 Then
                    l_Col += 1
                ElseIf l_Row < View.Rows.Count - 1 Then
                    l_Row += 1
                    If KeyActionEnter = KeyActionEnum.MoveAcross Then l_Col = 0
                Else
                    Return True
                End If
            Loop Until View.Rows(l_Row).Cells(l_Col).Visible
            View.CurrentCell = View.Rows(l_Row).Cells(l_Col)
            Return True
        End Function

        Private Sub View_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles View.CellEndEdit
            propEditor = Nothing
        End Sub

        ''' <summary>
        ''' Toggles a check box cell that the user clicks or presses Space on, as an edit of the
        ''' grid (BeforeEdit may refuse it); the view's own toggling is not used. False for other cells.
        ''' </summary>
        Private Function ToggleCheck(ByVal prmViewRow As Integer, ByVal prmCol As Integer) As Boolean
            If prmViewRow < 0 OrElse prmCol < 0 OrElse Not IsBooleanCol(prmCol) Then Return False
            Dim l_Args As New RowColEventArgs(prmViewRow + propRows.Fixed, prmCol)
            If propAllowEditing Then RaiseEvent BeforeEdit(Me, l_Args)
            If propAllowEditing AndAlso Not l_Args.Cancel Then
                SetCellCheck(l_Args.Row, prmCol, If(GetCellCheck(l_Args.Row, prmCol) = CheckEnum.Checked, CheckEnum.Unchecked, CheckEnum.Checked))
                RaiseEvent AfterEdit(Me, l_Args)
            End If
            Return True
        End Function

        Private Sub View_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles View.CellValueChanged
            If Filling OrElse e.RowIndex < 0 Then Return
            Dim l_Row As Integer = e.RowIndex + propRows.Fixed
            SetData(l_Row, e.ColumnIndex, View.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
            RaiseEvent AfterEdit(Me, New RowColEventArgs(l_Row, e.ColumnIndex))
        End Sub

        Private Sub View_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles View.DataError
            ' A value outside a column's list is kept and shown as it is.
            e.ThrowException = False
        End Sub

        Private Sub View_ColumnWidthChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs) Handles View.ColumnWidthChanged
            If Not Filling AndAlso e.Column.Index < propCols.Count Then propCols(e.Column.Index).propWidth = e.Column.Width
        End Sub

        Private Sub View_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles View.MouseMove
            TrackMouse(e)
        End Sub

        Private Sub View_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles View.MouseDown
            TrackMouse(e)
            OnMouseDown(e)
        End Sub

        Private Sub TrackMouse(ByVal e As MouseEventArgs)
            Dim l_Hit As DataGridView.HitTestInfo = View.HitTest(e.X, e.Y)
            If l_Hit.RowIndex >= 0 Then
                propMouseRow = l_Hit.RowIndex + propRows.Fixed
            ElseIf l_Hit.Type = DataGridViewHitTestType.ColumnHeader Then
                propMouseRow = 0
            Else
                propMouseRow = -1
            End If
        End Sub

#End Region

        ''' <summary>
        ''' The hosted view. Check boxes toggle through the grid; Enter moves as KeyActionEnter
        ''' says; the focus rectangle follows FocusRect.
        ''' </summary>
        Private Class GridView
            Inherits DataGridView

            Private ReadOnly Owner As C1FlexGrid

            Public Sub New(ByVal prmOwner As C1FlexGrid)
                Owner = prmOwner
            End Sub

            Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
                If keyData = Keys.Enter Then Return Owner.EnterKey()
                Return MyBase.ProcessDialogKey(keyData)
            End Function

            Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
                If e.KeyData = Keys.Enter Then Return Owner.EnterKey()
                Return MyBase.ProcessDataGridViewKey(e)
            End Function

            Protected Overrides Sub OnCellContentClick(ByVal e As DataGridViewCellEventArgs)
                If Not Owner.ToggleCheck(e.RowIndex, e.ColumnIndex) Then MyBase.OnCellContentClick(e)
            End Sub

            Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
                If e.KeyData = Keys.Space AndAlso Owner.ToggleCheck(CurrentCellAddress.Y, CurrentCellAddress.X) Then Return
                MyBase.OnKeyDown(e)
            End Sub

            Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
                If e.KeyData = Keys.Space AndAlso TypeOf CurrentCell Is DataGridViewCheckBoxCell Then Return
                MyBase.OnKeyUp(e)
            End Sub

            Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
                Get
                    Return Owner.FocusRect <> FocusRectEnum.None AndAlso MyBase.ShowFocusCues
                End Get
            End Property
        End Class

    End Class

End Namespace
