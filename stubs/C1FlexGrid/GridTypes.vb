' Stands in for the enums, event arguments and tree settings of ComponentOne C1FlexGrid
' (C1.Win.C1FlexGrid) that the forms and the OBVOTIX grid controls use.
Namespace C1.Win.C1FlexGrid

    Public Enum CheckEnum
        None = 0
        Checked = 1
        Unchecked = 2
    End Enum

    Public Enum SelectionModeEnum
        Cell = 1
        Row = 3
    End Enum

    Public Enum FocusRectEnum
        None = 0
        Light = 1
    End Enum

    Public Enum KeyActionEnum
        MoveDown = 1
        MoveAcross = 2
        MoveAcrossOut = 3
    End Enum

    <Flags()>
    Public Enum TreeStyleFlags
        Simple = 3
        ButtonBar = 4
        Leaf = 8
        CompleteLeaf = 15
    End Enum

    ''' <summary>A block of cells; the events give the selection as one cell.</summary>
    Public Structure CellRange
        Public r1 As Integer
        Public c1 As Integer
        Public r2 As Integer
        Public c2 As Integer
    End Structure

    Public Class RangeEventArgs
        Inherits EventArgs
        Public ReadOnly NewRange As CellRange

        Public Sub New(ByVal prmRow As Integer, ByVal prmCol As Integer)
            NewRange.r1 = prmRow : NewRange.r2 = prmRow
            NewRange.c1 = prmCol : NewRange.c2 = prmCol
        End Sub
    End Class

    Public Class RowColEventArgs
        Inherits EventArgs
        Public ReadOnly Row As Integer
        Public ReadOnly Col As Integer
        ''' <summary>Set by a BeforeEdit handler to refuse the edit.</summary>
        Public Cancel As Boolean

        Public Sub New(ByVal prmRow As Integer, ByVal prmCol As Integer)
            Row = prmRow
            Col = prmCol
        End Sub
    End Class

    Public Delegate Sub RangeEventHandler(ByVal sender As Object, ByVal e As RangeEventArgs)
    Public Delegate Sub RowColEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)

    ''' <summary>Which column shows the tree and how; the indent is drawn in that column.</summary>
    Public Class GridTree
        Public Column As Integer = -1
        Public LineColor As Color
        Public Style As TreeStyleFlags
    End Class

    ''' <summary>A row's place in the tree: its level (indent) and the image drawn before its text.</summary>
    Public Class Node
        Friend ReadOnly Owner As Row
        Private propLevel As Integer
        Private propImage As Image

        Friend Sub New(ByVal prmRow As Row)
            Owner = prmRow
        End Sub

        Public Property Level() As Integer
            Get
                Return propLevel
            End Get
            Set(ByVal value As Integer)
                propLevel = value
                Owner.Changed()
            End Set
        End Property

        Public Property Image() As Image
            Get
                Return propImage
            End Get
            Set(ByVal value As Image)
                propImage = value
                Owner.Changed()
            End Set
        End Property
    End Class

End Namespace
