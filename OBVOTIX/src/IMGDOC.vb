' Maps one row of GALIMG.IMGDOC to properties and writes it back through a single reused
' DataReader, adoIMGDOC, whose Connect call runs each parameterised statement. The DocID
' constructor loads a row and looks up the filing type's secure flag, while the parameterless
' constructor starts an empty record. A new document is created in two steps: GetNewDocID inserts
' a placeholder row under the next IMGSEQ value, then SaveTheDocument overwrites that row with the
' full update statement. The other methods change one group of columns for a given DocID, and most
' first refresh SaveDate and SaveTime so they can stamp MODDATE and MODTIME.
Imports OBVOTIXImagingViewer
Imports OBVOTIXSharedModules
Friend Class IMGDOC
    Implements IDisposable
    Private DisposedValue As Boolean = False        ' To detect redundant calls
    ''' <summary>
    ''' Every query and command in the class runs through this one reader, so a method that reads
    ''' rows, such as the constructor or GetImgGrpID, uses its result before the next Connect call.
    ''' </summary>
    Private adoIMGDOC As New OBVOTIX.Connection.DataReader

    Private propDocID As Integer
    Private propDocDesc As String
    ''' <summary>
    ''' Raw CREATEDDATE value that only the DocID constructor sets; it stays 0 on a new object,
    ''' which matters to GetNewDocID when CopyDoc is True.
    ''' </summary>
    Private propCreateDateAsInteger As Integer
    Private propCreatedDate As String
    Private propCreatedTime As String
    ''' <summary>
    ''' Raw CREATEDTIME value kept beside the formatted propCreatedTime for the same copy path.
    ''' </summary>
    Private propCreateTimeAsShort As Short
    Private propCreateUsrID As String
    Private propStoredType As String
    Private propModDate As String
    Private propModTime As String
    Private propModUsrID As String
    Private propGroupID As String
    Private propSecured As String
    Private propEncrypted As String
    Private propBatch As String
    Private propCheckSum As String
    Private propDocPages As Integer
    Private propDocType As Short
    Private propFileSize As Long
    Private propTXTFile As String
    Private propDeleted As String

    ''' <summary>
    ''' This field and propFSModTime are loaded by the constructor but written only by
    ''' UpdateModified, never by Insert or Update.
    ''' </summary>
    Private propFSFileSize As Long
    Private propFSModTime As Long
    Private propEFiled As String
    Private propFiledDate As Integer
    Private propParty As String
    Private propExhibitNum As String
    Private propExpunged As String
    Private propSBMKEY As Integer
    Private propFilingType As Short
    ''' <summary>
    ''' Left Nothing unless the constructor finds a valid filing type.
    ''' </summary>
    Private propFilingTypeSecure As String
    Private propAnnotation As String
    Private propRedacted As String
    ''' <summary>
    ''' Scratch stamp shared by every write: UpdateSaveDateTimeVars fills it with the yyyyMMdd date
    ''' as text and SaveTime with a Short from GetTimeShortIntl, and GetNewDocID's copy path fills
    ''' both from the loaded created values instead.
    ''' </summary>
    Private SaveDate As String
    Private SaveTime As Short

    ''' <summary>
    ''' Unless ShowDeleted is True, the constructor appends a DELETED = 'N' condition to this text,
    ''' so soft-deleted rows are not found.
    ''' </summary>
    Private Const jmSQLSelectIMGDOC As String = "Select * From GALIMG.IMGDOC as I " & _
        "Where I.DOCID = ? "
    ''' <summary>
    ''' Placeholder row written by GetNewDocID, with 28 columns bound by position to that method's
    ''' argument list, so adding a column means changing both places in the same order.
    ''' </summary>
    Private Const jmSQLInsertIMGDOC As String = "Insert into GALIMG.IMGDOC(DOCID,DOCDESC,STOREDTYPE,SECURED,ENCRYPTED," & _
        "CREATEDDATE,CREATEDTIME,CREATEDUSRID,MODDATE,MODTIME,MODUSRID,GRPID,BATCH,CHECKSUM,DOCPAGES,DOCTYPE,FILESIZE," & _
        "FSMODTIME,FSFILESIZE,EFILED,DATEFILED,EXPARTY,EXHIBIT,TXTFILE,SEALED,EXPUNGED,SBMKEY,FILINGTYPE) " & _
        "VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

    ' The Secured field is saved with the update
    Private Const jmSQLUpdateIMGDOC As String = "Update GALIMG.IMGDOC set DOCDESC = ?, STOREDTYPE = ?, MODDATE = ?, " & _
        "MODTIME = ?, MODUSRID = ?, GRPID = ?, SECURED=?, ENCRYPTED = ?," & _
        "BATCH = ?, CHECKSUM = ?, DOCPAGES = ?, DOCTYPE = ?, FILESIZE = ?, EFILED = ?," & _
        "DATEFILED = ?,EXPARTY = ?,EXHIBIT = ?, TXTFILE = ?, SEALED = ?, " & _
        "EXPUNGED = ?, SBMKEY = ?, FILINGTYPE = ?, ANNOT = ?, REDACT = ? " & _
        "Where DOCID = ?"
    ''' <summary>
    ''' Removes the row outright, whereas MarkDeleted only flags it.
    ''' </summary>
    Private Const jmSQLDeleteIMGDOC As String = "Delete From GALIMG.IMGDOC Where DOCID = ? "
    ''' <summary>
    ''' Used by the UpdateModified overload that takes a page count; jmSQLUpdateModIMGDOC2 is the
    ''' same statement without DOCPAGES.
    ''' </summary>
    Private Const jmSQLUpdateModIMGDOC As String = "Update GALIMG.IMGDOC set MODDATE = ?, MODTIME = ?, MODUSRID = ?, " & _
        "CHECKSUM = ?, BATCH = ?, DOCPAGES = ?, FILESIZE=?, FSMODTIME = ?, FSFILESIZE = ? " & _
        "Where DOCID = ?"
    Private Const jmSQLUpdateModIMGDOC2 As String = "Update GALIMG.IMGDOC set MODDATE = ?, MODTIME = ?, MODUSRID = ?, " & _
        "CHECKSUM = ?, BATCH = ?, FILESIZE = ?, FSMODTIME = ?, FSFILESIZE = ? " & _
        "Where DOCID = ?"
    Private Const jmSQLUpdateBatchIMGDOC As String = "Update GALIMG.IMGDOC set BATCH = ?,MODDATE = ?, MODTIME = ?, MODUSRID = ? " & _
       "Where DOCID = ?"
    Private Const jmSQLUpdatePagesIMGDOC As String = "Update GALIMG.IMGDOC set DOCPAGES = ? " & _
       "Where DOCID = ?"

    ''' <summary>
    ''' MarkDeleted writes 'Y' and RestoreDeleted writes 'N'; this decides whether the default DocID
    ''' constructor finds the row.
    ''' </summary>
    Private Const jmSQLUpdateDeleteIMGDOC As String = "Update GALIMG.IMGDOC SET DELETED = ?, MODDATE = ?, MODTIME = ?, " & _
     "MODUSRID = ? WHERE DOCID = ?"
    'The TxtFile field holds the filename of the TxT File for every record
    'instead of querying the audit log file and only displaying the first values of the TxtFile field
    Private Const jmSQLUpdateTxtFile As String = "Update GALIMG.IMGDOC set TXTFILE = ? Where DocID =?"
    'The Redact field is saved so users can see if a document is redacted
    Private Const jmSQLUpdateRedactFlag As String = "Update GALIMG.IMGDOC set REDACT = ? Where DocID =?"
    'The Annot field is saved so users can see if a document has an annotation applied
    Private Const jmSQLUpdateAnnotFlag As String = "Update GALIMG.IMGDOC set ANNOT = ? Where DocID =?"

    Public Property DocID() As Integer
        Get
            Return propDocID
        End Get
        Set(ByVal Value As Integer)
            propDocID = Value
        End Set
    End Property
    Public Property DocDesc() As String
        Get
            Return propDocDesc
        End Get
        Set(ByVal Value As String)
            propDocDesc = Value
        End Set
    End Property
    Public Property StoredType() As String
        Get
            Return propStoredType
        End Get
        Set(ByVal Value As String)
            propStoredType = Value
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
    ''' <summary>
    ''' Only the constructor sets this, from CREATEDDATE; GetNewDocID with CopyDoc writes it back as
    ''' the new row's created date.
    ''' </summary>
    Public ReadOnly Property CreateDateAsInteger() As Integer
        Get
            Return propCreateDateAsInteger
        End Get
    End Property
    Public Property CreatedTime() As String
        Get
            Return propCreatedTime
        End Get
        Set(ByVal Value As String)
            propCreatedTime = Value
        End Set
    End Property
    ''' <summary>
    ''' Set only by the constructor and copied into the new row's CREATEDTIME by GetNewDocID when
    ''' CopyDoc is True.
    ''' </summary>
    Public ReadOnly Property CreatedTimeAsShort() As Short
        Get
            Return propCreateTimeAsShort
        End Get
    End Property
    Public Property CreatedUserID() As String
        Get
            Return propCreateUsrID
        End Get
        Set(ByVal Value As String)
            propCreateUsrID = Value
        End Set
    End Property
    ''' <summary>
    ''' Formatted for display by the constructor; writes take the modification stamp from SaveDate
    ''' and SaveTime, so setting this property does not change what is stored.
    ''' </summary>
    Public Property ModDate() As String
        Get
            Return propModDate
        End Get
        Set(ByVal Value As String)
            propModDate = Value
        End Set
    End Property
    Public Property ModTime() As String
        Get
            Return propModTime
        End Get
        Set(ByVal Value As String)
            propModTime = Value
        End Set
    End Property
    ''' <summary>
    ''' MarkDeleted() writes this value as MODUSRID; Insert and Update do not read it.
    ''' </summary>
    Public Property ModUserID() As String
        Get
            Return propModUsrID
        End Get
        Set(ByVal Value As String)
            propModUsrID = Value
        End Set
    End Property
    Public Property GroupID() As String
        Get
            Return propGroupID
        End Get
        Set(ByVal Value As String)
            propGroupID = Value
        End Set
    End Property
    Public Property Secured() As String
        Get
            Return propSecured
        End Get
        Set(ByVal Value As String)
            propSecured = Value
        End Set
    End Property
    Public Property Encrypted() As String
        Get
            Return propEncrypted
        End Get
        Set(ByVal Value As String)
            propEncrypted = Value
        End Set
    End Property
    Public Property Batch() As String
        Get
            Return propBatch
        End Get
        Set(ByVal Value As String)
            propBatch = Value
        End Set
    End Property
    Public Property CheckSum() As String
        Get
            Return propCheckSum
        End Get
        Set(ByVal Value As String)
            propCheckSum = Value
        End Set
    End Property
    Public Property DocPages() As Integer
        Get
            Return propDocPages
        End Get
        Set(ByVal Value As Integer)
            propDocPages = Value
        End Set
    End Property
    Public Property DocType() As Short
        Get
            Return propDocType
        End Get
        Set(ByVal Value As Short)
            propDocType = Value
        End Set
    End Property
    Public Property FileSize() As Long
        Get
            Return propFileSize
        End Get
        Set(ByVal value As Long)
            propFileSize = value
        End Set
    End Property
    ''' <summary>
    ''' Loaded for display only; Insert and Update never write DELETED, which changes only through
    ''' MarkDeleted and RestoreDeleted.
    ''' </summary>
    Public Property Deleted() As String
        Get
            Return propDeleted
        End Get
        Set(ByVal Value As String)
            propDeleted = Value
        End Set
    End Property

    Public Property FSFileSize() As Long
        Get
            Return propFSFileSize
        End Get
        Set(ByVal Value As Long)
            propFSFileSize = Value
        End Set
    End Property
    Public Property FSModTime() As Long
        Get
            Return propFSModTime
        End Get
        Set(ByVal Value As Long)
            propFSModTime = Value
        End Set
    End Property
    Public Property EFiled() As String
        Get
            Return propEFiled
        End Get
        Set(ByVal Value As String)
            propEFiled = Value
        End Set
    End Property
    Public Property FiledDate() As Integer
        Get
            Return propFiledDate
        End Get
        Set(ByVal Value As Integer)
            propFiledDate = Value
        End Set
    End Property
    Public Property Party() As String
        Get
            Return propParty
        End Get
        Set(ByVal Value As String)
            propParty = Value
        End Set
    End Property
    Public Property ExhibitNum() As String
        Get
            Return propExhibitNum
        End Get
        Set(ByVal Value As String)
            propExhibitNum = Value
        End Set
    End Property
    Public Property TXTFile() As String
        Get
            Return propTXTFile
        End Get
        Set(ByVal Value As String)
            propTXTFile = Value
        End Set
    End Property
    Public Property Expunged() As String
        Get
            Return propExpunged
        End Get
        Set(ByVal Value As String)
            propExpunged = Value
        End Set
    End Property
    Public Property SBMKEY() As Integer
        Get
            Return propSBMKEY
        End Get
        Set(ByVal Value As Integer)
            propSBMKEY = Value
        End Set
    End Property
    Public Property FilingType() As Short
        Get
            Return propFilingType
        End Get
        Set(ByVal Value As Short)
            propFilingType = Value
        End Set
    End Property
    Public ReadOnly Property FilingTypeSecure() As String
        Get
            Return propFilingTypeSecure
        End Get
    End Property
    Public Property Redacted() As String
        Get
            Return propRedacted
        End Get
        Set(ByVal Value As String)
            propRedacted = Value
        End Set
    End Property


    Public Property Annotation() As String
        Get
            Return propAnnotation
        End Get
        Set(ByVal Value As String)
            propAnnotation = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs on its own reader, which leaves adoIMGDOC untouched; returns an empty string when no
    ''' IMGFILECODES row matches, and only the first matching row is read.
    ''' </summary>
    Private Function GetFilingTypeSecureFlag(ByVal prmFilingTypeCode As Short) As String
        Dim response As String = String.Empty
        Dim adoIMGFILECODES As New OBVOTIX.Connection.DataReader
        adoIMGFILECODES.Connect("Select SECURE from GALIMG.IMGFILECODES where EVTCOD = ?", prmFilingTypeCode)
        If adoIMGFILECODES.HasRows Then
            adoIMGFILECODES.Read()
            response = adoIMGFILECODES.GetString("SECURE")
        End If
        adoIMGFILECODES.Dispose()
        Return response
    End Function
    ''' <summary>
    ''' Both values come from the GetAS400Date module: the date as a yyyyMMdd number turned into
    ''' text, and the time as a Short from GetTimeShortIntl.
    ''' </summary>
    Private Sub UpdateSaveDateTimeVars()
        SaveDate = DateTimeFunctions.AsInteger(OBVOTIXSharedModules.GetAS400DateModule.GetAS400Date(), "yyyyMMdd").ToString
        SaveTime = DateTimeFunctions.GetTimeShortIntl(OBVOTIXSharedModules.GetAS400DateModule.GetAS400TimeStamp(Nothing))
    End Sub
    ''' <summary>
    ''' When DocID is still 0, GetNewDocID first inserts a placeholder row and sets propDocID, so a
    ''' new record has a row for the update to overwrite. DocDesc must not be Nothing, because
    ''' ToUpper is called on it.
    ''' </summary>
    Private Sub SaveTheDocument()
        UpdateSaveDateTimeVars()
        If propDocID = 0 Then
            propDocID = GetNewDocID()
        End If
        ' Arguments must follow jmSQLUpdateIMGDOC exactly: MODUSRID receives propCreateUsrID,
        ' SEALED receives the literal 'N', and DOCID comes last for the WHERE clause.
        adoIMGDOC.Connect(jmSQLUpdateIMGDOC, propDocDesc.ToUpper, propStoredType, SaveDate, SaveTime, _
            propCreateUsrID, propGroupID, propSecured, propEncrypted, propBatch, _
            propCheckSum, propDocPages, propDocType, propFileSize, propEFiled, _
            propFiledDate, propParty, propExhibitNum, propTXTFile, "N", _
            propExpunged, propSBMKEY, propFilingType, propAnnotation, propRedacted, _
            propDocID)
    End Sub
    ''' <summary>
    ''' Takes the next DOCID value from IMGSEQ and inserts a placeholder row with empty text, 'N'
    ''' flags and zero counts; a failed insert is caught and retried with a fresh sequence value.
    ''' Error handling on the shared database is set to ReturnErrorText for the loop and back to
    ''' None afterwards, and the reserved ID is both stored in propDocID and returned.
    ''' </summary>
    Public Function GetNewDocID(Optional ByVal CopyDoc As Boolean = False) As Integer
        Dim intDocID As Integer
        Dim blnDone As Boolean = False
        Dim ErrCount As Integer = 0
        With New IMGSEQ
            adoIMGDOC.ActiveDatabase.ErrorHandling = OBVOTIX.Connection.Database.ErrorHandlingOption.ReturnErrorText
            Do While Not blnDone
                Try
                    intDocID = .GetNextSequence("DOCID")
                    ' With CopyDoc, the created date and time already on the object (as loaded,
                    ' yyyyMMdd and HHmm) are used instead of the current moment.
                    If CopyDoc Then
                        ' On an object not loaded by the DocID constructor this value is 0, and
                        ' that 0 is written as the created date.
                        SaveDate = propCreateDateAsInteger.ToString
                        SaveTime = propCreateTimeAsShort
                    Else
                        UpdateSaveDateTimeVars()
                    End If
                    ' MODDATE and MODTIME start at 0 and DOCTYPE starts at 1, and the creator ID
                    ' fills both CREATEDUSRID and MODUSRID.
                    adoIMGDOC.Connect(jmSQLInsertIMGDOC, intDocID, _
                                "", _
                                "", "N", "N", _
                                SaveDate, SaveTime, propCreateUsrID, _
                                0, 0, _
                                propCreateUsrID, _
                                "", _
                                "N", 0, _
                                0, 1, _
                                0, 0, _
                                0, "N", _
                                0, "", _
                                "", "N", "N", "N", 0, 0)
                    blnDone = True
                Catch ex As Exception
                    ErrCount += 1
                    ' Stops trying once ErrCount reaches 21, and then throws below.
                    If ErrCount > 20 Then Exit Do
                    intDocID = .GetNextSequence("DOCID")
                End Try
            Loop
            ' The mode is reset before the possible throw below, so a failure does not leave the
            ' shared database returning error text.
            adoIMGDOC.ActiveDatabase.ErrorHandling = OBVOTIX.Connection.Database.ErrorHandlingOption.None
            .Dispose()
            ' When this throws, propDocID keeps whatever value it held before the call.
            If Not blnDone Then Throw New InvalidOperationException("No new DOCID could be reserved.")
            propDocID = intDocID
        End With
        Return intDocID
    End Function
    ''' <summary>
    ''' Saves the properties already set on the object; if DocID is nonzero, that row is updated and
    ''' no new ID is reserved.
    ''' </summary>
    Public Function Insert() As Integer
        SaveTheDocument()
        Return propDocID
    End Function
    ''' <summary>
    ''' Copies the arguments into the fields and saves through SaveTheDocument. DocID, Annotation
    ''' and Redacted are not among the arguments, so whatever the object already holds for them is
    ''' written, and a nonzero DocID means the existing row is overwritten.
    ''' </summary>
    Public Function Insert(ByVal prmDocDesc As String, ByVal prmStoredType As String, ByVal prmUserID As String, _
        ByVal prmGroupID As String, ByVal prmSecured As String, ByVal prmEncrypted As String, ByVal prmBatch As String, _
        ByVal prmCheckSum As String, ByVal prmDocPages As Integer, ByVal prmDocType As Short, ByVal prmFileSize As Long, _
        ByVal prmEFiled As String, ByVal prmFiledDate As Integer, ByVal prmParty As String, ByVal prmExhibitNum As String, _
        ByVal prmTXTFile As String, ByVal prmExpunged As String, ByVal prmSBMKEY As Integer, _
        ByVal prmFilingType As Short) As Integer
        propDocDesc = prmDocDesc
        propStoredType = prmStoredType
        propSecured = prmSecured
        propEncrypted = prmEncrypted
        propCreateUsrID = prmUserID
        propGroupID = prmGroupID
        propBatch = prmBatch
        propCheckSum = prmCheckSum
        propDocPages = prmDocPages
        propDocType = prmDocType
        propFileSize = prmFileSize
        propEFiled = prmEFiled
        propFiledDate = prmFiledDate
        propParty = prmParty
        propExhibitNum = prmExhibitNum
        propTXTFile = prmTXTFile
        propExpunged = prmExpunged
        propSBMKEY = prmSBMKEY
        propFilingType = prmFilingType
        SaveTheDocument()
        Return propDocID
    End Function
    ''' <summary>
    ''' Runs the same statement as SaveTheDocument but never reserves an ID, so when DocID is 0 the
    ''' update targets DOCID 0.
    ''' </summary>
    Public Sub Update()
        UpdateSaveDateTimeVars()
        adoIMGDOC.Connect(jmSQLUpdateIMGDOC, propDocDesc.ToUpper, propStoredType, SaveDate, SaveTime, _
            propCreateUsrID, propGroupID, propSecured, propEncrypted, propBatch, _
            propCheckSum, propDocPages, propDocType, propFileSize, propEFiled, _
            propFiledDate, propParty, propExhibitNum, propTXTFile, "N", _
            propExpunged, propSBMKEY, propFilingType, propAnnotation, propRedacted, _
            propDocID)
    End Sub
    ''' <summary>
    ''' Writes the arguments straight to the row named by prmDocID and leaves the object's fields
    ''' untouched. The signature takes prmFileDate before prmEFiled, the reverse of Insert's order,
    ''' while the binding order stays EFILED then DATEFILED.
    ''' </summary>
    Public Sub Update(ByVal prmDocID As Integer, ByVal prmDOCDESC As String, ByVal prmStoredType As String, _
        ByVal prmUserID As String, ByVal prmGroupID As String, ByVal prmSecured As String, ByVal prmEncrypted As String, ByVal prmBatch As String, _
        ByVal prmCheckSum As String, ByVal prmDocPages As Integer, ByVal prmDocType As Short, ByVal prmFileSize As Long, _
        ByVal prmFileDate As Integer, ByVal prmEFiled As String, ByVal prmParty As String, ByVal prmExhibitNum As String, _
        ByVal prmTXTFile As String, ByVal prmExpunged As String, ByVal prmSBMKEY As Integer, _
        ByVal prmFilingType As Short, ByVal prmAnnot As String, ByVal prmRedact As String)
        UpdateSaveDateTimeVars()
        adoIMGDOC.Connect(jmSQLUpdateIMGDOC, prmDOCDESC.ToUpper, prmStoredType, SaveDate, SaveTime, prmUserID, _
             prmGroupID, prmSecured, prmEncrypted, prmBatch, prmCheckSum, _
             prmDocPages, prmDocType, prmFileSize, prmEFiled, _
             prmFileDate, prmParty, prmExhibitNum, prmTXTFile, "N", _
             prmExpunged, prmSBMKEY, prmFilingType, prmAnnot, prmRedact, prmDocID)
    End Sub
    ''' <summary>
    ''' Stamps the modification date, time and user, and replaces the checksum, batch, page count
    ''' and both size values. The signature takes prmFSFileSize before prmFSModTime, but they are
    ''' bound in the SQL's FSMODTIME, FSFILESIZE order.
    ''' </summary>
    Public Sub UpdateModified(ByVal prmUserID As String, ByVal prmDocID As Integer, _
        ByVal prmCheckSum As String, ByVal prmBatch As String, ByVal prmPages As Integer, _
        ByVal prmFileSize As Long, ByVal prmFSFileSize As Long, _
        ByVal prmFSModTime As Long)
        UpdateSaveDateTimeVars()
        adoIMGDOC.Connect(jmSQLUpdateModIMGDOC, SaveDate, SaveTime, prmUserID, prmCheckSum, _
            prmBatch, prmPages, prmFileSize, prmFSModTime, prmFSFileSize, _
            prmDocID)
    End Sub

    ''' <summary>
    ''' Same as the overload above, except that DOCPAGES is left as it is.
    ''' </summary>
    Public Sub UpdateModified(ByVal prmUserID As String, ByVal prmDocID As Integer, _
        ByVal prmCheckSum As String, ByVal prmBatch As String, _
        ByVal prmFileSize As Long, ByVal prmFSFileSize As Long, _
        ByVal prmFSModTime As Long)
        UpdateSaveDateTimeVars()
        adoIMGDOC.Connect(jmSQLUpdateModIMGDOC2, SaveDate, SaveTime, prmUserID, prmCheckSum, _
            prmBatch, prmFileSize, prmFSModTime, prmFSFileSize, prmDocID)
    End Sub

    ''' <summary>
    ''' Moves the document to another batch and stamps the modification date, time and user.
    ''' </summary>
    Public Sub UpdateBatch(ByVal prmUserID As String, ByVal prmDocID As Integer, ByVal prmBatch As String)
        UpdateSaveDateTimeVars()

        adoIMGDOC.Connect(jmSQLUpdateBatchIMGDOC, prmBatch, SaveDate, SaveTime, prmUserID, _
        prmDocID)
    End Sub

    ''' <summary>
    ''' Changes only DOCPAGES; no modification stamp is written.
    ''' </summary>
    Public Sub UpdatePageNum(ByVal prmPageNum As Integer, ByVal prmDocID As Integer)
        adoIMGDOC.Connect(jmSQLUpdatePagesIMGDOC, prmPageNum, _
            prmDocID)
    End Sub
    ''' <summary>
    ''' Writes only TXTFILE; MODDATE and MODTIME stay as they are.
    ''' </summary>
    Public Sub UpdateTxtFile(ByVal prmDocID As Integer, ByVal prmTxtFile As String)
        UpdateSaveDateTimeVars()
        adoIMGDOC.Connect(jmSQLUpdateTxtFile, prmTxtFile, prmDocID)
    End Sub

    ''' <summary>
    ''' Sets only REDACT and leaves the modification stamp as it is.
    ''' </summary>
    Public Sub UpdateRedactFlag(ByVal prmDocID As Integer, ByVal prmFlag As String)
        adoIMGDOC.Connect(jmSQLUpdateRedactFlag, prmFlag, prmDocID)
    End Sub

    ''' <summary>
    ''' Sets only ANNOT, also without a modification stamp.
    ''' </summary>
    Public Sub UpdateAnnotationFlag(ByVal prmDocID As Integer, ByVal prmFlag As String)
        adoIMGDOC.Connect(jmSQLUpdateAnnotFlag, prmFlag, prmDocID)
    End Sub

    ''' <summary>
    ''' Removes the IMGDOC row for the loaded DocID; other tables are not touched here.
    ''' </summary>
    Public Sub Delete()
        adoIMGDOC.Connect(jmSQLDeleteIMGDOC, propDocID)
    End Sub
    Public Sub Delete(ByVal prmDocID As Integer)
        adoIMGDOC.Connect(jmSQLDeleteIMGDOC, prmDocID)
    End Sub
    ''' <summary>
    ''' Soft-deletes the loaded DocID, with ModUserID as the modifying user; after this the default
    ''' DocID constructor skips the row.
    ''' </summary>
    Public Sub MarkDeleted()
        UpdateSaveDateTimeVars()
        adoIMGDOC.Connect(jmSQLUpdateDeleteIMGDOC, "Y", SaveDate, SaveTime, _
        propModUsrID, propDocID)
    End Sub
    Public Sub MarkDeleted(ByVal prmUserID As String, ByVal prmDocID As Integer)
        UpdateSaveDateTimeVars()
        adoIMGDOC.Connect(jmSQLUpdateDeleteIMGDOC, "Y", SaveDate, SaveTime, _
        prmUserID, prmDocID)
    End Sub
    ''' <summary>
    ''' Sets DELETED back to 'N', so the default DocID constructor can find the row again.
    ''' </summary>
    Public Sub RestoreDeleted(ByVal prmUserID As String, ByVal prmDocID As Integer)
        UpdateSaveDateTimeVars()
        adoIMGDOC.Connect(jmSQLUpdateDeleteIMGDOC, "N", SaveDate, SaveTime, _
        prmUserID, prmDocID)
    End Sub
    ''' <summary>
    ''' Reads every IMGGRPDOC row for the loaded DocID and keeps the last IMGGRPID read, or 0 when
    ''' there are none. The query has no ORDER BY, so with several rows the result depends on the
    ''' order the database returns them.
    ''' </summary>
    Public Function GetImgGrpID() As Integer
        Dim imgGrpID As Integer = 0
        adoIMGDOC.Connect("Select IMGGRPID From GALIMG.IMGGRPDOC Where DOCID = ?", propDocID)
        Do While adoIMGDOC.Read
            imgGrpID = adoIMGDOC.GetInteger("IMGGRPID")
        Loop
        Return imgGrpID
    End Function

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' If no row matches, or the row is soft-deleted while ShowDeleted is False, only DocID is set
    ''' and every other field keeps its default.
    ''' </summary>
    Public Sub New(ByVal prmDocID As Integer, Optional ByVal ShowDeleted As Boolean = False)
        MyBase.New()
        Dim strSQL As String
        strSQL = jmSQLSelectIMGDOC
        If Not ShowDeleted Then strSQL = strSQL & " and I.DELETED = 'N'"
        propDocID = prmDocID

        adoIMGDOC.Connect(strSQL, prmDocID)
        If adoIMGDOC.HasRows Then
            adoIMGDOC.Read()
            propDocDesc = adoIMGDOC.GetString("DOCDESC")
            propStoredType = adoIMGDOC.GetString("STOREDTYPE")
            propCreateDateAsInteger = adoIMGDOC.GetInteger("CREATEDDATE")
            ' Both forms are kept: the raw integer for copying, and the MM/dd/yyyy text that
            ' DateTimeFunctions produces through the ####/##/## mask.
            propCreatedDate = DateTimeFunctions.GetIntegerAsDate(propCreateDateAsInteger, "####/##/##", "MM/dd/yyyy", False)
            propCreateTimeAsShort = adoIMGDOC.GetShort("CREATEDTIME")
            ' CREATEDTIME is read twice: raw for propCreateTimeAsShort, and converted by
            ' GetIntlAsStandard for display.
            propCreatedTime = DateTimeFunctions.GetIntlAsStandard(adoIMGDOC.GetShort("CREATEDTIME")).ToString
            propCreateUsrID = adoIMGDOC.GetString("CREATEDUSRID")
            propModDate = DateTimeFunctions.GetIntegerAsDate(adoIMGDOC.GetInteger("MODDATE"), "####/##/##", "MM/dd/yyyy", False)
            propModTime = DateTimeFunctions.GetIntlAsStandard(adoIMGDOC.GetShort("MODTIME")).ToString
            propModUsrID = adoIMGDOC.GetString("MODUSRID")
            propGroupID = adoIMGDOC.GetString("GRPID")
            propSecured = adoIMGDOC.GetString("SECURED")
            propEncrypted = adoIMGDOC.GetString("ENCRYPTED")
            propBatch = adoIMGDOC.GetString("BATCH")
            propFileSize = adoIMGDOC.GetLong("FILESIZE") ' file size needs to be returned as a long
            ' CHECKSUM, EXPARTY and EXHIBIT may be NULL; in that case those fields keep their
            ' prior value, which is Nothing on a newly built object.
            If Not adoIMGDOC.IsDBNull("CHECKSUM") Then propCheckSum = adoIMGDOC.GetString("CHECKSUM")
            propDocPages = adoIMGDOC.GetShort("DOCPAGES")
            propDocType = adoIMGDOC.GetShort("DOCTYPE")
            propDeleted = adoIMGDOC.GetString("DELETED")
            propFSFileSize = adoIMGDOC.GetLong("FSFILESIZE")
            propFSModTime = adoIMGDOC.GetLong("FSMODTIME")
            propEFiled = adoIMGDOC.GetString("EFILED")
            propFiledDate = adoIMGDOC.GetInteger("DATEFILED")
            If Not adoIMGDOC.IsDBNull("EXPARTY") Then propParty = adoIMGDOC.GetString("EXPARTY")
            If Not adoIMGDOC.IsDBNull("EXHIBIT") Then propExhibitNum = adoIMGDOC.GetString("EXHIBIT")
            propTXTFile = adoIMGDOC.GetString("TXTFILE")
            propExpunged = adoIMGDOC.GetString("EXPUNGED")
            propSBMKEY = adoIMGDOC.GetInteger("SBMKEY")
            propFilingType = adoIMGDOC.GetShort("FILINGTYPE")
            propRedacted = adoIMGDOC.GetString("REDACT")
            propAnnotation = adoIMGDOC.GetString("ANNOT")
            ' The secure flag is looked up only when ValidateFilingCode returns a positive value;
            ' otherwise the filing type is cleared to 0 and FilingTypeSecure stays Nothing.
            If ValidateFilingCode(propFilingType) > 0 Then
                propFilingTypeSecure = GetFilingTypeSecureFlag(propFilingType)
            Else
                propFilingType = 0
            End If
        End If
    End Sub
#Region " IDisposable Support "
    ''' <summary>
    ''' Closes and disposes the shared reader only on a first explicit dispose; the flag is set in
    ''' every case, so any later call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal prmDisposing As Boolean)
        If Not Me.DisposedValue Then
            If prmDisposing Then
                adoIMGDOC.Close()
                adoIMGDOC.Dispose()
            End If
        End If
        Me.DisposedValue = True
    End Sub
    ' This procedure added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
