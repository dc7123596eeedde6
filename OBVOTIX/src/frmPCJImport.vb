' Lets a user find image documents in their own group by exact description and modification-date
' range, and then delete the ones they tick. The search fills a C1FlexGrid tree with three levels:
' case, litigant under the case, and document under the litigant. One reader walks the
' case/litigant rows. For each litigant, a second reader fetches the matching documents. Deleting
' removes each checked document row from the database and from the file system, then closes the
' form.
Imports OBVOTIX.Connection
Imports OBVOTIX.Imaging
Imports C1.Win.C1FlexGrid

''' <summary>
''' The user passed to the constructor supplies the GroupID that limits the search and locates
''' stored files.
''' </summary>
Friend Class frmPCJImport

    ''' <summary>
    ''' Holds the search results, one row per case/litigant pair. AddLitigant reads its current row,
    ''' so it must stay positioned while the grid is built.
    ''' </summary>
    Private adoIMGCASE As DataReader
    ''' <summary>
    ''' Reopened for each litigant by AddLitigantImages to list that litigant's documents.
    ''' </summary>
    Private adoIMAGES As DataReader
    Private CurrentUser As ImagingUser

    ''' <summary>
    ''' Tree outline levels. They are compared with Node.Level, so select-all and delete act only on
    ''' document rows (level 2).
    ''' </summary>
    Private Const jmCaseLevel As Int16 = 0
    Private Const jmLitigantLevel As Int16 = 1
    Private Const jmFileLevel As Int16 = 2

    ''' <summary>
    ''' Consecutive reader rows with the same IMGGRPID become one case node with litigant children.
    ''' The search is ordered by the case number fields, so a case's rows arrive together.
    ''' </summary>
    Private Sub LoadGrid()
        grd.RemoveNonFixedRows()

        Dim PriorImgGrpID As Int32
        Dim sMsg As String

        StartSearch()

        ' Stays set only if no case node is added. EndSearch shows a message box only for a
        ' non-empty message.
        sMsg = "No record found."
        Do While adoIMGCASE.Read

            ' PriorImgGrpID starts at 0, so the first row's group opens a new case node.
            If PriorImgGrpID <> adoIMGCASE.GetInteger("IMGGRPID") Then
                PriorImgGrpID = adoIMGCASE.GetInteger("IMGGRPID")

                sMsg = String.Empty

                ' A case year of 0 means no formatted case number exists, so the miscellaneous
                ' name labels the node instead.
                If adoIMGCASE.GetShort("CASEYEAR") = 0 Then
                    grd.AddItem(adoIMGCASE.GetString("MISCNAME"), grd.Rows.Count, jmCaseLevel, True, iml.Images.Item("Case"))
                Else
                    grd.AddItem(FormatGALNumbers.FormatCaseNumber(adoIMGCASE.GetShort("CASEYEAR"), adoIMGCASE.GetString("CASETYPE"), adoIMGCASE.GetInteger("CASESEQNUM"), , , True), grd.Rows.Count, jmCaseLevel, True, iml.Images.Item("Case"))
                End If

                grd.ItemShort(grd.Rows.Count - 1, "GRIDLEVEL") = jmCaseLevel
                grd.ItemInteger(grd.Rows.Count - 1, "IMGGRPID") = adoIMGCASE.GetInteger("IMGGRPID")
                ' Locks every column from CASENUMBER through DATE, then reopens SELECT, so the
                ' checkbox is the only editable cell on the row.
                grd.ProtectCellRange(grd.Rows.Count - 1, "CASENUMBER", grd.Rows.Count - 1, "DATE")

                grd.UnprotectCell(grd.Rows.Count - 1, "SELECT")

                AddLitigant(PriorImgGrpID, adoIMGCASE.GetShort("CASEYEAR"), adoIMGCASE.GetString("CASETYPE"), adoIMGCASE.GetInteger("CASESEQNUM"), adoIMGCASE.GetString("MISCNAME"))
            Else
                AddLitigant(PriorImgGrpID, adoIMGCASE.GetShort("CASEYEAR"), adoIMGCASE.GetString("CASETYPE"), adoIMGCASE.GetInteger("CASESEQNUM"), adoIMGCASE.GetString("MISCNAME"))
            End If
        Loop

        EndSearch(sMsg)
    End Sub

    ''' <summary>
    ''' Adds a litigant node from the case reader's current row, then adds that litigant's documents
    ''' beneath it. The case number parts are passed through because the document file path is built
    ''' from them.
    ''' </summary>
    Private Sub AddLitigant(ByVal prmImgGrpID As Integer, ByVal CaseYear As Int16, ByVal CaseType As String, ByVal CaseSequence As Int32, ByVal MiscName As String)
        grd.AddItem(ImagingSharedSubs.FormatLitigantName(adoIMGCASE.GetString("LITTYPE"), adoIMGCASE.GetInteger("LITNUM"), adoIMGCASE.GetString("LITNAME")), grd.Rows.Count, jmLitigantLevel, True, iml.Images("People"))

        grd.ItemShort(grd.Rows.Count - 1, "GRIDLEVEL") = jmLitigantLevel
        grd.ProtectCellRange(grd.Rows.Count - 1, "CASENUMBER", grd.Rows.Count - 1, "DATE")
        grd.UnprotectCell(grd.Rows.Count - 1, "SELECT")

        AddLitigantImages(prmImgGrpID, adoIMGCASE.GetInteger("LITID"), CaseYear, CaseType, CaseSequence, MiscName)
    End Sub

    ''' <summary>
    ''' Runs the same description and date filters as the search, so only the documents that
    ''' qualified the litigant are listed under it.
    ''' </summary>
    Private Sub AddLitigantImages(ByVal prmIMGGRPID As Integer, ByVal prmLITID As Integer, ByVal CaseYear As Int16, ByVal CaseType As String, ByVal CaseSequence As Int32, ByVal MiscName As String)
        Dim sSQL As String

        sSQL = "Select IGD.LITID,I.DOCID,I.DOCDESC,I.STOREDTYPE, I.MODDATE As IMGMODDATE, I.ENCRYPTED, I.DOCPAGES "
        sSQL &= "  From GALIMG.IMGGRPDOC as IGD "
        sSQL &= " JOIN GALIMG.IMGDOC As I ON I.DOCID = IGD.DOCID "
        sSQL &= " WHERE IGD.IMGGRPID = ? and IGD.LITID = ? and I.DELETED = 'N'"
        sSQL &= " And I.DOCDESC = ? And I.MODDATE >= ? And I.MODDATE <= ? "


        adoIMAGES.Connect(sSQL, prmIMGGRPID, prmLITID, txtDocName.Text.Trim, dtpBeginDate.ValueAsInteger, dtpEndDate.ValueAsInteger)
        Do While adoIMAGES.Read
            AddImageRow(adoIMAGES, grd.Rows.Count, prmIMGGRPID, CaseYear, CaseType, CaseSequence, MiscName)
        Loop
    End Sub

    ''' <summary>
    ''' Callers pass grd.Rows.Count as NewRow before AddItem runs, so NewRow is the index of the row
    ''' being appended.
    ''' </summary>
    Private Sub AddImageRow(ByVal ado As DataReader, ByVal NewRow As Integer, ByVal prmIMGGRPID As Integer, ByVal CaseYear As Int16, ByVal CaseType As String, ByVal CaseSequence As Int32, ByVal MiscName As String)
        grd.AddItem(ado.GetString("DOCDESC"), NewRow, jmFileLevel, True, iml.Images("Image"))
        grd.ItemInteger(NewRow, "IMGGRPID") = prmIMGGRPID
        grd.ItemInteger(NewRow, "LITID") = ado.GetInteger("LITID")
        ' The stored path is used later by btnDelete_Click to remove the file from disk.
        grd.ItemString(NewRow, "IMGPATH") = ImagingStorageSubs.GetDocumentLocation(ado.GetInteger("DOCID"), CaseYear, CaseType, CaseSequence, CurrentUser.GroupID)
        grd.ItemInteger(NewRow, "DOCID") = ado.GetInteger("DOCID")


        ' The integer date is split by the ####/##/## mask into four-, two- and two-digit parts,
        ' then shown as MM/dd/yyyy.
        grd.ItemString(NewRow, "DATE") = ado.GetIntegerAsDate("IMGMODDATE", "####/##/##", "MM/dd/yyyy", False)

        grd.ItemInteger(NewRow, "GRIDLEVEL") = jmFileLevel

        ' Document rows start out checked, so every found document will be deleted unless the user
        ' unticks it.
        grd.CellCheckedValue(NewRow, "SELECT") = C1.Win.C1FlexGrid.CheckEnum.Checked
        grd.ProtectCellRange(grd.Rows.Count - 1, "CASENUMBER", grd.Rows.Count - 1, "DATE")

        grd.UnprotectCell(grd.Rows.Count - 1, "SELECT")
    End Sub

