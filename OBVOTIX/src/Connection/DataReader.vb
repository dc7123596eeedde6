Imports System.Data.Odbc
Imports System.Text.RegularExpressions

Namespace Connection

    ''' <summary>
    ''' Runs one statement at a time on the active database, binding values to the ? markers in
    ''' order, and holds the rows it returned for reading by column name.
    ''' </summary>
    Public Class DataReader
        Implements IDisposable

        ''' <summary>
        ''' Rows loaded by the last Connect, with upper-cased column names. It is Nothing before the
        ''' first Connect and after Close, and HasRows and Read then act as if there were no rows.
        ''' </summary>
        Private m_Rows As DataTable
        ''' <summary>
        ''' Index of the current row in m_Rows. Connect sets it to -1, so the first Read moves it to
        ''' row 0.
        ''' </summary>
        Private m_Position As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Runs prmSQL straight away with no bound values, so the caller can start calling Read
        ''' without a separate Connect.
        ''' </summary>
        Public Sub New(ByVal prmSQL As String)
            Connect(prmSQL)
        End Sub

        Public ReadOnly Property ActiveDatabase As Database
            Get
                Return Database.Active
            End Get
        End Property

        ''' <summary>
        ''' Binds each value in prmValues to the next ? marker by position, since every parameter
        ''' name is empty. Nothing is sent as a database null, a Byte array as binary, and anything
        ''' else as the text CStr gives; for example, 42 goes as "42". Each call replaces the rows
        ''' of the previous one.
        ''' </summary>
        Public Sub Connect(ByVal prmSQL As String, ByVal ParamArray prmValues() As Object)
            ' DB2 names the locked column; PostgreSQL locks the row.
            Dim l_SQL As String = Regex.Replace(prmSQL, "\bFor\s+Update\s+Of\s+\w+", "For Update", RegexOptions.IgnoreCase)
            ' The command is disposed when the block ends. The connection belongs to the active
            ' Database and is left open.
            Using l_Command As New OdbcCommand(l_SQL, ActiveDatabase.OdbcConnection)
                For Each l_Value As Object In prmValues
                    If l_Value Is Nothing Then
                        l_Command.Parameters.Add("", OdbcType.VarChar).Value = DBNull.Value
                    ElseIf TypeOf l_Value Is Byte() Then
                        l_Command.Parameters.Add("", OdbcType.VarBinary).Value = l_Value
                    Else
                        l_Command.Parameters.Add("", OdbcType.VarChar).Value = CStr(l_Value)
                    End If
                Next
                ' The table is replaced before the statement runs. If ExecuteReader throws, the
                ' reader holds an empty table rather than the earlier rows.
                m_Rows = New DataTable("Table")
                m_Position = -1
                Using l_Reader As OdbcDataReader = l_Command.ExecuteReader()
                    ' A statement with no result set, such as an UPDATE, has FieldCount 0. The
                    ' table stays empty, so HasRows is False and the first Read returns False.
                    If l_Reader.FieldCount > 0 Then m_Rows.Load(l_Reader)
                End Using
                ' The AS/400 names its columns in upper case.
                For Each l_Column As DataColumn In m_Rows.Columns
                    l_Column.ColumnName = l_Column.ColumnName.ToUpper
                Next
            End Using
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                ' Counts every loaded row, not the rows left to read, so it stays True after Read
                ' has passed the last row.
                Return m_Rows IsNot Nothing AndAlso m_Rows.Rows.Count > 0
            End Get
        End Property

        Public Function Read() As Boolean
            If m_Rows Is Nothing Then Return False
            m_Position += 1
            ' Position keeps growing past the end. With 2 rows, Read returns True, True, False,
            ' False.
            Return m_Position < m_Rows.Rows.Count
        End Function

        ''' <summary>
        ''' Needs a Read that returned True first. Position -1, or a position past the last row, is
        ''' not a row of the table.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal prmColumn As String) As Object
            Get
                Return m_Rows.Rows(m_Position)(prmColumn)
            End Get
        End Property

        Public Function IsDBNull(ByVal prmColumn As String) As Boolean
            Return Convert.IsDBNull(Item(prmColumn))
        End Function

        Public Function GetString(ByVal prmColumn As String) As String
            ' The Get functions turn a database null into "", 0 or Nothing instead of passing
            ' DBNull to the conversion.
            If IsDBNull(prmColumn) Then Return ""
            Return CStr(Item(prmColumn))
        End Function

        Public Function GetShort(ByVal prmColumn As String) As Short
            If IsDBNull(prmColumn) Then Return 0
            ' CShort throws OverflowException for a value outside the Short range.
            Return CShort(Item(prmColumn))
        End Function

        Public Function GetInteger(ByVal prmColumn As String) As Integer
            If IsDBNull(prmColumn) Then Return 0
            Return CInt(Item(prmColumn))
        End Function

        Public Function GetLong(ByVal prmColumn As String) As Long
            If IsDBNull(prmColumn) Then Return 0
            Return CLng(Item(prmColumn))
        End Function

        Public Function GetBytes(ByVal prmColumn As String) As Byte()
            If IsDBNull(prmColumn) Then Return Nothing
            Return CType(Item(prmColumn), Byte())
        End Function

        Public Function GetIntegerAsDate(ByVal prmColumn As String, ByVal prmMask As String, ByVal prmFormat As String, ByVal prmThrow As Boolean) As String
            ' A null column reaches GetIntegerAsDate as 0.
            Return DateTimeFunctions.GetIntegerAsDate(GetInteger(prmColumn), prmMask, prmFormat, prmThrow)
        End Function

        Public Sub WriteXml(ByVal prmFileName As String)
            ' Writes the loaded rows to the file. Each row becomes an element named Table, after
            ' the name Connect gives the table.
            m_Rows.WriteXml(prmFileName)
        End Sub

        Public Sub Close()
            ' Drops the rows only; the database connection stays open. Item and the Get functions
            ' need a new Connect before they can be used again.
            m_Rows = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

End Namespace
