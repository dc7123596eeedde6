' Maps rows of GALIMG.IMGFLDR to an object that has one DataReader, created in the constructor and
' reused by every query the instance runs. The ID-taking constructor loads a row and turns its
' stored numeric dates and times into display strings. Insert and Update write either the
' properties or explicit parameters back, stamping the current date and time through
' UpdateSaveDateTimeVars first. Insert takes a fresh FLDRID from IMGSEQ and leaves it in FolderID.
' FolderExists and LoadFolderComboLit go through the GALIMG.IMGGRPFLDR join to find folders tied
' to an image group and a litigant.
Option Strict On
Option Explicit On
Imports OBVOTIX.Connection

Friend Class IMGFLDR : Implements IDisposable
    ''' <summary>
    ''' Each method calls Connect on this one reader, so a new query replaces whatever the previous
    ''' call left; results must be read before the next call on the same instance.
    ''' </summary>
    Private adoIMGFLDR As DataReader
    Private propFolderID As Integer
    Private propFolderDesc As String
    Private propSecured As String
    Private propCreatedDate As String
    Private propCreatedTime As String
    Private propCreatedUserID As String
    Private propModDate As String
    Private propModTime As String
    Private propModUserID As String

    ''' <summary>
    ''' Stamp values shared by Insert and Update: SaveDate is the current date as an eight-digit
    ''' yyyyMMdd string and SaveTime is a Short time value. Both are refreshed before each write.
    ''' </summary>
    Private SaveDate As String
    Private SaveTime As Short


    '********************************************************************************
    '*  Object Properties
    '********************************************************************************

    Public Property FolderID() As Integer
        Get
            FolderID = propFolderID
        End Get

        Set(ByVal Value As Integer)
            propFolderID = Value
        End Set
    End Property
    Public Property FolderDesc() As String
        Get
            FolderDesc = propFolderDesc
        End Get

        Set(ByVal Value As String)
            propFolderDesc = Value
        End Set
    End Property
    Public Property Secured() As String
        Get
            Secured = propSecured
        End Get

        Set(ByVal Value As String)
            propSecured = Value
        End Set
    End Property
    Public Property CreatedDate() As String
        Get
            CreatedDate = propCreatedDate
        End Get

        Set(ByVal Value As String)
            propCreatedDate = Value
        End Set
    End Property
    Public Property CreatedTime() As String
        Get
            CreatedTime = propCreatedTime
        End Get

        Set(ByVal Value As String)
            propCreatedTime = Value
        End Set
    End Property
    Public Property CreatedUserID() As String
        Get
            CreatedUserID = propCreatedUserID
        End Get

        Set(ByVal Value As String)
            propCreatedUserID = Value
        End Set
    End Property
    Public Property ModDate() As String
        Get
            ModDate = propModDate
        End Get

        Set(ByVal Value As String)
            propModDate = Value
        End Set
    End Property
    Public Property ModTime() As String
        Get
            ModTime = propModTime
        End Get

        Set(ByVal Value As String)
            propModTime = Value
        End Set
    End Property
    Public Property ModUserID() As String
        Get
            ModUserID = propModUserID
        End Get

        Set(ByVal Value As String)
            propModUserID = Value
        End Set
    End Property

    '********************************************************************************
    '*  Database related
    '********************************************************************************
    Private Const jmSQLSelectOneIMGFLDR As String = "Select IF.FLDRID From GALIMG.IMGFLDR as IF JOIN GALIMG.IMGGRPFLDR as IGF on IGF.FLDRID = IF.FLDRID  Where IGF.IMGGRPID = ? And IF.FLDRDESC = ? And IGF.LITID = ?"
    Private Const jmSQLSelectIMGFLDR As String = "Select * From GALIMG.IMGFLDR Where FLDRID= ?"
    Private Const jmSQLInsertIMGFLDR As String = "Insert into GALIMG.IMGFLDR(FLDRID,FLDRDESC,SECURED,CREATEDDATE,CREATEDTIME,CREATEDUSRID,MODDATE,MODTIME,MODUSRID) VALUES(?,?,?,?,?,?,?,?,?)"
    Private Const jmSQLUpdateIMGFLDR As String = "Update GALIMG.IMGFLDR set FLDRDESC = ?, SECURED = ?, MODDATE = ?, MODTIME = ?, MODUSRID = ? Where FLDRID= ?"
    Private Const jmSQLDeleteIMGFLDR As String = "Delete From GALIMG.IMGFLDR Where FLDRID = ?"

    '*********************************************************************************
    '*   Purpose: Populates the date and time saved fields with current data
    '*********************************************************************************
    Private Sub UpdateSaveDateTimeVars()
        ' Format the date fields and repopulate table fields
        SaveDate = DateTimeFunctions.AsInteger(GetAS400Date(), "yyyyMMdd").ToString
        SaveTime = DateTimeFunctions.GetTimeShortIntl(GetAS400TimeStamp(Nothing))
    End Sub

    ''' <summary>
    ''' Asks IMGSEQ for the next FLDRID value and disposes the sequence object before returning the
    ''' number.
    ''' </summary>
    Private Function GetNewFolderID() As Integer
        Dim imgSeq As New IMGSEQ
        GetNewFolderID = imgSeq.GetNextSequence("FLDRID")
        imgSeq.Dispose()
    End Function

    '********************************************************************************
    '*  Insert a new IMGFLDR rec
    '********************************************************************************
    Public Sub Insert()
        ' The same date and time go into both the created and the modified columns, and the
        ' creating user is also written as the modifying user.
        UpdateSaveDateTimeVars()

        ' Any FolderID set before the call is overwritten; afterwards FolderID holds the new key,
        ' which is how the caller learns it.
        propFolderID = GetNewFolderID()
        adoIMGFLDR.Connect(jmSQLInsertIMGFLDR, propFolderID, propFolderDesc, propSecured, SaveDate, SaveTime, propCreatedUserID, SaveDate, SaveTime, propCreatedUserID)
    End Sub
    '********************************************************************************
    '*  Insert a new IMGFLDR rec
    '********************************************************************************
    Public Sub Insert(prmFolderName As String, prmSecured As String, prmUserID As String)
        UpdateSaveDateTimeVars()

        propFolderID = GetNewFolderID()
        ' Only propFolderID changes here; FolderDesc, Secured and the user properties keep their
        ' old values, although the row takes the parameters.
        adoIMGFLDR.Connect(jmSQLInsertIMGFLDR, propFolderID, prmFolderName, prmSecured, SaveDate, SaveTime, prmUserID, SaveDate, SaveTime, prmUserID)
    End Sub
    '********************************************************************************
    '*  Update an existing IGMFLDR
    '********************************************************************************
    Public Sub Update()
        UpdateSaveDateTimeVars()
        ' Touches only the description, the secured flag and the modified stamp; the created
        ' columns stay as inserted. The row is chosen by propFolderID, and the user comes from
        ' ModUserID.
        adoIMGFLDR.Connect(jmSQLUpdateIMGFLDR, propFolderDesc, propSecured, SaveDate, SaveTime, propModUserID, propFolderID)
    End Sub
    '********************************************************************************
    '*  Update an existing IGMFLDR
    '********************************************************************************
    Public Sub Update(prmFolderID As Integer, prmFolderName As String, prmSecured As String, prmUserID As String)
        UpdateSaveDateTimeVars()
        ' FLDRID is passed last because the WHERE placeholder comes after the five SET
        ' placeholders.
        adoIMGFLDR.Connect(jmSQLUpdateIMGFLDR, prmFolderName, prmSecured, SaveDate, SaveTime, prmUserID, prmFolderID)
    End Sub
    '********************************************************************************
    '*  Delete the current IMGFLDR rec
    '********************************************************************************
    Public Sub [Delete]()
        ' Removes only the IMGFLDR row with the current FolderID; nothing here touches
        ' GALIMG.IMGGRPFLDR.
        adoIMGFLDR.Connect(jmSQLDeleteIMGFLDR, propFolderID)
    End Sub
    '********************************************************************************
    '*  Delete an IMGFLDR rec
    '********************************************************************************
    Public Sub [Delete](prmFolderID As Integer)
        adoIMGFLDR.Connect(jmSQLDeleteIMGFLDR, prmFolderID)
    End Sub
    '********************************************************************************
    '*  Check to see if a specific folder already exists for an imgGrp
    '********************************************************************************
    Public Function FolderExists(prmImgGrpID As Integer, prmFolderName As String, prmLitigantID As Integer) As Boolean
        ' True only when some folder matches all three values: image group, exact description and
        ' litigant. The number of matches is not checked.
        adoIMGFLDR.Connect(jmSQLSelectOneIMGFLDR, prmImgGrpID, prmFolderName, prmLitigantID)
        ' HasRows is read right after Connect, before any Read, so no row data is consumed.
        FolderExists = adoIMGFLDR.HasRows
    End Function
    '********************************************************************************
    '*  Load all IMGFLDR folders associated with the ImgGrpID and LitigantID
    '********************************************************************************
    Public Sub LoadFolderComboLit(ByVal cbo As System.Windows.Forms.ComboBox, prmImgGrpID As Integer, prmLitigantID As Integer)
        ' Descriptions are appended in the order returned. The combo box is not cleared first, so
        ' a second call adds the same names again.
        adoIMGFLDR.Connect("Select IF.FLDRDESC From GALIMG.IMGFLDR as IF JOIN GALIMG.IMGGRPFLDR as IGF on IGF.FLDRID = IF.FLDRID Where IGF.IMGGRPID = ? and IGF.LITID = ?", prmImgGrpID, prmLitigantID)

        While adoIMGFLDR.Read
            cbo.Items.Add(adoIMGFLDR.GetString("FLDRDESC"))
        End While
    End Sub
    '********************************************************************************
    '*  Gets the name of the folder based on the FoldID Passed 
    '********************************************************************************
    Public Function GetFolderName(prmFldrID As Integer) As String
        Dim FldrName As String
        ' Stays empty when no row has this FLDRID.
        FldrName = String.Empty
        adoIMGFLDR.Connect(jmSQLSelectIMGFLDR, prmFldrID)
        If adoIMGFLDR.HasRows Then
            ' Only the first returned row is read.
            adoIMGFLDR.Read()
            FldrName = adoIMGFLDR.GetString("FLDRDESC")
        End If
        Return FldrName

    End Function

    '********************************************************************************
    '*  SUB NEW for IMGFLDR
    '********************************************************************************
    Public Sub New()
        ' The properties stay Nothing or 0 until assigned, so Insert() writes whatever the caller
        ' has set.
        adoIMGFLDR = New DataReader
    End Sub
    '********************************************************************************
    '*  SUB NEW for IMGFLDR
    '********************************************************************************
    Public Sub New(prmFolderID As Integer)

        adoIMGFLDR = New DataReader
        ' The key is stored before the query, so FolderID keeps the requested value even if no row
        ' exists, and the other properties then stay Nothing.
        propFolderID = prmFolderID
        adoIMGFLDR.Connect(jmSQLSelectIMGFLDR, propFolderID)

        ' If several rows came back, each would overwrite the one before, leaving the final row's
        ' values.
        While adoIMGFLDR.Read
            propFolderDesc = adoIMGFLDR.GetString("FLDRDESC")
            propSecured = adoIMGFLDR.GetString("SECURED")
            ' Stored dates are integers, fetched through the reader's indexer and converted with
            ' CInt, then formatted as MM/dd/yyyy text using the ####/##/## mask. Stored times go
            ' through GetIntlAsStandard and are kept as strings.
            propCreatedDate = GetIntegerAsDate(CInt(adoIMGFLDR("CREATEDDATE")), "####/##/##", "MM/dd/yyyy", False)
            propCreatedTime = GetIntlAsStandard(adoIMGFLDR.GetShort("CREATEDTIME")).ToString
            propCreatedUserID = adoIMGFLDR.GetString("CREATEDUSRID")
            propModDate = GetIntegerAsDate(CInt(adoIMGFLDR("MODDATE")), "####/##/##", "MM/dd/yyyy", False)
            propModTime = GetIntlAsStandard(adoIMGFLDR.GetShort("MODTIME")).ToString
            propModUserID = adoIMGFLDR.GetString("MODUSRID")
        End While
    End Sub

    'IDisposable
    Private DisposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Closes and disposes the reader only when called with True. DisposedValue is set either way,
    ''' so later calls do nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal prmDisposing As Boolean)
        If Not Me.DisposedValue Then
            If prmDisposing Then
                adoIMGFLDR.Close()
                adoIMGFLDR.Dispose()
            End If
        End If
        Me.DisposedValue = True
    End Sub
#Region " IDisposable Support "
    'Do not change or add Overridable to these methods.
    'Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
