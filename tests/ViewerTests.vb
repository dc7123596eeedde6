''' <summary>
''' OBVOTIX Imaging started by another court module (StartUp.Main with arguments): the imaging
''' viewer for the record those arguments name.
''' </summary>
Public Class ViewerTests

    ''' <summary>
    ''' Every window the Answerer hands to Start lands here in the order it opened, so tests can
    ''' check how many opened, their names and their Tag. xUnit builds a new instance for each test,
    ''' so the list starts empty.
    ''' </summary>
    Private ReadOnly m_Windows As New List(Of Form)

    Public Sub New()
        ' The record's folder sits under the repository as group, then the case's year, type and
        ' sequence run together, as the Tag "24CM15" expected below shows.
        Dim l_Repository As String = Path.Combine(Path.GetTempPath(), "obvotix-viewer-tests")
        Directory.CreateDirectory(Path.Combine(l_Repository, "CLERK", "24CM15"))
        ' A one-page PDF named after DOCID 77001 (MOTION); the page test counts exactly this one
        ' page.
        Using l_PDF As New PdfSharp.Pdf.PdfDocument()
            l_PDF.AddPage()
            l_PDF.Save(Path.Combine(l_Repository, "CLERK", "24CM15", "77001.PDF"))
        End Using
        File.Delete(FileHandling.GetConfigFilePath())
        ' With no Where clause, every IMGCFG row gets the temporary repository as its default
        ' path.
        TestDatabase.Query("Update GALIMG.IMGCFG Set DEFAULTPATH = ?", l_Repository)
        ' The deletes run before the inserts, so building the class again for the next test does
        ' not collide with rows left by the last one.
        TestDatabase.Query("Delete From GALIMG.IMGCASE Where IMGGRPID In (7701, 7702)")
        TestDatabase.Query("Delete From GALIMG.IMGGRPDOC Where IMGGRPID In (7701, 7702)")
        TestDatabase.Query("Delete From GALIMG.IMGDOC Where DOCID In (77001, 77002, 77003)")
        TestDatabase.Query("Delete From GALIMG.IMGLIT Where IMGGRPID = 7701")
        ' 7701 is the live case with inventory id 77, the last argument the calls pass; 7702 is
        ' archived, named ARCH77 and has no inventory id.
        TestDatabase.Query("Insert Into GALIMG.IMGCASE(IMGGRPID, GRPID, CASEYEAR, CASETYPE, CASESEQNUM, MISCNAME, ARCHIVED, INVID, CLIENTNO) Values(7701, 'CLERK', 24, 'CM', 15, '', 'N', 77, 0), (7702, 'CLERK', 0, '', 0, 'ARCH77', 'Y', Null, Null)")
        TestDatabase.Query("Insert Into GALIMG.IMGLIT(IMGGRPID, LITID, LITTYPE, LITNUM, LITNAME) Values(7701, 77011, 'D', 1, 'SMITH, JOHN')")
        ' 77003 is flagged DELETED = 'Y' yet linked to 7701, and the first test expects only
        ' MOTION, so deleted documents stay out of the tree.
        TestDatabase.Query("Insert Into GALIMG.IMGDOC(DOCID, DOCDESC, STOREDTYPE, ENCRYPTED, GRPID, DELETED) Values(77001, 'MOTION', 'PDF', 'N', 'CLERK', 'N'), (77002, 'NOTICE', 'PDF', 'N', 'CLERK', 'N'), (77003, 'OLD DRAFT', 'PDF', 'N', 'CLERK', 'Y')")
        ' 7702's link has LITID 0, and the archive test finds NOTICE as a top-level node rather
        ' than under a litigant.
        TestDatabase.Query("Insert Into GALIMG.IMGGRPDOC(IMGGRPID, DOCID, LITID) Values(7701, 77001, 77011), (7701, 77003, 77011), (7702, 77002, 0)")
    End Sub

    ''' <summary>
    ''' Starts the program with prmArgs; prmOnWindow drives each window it opens, which is then closed.
    ''' Gives the message boxes' texts.
    ''' </summary>
    Private Function Start(ByVal prmOnWindow As Action(Of Form), ByVal ParamArray prmArgs() As String) As List(Of String)
        ' The callback records the window before driving it, so a window opened from inside it,
        ' such as the PDF viewer, is listed after its opener.
        Using l_Answerer As New Answerer(Sub(f)
                                             m_Windows.Add(f)
                                             prmOnWindow(f)
                                             f.Close()
                                         End Sub)
            StartUp.Main(prmArgs)
            ' Takes the quit message that the program's shut-down leaves behind.
            Application.DoEvents()
            Return l_Answerer.Messages
        End Using
    End Function

    Private Shared Sub OpenFirstDocument(ByVal prmViewer As Form)
        Dim l_Tree As TreeView = Documents(prmViewer)
        ' Selects the first document under the first litigant node before pressing Open.
        l_Tree.SelectedNode = l_Tree.Nodes(0).Nodes(0)
        CType(prmViewer.Controls.Find("btnOpen", True)(0), Button).PerformClick()
    End Sub

    Private Shared Function Documents(ByVal prmViewer As Form) As TreeView
        Return CType(prmViewer.Controls.Find("tvwDocuments", True)(0), TreeView)
    End Function

    <Fact>
    Public Sub ACallWithAnInventoryIdShowsThatRecordsLitigantsAndDocuments()
        Dim l_Nodes As New List(Of String)
        ' Each top node is flattened to "text/child,child" so one string compares a litigant
        ' together with its documents.
        Start(Sub(f) l_Nodes.AddRange(From n In Documents(f).Nodes.Cast(Of TreeNode) Select n.Text & "/" & String.Join(",", n.Nodes.Cast(Of TreeNode).Select(Function(d) d.Text))),
              "1", "CA", "1", "x", "77")
        Assert.Equal("24CM15", m_Windows.Single.Tag)
        ' LITTYPE 'D', LITNUM 1 and LITNAME make up "D -001 SMITH, JOHN", with the number shown as
        ' -001.
        Assert.Equal({"D -001 SMITH, JOHN/MOTION"}, l_Nodes)
    End Sub

    <Fact>
    Public Sub ACallWithNoInventoryIdAndNoClientNumberNamesNoRecord()
        ' 7701's client number is 0, as an empty one reads.
        Assert.Equal({"No images exist for Client No: ."}, Start(Sub(f) Return, "0", "CR", "1", "", "5", "0", "100"))
        ' The message alone answers the call; no viewer window opens.
        Assert.Empty(m_Windows)
    End Sub

    <Fact>
    Public Sub AnArchiveCallShowsTheArchivedGroupAfterWritingTheLookupFiles()
        ' The table is reset to one row and the XML file deleted, so the file read at the end must
        ' have been written during this run.
        TestDatabase.Query("Delete From GALCRT.ARYLTP")
        TestDatabase.Query("Insert Into GALCRT.ARYLTP(LTPCOD, LTPLIT) Values('D', 'DEFENDANT')")
        File.Delete(Path.Combine(FolderFunctions.GALClientFilesPath(), "ARYLTP.XML"))
        Dim l_Nodes As New List(Of String)
        Start(Sub(f) l_Nodes.AddRange(From n In Documents(f).Nodes.Cast(Of TreeNode) Select n.Text), "ARCH77", "Y")
        Assert.Equal("ARCH77", m_Windows.Single.Tag)
        Assert.Equal({"NOTICE"}, l_Nodes)
        Assert.Contains("DEFENDANT", File.ReadAllText(Path.Combine(FolderFunctions.GALClientFilesPath(), "ARYLTP.XML")))
    End Sub

    <Fact>
    Public Sub OpeningADocumentShowsItsPages()
        Dim l_Pages As Integer
        Start(Sub(f)
                  ' The callback runs for both windows; the PDF viewer's turn comes while the
                  ' image viewer's callback is still inside OpenFirstDocument.
                  If f.Name = "frmPDFViewer" Then
                      l_Pages = f.Controls.Find("pdfPageView", True)(0).Controls.Count
                  Else
                      OpenFirstDocument(f)
                  End If
              End Sub, "1", "CA", "1", "x", "77")
        Assert.Equal({"frmImageViewer", "frmPDFViewer"}, m_Windows.Select(Function(w) w.Name))
        ' The PDF viewer's title is the document's DOCDESC.
        Assert.Equal("MOTION", m_Windows(1).Text)
        Assert.Equal(1, l_Pages)
    End Sub

    <Fact>
    Public Sub ADocumentThatIsNoPDFIsReportedAndTheViewerStaysOpen()
        ' Overwrites the constructor's PDF with plain text; the next test's constructor writes a
        ' valid one again.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "obvotix-viewer-tests", "CLERK", "24CM15", "77001.PDF"), "not a PDF")
        Dim l_StillOpen As Boolean
        Dim l_Messages = Start(Sub(f)
                                   If f.Name <> "frmImageViewer" Then Return
                                   OpenFirstDocument(f)
                                   ' Read inside the callback, because Start closes the window
                                   ' right after it returns.
                                   l_StillOpen = f.Visible
                               End Sub, "1", "CA", "1", "x", "77")
        Assert.Equal("Error: The file is not a valid PDF document.", l_Messages(0))
        ' Only the first and third messages are checked.
        Assert.StartsWith("A diagnostic file, ", l_Messages(2))
        Assert.True(l_StillOpen)
    End Sub

End Class