#Region "Grid Helper"
    ''' <summary>
    ''' Suspends grid redraw until EndSearch calls EndUpdate. The two calls must stay paired.
    ''' </summary>
    Private Sub StartSearch()
        Me.Cursor = Cursors.WaitCursor
        grd.BeginUpdate()
    End Sub

    Private Sub EndSearch(ByVal DisplayMsg As String)
        Me.Cursor = Cursors.Default

        ' The grid and its buttons are revealed and enabled only when at least one data row was
        ' added below the fixed rows.
        If grd.Rows.Count > grd.Rows.Fixed Then
            btnDelete.Enabled = True
            grd.Visible = True
            btnSelectAll.Visible = True
            btnUnselectAll.Visible = True
        End If

        If String.IsNullOrEmpty(DisplayMsg) = False Then
            MsgBox(DisplayMsg, MsgBoxStyle.Information, "GARROVAN Imaging - Search")
        End If

        grd.EndUpdate()

        ' Scrolls to the last added row so the end of the tree is visible.
        If grd.Rows.Count > grd.Rows.Fixed Then
            grd.ShowCell(grd.Rows.Count - 1, 0)
        End If
    End Sub
#End Region

#Region "Buttons Click Events"
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim sSQL As String

        ' The subquery groups qualifying documents by group and litigant, so each case/litigant
        ' pair appears once. The outer joins then keep only non-archived cases in the user's group
        ' and non-deleted litigants.
        sSQL = "Select IC.IMGGRPID,IC.GRPID,IC.NCICOD,IC.CASEYEAR,IC.CASETYPE,IC.CASESEQNUM,IC.MISCNAME,IC.SECURED As CASESECURE,IC.NCICOD,IC.MODDATE as CASEDATE,IL.LITID,IL.LITTYPE,IL.LITNUM,IL.LITNAME,IL.SECURED As LITIGANTSECURE, IL.MODDATE as LITDATE "
        sSQL &= " From (Select IGD.IMGGRPID,IGD.LITID From GALIMG.IMGGRPDOC As IGD Left Join GALIMG.IMGDOC as ID On IGD.DOCID = ID.DOCID Where ID.DELETED = 'N'"
        sSQL &= "  AND ID.DOCDESC = ? and ID.MODDATE >= ? and ID.MODDATE <= ?"
        sSQL &= " group by IGD.IMGGRPID, IGD.LITID) as I "
        sSQL &= " join GALIMG.IMGCASE as IC On I.IMGGRPID = IC.IMGGRPID"
        sSQL &= " Left Join GALIMG.IMGLIT as IL ON IC.IMGGRPID = IL.IMGGRPID And I.LITID = IL.LITID"
        sSQL &= " Where IC.ARCHIVED = 'N' AND IL.DELETED = 'N' AND IC.GRPID = ?"
        sSQL &= " Order by IC.CASEYEAR,IC.CASETYPE,IC.CASESEQNUM,IC.MISCNAME"


        ' Parameters bind in the order of the ? markers: description, begin date, end date, group.
        adoIMGCASE.Connect(sSQL, txtDocName.Text, dtpBeginDate.ValueAsInteger, dtpEndDate.ValueAsInteger, CurrentUser.GroupID)
        LoadGrid()
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim iRow As Integer
        ' Only document-level rows are changed. Case and litigant checkboxes are left alone.
        For iRow = grd.Rows.Fixed To grd.Rows.Count - 1
            If grd.Rows(iRow).Node.Level = jmFileLevel Then
                grd.CellCheckedBoolean(iRow, "SELECT") = True
            End If
        Next iRow
    End Sub

    Private Sub btnUnselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnselectAll.Click
        Dim iRow As Integer
        For iRow = grd.Rows.Fixed To grd.Rows.Count - 1
            If grd.Rows(iRow).Node.Level = jmFileLevel Then
                grd.CellCheckedBoolean(iRow, "SELECT") = False
            End If
        Next iRow
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim sMsg As String
        Dim iRet As Integer
        Dim oDoc As IMGDOC
        Dim iRow As Integer

        sMsg = "Are you sure you want to DELETE the selected document(s)?"
        ' The default button is No, so pressing Enter cancels the delete.
        iRet = MessageBox.Show(sMsg, "Deleting Documents", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If iRet = Windows.Forms.DialogResult.No Then Exit Sub

        ' The progress value is the row index, so the maximum is the last row index.
        prg.Maximum = grd.Rows.Count - 1
        prg.Visible = True
        btnSelectAll.Visible = False
        btnUnselectAll.Visible = False

        prg.Width = grd.Width
        prg.BringToFront()

        oDoc = New IMGDOC

        For iRow = grd.Rows.Fixed To grd.Rows.Count - 1
            prg.Value = iRow

            ' Checked case or litigant rows delete nothing. Only checked document rows are acted
            ' on.
            If grd.Rows(iRow).Node.Level = jmFileLevel Then
                If grd.CellCheckedBoolean(iRow, "SELECT") Then
                    ' Removes the database record first, then the file at the path stored when the
                    ' row was built.
                    oDoc.Delete(grd.ItemInteger(iRow, "DOCID"))
                    ImagingStorageSubs.DeleteFromFileSystem(grd.ItemString(iRow, "IMGPATH"))
                End If
            End If
        Next iRow

        oDoc.Dispose()

        prg.Value = prg.Maximum

        Cursor.Current = Cursors.Default

        ' The form closes after deleting, so the grid is never shown again with stale rows.
        Me.Close()
    End Sub

    Private Sub txtDocName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDocName.TextChanged
        ' Search stays disabled until a description is entered and both dates are positive. The
        ' same test is repeated in each date handler.
        btnSearch.Enabled = Not String.IsNullOrEmpty(txtDocName.Text) And dtpBeginDate.ValueAsInteger > 0 And dtpEndDate.ValueAsInteger > 0
        Me.AcceptButton = btnSearch
    End Sub

    Private Sub dtpBeginDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpBeginDate.ValueChanged
        btnSearch.Enabled = Not String.IsNullOrEmpty(txtDocName.Text) And dtpBeginDate.ValueAsInteger > 0 And dtpEndDate.ValueAsInteger > 0
        Me.AcceptButton = btnSearch
    End Sub

    Private Sub dtpEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpEndDate.ValueChanged
        btnSearch.Enabled = Not String.IsNullOrEmpty(txtDocName.Text) And dtpBeginDate.ValueAsInteger > 0 And dtpEndDate.ValueAsInteger > 0
        Me.AcceptButton = btnSearch
    End Sub

    ''' <summary>
    ''' Copies the chosen range into both pickers, then re-checks whether Search can be enabled.
    ''' </summary>
    Private Sub drDates_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drDates.SelectionChanged
        dtpBeginDate.Value = drDates.BeginDate
        dtpEndDate.Value = drDates.EndDate
        btnSearch.Enabled = Not String.IsNullOrEmpty(txtDocName.Text) And dtpBeginDate.ValueAsInteger > 0 And dtpEndDate.ValueAsInteger > 0
        Me.AcceptButton = btnSearch
    End Sub

#End Region

    Private Sub frmPCJImport_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ScreenPos.CheckScreenPos(Me, False, True, True, True)
    End Sub

    Private Sub frmPCJImport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Delete stays disabled until EndSearch finds at least one result row.
        btnDelete.Enabled = False
    End Sub


    Private Sub frmPCJImport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ScreenPos.SaveScreenPos(Me)
    End Sub

    Public Sub New(ByVal prmUser As ImagingUser)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        CurrentUser = prmUser

        ' Both readers are created once and reopened with Connect on each query.
        adoIMGCASE = New DataReader
        adoIMAGES = New DataReader
    End Sub

End Class
