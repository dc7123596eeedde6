' Maps litigant rows of GALIMG.IMGLIT, keyed by image group and litigant ID, to an object that
' owns one DataReader reused by every query. Rows carry a DELETED flag. The constructor, GetLitID
' and GetLitigantName see only rows marked 'N', and GetDeletedLitID sees only rows marked 'Y'.
' MarkDeleted, MarkAllDeleted and RestoreDeleted flip the flag with a new modified stamp, while
' Delete and DeleteAll remove rows outright. Insert draws a new LITID from IMGSEQ and always
' writes DELETED as 'N'. Most writes have a property-driven form, which needs the properties set
' or loaded first, and a parameter-driven form.
Option Strict On
Option Explicit On
Imports OBVOTIX.Connection

Friend Class IMGLIT : Implements IDisposable
    Private propImgGrpID As Integer
    Private propLitigantID As Integer
    Private propLitigantType As String
    Private propLitigantNum As Short
    Private propLitigantName As String
    Private propSecured As String
    Private propCreatedDate As String
    Private propCreatedTime As String
    Private propCreateUserID As String
    Private propModDate As String
    Private propModTime As String
    Private propModUserID As String
    Private propExpunged As String
    Private propDeleted As String

    Private SaveDate As String
    Private SaveTime As Short
    ''' <summary>
    ''' One reader serves the whole instance; each Connect replaces the previous result, so read
    ''' what you need before the next call.
    ''' </summary>
    Private adoIMGLIT As DataReader

    '**************
    '* Properties
    '**************
    Public Property ImgGrpID() As Integer
        Get
            ImgGrpID = propImgGrpID
        End Get

        Set(ByVal Value As Integer)
            propImgGrpID = Value
        End Set
    End Property

    Public Property LitigantID() As Integer
        Get
            LitigantID = propLitigantID
        End Get

        Set(ByVal Value As Integer)
            propLitigantID = Value
        End Set
    End Property

    Public Property LitigantType() As String
        Get
            LitigantType = propLitigantType
        End Get

        Set(ByVal Value As String)
            propLitigantType = Value
        End Set
    End Property

    Public Property LitigantNum() As Short
        Get
            LitigantNum = propLitigantNum
        End Get

        Set(ByVal Value As Short)
            propLitigantNum = Value
        End Set
    End Property

    Public Property LitigantName() As String
        Get
            LitigantName = propLitigantName
        End Get

        Set(ByVal Value As String)
            propLitigantName = Value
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
            CreatedUserID = propCreateUserID
        End Get

        Set(ByVal Value As String)
            propCreateUserID = Value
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

    Public Property Expunged() As String
        Get
            Expunged = propExpunged
        End Get

        Set(ByVal Value As String)
            propExpunged = Value
        End Set
    End Property

    Public Property Deleted() As String
        Get
            Deleted = propDeleted
        End Get

        Set(ByVal Value As String)
            propDeleted = Value
        End Set
    End Property

    '*************************
    '*  Database related
    '*************************
    Private Const jmSQLSelectIMGLIT As String = "Select * From GALIMG.IMGLIT Where DELETED = 'N' AND IMGGRPID = ? And LITID = ?"
    Private Const jmSQLInsertIMGLIT As String = "Insert into GALIMG.IMGLIT(IMGGRPID,LITID,LITTYPE,LITNUM,LITNAME,SECURED,CREATEDDATE,CREATEDTIME,CREATEDUSRID,MODDATE,MODTIME,MODUSRID,EXPUNGED,DELETED) VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
    Private Const jmSQLUpdateIMGLIT As String = "Update GALIMG.IMGLIT set LITTYPE = ? ,LITNUM = ?,LITNAME = ?,SECURED = ?,MODDATE = ?,MODTIME = ?,MODUSRID = ? WHERE IMGGRPID = ? And LITID = ?"
    ''' <summary>
    ''' Neither this statement nor the single-row delete filters on DELETED, so both remove
    ''' soft-deleted rows too.
    ''' </summary>
    Private Const jmSQLDeleteALLIMGLIT As String = "Delete From GALIMG.IMGLIT Where IMGGRPID = ? "
    Private Const jmSQLDeleteIMGLIT As String = "Delete From GALIMG.IMGLIT Where IMGGRPID = ? And LITID = ?"
    ''' <summary>
    ''' Shared by MarkDeleted and RestoreDeleted: the first placeholder is the flag value, so the
    ''' same statement both hides and restores a row.
    ''' </summary>
    Private Const jmSQLMarkDeletedIMGLIT As String = "Update GALIMG.IMGLIT SET DELETED = ?,MODDATE = ?,MODTIME = ?,MODUSRID = ? Where IMGGRPID = ? And LITID = ?"
    ''' <summary>
    ''' Same as above, but for every litigant of one group.
    ''' </summary>
    Private Const jmSQLMarkDeletedALLIMGLIT As String = "Update GALIMG.IMGLIT SET DELETED = ?,MODDATE = ?,MODTIME = ?,MODUSRID = ? Where IMGGRPID = ?"
    ''' <summary>
    ''' Placeholder order is group, type, number; GetLitID passes its arguments in that order, not
    ''' in its own parameter order.
    ''' </summary>
    Private Const jmSQLSelectLITID As String = "Select LITID, LITNAME From GALIMG.IMGLIT Where DELETED = 'N' AND IMGGRPID = ? And LITTYPE = ? And LITNUM = ?"
    ''' <summary>
    ''' Reads GALIMG.IMGGRPDOC, not IMGLIT; it is used only to test whether documents exist for a
    ''' group and litigant.
    ''' </summary>
    Private Const jmSQLSelectIMGGRPDOC As String = "Select * from GALIMG.IMGGRPDOC Where IMGGRPID = ? and LITID = ?"

    '*********************************************************************************
    '*   Purpose: Retrieves the next sequence for ImgLit ID from ImgSEQ
    '*    Inputs: None
    '*   Returns: Next ImgLitID 
    '*********************************************************************************
    Private Function GetNewLitigantID() As Integer
        ' Each new litigant ID comes from IMGSEQ's LITID sequence; the sequence object is disposed
        ' before the number is returned.
        Dim imgSeq As New IMGSEQ
        GetNewLitigantID = imgSeq.GetNextSequence("LITID")
        imgSeq.Dispose()
    End Function

    '*********************************************************************************
    '*   Purpose: Populates the date and time saved fields with current data
    '*********************************************************************************
    Private Sub UpdateSaveDateTimeVars()
        ' Format the date fields and repopulate table fields
        SaveDate = DateTimeFunctions.AsInteger(GetAS400Date(), "yyyyMMdd").ToString
        SaveTime = DateTimeFunctions.GetTimeShortIntl(GetAS400TimeStamp(Nothing))
    End Sub

    ''' <summary>
    ''' Turns Nothing into String.Empty and returns any other value unchanged, e.g. Nothing gives ""
    ''' and "D" gives "D". Only the litigant type goes through it; the other string columns are
    ''' passed as they are.
    ''' </summary>
    Private Function ConvertNullToString(prmValue As String) As String
        If String.IsNullOrEmpty(prmValue) Then
            Return String.Empty
        Else
            Return prmValue
        End If
    End Function
    '*********************************************************************************
    '*   Purpose: Adds a IMGLit Rec
    '*********************************************************************************
    Public Sub Insert()
        ' The new ID overwrites any LitigantID set earlier, so after Insert() the property holds
        ' the key of the new row.
        propLitigantID = GetNewLitigantID()
        UpdateSaveDateTimeVars()
        ' Fourteen values in column order. The created and modified columns get the same stamp and
        ' user, EXPUNGED comes from the property (set to "N" by the parameterless constructor),
        ' and DELETED is always "N".
        adoIMGLIT.Connect(jmSQLInsertIMGLIT, propImgGrpID, propLitigantID, ConvertNullToString(propLitigantType), propLitigantNum, propLitigantName, propSecured, SaveDate, SaveTime, propCreateUserID, SaveDate, SaveTime, propCreateUserID, propExpunged, "N")
    End Sub
    '*********************************************************************************
    '*   Purpose: Adds a IMGLit Rec from manage litigants property
    '*********************************************************************************
    Public Function Insert(prmImgGrpID As Integer, prmLitigantType As String, prmLitigantNum As Short, prmLitigantName As String, prmSecured As String, prmUserID As String, prmExpunged As String) As Integer
        ' Returns the new ID and also stores it in LitigantID, but leaves ImgGrpID and the other
        ' properties unchanged, even though the row takes the parameter values.
        propLitigantID = GetNewLitigantID()
        UpdateSaveDateTimeVars()
        adoIMGLIT.Connect(jmSQLInsertIMGLIT, prmImgGrpID, propLitigantID, ConvertNullToString(prmLitigantType), prmLitigantNum, prmLitigantName, prmSecured, SaveDate, SaveTime, prmUserID, SaveDate, SaveTime, prmUserID, prmExpunged, "N")
        Return propLitigantID
    End Function
    '*********************************************************************************
    '*   Purpose: Updates a IMGLit Rec
    '*********************************************************************************
    Public Sub Update()
        UpdateSaveDateTimeVars()
        ' Rewrites type, number, name, secured flag and modified stamp for the group and litigant
        ' held in the properties. EXPUNGED, DELETED and the created columns are left alone. The
        ' WHERE clause does not check DELETED, so a soft-deleted row is updated too.
        adoIMGLIT.Connect(jmSQLUpdateIMGLIT, ConvertNullToString(propLitigantType), propLitigantNum, propLitigantName, propSecured, SaveDate, SaveTime, propModUserID, propImgGrpID, propLitigantID)
    End Sub
    '*********************************************************************************
    '*   Purpose: Updates a IMGLit Rec from manage litigants
    '*********************************************************************************
    Public Sub Update(prmImgGrpID As Integer, prmLitigantID As Integer, prmLitigantType As String, prmLitigantNum As Short, prmLitigantName As String, prmSecured As String, prmUserID As String)
        UpdateSaveDateTimeVars()
        ' Parameter order here follows the statement, not the method signature: the two keys go
        ' last.
        adoIMGLIT.Connect(jmSQLUpdateIMGLIT, ConvertNullToString(prmLitigantType), prmLitigantNum, prmLitigantName, prmSecured, SaveDate, SaveTime, prmUserID, prmImgGrpID, prmLitigantID)
    End Sub
    '*********************************************************************************
    '*   Purpose: Delete all litigants of the image group
    '*********************************************************************************
    Public Sub DeleteAll()
        ' Hard-deletes every row of the group held in ImgGrpID, including soft-deleted ones.
        adoIMGLIT.Connect(jmSQLDeleteALLIMGLIT, propImgGrpID)
    End Sub
    '*********************************************************************************
    '*   Purpose: Delete all litigants of an image group
    '*     Input: prmImgGrpID 
    '*********************************************************************************
    Public Sub DeleteAll(prmImgGrpID As Integer)
        ' The same hard delete, for a group passed in rather than one held in ImgGrpID.
        adoIMGLIT.Connect(jmSQLDeleteALLIMGLIT, prmImgGrpID)
    End Sub
    '*********************************************************************************
    '*   Purpose: Deletes a IMGLit Rec
    '*********************************************************************************
    Public Sub [Delete]()
        ' Permanent removal of one row; MarkDeleted is the form that RestoreDeleted can undo.
        adoIMGLIT.Connect(jmSQLDeleteIMGLIT, propImgGrpID, propLitigantID)
    End Sub
    '*********************************************************************************
    '*   Purpose: Deletes a IMGLit Rec
    '*********************************************************************************
    Public Sub [Delete](prmImgGrpID As Integer, prmLitigantID As Integer)
        adoIMGLIT.Connect(jmSQLDeleteIMGLIT, prmImgGrpID, prmLitigantID)
    End Sub

    '*********************************************************************************
    '*   Purpose: Sets the IMGLIT DELETED flag to "Y"
    '*********************************************************************************
    Public Sub MarkDeleted()
        UpdateSaveDateTimeVars()
        ' Soft delete: sets DELETED to "Y" and stamps the change with ModUserID, keeping the row
        ' so that GetDeletedLitID and RestoreDeleted can find it.
        adoIMGLIT.Connect(jmSQLMarkDeletedIMGLIT, "Y", SaveDate, SaveTime, propModUserID, propImgGrpID, propLitigantID)
    End Sub
    '*********************************************************************************
    '*   Purpose: Sets the IMGLIT DELETED flag to "Y"
    '*********************************************************************************
    Public Sub MarkDeleted(prmImgGrpID As Integer, prmLitigantID As Integer, prmUserID As String)
        UpdateSaveDateTimeVars()
        ' The user ID is passed in here instead of being read from ModUserID.
        adoIMGLIT.Connect(jmSQLMarkDeletedIMGLIT, "Y", SaveDate, SaveTime, prmUserID, prmImgGrpID, prmLitigantID)
    End Sub
    Public Sub MarkAllDeleted()
        UpdateSaveDateTimeVars()
        ' Flags every litigant of the group in ImgGrpID in one statement, whether or not it was
        ' already flagged.
        adoIMGLIT.Connect(jmSQLMarkDeletedALLIMGLIT, "Y", SaveDate, SaveTime, propModUserID, propImgGrpID)
    End Sub
    '*********************************************************************************
    '*   Purpose: Sets the IMGLIT DELETED flag to "Y"
    '*********************************************************************************
    Public Sub MarkAllDeleted(prmImgGrpID As Integer, prmUserID As String)
        UpdateSaveDateTimeVars()
        adoIMGLIT.Connect(jmSQLMarkDeletedALLIMGLIT, "Y", SaveDate, SaveTime, prmUserID, prmImgGrpID)
    End Sub
    '*********************************************************************************
    '*   Purpose: Sets the IMGLIT DELETED flag to "N"
    '*********************************************************************************
    Public Sub RestoreDeleted(prmImgGrpID As Integer, prmLitigantID As Integer, prmUserID As String)
        UpdateSaveDateTimeVars()
        ' Uses the same statement as MarkDeleted but with "N", so the row becomes visible again to
        ' the constructor and the other lookups.
        adoIMGLIT.Connect(jmSQLMarkDeletedIMGLIT, "N", SaveDate, SaveTime, prmUserID, prmImgGrpID, prmLitigantID)
    End Sub
    '*********************************************************************************
    '*   Purpose: Gets the LitigantID from LITTYPe and LITNUM 
    '*     Input: prmLitType - LITTYPE
    '*            prmLitNum - LITNUM
    '*    Output: LITID - Integer
    '*********************************************************************************
    Public Function GetDeletedLitID(prmLitType As String, prmLitNum As Short, prmImgGrpID As Integer) As Integer
        'Retrieves the LITID for the recently deleted litigant
        Dim litID As Integer
        ' 0 is returned when no deleted row matches.
        litID = 0
        ' Only rows with DELETED = 'Y' match. The statement has no ORDER BY, so when several
        ' deleted rows share the type and number, only the first one returned is used.
        adoIMGLIT.Connect("Select LITID, LITNAME From GALIMG.IMGLIT Where DELETED = 'Y' AND IMGGRPID = ? And LITTYPE = ? And LITNUM = ?", prmImgGrpID, prmLitType, prmLitNum)
        If adoIMGLIT.HasRows Then
            adoIMGLIT.Read()
            litID = adoIMGLIT.GetInteger("LITID")
            ' Side effect: the name of the found row is kept in LitigantName; with no match, the
            ' property keeps its old value.
            propLitigantName = adoIMGLIT.GetString("LITNAME")
        End If
        Return litID
    End Function
    Public Function GetLitID(prmLitType As String, prmLitNum As Short, prmImgGrpID As Integer) As Integer
        'Retrieves the LITID for the litigant
        Dim litID As Integer
        ' 0 means no live litigant with this type and number exists in the group.
        litID = 0
        adoIMGLIT.Connect(jmSQLSelectLITID, prmImgGrpID, prmLitType, prmLitNum)
        If adoIMGLIT.HasRows Then
            adoIMGLIT.Read()
            litID = adoIMGLIT.GetInteger("LITID")
            ' As in GetDeletedLitID, the matched name is stored in LitigantName.
            propLitigantName = adoIMGLIT.GetString("LITNAME")
        End If
        Return litID
    End Function

    '*************************************************************
    '*   Get the LitigantName based on LitigantID
    '*        Input: LitigantId
    '*    Return(s): LitigantName
    '*************************************************************
    Public Function GetLitigantName(prmLitID As Integer) As String
        GetLitigantName = String.Empty
        ' Filters on LITID and DELETED only, not on the image group. An empty string comes back
        ' when the ID is unknown or soft-deleted.
        adoIMGLIT.Connect("Select LITNAME From GALIMG.IMGLIT Where DELETED = 'N' AND LITID = ?", prmLitID)
        If adoIMGLIT.HasRows Then
            adoIMGLIT.Read()
            GetLitigantName = adoIMGLIT.GetString("LITNAME")
        End If
    End Function
    '*********************************************************************************
    '*   Purpose: Checks whether documents exist for the current image group and litigant
    '*   Output: True or False 
    '*********************************************************************************
    Public Function DocsExist() As Boolean
        ' True when any document row exists for the ImgGrpID and LitigantID properties, so those
        ' must be set or loaded before calling.
        adoIMGLIT.Connect(jmSQLSelectIMGGRPDOC, propImgGrpID, propLitigantID)
        Return adoIMGLIT.HasRows
    End Function

    '********************************************************************************
    '* SUB NEW for IMGLit
    '********************************************************************************
    Public Sub New()
        adoIMGLIT = New DataReader
        ' Default, so Insert() writes "N" to EXPUNGED unless the caller sets Expunged.
        propExpunged = "N"
    End Sub
    Public Sub New(prmImgGrpID As Integer, prmLitigantID As Integer)

        adoIMGLIT = New DataReader
        ' Keys are taken from the row, not from the parameters, so if nothing matches, ImgGrpID
        ' and LitigantID stay 0 and the strings stay Nothing.
        adoIMGLIT.Connect(jmSQLSelectIMGLIT, prmImgGrpID, prmLitigantID)

        ' Several matching rows would overwrite each other, leaving the last one's values.
        While adoIMGLIT.Read
            propImgGrpID = adoIMGLIT.GetInteger("IMGGRPID")
            propLitigantID = adoIMGLIT.GetInteger("LITID")
            propLitigantNum = adoIMGLIT.GetShort("LITNUM")
            propLitigantType = adoIMGLIT.GetString("LITTYPE")
            propLitigantName = adoIMGLIT.GetString("LITNAME")
            propSecured = adoIMGLIT.GetString("SECURED")

            ' Stored integer dates are shown as MM/dd/yyyy using the ####/##/## mask, and stored
            ' Short times are turned into strings by GetIntlAsStandard.
            propCreatedDate = GetIntegerAsDate(adoIMGLIT.GetInteger("CREATEDDATE"), "####/##/##", "MM/dd/yyyy", False)
            propCreatedTime = GetIntlAsStandard(adoIMGLIT.GetShort("CREATEDTIME")).ToString
            propCreateUserID = adoIMGLIT.GetString("CREATEDUSRID")
            propModDate = GetIntegerAsDate(adoIMGLIT.GetInteger("MODDATE"), "####/##/##", "MM/dd/yyyy", False)
            propModTime = GetIntlAsStandard(adoIMGLIT.GetShort("MODTIME")).ToString
            propModUserID = adoIMGLIT.GetString("MODUSRID")
            propExpunged = adoIMGLIT.GetString("EXPUNGED")
            propDeleted = adoIMGLIT.GetString("DELETED")
        End While

    End Sub
    'IDisposable
    Private DisposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Closes and disposes the shared reader only when disposing is True. The flag is set either
    ''' way, so repeat calls do nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal prmDisposing As Boolean)
        If Not Me.DisposedValue Then
            If prmDisposing Then
                adoIMGLIT.Close()
                adoIMGLIT.Dispose()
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
