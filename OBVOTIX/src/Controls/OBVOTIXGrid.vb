Imports C1.Win.C1FlexGrid

''' <summary>
''' Grid whose cells are read and written by column name, with check boxes as Y/N, protected
''' (read-only) cells and a dead style for cells that can't be used. Protection is kept per cell:
''' it covers the rows that exist when it is set.
''' </summary>
Public Class OBVOTIXGrid
    Inherits C1FlexGrid

    ''' <summary>
    ''' Which axes of the cursor cell GetCellStyleDisplay tints with the ActiveAxis style.
    ''' </summary>
    Public Enum HighLightActiveAxisEnum
        None
        Row
        Column
        Both
    End Enum

    ''' <summary>
    ''' Keys are the Row and Column objects, not their indexes, so an entry stays with the same
    ''' objects. Rows added later have no entry and can be edited.
    ''' </summary>
    Private ReadOnly ProtectedCells As New HashSet(Of Tuple(Of Global.C1.Win.C1FlexGrid.Row, Column))
    Private propHighLightActiveAxis As HighLightActiveAxisEnum
    ''' <summary>
    ''' WithEvents attaches the Opening handler to whatever menu OnContextMenuStripChanged assigns
    ''' here, and detaches it from the menu before.
    ''' </summary>
    Private WithEvents PopUpMenu As ContextMenuStrip

    ''' <summary>Raised as the grid's context menu opens, with the row under the mouse.</summary>
    Public Event ContextMenuOpening(ByVal sender As Object, ByVal e As Grid.ContextMenuEventArgs)

    Public Sub New()
        ' Both styles are created once per grid. "Dead" backs DeadStyle, and "ActiveAxis" is the
        ' tint GetCellStyleDisplay returns.
        Styles.Add("Dead").BackColor = SystemColors.Control
        Styles.Add("ActiveAxis").BackColor = SystemColors.Info
    End Sub

    ''' <summary>Cells in this style are greyed and can't be edited.</summary>
    Public ReadOnly Property DeadStyle() As CellStyle
        Get
            Return Styles("Dead")
        End Get
    End Property

