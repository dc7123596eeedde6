' Stands in for the rows, columns and cell styles of ComponentOne C1FlexGrid (C1.Win.C1FlexGrid):
' Row, Column, their collections, CellStyle and the grid's Styles collection.
Namespace C1.Win.C1FlexGrid

    ''' <summary>What one cell holds. Boolean columns keep their check state as the data.</summary>
    Friend Class Cell
        Public Data As Object
        Public UserData As Object
        Public Style As CellStyle
        Public Check As CheckEnum
    End Class

    Public Class Row
        Friend ReadOnly Grid As C1FlexGrid
        Friend ReadOnly Cells As New Dictionary(Of Column, Cell)
        Private propVisible As Boolean = True
        Private propHeight As Integer = -1
        Private propIsNode As Boolean
        Private propNode As Node

        Friend Sub New(ByVal prmGrid As C1FlexGrid)
            Grid = prmGrid
        End Sub

        Friend Function GetCell(ByVal prmCol As Column) As Cell
            Dim l_Cell As Cell = Nothing
            If Not Cells.TryGetValue(prmCol, l_Cell) Then
                l_Cell = New Cell()
                Cells(prmCol) = l_Cell
            End If
            Return l_Cell
        End Function

        Friend Sub Changed()
            Grid.RowChanged(Me)
        End Sub

        Public Property Visible() As Boolean
            Get
                Return propVisible
            End Get
            Set(ByVal value As Boolean)
                propVisible = value
                Changed()
            End Set
        End Property

        ''' <summary>-1 is the default height (Rows.DefaultSize); 0 hides the row.</summary>
        Public Property Height() As Integer
            Get
                Return propHeight
            End Get
            Set(ByVal value As Integer)
                propHeight = value
                Changed()
            End Set
        End Property

        ''' <summary>The height shown on screen: 0 for a hidden row.</summary>
        Public ReadOnly Property HeightDisplay() As Integer
            Get
                If Not propVisible OrElse propHeight = 0 Then Return 0
                If propHeight < 0 Then Return Grid.Rows.DefaultSize
                Return propHeight
            End Get
        End Property

        Public Property IsNode() As Boolean
            Get
                Return propIsNode
            End Get
            Set(ByVal value As Boolean)
                propIsNode = value
                Changed()
            End Set
        End Property

        Public ReadOnly Property Node() As Node
            Get
                If propNode Is Nothing Then propNode = New Node(Me)
                Return propNode
            End Get
        End Property
    End Class

    Public Class Column
        Friend ReadOnly Grid As C1FlexGrid
        Private propName As String = ""
        Private propCaption As String = ""
        Private propDataType As Type
        Private propComboList As String = ""
        Private propVisible As Boolean = True
        Friend propWidth As Integer = -1

        Friend Sub New(ByVal prmGrid As C1FlexGrid)
            Grid = prmGrid
        End Sub

        Public ReadOnly Property Index() As Integer
            Get
                Return Grid.Cols.List.IndexOf(Me)
            End Get
        End Property

        Public Property Name() As String
            Get
                Return propName
            End Get
            Set(ByVal value As String)
                propName = value
                Grid.ColumnsChanged()
            End Set
        End Property

        ''' <summary>The text of the column in the fixed (header) row.</summary>
        Public Property Caption() As String
            Get
                Return propCaption
            End Get
            Set(ByVal value As String)
                propCaption = value
                Grid.ColumnsChanged()
            End Set
        End Property

        ''' <summary>Cell data is converted to this type; Boolean columns show check boxes.</summary>
        Public Property DataType() As Type
            Get
                Return propDataType
            End Get
            Set(ByVal value As Type)
                propDataType = value
                Grid.ColumnsChanged()
            End Set
        End Property

        ''' <summary>Items of the column's drop-down list separated by "|" (a leading "|" lets the user type too).</summary>
        Public Property ComboList() As String
            Get
                Return propComboList
            End Get
            Set(ByVal value As String)
                propComboList = value
                Grid.ColumnsChanged()
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return propVisible
            End Get
            Set(ByVal value As Boolean)
                propVisible = value
                Grid.ColumnsChanged()
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return propWidth
            End Get
            Set(ByVal value As Integer)
                propWidth = value
                Grid.ColumnsChanged()
            End Set
        End Property
    End Class

    Public Class RowCollection
        Private ReadOnly Grid As C1FlexGrid
        Friend ReadOnly List As New List(Of Row)
        Private propFixed As Integer = 1
        Private propDefaultSize As Integer = 17

        Friend Sub New(ByVal prmGrid As C1FlexGrid)
            Grid = prmGrid
        End Sub

        Default Public ReadOnly Property Item(ByVal prmIndex As Integer) As Row
            Get
                Return List(prmIndex)
            End Get
        End Property

        ''' <summary>All rows, the fixed ones included. Setting it adds or removes rows at the end.</summary>
        Public Property Count() As Integer
            Get
                Return List.Count
            End Get
            Set(ByVal value As Integer)
                If value > List.Count Then
                    Dim l_Start As Integer = List.Count
                    Do While List.Count < value
                        List.Add(New Row(Grid))
                    Loop
                    Grid.RowsInserted(l_Start, value - l_Start)
                ElseIf value < List.Count Then
                    Dim l_Removed As Integer = List.Count - value
                    List.RemoveRange(value, l_Removed)
                    Grid.RowsRemoved(value, l_Removed)
                End If
            End Set
        End Property

        ''' <summary>Leading rows that hold the column captions.</summary>
        Public Property Fixed() As Integer
            Get
                Return propFixed
            End Get
            Set(ByVal value As Integer)
                propFixed = value
                If Count < value Then Count = value
                Grid.ColumnsChanged()
            End Set
        End Property

        Public Property DefaultSize() As Integer
            Get
                Return propDefaultSize
            End Get
            Set(ByVal value As Integer)
                propDefaultSize = value
                Grid.ColumnsChanged()
            End Set
        End Property

        Public Function Insert(ByVal prmIndex As Integer) As Row
            Dim l_Row As New Row(Grid)
            List.Insert(prmIndex, l_Row)
            Grid.RowsInserted(prmIndex, 1)
            Return l_Row
        End Function
    End Class

    ''' <summary>
    ''' Column positions here are plain list positions with no fixed header columns, unlike
    ''' C1FlexGrid, where Cols.Fixed defaults to one leading header column just as Rows.Fixed
    ''' defaults to one header row.
    ''' </summary>
    Public Class ColumnCollection
        Private ReadOnly Grid As C1FlexGrid
        Friend ReadOnly List As New List(Of Column)

        Friend Sub New(ByVal prmGrid As C1FlexGrid)
            Grid = prmGrid
        End Sub

        Default Public ReadOnly Property Item(ByVal prmIndex As Integer) As Column
            Get
                Return List(prmIndex)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal prmName As String) As Column
            Get
                For Each l_Col As Column In List
                    If String.Equals(l_Col.Name, prmName, StringComparison.OrdinalIgnoreCase) Then Return l_Col
                Next
                Throw New ArgumentException("The grid has no column named " & prmName & ".")
            End Get
        End Property

        ''' <summary>
        ''' The column count is read-only in this stub, so columns can only be added through Add. In
        ''' C1FlexGrid, setting Cols.Count adds or removes columns at the end, in the same way that
        ''' setting Rows.Count does here.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>Appends prmCount empty columns.</summary>
        Public Sub Add(ByVal prmCount As Integer)
            For i As Integer = 1 To prmCount
                List.Add(New Column(Grid))
            Next
            Grid.ColumnsChanged()
        End Sub

        ''' <summary>Moves a column, with its cells, to another position.</summary>
        Public Sub Move(ByVal prmFrom As Integer, ByVal prmTo As Integer)
            Dim l_Col As Column = List(prmFrom)
            List.RemoveAt(prmFrom)
            List.Insert(prmTo, l_Col)
            Grid.ColumnsChanged()
        End Sub

        Friend Sub Clear()
            List.Clear()
            For Each l_Row As Row In Grid.Rows.List
                l_Row.Cells.Clear()
            Next
        End Sub
    End Class

    Public Class CellStyle
        Public ReadOnly Name As String
        Public BackColor As Color
        Public ForeColor As Color
        Public WordWrap As Boolean

        Friend Sub New(ByVal prmName As String)
            Name = prmName
        End Sub
    End Class

    Public Class CellStyleCollection
        Private ReadOnly Styles As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New()
            Add("Normal").BackColor = SystemColors.Window
            Item("Normal").ForeColor = SystemColors.WindowText
            Add("Fixed").BackColor = SystemColors.Control
            Item("Fixed").ForeColor = SystemColors.ControlText
            Add("Highlight").BackColor = SystemColors.Highlight
            Item("Highlight").ForeColor = SystemColors.HighlightText
        End Sub

        Default Public ReadOnly Property Item(ByVal prmName As String) As CellStyle
            Get
                Dim l_Style As CellStyle = Nothing
                Styles.TryGetValue(prmName, l_Style)
                Return l_Style
            End Get
        End Property

        Public ReadOnly Property Normal() As CellStyle
            Get
                Return Item("Normal")
            End Get
        End Property

        Public ReadOnly Property Fixed() As CellStyle
            Get
                Return Item("Fixed")
            End Get
        End Property

        Public ReadOnly Property Highlight() As CellStyle
            Get
                Return Item("Highlight")
            End Get
        End Property

        ''' <summary>Adds a named style, or returns the one of that name.</summary>
        Public Function Add(ByVal prmName As String) As CellStyle
            If Not Styles.ContainsKey(prmName) Then Styles(prmName) = New CellStyle(prmName)
            Return Styles(prmName)
        End Function
    End Class

End Namespace
