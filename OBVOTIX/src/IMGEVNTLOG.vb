' Each Insert call appends one row to GALIMG.IMGEVNTLOG, stamped with the current date and time
' from the GetAS400Date module. The class keeps no record state: SaveDate and SaveTime are
' refreshed just before each insert and bound by position alongside the caller's values.
Imports OBVOTIXSharedModules
Friend Class IMGEVNTLOG
    Implements IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Private adoIMGEVNTLOG As New OBVOTIX.Connection.DataReader
    Private SaveDate As String
    Private SaveTime As Short
    ''' <summary>
    ''' Thirteen columns bound in order; LOGDATE and LOGTIME come from SaveDate and SaveTime, and
    ''' all other columns come from Insert's arguments.
    ''' </summary>
    Private Const jmSQLInsertIMGEVNTLOG As String = "Insert into GALIMG.IMGEVNTLOG(GRPID,USRID,LOGDATE,LOGTIME,EVNTDESC," & _
            "IMGGRPID,CASEYEAR,CASETYPE,CASESEQNUM,MISCNAME,CLIENTNO,INVID,ACTION) " & _
            "VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?)"

    Private Sub UpdateSaveDateTimeVars()
        SaveDate = DateTimeFunctions.AsInteger(OBVOTIXSharedModules.GetAS400DateModule.GetAS400Date(), "yyyyMMdd").ToString
        SaveTime = DateTimeFunctions.GetTimeShortIntl(OBVOTIXSharedModules.GetAS400DateModule.GetAS400TimeStamp(Nothing))
    End Sub

    Public Sub Insert(ByVal prmGroupID As String, ByVal prmUserID As String, ByVal prmLogDesc As String, _
        ByVal prmImgGrpID As Integer, ByVal prmCaseYear As Short, ByVal prmCaseType As String, _
        ByVal prmCaseSequence As Integer, ByVal prmMiscName As String, ByVal prmClientNo As Integer, _
        ByVal prmInvID As Integer, ByVal prmLogAction As String)
        UpdateSaveDateTimeVars()
        adoIMGEVNTLOG.Connect(jmSQLInsertIMGEVNTLOG, prmGroupID, prmUserID, SaveDate, SaveTime, prmLogDesc, _
                                        prmImgGrpID, prmCaseYear, prmCaseType, prmCaseSequence, prmMiscName, _
                                        prmClientNo, prmInvID, prmLogAction)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub
#Region " IDisposable Support "
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Disposes the reader only on a first explicit dispose; unlike the other two classes here,
        ' it does not call Close first.
        If Not Me.disposedValue Then
            If disposing Then
                adoIMGEVNTLOG.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub
    ' This procedure added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
