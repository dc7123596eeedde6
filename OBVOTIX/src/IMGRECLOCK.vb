' Keeps record locks in the GALIMG.IMGRECLOCK table, keyed by LOCKKEY. Insert stamps a new lock
' with the current AS400 date and time, GetRecordLock reports whether a key is locked and by whom,
' and Delete and ClearUserLocks remove locks by key or by user and computer. Every method runs
' through one DataReader created in the constructor and closed by Dispose, so calls made after
' Dispose reach a closed reader.
Imports OBVOTIX.Connection

Class IMGRECLOCK
	Implements IDisposable

#Region "Private Declarations"
	Private disposedValue As Boolean	'To detect redundant calls

	''' <summary>
	''' Arguments to Connect follow the order of the ? markers in each SQL text below.
	''' </summary>
	Private adoIMGRECLOCK As OBVOTIX.Connection.DataReader
#End Region

#Region "Public Properties"
	Public Property LockKey() As String
		Get
			Return propLockKey
		End Get
		Set(ByVal Value As String)
			propLockKey = Value
		End Set
	End Property
	Private propLockKey As String

	Public Property LockUserID() As String
		Get
			Return propLockUserID
		End Get
		Set(ByVal Value As String)
			propLockUserID = Value
		End Set
	End Property
	Private propLockUserID As String

	Public Property LockComputer() As String
		Get
			Return propLockComputer
		End Get
		Set(ByVal Value As String)
			propLockComputer = Value
		End Set
	End Property
	Private propLockComputer As String

	Public Property LockGrpID() As String
		Get
			Return propLockGrpID
		End Get
		Set(ByVal Value As String)
			propLockGrpID = Value
		End Set
	End Property
	Private propLockGrpID As String

	Public Property LockDate() As String
		Get
			Return propLockDate
		End Get
		Set(ByVal Value As String)
			propLockDate = Value
		End Set
	End Property
	Private propLockDate As String

	Public Property LockTime() As Short
		Get
			Return propLockTime
		End Get
		Set(ByVal Value As Short)
			propLockTime = Value
		End Set
	End Property
	Private propLockTime As Short
#End Region

#Region "SQL"
	Private Const jmSQLInsertIMGRECLOCK As String = "Insert into " & _
		"GALIMG.IMGRECLOCK(LOCKKEY,LOCKUSRID,LOCKCOMPUTER," & _
		"LOCKGRPID,LOCKDATE,LOCKTIME)" & _
		"values(?,?,?,?,?,?)"

	Private Const jmSQLDeleteUserIMGRECLOCK As String = "Delete From GALIMG.IMGRECLOCK " & _
		"Where LOCKUSRID = ? And " & _
		"LOCKCOMPUTER = ?"

	Private Const jmSQLDeleteIMGRECLOCK As String = "Delete From " & _
		"GALIMG.IMGRECLOCK Where LOCKKEY = ? "

	Private Const jmSQLSelectIMGRECLOCK As String = "Select * From GALIMG.IMGRECLOCK " & _
		"Where LOCKKEY = ?"
#End Region

	''' <summary>
	''' Fills the date and time properties, so after Insert, LockDate and LockTime show the values
	''' written; the date is the AS400 date as a yyyyMMdd number in text form.
	''' </summary>
	Private Sub UpdateLockDateTimeVars()
		propLockDate = DateTimeFunctions.AsInteger(GetAS400DateModule.GetAS400Date(), "yyyyMMdd").ToString
		propLockTime = DateTimeFunctions.GetTimeShortIntl(GetAS400DateModule.GetAS400TimeStamp(Nothing))
	End Sub

	Public Sub Insert(ByVal prmLockKey As String, ByVal prmUserID As String, _
	  ByVal prmComputerName As String, ByVal prmGroupID As String)

		UpdateLockDateTimeVars()
		adoIMGRECLOCK.Connect(jmSQLInsertIMGRECLOCK, prmLockKey, prmUserID, prmComputerName, _
		  prmGroupID, propLockDate, propLockTime)
	End Sub

	Public Sub Delete(ByVal LockKey As String)
		adoIMGRECLOCK.Connect(jmSQLDeleteIMGRECLOCK, LockKey)
	End Sub

	''' <summary>
	''' Returns True when any row exists for the key and loads the first row's user, computer and
	''' date; LockGrpID and LockTime are not read, and on False every property keeps its earlier
	''' value.
	''' </summary>
	Public Function GetRecordLock(ByVal LockKey As String) As Boolean
		Dim LockSet As Boolean = False
		adoIMGRECLOCK.Connect(jmSQLSelectIMGRECLOCK, LockKey)
		If adoIMGRECLOCK.HasRows Then
			LockSet = True
			adoIMGRECLOCK.Read()
			propLockUserID = adoIMGRECLOCK.GetString("LOCKUSRID")
			propLockComputer = adoIMGRECLOCK.GetString("LOCKCOMPUTER")
			propLockDate = adoIMGRECLOCK.GetInteger("LOCKDATE").ToString
		End If
		Return LockSet
	End Function

	''' <summary>
	''' Removes every lock held by this user on this computer, whatever its key.
	''' </summary>
	Public Sub ClearUserLocks(ByVal UserID As String, ByVal ComputerName As String)
		adoIMGRECLOCK.Connect(jmSQLDeleteUserIMGRECLOCK, UserID, ComputerName)
	End Sub

	Sub New()
		adoIMGRECLOCK = New OBVOTIX.Connection.DataReader()
	End Sub

	'IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' The flag keeps a second Dispose from closing the reader again.
		If Me.disposedValue = False Then
			If disposing Then
				adoIMGRECLOCK.Close()
				adoIMGRECLOCK.Dispose()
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
