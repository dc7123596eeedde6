Imports OBVOTIX.Connection

''' <summary>
''' Lists the litigants and documents of one image group and opens the chosen document, read-only.
''' </summary>
Public Class frmImageViewer

    ''' <summary>
    ''' ImgGrpID keys the litigant and document queries; GroupID and the case fields build the
    ''' document's repository location.
    ''' </summary>
    Private ImgGrpID As Integer
    Private GroupID As String
    Private CaseYear As Short
    Private CaseType As String
    Private CaseSequence As Integer

    ''' <summary>
    ''' prmIMGCASE is positioned on the group's GALIMG.IMGCASE row.
    ''' </summary>
    Public Sub New(ByVal prmIMGCASE As DataReader)
        InitializeComponent()
        ' The values are copied out at construction, so the caller's reader may move on
        ' afterwards.
        ImgGrpID = prmIMGCASE.GetInteger("IMGGRPID")
        GroupID = prmIMGCASE.GetString("GRPID")
        CaseYear = prmIMGCASE.GetShort("CASEYEAR")
        CaseType = prmIMGCASE.GetString("CASETYPE")
        CaseSequence = prmIMGCASE.GetInteger("CASESEQNUM")
        Dim l_ClientNo As Integer = prmIMGCASE.GetInteger("CLIENTNO")
        ' The Tag is the key ImagingFunctions.IsImgCaseOpen looks for.
        If CaseYear > 0 Then
            ' 24, "CM", 15 gives the Tag "24CM15" and the title text 24-CM-15; CaseType goes into
            ' the Tag untrimmed.
            Tag = CaseYear.ToString & CaseType & CaseSequence.ToString
            Text &= FormatGALNumbers.FormatCaseNumber(CaseYear, CaseType, CaseSequence)
        ElseIf l_ClientNo > 0 Then
            Tag = l_ClientNo.ToString
            Text &= jmClientNoLbl & Tag.ToString
        Else
            Tag = prmIMGCASE.GetString("MISCNAME")
            Text &= Tag.ToString
        End If
    End Sub

    Private Sub frmImageViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim l_Reader As New DataReader
        ' Litigant nodes are keyed "L" & LITID so that each document row can find its parent by
        ' the same key.
        l_Reader.Connect("Select LITID, LITTYPE, LITNUM, LITNAME From GALIMG.IMGLIT Where IMGGRPID = ? And DELETED = 'N' Order By LITTYPE, LITNUM", ImgGrpID)
        Do While l_Reader.Read
            tvwDocuments.Nodes.Add("L" & l_Reader.GetInteger("LITID"), ImagingFunctions.FormatLitigantName(l_Reader.GetString("LITTYPE"), l_Reader.GetShort("LITNUM"), l_Reader.GetString("LITNAME")))
        Loop
        ' Sorted by description, so documents appear in that order under each litigant.
        l_Reader.Connect("Select G.LITID, D.DOCID, D.DOCDESC From GALIMG.IMGGRPDOC as G Join GALIMG.IMGDOC as D On D.DOCID = G.DOCID Where G.IMGGRPID = ? And D.DELETED = 'N' Order By D.DOCDESC", ImgGrpID)
        Do While l_Reader.Read
            ' A document of no listed litigant is shown at the top level.
            Dim l_Nodes As TreeNodeCollection = tvwDocuments.Nodes
            ' False limits the search to top-level nodes, which is where the litigants are.
            Dim l_Found() As TreeNode = l_Nodes.Find("L" & l_Reader.GetInteger("LITID"), False)
            If l_Found.Length > 0 Then l_Nodes = l_Found(0).Nodes
            ' Only document nodes get a Tag (the DOCID); btnOpen relies on this to ignore litigant
            ' nodes.
            l_Nodes.Add(l_Reader.GetString("DOCDESC")).Tag = l_Reader.GetInteger("DOCID")
        Loop
        l_Reader.Dispose()
        tvwDocuments.ExpandAll()
    End Sub

    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click, tvwDocuments.NodeMouseDoubleClick
        ' Nothing is done for no selection or for a litigant node.
        If tvwDocuments.SelectedNode Is Nothing OrElse tvwDocuments.SelectedNode.Tag Is Nothing Then Exit Sub

        ' The document row supplies the Encrypted flag and the description used when opening.
        Dim l_Doc As New IMGDOC(CInt(tvwDocuments.SelectedNode.Tag))
        Dim l_Encrypted As Boolean = (l_Doc.Encrypted = "Y")
        ' The location comes from the group's case fields and GroupID; the Encrypted flag and
        ' group ID are passed along with it.
        Dim l_File As String = ImagingStorageSubs.GetFileFromRepository(ImagingStorageSubs.GetDocumentLocation(l_Doc.DocID, CaseYear, CaseType, CaseSequence, GroupID), l_Encrypted, ImgGrpID)
        ' An encrypted document has already been reported as not readable.
        If Not l_Encrypted Then ImagingFunctions.OpenDocument(l_File, l_Doc.DocDesc)
        ' Disposed whether or not the document was opened.
        l_Doc.Dispose()
    End Sub

End Class
