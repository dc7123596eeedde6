''' <summary>
''' Document search and delete (frmPCJImport through Tools.OpenPCJImport).
''' </summary>
Public Class PCJImportTests

    <Fact>
    Public Sub SearchListsTheMatchesAndDeleteRemovesTheTickedDocuments()
        Dim l_User = TestDatabase.SignIn("PCJUSER", "PCJGROUP", 1)
        TestDatabase.Query("Update GALIMG.IMGCFG Set DEFAULTPATH = ?", Path.Combine(Path.GetTempPath, "PCJRepository"))
        ' Case 901 is a numbered case in the user's group, 902 is a misc case there, and 903 is in
        ' another group. Each case gets one litigant, and DOE, JOHN is type D, number 1.
        TestDatabase.Query("Insert Into GALIMG.IMGCASE(IMGGRPID,GRPID,CASEYEAR,CASETYPE,CASESEQNUM,MISCNAME) Values(901,'PCJGROUP',24,'CM',15,''),(902,'PCJGROUP',0,'',0,'LOOSE PAPERS'),(903,'OTHER',24,'CM',15,'')")
        TestDatabase.Query("Insert Into GALIMG.IMGLIT(IMGGRPID,LITID,LITTYPE,LITNUM,LITNAME) Values(901,1,'D',1,'DOE, JOHN'),(902,2,'',0,'ROE, JANE'),(903,3,'',0,'OTHER GROUP')")
        Dim l_Paths As New Dictionary(Of Integer, String)
        Using l_Storage As New ImageStorage
            ' Each array holds the document ID, case, litigant and modified date as a yyyymmdd
            ' number. 9001 and 9002 fall inside the search range and 9004 on its first day. 9003
            ' is the day before the range, and 9005 is in range but in the other group.
            For Each l_Doc As Integer() In {({9001, 901, 1, 20240110}), ({9002, 901, 1, 20240131}), ({9003, 901, 1, 20231231}), ({9004, 902, 2, 20240101}), ({9005, 903, 3, 20240110})}
                TestDatabase.Query("Insert Into GALIMG.IMGDOC(DOCID,DOCDESC,STOREDTYPE,GRPID,MODDATE) Values(?,'WARRANT','pdf',?,?)", l_Doc(0), If(l_Doc(1) = 903, "OTHER", "PCJGROUP"), l_Doc(3))
                TestDatabase.Query("Insert Into GALIMG.IMGGRPDOC Values(?,?,?)", l_Doc(1), l_Doc(0), l_Doc(2))
                ' Documents of the numbered case get their path from the overload that takes the
                ' case and group, and the others from the plain overload. A file is written at
                ' each path so deletion can be checked on disk.
                l_Paths(l_Doc(0)) = If(l_Doc(1) = 901, l_Storage.GetDocumentPath(l_Doc(0), 24, "CM", 15, True, "PCJGROUP"), l_Storage.GetDocumentPath(l_Doc(0), True))
                File.WriteAllText(l_Paths(l_Doc(0)), "document")
            Next
        End Using
        ' 9006 matches on date and group but is named Summons, so the WARRANT filter leaves it
        ' out.
        TestDatabase.Query("Insert Into GALIMG.IMGDOC(DOCID,DOCDESC,STOREDTYPE,GRPID,MODDATE) Values(9006,'Summons','pdf','PCJGROUP',20240110)")
        TestDatabase.Query("Insert Into GALIMG.IMGGRPDOC Values(901,9006,1)")

        Dim l_Rows As New List(Of String)
        Using l_Answerer As New Answerer(Sub(f)
                                             Dim l_Form As frmPCJImport = f
                                             l_Form.txtDocName.Text = "WARRANT"
                                             l_Form.dtpBeginDate.Value = #1/1/2024#
                                             l_Form.dtpEndDate.Value = #1/31/2024#
                                             l_Form.btnSearch.PerformClick()
                                             For l_Row As Integer = l_Form.grd.Rows.Fixed To l_Form.grd.Rows.Count - 1
                                                 ' Each row becomes its case number or name, its date
                                                 ' and whether it is ticked.
                                                 l_Rows.Add(l_Form.grd.ItemString(l_Row, "CASENUMBER") & "|" & l_Form.grd.ItemString(l_Row, "DATE") & "|" & l_Form.grd.CellCheckedBoolean(l_Row, "SELECT"))
                                             Next
                                             ' Unticks the last row, document 9002, so the Delete
                                             ' answered Yes removes only the other ticked
                                             ' documents.
                                             l_Form.grd.CellCheckedBoolean(l_Form.grd.Rows.Count - 1, "SELECT") = False
                                             l_Form.btnDelete.PerformClick()
                                         End Sub, DialogResult.Yes)
            Call New Tools().OpenPCJImport(l_User)
            Assert.Equal({"Are you sure you want to DELETE the selected document(s)?"}, l_Answerer.Messages)
        End Using

        ' Misc case 902 comes before numbered case 901. Case and litigant rows have no date and no
        ' tick, and document rows start ticked in date order within their case. The sequence is
        ' padded to six digits and the litigant number to three.
        Assert.Equal({"LOOSE PAPERS||False", "ROE, JANE||False", "WARRANT|01/01/2024|True",
                      "24-CM-000015||False", "D -001 DOE, JOHN||False", "WARRANT|01/10/2024|True", "WARRANT|01/31/2024|True"}, l_Rows)
        ' 9002 was unticked, 9003 fell outside the dates and 9005 is in another group, so those
        ' three rows stay. 9001 and 9004 are deleted with their files.
        Assert.Equal(3, TestDatabase.Scalar("Select count(*) As N From GALIMG.IMGDOC Where DOCID In (9002,9003,9005)"))
        Assert.Equal(0, TestDatabase.Scalar("Select count(*) As N From GALIMG.IMGDOC Where DOCID In (9001,9004)"))
        Assert.Equal({False, True, True, False, True}, {9001, 9002, 9003, 9004, 9005}.Select(Function(d) File.Exists(l_Paths(d))))
    End Sub

End Class