#Region "Cells by column name"

    Public Property ItemString(ByVal prmRow As Integer, ByVal prmColName As String) As String
        Get
            ' Returns the cell's formatted display text, so the numeric getters below parse what
            ' the cell shows rather than its stored value.
            Return GetDataDisplay(prmRow, Cols(prmColName).Index)
        End Get
        Set(ByVal value As String)
            SetData(prmRow, Cols(prmColName).Index, value)
        End Set
    End Property

    Public Property ItemInteger(ByVal prmRow As Integer, ByVal prmColName As String) As Integer
        Get
            Dim l_Text As String = ItemString(prmRow, prmColName)
            ' An empty cell gives 0. Other text goes through CInt, which throws on non-numeric
            ' text and rounds a fraction to even; for example, "2.5" gives 2.
            Return If(l_Text = "", 0, CInt(l_Text))
        End Get
        Set(ByVal value As Integer)
            SetData(prmRow, Cols(prmColName).Index, value)
        End Set
    End Property

    Public Property ItemShort(ByVal prmRow As Integer, ByVal prmColName As String) As Short
        Get
            Dim l_Text As String = ItemString(prmRow, prmColName)
            ' Like ItemInteger, but CShort throws when the number is outside the Short range.
            Return If(l_Text = "", 0S, CShort(l_Text))
        End Get
        Set(ByVal value As Short)
            SetData(prmRow, Cols(prmColName).Index, value)
        End Set
    End Property

    ''' <summary>"Y" when the cell is checked, else "N"; setting "Y" checks it.</summary>
    Public Property CellCheckedYN(ByVal prmRow As Integer, ByVal prmCol As Integer) As String
        Get
            Return If(GetCellCheck(prmRow, prmCol) = CheckEnum.Checked, "Y", "N")
        End Get
        Set(ByVal value As String)
            ' Only an exact "Y" checks the cell; "y", "N" or "" uncheck it.
            SetCellCheck(prmRow, prmCol, If(value = "Y", CheckEnum.Checked, CheckEnum.Unchecked))
        End Set
    End Property

    ''' <summary>
    ''' Finds the column index by name and uses the index overload.
    ''' </summary>
    Public Property CellCheckedYN(ByVal prmRow As Integer, ByVal prmColName As String) As String
        Get
            Return CellCheckedYN(prmRow, Cols(prmColName).Index)
        End Get
        Set(ByVal value As String)
            CellCheckedYN(prmRow, Cols(prmColName).Index) = value
        End Set
    End Property

    ''' <summary>
    ''' Grayed and no check state both read as False; only Checked reads as True.
    ''' </summary>
    Public Property CellCheckedBoolean(ByVal prmRow As Integer, ByVal prmColName As String) As Boolean
        Get
            Return GetCellCheck(prmRow, Cols(prmColName).Index) = CheckEnum.Checked
        End Get
        Set(ByVal value As Boolean)
            SetCellCheck(prmRow, Cols(prmColName).Index, If(value, CheckEnum.Checked, CheckEnum.Unchecked))
        End Set
    End Property

    ''' <summary>
    ''' Gives the raw check state, including Grayed, which CellCheckedYN and CellCheckedBoolean fold
    ''' into unchecked.
    ''' </summary>
    Public Property CellCheckedValue(ByVal prmRow As Integer, ByVal prmColName As String) As CheckEnum
        Get
            Return GetCellCheck(prmRow, Cols(prmColName).Index)
        End Get
        Set(ByVal value As CheckEnum)
            SetCellCheck(prmRow, Cols(prmColName).Index, value)
        End Set
    End Property

    Public Overloads Sub SetCellCheck(ByVal prmRow1 As Integer, ByVal prmCol1 As Integer, ByVal prmRow2 As Integer, ByVal prmCol2 As Integer, ByVal prmCheck As CheckEnum)
        ' Both ends of the range are included. If the first row or column comes after the last,
        ' the loops do not run.
        For l_Row As Integer = prmRow1 To prmRow2
            For l_Col As Integer = prmCol1 To prmCol2
                SetCellCheck(l_Row, l_Col, prmCheck)
            Next
        Next
    End Sub

    Public Overloads Sub SetCellStyle(ByVal prmRow1 As Integer, ByVal prmCol1 As Integer, ByVal prmRow2 As Integer, ByVal prmCol2 As Integer, ByVal prmStyle As CellStyle)
        For l_Row As Integer = prmRow1 To prmRow2
            For l_Col As Integer = prmCol1 To prmCol2
                ' Giving a range DeadStyle here greys those cells, and BeforeEdit then refuses to
                ' edit them.
                SetCellStyle(l_Row, l_Col, prmStyle)
            Next
        Next
    End Sub

#End Region

#Region "Rows and columns"

    Public Sub RemoveNonFixedRows()
        ' Setting the count to Rows.Fixed removes every data row and keeps the header rows. The
        ' protection entries of the removed rows are cleared with them.
        Rows.Count = Rows.Fixed
        ProtectedCells.Clear()
    End Sub

    ''' <summary>The first row whose cell in the column holds the value (or, without a full match, starts with it); -1 when none does.</summary>
    Public Function FindRow(ByVal prmValue As Object, ByVal prmColName As String, Optional ByVal prmCaseSensitive As Boolean = False, Optional ByVal prmFullMatch As Boolean = True, Optional ByVal prmWrap As Boolean = False) As Integer
        Dim l_Col As Integer = Cols(prmColName).Index
        Dim l_Text As String = CStr(prmValue)
        ' Both settings compare characters by code, with no culture rules.
        Dim l_Compare As StringComparison = If(prmCaseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
        ' The search always starts at the first row, so there is nothing to wrap around to.
        For l_Row As Integer = Rows.Fixed To Rows.Count - 1
            Dim l_Cell As String = GetDataDisplay(l_Row, l_Col)
            ' Compares display text and never looks at fixed rows. Without a full match,
            ' case-insensitive "SMI" finds the first row showing "Smith".
            If If(prmFullMatch, String.Equals(l_Cell, l_Text, l_Compare), l_Cell.StartsWith(l_Text, l_Compare)) Then Return l_Row
        Next
        Return -1
    End Function

    Public Overloads Sub AutoSizeCol(ByVal prmColName As String)
        AutoSizeCol(Cols(prmColName).Index)
    End Sub

    ''' <summary>Sizes the columns from the first named to the last named to their contents.</summary>
    Public Overloads Sub AutoSizeCols(ByVal prmFirstColName As String, ByVal prmLastColName As String)
        ' Goes by index with both ends included. If the first named column lies right of the last
        ' named one, nothing is sized.
        For l_Col As Integer = Cols(prmFirstColName).Index To Cols(prmLastColName).Index
            AutoSizeCol(l_Col)
        Next
    End Sub

    Public Property ColHidden(ByVal prmColName As String) As Boolean
        Get
            Return Not Cols(prmColName).Visible
        End Get
        Set(ByVal value As Boolean)
            Cols(prmColName).Visible = Not value
        End Set
    End Property

    ''' <summary>Moves a column to another position; the columns between shift over.</summary>
    Public Sub MoveColumn(ByVal prmFrom As Integer, ByVal prmTo As Integer)
        Cols.Move(prmFrom, prmTo)
    End Sub

#End Region

#Region "Protection"

    Private Sub SetProtected(ByVal prmRow1 As Integer, ByVal prmCol1 As Integer, ByVal prmRow2 As Integer, ByVal prmCol2 As Integer, ByVal prmProtect As Boolean)
        ' The start row is raised to Rows.Fixed, so header rows never get entries. The column
        ' range is used as given.
        For l_Row As Integer = Math.Max(prmRow1, Rows.Fixed) To prmRow2
            For l_Col As Integer = prmCol1 To prmCol2
                Dim l_Key As Tuple(Of Global.C1.Win.C1FlexGrid.Row, Column) = Tuple.Create(Rows(l_Row), Cols(l_Col))
                ' A HashSet ignores duplicate adds and removals of missing keys, so protecting a
                ' cell twice or unprotecting an open cell changes nothing.
                If prmProtect Then ProtectedCells.Add(l_Key) Else ProtectedCells.Remove(l_Key)
            Next
        Next
    End Sub

    Public Sub ProtectGrid()
        ' Covers every column, fixed ones included, but only the rows that exist at this moment.
        SetProtected(Rows.Fixed, 0, Rows.Count - 1, Cols.Count - 1, True)
    End Sub

    Public Sub ProtectCol(ByVal prmColName As String)
        ' Rows added after this call stay editable in the column until ProtectCol runs again.
        SetProtected(Rows.Fixed, Cols(prmColName).Index, Rows.Count - 1, Cols(prmColName).Index, True)
    End Sub

    Public Sub UnprotectCol(ByVal prmColName As String)
        SetProtected(Rows.Fixed, Cols(prmColName).Index, Rows.Count - 1, Cols(prmColName).Index, False)
    End Sub

    Public Sub ProtectCell(ByVal prmRow As Integer, ByVal prmCol As Integer)
        SetProtected(prmRow, prmCol, prmRow, prmCol, True)
    End Sub

    Public Sub ProtectCell(ByVal prmRow As Integer, ByVal prmColName As String)
        ProtectCell(prmRow, Cols(prmColName).Index)
    End Sub

    Public Sub UnprotectCell(ByVal prmRow As Integer, ByVal prmColName As String)
        SetProtected(prmRow, Cols(prmColName).Index, prmRow, Cols(prmColName).Index, False)
    End Sub

    Public Sub ProtectCellRange(ByVal prmRow1 As Integer, ByVal prmCol1 As Integer, ByVal prmRow2 As Integer, ByVal prmCol2 As Integer)
        SetProtected(prmRow1, prmCol1, prmRow2, prmCol2, True)
    End Sub

    Public Sub ProtectCellRange(ByVal prmRow1 As Integer, ByVal prmColName1 As String, ByVal prmRow2 As Integer, ByVal prmColName2 As String)
        SetProtected(prmRow1, Cols(prmColName1).Index, prmRow2, Cols(prmColName2).Index, True)
    End Sub

    Public Sub UnprotectCellRange(ByVal prmRow1 As Integer, ByVal prmCol1 As Integer, ByVal prmRow2 As Integer, ByVal prmCol2 As Integer)
        SetProtected(prmRow1, prmCol1, prmRow2, prmCol2, False)
    End Sub

    Private Sub OBVOTIXGrid_BeforeEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles MyBase.BeforeEdit
        ' Refuses an edit when the cell has a protection entry, or when the style set on that cell
        ' itself is DeadStyle.
        If ProtectedCells.Contains(Tuple.Create(Rows(e.Row), Cols(e.Col))) OrElse GetCellStyle(e.Row, e.Col) Is DeadStyle Then e.Cancel = True
    End Sub

#End Region

#Region "Display"

    ''' <summary>Selects the cell and shows the message.</summary>
    Public Sub DisplayErrorMessage(ByVal prmRow As Integer, ByVal prmCol As Integer, ByVal prmMessage As String, ByVal prmTitle As String, ByVal prmSelectCell As Boolean)
        If prmSelectCell Then
            ' Moves the cursor and scrolls the cell into view before the modal message appears, so
            ' the cell is visible behind it.
            Row = prmRow
            Col = prmCol
            ShowCell(prmRow, prmCol)
        End If
        MessageBox.Show(prmMessage, prmTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>Tints the current row, column or both.</summary>
    Public Property HighLightActiveAxis() As HighLightActiveAxisEnum
        Get
            Return propHighLightActiveAxis
        End Get
        Set(ByVal value As HighLightActiveAxisEnum)
            propHighLightActiveAxis = value
            ' Repaints the whole grid so the tint appears or disappears at once.
            Invalidate(True)
        End Set
    End Property

    Public Overrides Function GetCellStyleDisplay(ByVal prmRow As Integer, ByVal prmCol As Integer) As CellStyle
        Dim l_Style As CellStyle = MyBase.GetCellStyleDisplay(prmRow, prmCol)
        ' Dead cells and fixed rows keep their own style, so they are never tinted.
        If l_Style Is DeadStyle OrElse prmRow < Rows.Fixed Then Return l_Style
        Dim l_OnRow As Boolean = prmRow = Row AndAlso (propHighLightActiveAxis = HighLightActiveAxisEnum.Row OrElse propHighLightActiveAxis = HighLightActiveAxisEnum.Both)
        Dim l_OnCol As Boolean = prmCol = Col AndAlso (propHighLightActiveAxis = HighLightActiveAxisEnum.Column OrElse propHighLightActiveAxis = HighLightActiveAxisEnum.Both)
        ' The tint replaces the cell's whole style. With Both and the cursor at row 3, column 2,
        ' every non-fixed row cell of row 3 and every cell of column 2 below the headers shows
        ' ActiveAxis.
        Return If(l_OnRow OrElse l_OnCol, Styles("ActiveAxis"), l_Style)
    End Function

    Private Sub OBVOTIXGrid_AfterRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs) Handles MyBase.AfterRowColChange
        ' Repaints on each cursor move, so the old axis loses its tint and the new one gains it.
        ' With None there is nothing to repaint.
        If propHighLightActiveAxis <> HighLightActiveAxisEnum.None Then Invalidate(True)
    End Sub

    Protected Overrides Sub OnContextMenuStripChanged(ByVal e As EventArgs)
        MyBase.OnContextMenuStripChanged(e)
        ' Keeps PopUpMenu pointing at the current menu so its Opening reaches PopUpMenu_Opening.
        PopUpMenu = ContextMenuStrip
    End Sub

    Private Sub PopUpMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PopUpMenu.Opening
        ' Handlers receive only the row under the mouse, not the cancel flag, so they can change
        ' the menu but cannot stop it from opening.
        RaiseEvent ContextMenuOpening(Me, New Grid.ContextMenuEventArgs(MouseRow))
    End Sub

#End Region

End Class

Namespace Grid

    ''' <summary>
    ''' Carries the mouse row from the grid's menu Opening to ContextMenuOpening handlers.
    ''' </summary>
    Public Class ContextMenuEventArgs
        Inherits EventArgs

        ''' <summary>The row under the mouse when the menu opened.</summary>
        Public ReadOnly Row As Integer

        Public Sub New(ByVal prmRow As Integer)
            Row = prmRow
        End Sub
    End Class

End Namespace
