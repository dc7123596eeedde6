' Lets the user choose which active filing types an owner group, imaging group and user group
' combination may use, and saves the changes as GALIMG.IMGFCSEC rows. The six properties must be
' set before the form loads, because the Load handler creates both readers and calls LoadGrid,
' which reads the properties to filter filing types by secure flag and to find the existing
' security rows. Each grid row keeps its loaded check state in ORIGSELECT, so Save can compare it
' with SELECT. The readers stay open until FormClosed disposes them.
Option Explicit On

Imports OBVOTIX.Connection

Friend Class frmFilingTypes
    Private adoIMGFILECODES As DataReader
    Private adoIMGFCSEC As DataReader

    Private propOwnerGrpID As String

    Public Property OwnerGrpID() As String
        Get
            OwnerGrpID = propOwnerGrpID
        End Get
        Set(ByVal Value As String)
            propOwnerGrpID = Value
        End Set
    End Property

    Private propImagingGroup As String

    Public Property ImagingGroup() As String
        Get
            ImagingGroup = propImagingGroup
        End Get
        Set(ByVal Value As String)
            propImagingGroup = Value
        End Set
    End Property

    Private propUserGroup As String

    Public Property UserGroup() As String
        Get
            UserGroup = propUserGroup
        End Get
        Set(ByVal Value As String)
            propUserGroup = Value
        End Set
    End Property

    Private propShowSealed As String

    Public Property ShowSealed() As String
        Get
            ShowSealed = propShowSealed
        End Get
        Set(ByVal Value As String)
            propShowSealed = Value
        End Set
    End Property

    Private propShowConfidential As String

    Public Property ShowConfidential() As String
        Get
            ShowConfidential = propShowConfidential
        End Get
        Set(ByVal Value As String)
            propShowConfidential = Value
        End Set
    End Property

    Private propShowImpounded As String

    Public Property ShowImpounded() As String
        Get
            ShowImpounded = propShowImpounded
        End Get
        Set(ByVal Value As String)
            propShowImpounded = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills the grid with filing types. It then ticks both SELECT and ORIGSELECT for the types
    ''' that already have a security row for the three groups.
    ''' </summary>
    Private Sub LoadGrid()
        Dim strWhere As String = " and Secure "
        Dim intImgFID As Integer
        Dim intRow As Integer

        'Set the Where criteria
        If propShowImpounded = "N" And propShowConfidential = "N" And propShowSealed = "N" Then
            strWhere = strWhere & "<> 'N' "
        Else
            Dim strSecureFlgs As String = String.Empty
            strWhere = strWhere & "in ("
            If propShowImpounded = "N" Then strSecureFlgs = "'I',"
            If propShowConfidential = "N" Then strSecureFlgs = strSecureFlgs & "'C',"
            If propShowSealed = "N" Then strSecureFlgs = strSecureFlgs & "'S'"

            ' TrimEnd drops the trailing comma when Sealed is not listed, e.g. "'I','C'," becomes
            ' "in ('I','C')". With no flag left, "in ('')" lists nothing.
            If strSecureFlgs = String.Empty Then strSecureFlgs = "''"
            strWhere = strWhere & strSecureFlgs.TrimEnd(","c) & ")"
        End If

        'Get the filing types
        adoIMGFILECODES.Connect("Select FCDESC,IMGFCID,EVTCOD From GALIMG.IMGFILECODES Where ACTIVEFLG='Y' And EFILECODE > 0" & strWhere & " Order By FCDESC")
        While adoIMGFILECODES.Read
            ' A row is added only when IMGFCID changes, so consecutive result rows with the same
            ' id give a single grid row. Because intImgFID starts at 0, a first row with id 0 is
            ' skipped.
            If intImgFID <> adoIMGFILECODES.GetInteger("IMGFCID") Then
                intImgFID = adoIMGFILECODES.GetInteger("IMGFCID")
                grd.AddItem(adoIMGFILECODES.GetString("FCDESC").Trim & vbTab & adoIMGFILECODES.GetInteger("IMGFCID") & vbTab & vbTab & propImagingGroup & vbTab & propUserGroup & vbTab & vbTab & adoIMGFILECODES.GetInteger("EVTCOD"), grd.Rows.Count)
            End If
        End While

        'Check filing types that already have security
        adoIMGFCSEC.Connect("SELECT IMGFCID FROM GALIMG.IMGFCSEC WHERE OWNERGRPID = ? AND GRPID = ? AND USRGRPID = ? ", propOwnerGrpID, propImagingGroup, propUserGroup)

        While adoIMGFCSEC.Read
            ' The lookup goes by the IMGFCID column, so security rows for filing types that were
            ' filtered out of the grid find no row above zero and are ignored.
            intRow = grd.FindRow(adoIMGFCSEC.GetInteger("IMGFCID"), "IMGFCID")

            If intRow > 0 Then
                grd.CellCheckedBoolean(intRow, "SELECT") = True
                grd.CellCheckedBoolean(intRow, "ORIGSELECT") = True
            End If
        End While

        grd.AutoSizeCols()
        ' Protecting the whole grid and then unprotecting SELECT leaves the checkbox as the only
        ' editable column.
        grd.ProtectGrid()
        grd.UnprotectCol("SELECT")
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Me.Cursor = Cursors.WaitCursor
        Dim l_IMGFCSEC As IMGFCSEC = New IMGFCSEC()

        ' Compares each non-fixed row's SELECT with its ORIGSELECT. Newly ticked rows are
        ' inserted, unticked ones are deleted, and rows whose state did not change cause no write.
        For intCount As Integer = grd.Rows.Fixed To grd.Rows.Count - 1
            If grd.CellCheckedBoolean(intCount, "SELECT") And grd.CellCheckedBoolean(intCount, "ORIGSELECT") = False Then
                l_IMGFCSEC.Insert(grd.ItemInteger(intCount, "IMGFCID"), grd.ItemInteger(intCount, "EVTCOD"), propOwnerGrpID, propImagingGroup, propUserGroup)
            End If

            If grd.CellCheckedBoolean(intCount, "ORIGSELECT") And grd.CellCheckedBoolean(intCount, "SELECT") = False Then
                l_IMGFCSEC.Delete(grd.ItemInteger(intCount, "IMGFCID"), propOwnerGrpID, propImagingGroup, propUserGroup)
            End If
        Next

        l_IMGFCSEC.Dispose()
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub

    Private Sub frmFilingTypes_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ScreenPos.CheckScreenPos(Me, False, True, True, True)
    End Sub

    Private Sub frmFilingTypes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both readers must exist before LoadGrid runs, since it uses each of them.
        adoIMGFILECODES = New DataReader()
        adoIMGFCSEC = New DataReader()
        LoadGrid()
    End Sub

    Private Sub frmFilingTypes_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Releases the readers created in the Load handler before the screen position is saved.
        adoIMGFILECODES.Dispose()
        adoIMGFCSEC.Dispose()
        ScreenPos.SaveScreenPos(Me)
    End Sub
End Class
