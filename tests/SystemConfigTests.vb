''' <summary>
''' System configuration, opened from the main window's menu.
''' </summary>
Public Class SystemConfigTests

    <Fact>
    Public Sub SaveWritesConfigurationXmlAndLogAndRefusesAnEmptyDefaultPath()
        ' Two counties, with the configuration on the first and an old default path. The config
        ' file is deleted so the form loads its values from the database.
        TestDatabase.Query("Delete From GALCRT.ARYCTY")
        TestDatabase.Query("Insert Into GALCRT.ARYCTY Values('OH001','ADAMS'),('OH002','ALLEN')")
        TestDatabase.Query("Update GALIMG.IMGCFG Set NCICOD = 'OH001', DEFAULTPATH = '/tmp/old/'")
        File.Delete(FileHandling.GetConfigFilePath())
        Dim l_Repository As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "cfgrepo")).FullName
        Using l_Main As New frmMain()
            l_Main.CurrentUser = TestDatabase.SignIn("CFGUSER", "CIRCUIT CLERK", 1)
            Dim l_Loaded As String() = Nothing
            ' The callback records the loaded values and saves with an empty default path, which
            ' is refused with a message answered OK. It then changes every field and saves again,
            ' and the second message is answered Yes.
            Using l_Answerer As New Answerer(Sub(f)
                                                 Dim l_Form As frmSystemConfig = f
                                                 l_Loaded = {l_Form.cboCourt.Value, l_Form.txtDefaultPath.Text}
                                                 l_Form.txtDefaultPath.Text = ""
                                                 l_Form.btnSave.PerformClick()
                                                 l_Form.cboCourt.Value = "OH002"
                                                 l_Form.chkConnectJIMS.Checked = True
                                                 l_Form.txtDefaultPath.Text = "/tmp/images"
                                                 l_Form.txtRepositoryPath.Text = l_Repository
                                                 l_Form.optPrint_1.Checked = True
                                                 l_Form.chkCriminalEFile.Checked = True
                                                 l_Form.btnSave.PerformClick()
                                                 l_Form.Close()
                                             End Sub, DialogResult.OK, DialogResult.Yes)
                l_Main.mnuSystemConfig.PerformClick()
                Assert.Equal(2, l_Answerer.Messages.Count)
                Assert.Equal("Default path cannot be blank.", l_Answerer.Messages(0))
            End Using
            Assert.Equal({"OH001", "/tmp/old/"}, l_Loaded)
        End Using
        Using l_Reader = TestDatabase.Query("Select * From GALIMG.IMGCFG")
            Assert.True(l_Reader.Read())
            ' The saved default path gains a trailing backslash, so /tmp/images is stored as
            ' /tmp/images\. The ticked Connect JIMS box is stored as Y.
            Assert.Equal({"OH002", "Y", "/tmp/images\"}, {l_Reader.GetString("NCICOD"), l_Reader.GetString("CONNECTJIMS"), l_Reader.GetString("DEFAULTPATH")})
        End Using
        Dim l_Config = Xml.Linq.XElement.Load(FileHandling.GetConfigFilePath())
        Dim l_County = l_Config.Elements("County").Single(Function(c) c.@NCIC = "OH002")
        ' LastNCIC is the chosen county, and print option 1 is written as R. The repository path
        ' also gains a trailing backslash.
        Assert.Equal({"OH002", "R", "ALLEN", "Y", "/tmp/images\", l_Repository & "\"}, {l_Config.@LastNCIC, l_Config.@Printing, l_County.@Name, l_County.@ConnectJIMS, l_County.@DefaultPath, l_County.@RepositoryPath})
        ' The add-ons are kept as one number in the county's Printer attribute: 2 is Criminal E-File alone.
        Assert.Equal("2", l_County.@Printer)
        ' The add-on check reads back the written configuration: Criminal E-File is on and
        ' E-Appeal is off.
        Assert.True(AddOns.CheckForAddOn(AddOns.ImgAddOn.jmCriminalEFile))
        Assert.False(AddOns.CheckForAddOn(AddOns.ImgAddOn.jmEAppeal))
        ' Only the successful save logs a SystemConfig_Modified event, so there is exactly one.
        Assert.Equal(1, TestDatabase.Scalar("Select count(*) As N From GALIMG.IMGEVNTLOG Where USRID = 'CFGUSER' And ACTION = 'SystemConfig_Modified'"))
    End Sub

End Class
