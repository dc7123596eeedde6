' Maps rows of GALIMG.IMGUSR onto the class's properties. Insert, Update and Delete each come in
' two forms, one taking the values as parameters and one using the properties. GetUser loads a row
' by UserID into those properties. All statements share one DataReader made in the constructor.
Imports OBVOTIX.Connection

Class IMGUSR
	Implements IDisposable

#Region "Private Declarations"
	Private adoIMGUSR As OBVOTIX.Connection.DataReader

#End Region

#Region "Public Properties"
	Public Property UserID() As String

	Public Property GroupID() As String

	Public Property UserGroupID() As String

	Public Property UserName() As String

	Public Property ActiveFlag() As String

	''' <summary>
	''' Defaults to "N", so a property-based Insert writes "N" unless it is set; the other
	''' properties start as Nothing.
	''' </summary>
	Public Property BossFlag() As String = "N"
#End Region

#Region "SQL"
	Private Const jmSQLUpdateIMGUSR As String = "Update GALIMG.IMGUSR " & _
		"set GRPID = ?,USRGRPID = ?, USRNAME = ?,ACTIVEFLAG = ?,BOSSFLG = ? " & _
		"Where USRID = ? "

	Private Const jmSQLInsertIMGUSR As String = "Insert into GALIMG.IMGUSR" & _
		"(USRID,GRPID,USRGRPID,USRNAME,ACTIVEFLAG,BOSSFLG)" & _
		"values(?,?,?,?,?,?)"

	Private Const jmSQLDeleteIMGUSR As String = "Delete From GALIMG.IMGUSR " & _
		"Where USRID = ?"

	Public Sub Insert()
		adoIMGUSR.Connect(jmSQLInsertIMGUSR, Me.UserID, Me.GroupID, Me.UserGroupID, _
		  Me.UserName, Me.ActiveFlag, Me.BossFlag)
	End Sub

	Public Sub Insert(ByVal prmUserID As String, ByVal prmGroupID As String, ByVal prmUserGroupID As String, ByVal prmUserName As String, _
	  ByVal prmActiveFlag As String, ByVal prmBossFlag As String)
		adoIMGUSR.Connect(jmSQLInsertIMGUSR, prmUserID, prmGroupID, prmUserGroupID, _
		  prmUserName, prmActiveFlag, prmBossFlag)
	End Sub

	Public Sub Update(ByVal prmUserID As String, ByVal prmGroupID As String, ByVal prmUserGroupID As String, ByVal prmUserName As String, _
	  ByVal prmActiveFlag As String, ByVal prmBossFlag As String)
		' The set columns come first and the user ID last, matching the Where clause of the SQL
		' rather than this method's parameter order.
		adoIMGUSR.Connect(jmSQLUpdateIMGUSR, prmGroupID, prmUserGroupID, prmUserName, _
		  prmActiveFlag, prmBossFlag, prmUserID)
	End Sub

	Public Sub Update()
		adoIMGUSR.Connect(jmSQLUpdateIMGUSR, Me.GroupID, Me.UserGroupID, Me.UserName, _
		  Me.ActiveFlag, Me.BossFlag, Me.UserID)
	End Sub

	Public Sub Delete(ByVal prmUserID As String)
		adoIMGUSR.Connect(jmSQLDeleteIMGUSR, prmUserID)
	End Sub

	Public Sub Delete()
		adoIMGUSR.Connect(jmSQLDeleteIMGUSR, Me.UserID)
	End Sub

	''' <summary>
	''' UserID must be set first; every matching row is read, so the last one wins, and with no row
	''' the other properties keep their earlier values.
	''' </summary>
	Public Function GetUser() As Boolean
		Dim UserRead As Boolean
		adoIMGUSR.Connect("Select * From GALIMG.IMGUSR " & _
		  "Where USRID = ?", Me.UserID)
		If adoIMGUSR.HasRows Then
			UserRead = True
			While adoIMGUSR.Read
				Me.UserName = adoIMGUSR.GetString("USRNAME")
				Me.GroupID = adoIMGUSR.GetString("GRPID")
				Me.UserGroupID = adoIMGUSR.GetString("USRGRPID")
				Me.ActiveFlag = adoIMGUSR.GetString("ACTIVEFLAG")
				Me.BossFlag = adoIMGUSR.GetString("BOSSFLG")
			End While
		Else
			UserRead = False
		End If
		Return UserRead
	End Function

	Public Function GetUser(ByVal prmUserId As String) As Boolean
		' UserID keeps the new value even when the lookup returns False.
		Me.UserID = prmUserId
		Return GetUser()
	End Function

#End Region

	Sub New()
		adoIMGUSR = New OBVOTIX.Connection.DataReader()
	End Sub

#Region " IDisposable Support "
	'IDisposable
	Private DisposedValue As Boolean	 ' To detect redundant calls

	Protected Overridable Sub Dispose(ByVal prmDisposing As Boolean)
		If Not Me.DisposedValue Then
			If prmDisposing Then
				' Free other state (managed objects).
				adoIMGUSR.Close()
				adoIMGUSR.Dispose()
				' The reader is set to Nothing, so any call after Dispose fails with a
				' NullReferenceException.
				adoIMGUSR = Nothing
			End If
		End If
		Me.DisposedValue = True
	End Sub

	' Do not change or add Overridable to these methods.
	' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

End Class
