''' <summary>Grid whose rows are tree nodes, indented by level in the tree column.</summary>
Public Class OBVOTIXTreeGrid
    Inherits OBVOTIXGrid

    ''' <summary>Inserts a row at prmIndex holding the tab-separated items, as a node of the level with the image before its text.</summary>
    Public Overloads Sub AddItem(ByVal prmItem As String, ByVal prmIndex As Integer, ByVal prmLevel As Integer, ByVal prmIsNode As Boolean, ByVal prmImage As Image)
        Dim l_Row As Global.C1.Win.C1FlexGrid.Row = AddItem(prmItem, prmIndex)
        l_Row.IsNode = prmIsNode
        l_Row.Node.Level = prmLevel
        l_Row.Node.Image = prmImage
    End Sub
End Class
