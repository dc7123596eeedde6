''' <summary>
''' Misc convert (frmMiscConvert through Tools.OpenMiscConvert).
''' </summary>
Public Class MiscConvertTests

    <Fact>
    Public Sub AMiscGroupOfTheUsersGroupGetsACaseNumberThatIsNotTaken()
        ' Builds a fresh repository holding a file for document 80101 in the group's folder.
        ' Deleting the config file makes the DEFAULTPATH update take effect.
        Dim l_Repository As String = Path.Combine(Path.GetTempPath(), "obvotix-misc-tests")
        If Directory.Exists(l_Repository) Then Directory.Delete(l_Repository, True)
        Directory.CreateDirectory(Path.Combine(l_Repository, "MISCGROUP"))
        File.WriteAllText(Path.Combine(l_Repository, "MISCGROUP", "80101.PDF"), "document")
        File.Delete(FileHandling.GetConfigFilePath())
        TestDatabase.Query("Update GALIMG.IMGCFG Set DEFAULTPATH = ?", l_Repository)
        TestDatabase.Query("Insert Into GALIMG.IMGDOC(DOCID,DOCDESC,STOREDTYPE,GRPID) Values(80101,'NOTICE','PDF','MISCGROUP'),(80102,'LOST','PDF','MISCGROUP')")
        TestDatabase.Query("Insert Into GALIMG.IMGGRPDOC(IMGGRPID,DOCID,LITID) Values(801,80101,0),(801,80102,0)")
        Dim l_User = TestDatabase.SignIn("MISCUSER", "MISCGROUP", 1)
        TestDatabase.Query("Insert Into GALCRT.ARYTYP Values('CM','Criminal Misdemeanor'),('CV','Civil')")
        ' Cases 801 and 802 are misc entries of MISCGROUP, 803 already holds 24-CM-15 in that
        ' group, and 804 belongs to another group. Only 801 and 802 should be listed.
        TestDatabase.Query("Insert Into GALIMG.IMGCASE(IMGGRPID,GRPID,CASEYEAR,CASETYPE,CASESEQNUM,MISCNAME) Values(801,'MISCGROUP',0,'',0,'OLD FILES'),(802,'MISCGROUP',0,'',0,'LOOSE PAPERS'),(803,'MISCGROUP',24,'CM',15,''),(804,'OTHER',0,'',0,'OTHER PAPERS')")

        Dim l_Listed As New List(Of String)
        Using l_Answerer As New Answerer(Sub(f)
                                             Dim l_Form As frmMiscConvert = f
                                             ' Collects MISCNAME from every row below the fixed
                                             ' header rows.
                                             For l_Row As Integer = l_Form.grd.Rows.Fixed To l_Form.grd.Rows.Count - 1
                                                 l_Listed.Add(l_Form.grd.ItemString(l_Row, "MISCNAME"))
                                             Next
                                             l_Form.grd.Row = l_Form.grd.FindRow("OLD FILES", "MISCNAME")
                                             ' The first conversion asks for 24-CM-15, which case
                                             ' 803 holds, so it is refused with one message. The
                                             ' second conversion uses 16 and succeeds.
                                             l_Form.txtCASEYEAR.Text = "24"
                                             l_Form.cboCASETYPE.Value = "CM"
                                             l_Form.txtCASESEQNUM.Text = "15"
                                             l_Form.btnConvert.PerformClick()
                                             l_Form.txtCASESEQNUM.Text = "16"
                                             l_Form.btnConvert.PerformClick()
                                         End Sub)
            Call New Tools().OpenMiscConvert(l_User)
            Assert.Equal({"Case 24-CM-000015 already exists."}, l_Answerer.Messages)
        End Using

        ' The list is LOOSE PAPERS then OLD FILES, the reverse of insertion order. Case 803 is
        ' absent because it is numbered, and 804 because it is in another group.
        Assert.Equal({"LOOSE PAPERS", "OLD FILES"}, l_Listed)
        ' The converted case keeps its misc name and takes the new year, type and sequence.
        Assert.Equal("24|CM|16|OLD FILES", TestDatabase.Scalar("Select CASEYEAR || '|' || CASETYPE || '|' || CASESEQNUM || '|' || MISCNAME As N From GALIMG.IMGCASE Where IMGGRPID = 801"))
        ' The group's document file moved to the case's folder; 80102 has none and is skipped.
        Assert.Equal("document", File.ReadAllText(Path.Combine(l_Repository, "MISCGROUP", "24CM16", "80101.PDF")))
        Assert.False(File.Exists(Path.Combine(l_Repository, "MISCGROUP", "80101.PDF")))
        ' A single Case_Modified event records the user, the case, its new number and the name it
        ' was converted from.
        Assert.Equal("MISCUSER|801|24|CM|16|Converted from OLD FILES", TestDatabase.Scalar("Select USRID || '|' || IMGGRPID || '|' || CASEYEAR || '|' || CASETYPE || '|' || CASESEQNUM || '|' || EVNTDESC As N From GALIMG.IMGEVNTLOG Where ACTION = 'Case_Modified'"))
    End Sub

End Class
