Imports OBVOTIX.Connection

Class IMGSEQ
	Implements IDisposable

#Region "Private Declarations"
	Private adoIMGSEQ As OBVOTIX.Connection.DataReader

#End Region

	''' <summary>
	''' Reads SEQNUM under FOR UPDATE, adds one and writes it back. A NULL SEQNUM is read as 0,
	''' so it yields and stores 1. When no SEQID row exists, the function returns 0 and writes nothing.
	''' </summary>
	Public Function GetNextSequence(ByVal prmSequence As String) As Integer
		adoIMGSEQ.Connect("Select IfNull(SEQNUM,0) As MAXKEYNUM From " &
		  "GALIMG.IMGSEQ Where " & "SEQID = ? For Update Of SEQNUM", prmSequence)
		If adoIMGSEQ.HasRows Then
			adoIMGSEQ.Read()
			Dim LastKeyNum As Integer = adoIMGSEQ.GetInteger("MAXKEYNUM")
			GetNextSequence = LastKeyNum + 1
			' Example: SEQNUM 41 returns 42 and stores 42, only where SEQNUM still equals 41.
			adoIMGSEQ.Connect("Update GALIMG.IMGSEQ set SEQNUM = ?" &
			  " Where SEQID = ? and IfNull(SEQNUM,0) = ?", GetNextSequence, _
			  prmSequence, LastKeyNum)
		End If
	End Function

#Region " IDisposable Support "
	'IDisposable
	Private DisposedValue As Boolean	 ' To detect redundant calls

	Sub New()
		adoIMGSEQ = New DataReader()
	End Sub

	Protected Overridable Sub Dispose(ByVal prmDisposing As Boolean)
		If Not Me.DisposedValue Then
			If prmDisposing Then
				' Free other state (managed objects).
				adoIMGSEQ.Close()
				adoIMGSEQ.Dispose()
				adoIMGSEQ = Nothing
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
