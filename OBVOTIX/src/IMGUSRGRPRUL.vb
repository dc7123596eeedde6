' Adds and removes rows in GALIMG.IMGUSRGRPRUL, each linking a user group, a rule ID and a group.
' The parameterless Insert and Delete use the property values, and the overloads take the same
' three values directly; nothing here reads the table. All calls share one DataReader created in
' the constructor and released by Dispose.
Imports OBVOTIX.Connection

Class IMGUSRGRPRUL
	Implements IDisposable

#Region "Private Declarations"
	Private disposedValue As Boolean		'To detect redundant calls

	Private adoIMGUSRGRPRUL As OBVOTIX.Connection.DataReader

#End Region

#Region "Public Properties"
	Public Property UserGroupID() As String
		Get
			Return propUserGroupID
		End Get
		Set(ByVal Value As String)
			propUserGroupID = Value
		End Set
	End Property
	Private propUserGroupID As String

	Public Property RuleID() As Short
		Get
			Return propRuleID
		End Get
		Set(ByVal Value As Short)
			propRuleID = Value
		End Set
	End Property
	Private propRuleID As Short

	Public Property GroupID() As String
		Get
			Return propGroupID
		End Get
		Set(ByVal Value As String)
			propGroupID = Value
		End Set
	End Property
	Private propGroupID As String
#End Region

#Region "SQL"
	Private Const jmSQLInsertIMGUSRGRPRUL As String = "Insert into " & _
		"GALIMG.IMGUSRGRPRUL(USRGRPID,RULID, GRPID)" & _
		"values(?,?,?)"

	''' <summary>
	''' A row is removed only when all three columns match, so deleting needs the full triple used
	''' at insert.
	''' </summary>
	Private Const jmSQLDeleteIMGUSRGRPRUL As String = "Delete From " & _
		"GALIMG.IMGUSRGRPRUL Where USRGRPID = ? And " & _
		"RULID = ? And GRPID = ?"

	Public Sub Insert()
		' Arguments follow the SQL's column order: USRGRPID, RULID, GRPID.
		adoIMGUSRGRPRUL.Connect(jmSQLInsertIMGUSRGRPRUL, propUserGroupID, _
		  propRuleID, propGroupID)
	End Sub

	Public Sub Insert(ByVal prmUserGroupID As String, ByVal prmRuleID As Short, ByVal prmGroupID As String)
		adoIMGUSRGRPRUL.Connect(jmSQLInsertIMGUSRGRPRUL, prmUserGroupID, _
		  prmRuleID, prmGroupID)
	End Sub

	Public Sub Delete()
		adoIMGUSRGRPRUL.Connect(jmSQLDeleteIMGUSRGRPRUL, propUserGroupID, _
		  propRuleID, propGroupID)
	End Sub

	Public Sub Delete(ByVal prmUserGroupID As String, ByVal prmRuleID As Short, ByVal prmGroupID As String)
		adoIMGUSRGRPRUL.Connect(jmSQLDeleteIMGUSRGRPRUL, prmUserGroupID, _
		  prmRuleID, prmGroupID)
	End Sub
#End Region

	Sub New()
		adoIMGUSRGRPRUL = New OBVOTIX.Connection.DataReader
	End Sub

	'IDisposable
	Protected Overridable Sub Dispose(ByVal prmDisposing As Boolean)
		' The flag keeps a second Dispose from closing the reader again.
		If Not Me.disposedValue Then
			If prmDisposing Then
				' Free other state (managed objects).
				adoIMGUSRGRPRUL.Close()
				adoIMGUSRGRPRUL.Dispose()
			End If
		End If
		Me.disposedValue = True
	End Sub

#Region " IDisposable Support "
	' Do not change or add Overridable to these methods.
	' Put cleanup code in Dispose(ByVal disposing As Boolean).
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

End Class
