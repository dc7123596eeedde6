''' <summary>
''' Users, opened from the main window's menu through UsersGroups.EditUsers, and the import of the
''' court system's users from its File menu.
''' </summary>
Public Class UsersTests

    ''' <summary>
    ''' Every call sets the court-system connection flag, reseeds the two USERS groups, signs in to
    ''' USERS and clicks the Users menu; the one OK reply covers a single message box, and the
    ''' Answerer is returned after disposal so Messages can be read.
    ''' </summary>
    Private Function OpenUsers(ByVal prmUserID As String, ByVal prmConnectJIMS As String, ByVal prmDrive As Action(Of Form)) As Answerer
        ' With no Where clause, the flag is set on every IMGCFG row.
        TestDatabase.Query("Update GALIMG.IMGCFG Set CONNECTJIMS = ?", prmConnectJIMS)
        TestDatabase.Query("Delete From GALIMG.IMGUSRGRP Where GRPID = 'USERS'")
        TestDatabase.Query("Insert Into GALIMG.IMGUSRGRP Values('VIEW ONLY','USERS'),('CLERKS','USERS')")
        Using l_Main As New frmMain()
            l_Main.CurrentUser = TestDatabase.SignIn(prmUserID, "USERS", 1)
            Dim l_Answerer As New Answerer(prmDrive, DialogResult.OK)
            l_Main.mnuUsers.PerformClick()
            l_Answerer.Dispose()
            Return l_Answerer
        End Using
    End Function

    <Fact>
    Public Sub EditTickDeleteAndSaveWriteTheUsersAndRefuseABlankUserID()
        TestDatabase.Query("Delete From GALIMG.IMGUSR Where GRPID = 'USERS'")
        TestDatabase.Query("Insert Into GALIMG.IMGUSR Values('ALICE','USERS','VIEW ONLY','Alice','Y','N'),('BOB','USERS','VIEW ONLY','Bob','Y','N')")
        Dim l_Listed As String() = Nothing
        Dim l_Answerer = OpenUsers("GAL", "N", Sub(f)
                                                   Dim l_Form As frmUser = f
                                                   Dim grd = l_Form.grd
                                                   ' GAL is listed as well, though only ALICE and BOB
                                                   ' are inserted, so the database check below leaves
                                                   ' GAL out.
                                                   l_Listed = Enumerable.Range(1, grd.Rows.Count - 1).Select(Function(r) grd.ItemString(r, "USRID")).ToArray
                                                   grd.Row = grd.FindRow("ALICE", "USRID")
                                                   ' These edits belong to ALICE and must survive the
                                                   ' move to BOB's row, as the stored ALICE row checked
                                                   ' below shows.
                                                   l_Form.txtUSRNAME.Text = "Alice Smith"
                                                   l_Form.chkACTIVEFLAG.Checked = False
                                                   l_Form.chkPHB.Checked = True
                                                   l_Form.cboUSRGRPID.SelectedIndex = l_Form.cboUSRGRPID.FindStringExact("CLERKS")
                                                   grd.Row = grd.FindRow("BOB", "USRID")
                                                   ' A blank user ID on Save brings the one expected
                                                   ' message, and then the ID is put back to BOB so
                                                   ' that Delete acts on BOB.
                                                   l_Form.txtUSRID.Text = ""
                                                   l_Form.btnSave.PerformClick()
                                                   l_Form.txtUSRID.Text = "BOB"
                                                   l_Form.mnuPopUpDelete.PerformClick()
                                                   l_Form.btnSave.PerformClick()
                                                   l_Form.Close()
                                               End Sub)
        Assert.Equal({"ALICE", "BOB", "GAL"}, l_Listed)
        Assert.Equal({"User ID cannot be blank."}, l_Answerer.Messages)
        Using l_Reader = TestDatabase.Query("Select * From GALIMG.IMGUSR Where GRPID = 'USERS' And USRID <> 'GAL'")
            Assert.True(l_Reader.Read())
            ' The Y on chkPHB is stored as BOSSFLG, and the cleared active box is stored as
            ' ACTIVEFLAG N.
            Assert.Equal({"ALICE", "Alice Smith", "CLERKS", "N", "Y"}, {"USRID", "USRNAME", "USRGRPID", "ACTIVEFLAG", "BOSSFLG"}.Select(Function(c) l_Reader.GetString(c)))
            Assert.False(l_Reader.Read())
        End Using
        Assert.Equal({"User_Modified ALICE", "User_Deleted BOB"}, Logged("GAL"))
    End Sub

    <Fact>
    Public Sub ImportAddsTheChosenCourtUserToTheGroupAndSelectsIt()
        TestDatabase.Query("Delete From GALGEN.GENUSR")
        TestDatabase.Query("Insert Into GALGEN.GENUSR Values('CAROL','Carol'),('IMPUSER','Importer'),('DAVE','Dave')")
        ' CAROL and DAVE are removed from IMGUSR so that the import lists them, while IMPUSER, the
        ' signed-in user, is expected not to be listed.
        TestDatabase.Query("Delete From GALIMG.IMGUSR Where USRID In ('CAROL','DAVE')")
        Dim l_Listed As String() = Nothing
        Dim l_Selected As String = Nothing
        OpenUsers("IMPUSER", "Y", Sub(f)
                                      If TypeOf f Is frmImportJIMSUsers Then
                                          Dim l_Import As frmImportJIMSUsers = f
                                          l_Listed = Enumerable.Range(1, l_Import.grd.Rows.Count - 1).Select(Function(r) l_Import.grd.ItemString(r, "USRID")).ToArray
                                          ' Row 1 is CAROL, so row 2 picks DAVE.
                                          l_Import.grd.Row = 2
                                          l_Import.btnImport.PerformClick()
                                          Return
                                      End If
                                      Dim l_Form As frmUser = f
                                      l_Form.mnuFileImport.PerformClick()
                                      ' This records whether the import menu is still enabled once
                                      ' the import finishes, and which user ID is current.
                                      l_Selected = l_Form.mnuFileImport.Enabled & " " & l_Form.grd.ItemString(l_Form.grd.Row, "USRID")
                                      l_Form.Close()
                                  End Sub)
        Assert.Equal({"CAROL", "DAVE"}, l_Listed)
        Assert.Equal("True DAVE", l_Selected)
        ' The imported user lands in the USERS imaging group with the VIEW ONLY group, the
        ' court-system name, active Y and boss N.
        Assert.Equal("USERS VIEW ONLY Dave Y N", TestDatabase.Scalar("Select GRPID||' '||USRGRPID||' '||USRNAME||' '||ACTIVEFLAG||' '||BOSSFLG As N From GALIMG.IMGUSR Where USRID = 'DAVE'"))
        Assert.Equal({"User_Added DAVE"}, Logged("IMPUSER"))
    End Sub

    Private Function Logged(ByVal prmUserID As String) As String()
        Dim l_Rows As New List(Of String)
        ' Only user add, modify and delete actions by the given user are read, each as the action
        ' followed by its description.
        Using l_Reader = TestDatabase.Query("Select ACTION||' '||EVNTDESC As N From GALIMG.IMGEVNTLOG Where USRID = ? And ACTION In ('User_Added','User_Modified','User_Deleted')", prmUserID)
            Do While l_Reader.Read()
                l_Rows.Add(l_Reader("N"))
            Loop
        End Using
        Return l_Rows.ToArray
    End Function

End Class
