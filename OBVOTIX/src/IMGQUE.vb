' Maintains rows of GALIMG.IMGQUE, each linking a DOCID and IMGGRPID to DOCFROM and DOCTO values,
' with a litigant ID and a creation stamp. Insert adds rows stamped with the current date and
' time, and Delete removes them by document and DOCTO value. The ExistInQue and DocsInQue methods
' only test whether matching rows exist. All statements run on the one reader, adoIMGQUE, and each
' check reads HasRows straight after its own query.
Imports OBVOTIXSharedModules
Friend Class IMGQUE
    Implements IDisposable
    Private adoIMGQUE As New OBVOTIX.Connection.DataReader
    Private disposedValue As Boolean = False

    Private propDocID As Integer
    Private propImgGrpID As Integer
    Private propLitigantID As Integer
    Private propDocFrom As String
    Private propDocTo As String
    Private propCreatedDate As String
    Private propCreatedTime As String
    Private propCreateUserID As String
    Private SaveDate As String
    Private SaveTime As Short

    ''' <summary>
    ''' The column list starts with DOCTO rather than DOCID, and both Insert overloads bind their
    ''' arguments in this order.
    ''' </summary>
    Private Const jmSQLInsertIMGQUE As String = "Insert into GALIMG.IMGQUE(DOCTO,DOCID,IMGGRPID,LITID,DOCFROM," & _
      "CREATEDDATE,CREATEDTIME,CREATEDUSRID) " & _
      "VALUES(?,?,?,?,?,?,?,?)"
    ''' <summary>
    ''' Removes every row for that document and DOCTO value, whatever its image group or DOCFROM
    ''' value.
    ''' </summary>
    Private Const jmSQLDeleteIMGQUE As String = "Delete From GALIMG.IMGQUE Where DOCID = ? and DOCTO = ? "

    Public Property DocTo() As String
        Get
            Return propDocTo
        End Get
        Set(ByVal Value As String)
            propDocTo = Value
        End Set
    End Property
    Public Property DocID() As Integer
        Get
            Return propDocID
        End Get
        Set(ByVal Value As Integer)
            propDocID = Value
        End Set
    End Property
    Public Property ImgGrpID() As Integer
        Get
            Return propImgGrpID
        End Get
        Set(ByVal Value As Integer)
            propImgGrpID = Value
        End Set
    End Property
    Public Property LitigantID() As Integer
        Get
            Return propLitigantID
        End Get
        Set(ByVal Value As Integer)
            propLitigantID = Value
        End Set
    End Property
    Public Property DocFrom() As String
        Get
            Return propDocFrom
        End Get
        Set(ByVal Value As String)
            propDocFrom = Value
        End Set
    End Property
    Public Property CreatedDate() As String
        Get
            Return propCreatedDate
        End Get
        Set(ByVal Value As String)
            propCreatedDate = Value
        End Set
    End Property
    Public Property CreatedTime() As String
        Get
            Return propCreatedTime
        End Get
        Set(ByVal Value As String)
            propCreatedTime = Value
        End Set
    End Property
    Public Property CreatedUserID() As String
        Get
            Return propCreateUserID
        End Get
        Set(ByVal Value As String)
            propCreateUserID = Value
        End Set
    End Property
    Private Sub UpdateSaveDateTimeVars()
        SaveDate = DateTimeFunctions.AsInteger(OBVOTIXSharedModules.GetAS400DateModule.GetAS400Date(), "yyyyMMdd").ToString
        SaveTime = DateTimeFunctions.GetTimeShortIntl(OBVOTIXSharedModules.GetAS400DateModule.GetAS400TimeStamp(Nothing))
    End Sub
    ''' <summary>
    ''' Inserts from the properties; CreatedDate and CreatedTime are not used, because the stamp is
    ''' taken from the current time.
    ''' </summary>
    Public Function Insert() As Integer
        UpdateSaveDateTimeVars()
        adoIMGQUE.Connect(jmSQLInsertIMGQUE, propDocTo, propDocID, propImgGrpID,
            propLitigantID, propDocFrom, SaveDate, SaveTime, propCreateUserID)
        Return propDocID
    End Function
    Public Function Insert(ByVal prmDocTo As String, ByVal prmDocID As Integer, ByVal prmImgGrpID As Integer, ByVal prmLitigantID As Integer, ByVal prmDocFrom As String, ByVal prmUserID As String) As Integer
        UpdateSaveDateTimeVars()
        adoIMGQUE.Connect(jmSQLInsertIMGQUE, prmDocTo, prmDocID, prmImgGrpID,
            prmLitigantID, prmDocFrom, SaveDate, SaveTime, prmUserID)
        Return propDocID
    End Function
    ''' <summary>
    ''' Uses the DocID and DocTo properties as the key.
    ''' </summary>
    Public Sub Delete()
        adoIMGQUE.Connect(jmSQLDeleteIMGQUE, propDocID, propDocTo)
    End Sub
    Public Sub Delete(ByVal prmDocID As Integer, ByVal prmDocTo As String)
        adoIMGQUE.Connect(jmSQLDeleteIMGQUE, prmDocID, prmDocTo)
    End Sub
    ''' <summary>
    ''' True when the document in that image group has a row with DOCTO equal to prmDocTo;
    ''' ExistInQueFrom makes the same test against DOCFROM.
    ''' </summary>
    Public Function ExistInQue(ByVal prmDocTo As String, ByVal prmDocID As Integer, ByVal prmImgGrpID As Integer) As Boolean
        adoIMGQUE.Connect("Select DOCID from GALIMG.IMGQUE where DOCTO = ? and DOCID = ? and IMGGRPID = ?", prmDocTo, prmDocID, prmImgGrpID)
        Return adoIMGQUE.HasRows
    End Function
    Public Function ExistInQueFrom(ByVal prmDocFrom As String, ByVal prmDocID As Integer, ByVal prmImgGrpID As Integer) As Boolean
        adoIMGQUE.Connect("Select DOCID from GALIMG.IMGQUE where DOCFROM = ? and DOCID = ? and IMGGRPID = ?", prmDocFrom, prmDocID, prmImgGrpID)
        Return adoIMGQUE.HasRows
    End Function
    ''' <summary>
    ''' True when any row at all has this DOCTO value, across every document and group.
    ''' </summary>
    Public Function DocsInQueForGroup(ByVal prmImgGroup As String) As Boolean
        adoIMGQUE.Connect("Select * from GALIMG.IMGQUE where DOCTO = ?", _
           prmImgGroup)
        Return adoIMGQUE.HasRows
    End Function

    ''' <summary>
    ''' Narrows the DOCTO check to rows whose image group is linked in IMGCASE to the given case
    ''' year, type and sequence number; a group with several matching IMGCASE rows still yields True
    ''' just once.
    ''' </summary>
    Public Function DocsInQueForCase(ByVal prmImgGroup As String, ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer) As Boolean
        adoIMGQUE.Connect("Select IQ.DOCID from GALIMG.IMGQUE AS IQ " & _
            "JOIN GALIMG.IMGCASE AS IC ON IC.IMGGRPID = IQ.IMGGRPID " & _
            "where IQ.DOCTO = ? AND IC.CASEYEAR = ? AND IC.CASETYPE = ? AND IC.CASESEQNUM = ?", _
           prmImgGroup, prmCaseYear, prmCaseType, prmCaseSequence)
        Return adoIMGQUE.HasRows
    End Function

    ''' <summary>
    ''' Uses the same join, but matches IMGCASE.MISCNAME instead of the case numbers.
    ''' </summary>
    Public Function DocsInQueForMisc(ByVal prmImgGroup As String, ByVal prmMiscName As String) As Boolean
        adoIMGQUE.Connect("Select IQ.DOCID from GALIMG.IMGQUE AS IQ " & _
            "JOIN GALIMG.IMGCASE AS IC ON IC.IMGGRPID = IQ.IMGGRPID " & _
            "where IQ.DOCTO = ? AND IC.MISCNAME = ?", _
           prmImgGroup, prmMiscName)
        Return adoIMGQUE.HasRows
    End Function

    Public Sub New()
        MyBase.New()
    End Sub
#Region " IDisposable Support "
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Closes and disposes the reader on a first explicit dispose; the flag is set either way,
        ' so repeated calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                adoIMGQUE.Close()
                adoIMGQUE.Dispose()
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
