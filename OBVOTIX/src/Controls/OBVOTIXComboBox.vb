''' <summary>
''' Combo box filled by AddItem or from a query (RecordSource, LoadFromRecordSource). GridXML names
''' the query columns shown in the list, e.g. &lt;Columns&gt;&lt;Column Name="CTYNCI" Width="40" /&gt;
''' &lt;Column Name="CTYNAM" Width="160" /&gt;&lt;/Columns&gt;: the first column is the key (Value),
''' DisplayField (column index or name) the text shown.
''' </summary>
Public Class OBVOTIXComboBox
    Inherits ComboBox

    Private GridColumns As New List(Of KeyValuePair(Of String, Integer))
    Private propGridXML As String
    Private propRecordSource As String
    Private SettingValue As Boolean

    Public Property DisplayField As String = "0"
    ''' <summary>Most rows a query loads; 0 loads all.</summary>
    Public Property MaxRecords As Integer
    ''' <summary>Characters typed before the list drops down.</summary>
    Public Property MinCharsToActivate As Integer = 1

    ''' <summary>Raised when the user picks an item (not when Value is set).</summary>
    Public Event SelectionChanged As EventHandler

    Private Class ComboRow
        Public Values() As String
        Public Display As String

        Public Overrides Function ToString() As String
            Return Display
        End Function
    End Class

    Public Sub New()
        DrawMode = DrawMode.OwnerDrawFixed
    End Sub

    Public Property GridXML As String
        Get
            Return propGridXML
        End Get
        Set(value As String)
            propGridXML = value
            GridColumns.Clear()
            If String.IsNullOrEmpty(value) Then Return
            For Each l_Column In XElement.Parse(value).Elements("Column")
                GridColumns.Add(New KeyValuePair(Of String, Integer)(l_Column.@Name, CInt(If(l_Column.@Width, "100"))))
            Next
            DropDownWidth = Math.Max(DropDownWidth, GridColumns.Sum(Function(c) c.Value))
        End Set
    End Property

    Public Property RecordSource As String
        Get
            Return propRecordSource
        End Get
        Set(value As String)
            propRecordSource = value
            LoadFromRecordSource(value, True)
        End Set
    End Property

    ''' <summary>Adds a row of the GridXML columns for each record of prmSQL, clearing the list first when prmClear.</summary>
    Public Sub LoadFromRecordSource(ByVal prmSQL As String, ByVal prmClear As Boolean)
        Dim l_Reader As New Connection.DataReader
        Dim l_Count As Integer

        If prmClear Then Items.Clear()
        l_Reader.Connect(prmSQL)
        Do While (MaxRecords <= 0 OrElse l_Count < MaxRecords) AndAlso l_Reader.Read
            Items.Add(NewRow(GridColumns.Select(Function(c) Convert.ToString(l_Reader(c.Key)).Trim).ToArray))
            l_Count += 1
        Loop
        l_Reader.Close()
        l_Reader.Dispose()
    End Sub

    Public Sub AddItem(ByVal prmText As String)
        Items.Add(NewRow({prmText}))
    End Sub

    Private Function NewRow(ByVal prmValues() As String) As ComboRow
        Dim l_Index As Integer = GridColumns.FindIndex(Function(c) c.Key = DisplayField)
        If IsNumeric(DisplayField) Then l_Index = CInt(DisplayField)
        Return New ComboRow With {.Values = prmValues, .Display = prmValues(If(l_Index >= 0 AndAlso l_Index < prmValues.Length, l_Index, 0))}
    End Function

    ''' <summary>Key of the item shown, empty when the text is not in the list; setting it selects the item with that key.</summary>
    Public Property Value As String
        Get
            Dim l_Index As Integer = FindStringExact(Text)
            If l_Index < 0 Then Return String.Empty
            Return CType(Items(l_Index), ComboRow).Values(0)
        End Get
        Set(value As String)
            SettingValue = True
            SelectedItem = Items.Cast(Of ComboRow).FirstOrDefault(Function(r) r.Values(0) = Trim(value))
            If SelectedIndex < 0 Then Text = value
            SettingValue = False
        End Set
    End Property

    Public Function IsItemInList() As Boolean
        Return FindStringExact(Text) >= 0
    End Function

    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        If Not SettingValue AndAlso SelectedIndex >= 0 Then RaiseEvent SelectionChanged(Me, e)
    End Sub

    ''' <summary>Drops the list down once MinCharsToActivate characters are typed, keeping the typed text.</summary>
    Protected Overrides Sub OnTextUpdate(e As EventArgs)
        MyBase.OnTextUpdate(e)
        If Text.Length >= MinCharsToActivate AndAlso Not DroppedDown AndAlso Items.Count > 0 Then
            Dim l_Text As String = Text
            Dim l_Start As Integer = SelectionStart
            DroppedDown = True
            If Text <> l_Text Then Text = l_Text
            Me.Select(l_Start, 0)
        End If
    End Sub

    ''' <summary>Draws each GridXML column of a list row in its width.</summary>
    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        e.DrawBackground()
        If e.Index >= 0 Then
            Dim l_Row As ComboRow = Items(e.Index)
            Dim l_Bounds As Rectangle = e.Bounds
            For i As Integer = 0 To l_Row.Values.Length - 1
                If l_Row.Values.Length > 1 AndAlso i < GridColumns.Count Then l_Bounds.Width = GridColumns(i).Value
                TextRenderer.DrawText(e.Graphics, l_Row.Values(i), e.Font, l_Bounds, e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                l_Bounds.X += l_Bounds.Width
            Next
        End If
        e.DrawFocusRectangle()
    End Sub
End Class
