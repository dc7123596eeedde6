Imports System.Reflection
Imports C1.Win.C1FlexGrid

''' <summary>
''' User groups, opened from the main window's menu through UsersGroups.EditGroups, and the
''' filing-type override that its pop-up menu opens.
''' </summary>
Public Class UserGroupsTests

    ''' <summary>
    ''' Edits a cell as the user does in the grid's view: clicks it, then toggles a check box or
    ''' types the text.
    ''' </summary>
    Private Shared Sub UserEdit(ByVal prmGrid As C1FlexGrid, ByVal prmRow As Integer, ByVal prmCol As Integer, Optional ByVal prmText As String = Nothing)
        ' The grid hosts exactly one DataGridView as its view, and Single throws if there is none
        ' or more than one.
        Dim l_View As DataGridView = prmGrid.Controls.OfType(Of DataGridView).Single
        ' View rows leave out the grid's fixed rows, so a grid with one fixed row shows grid row 3
        ' as view row 2, while column indexes pass through unchanged.
        l_View.CurrentCell = l_View(prmCol, prmRow - prmGrid.Rows.Fixed)
        If prmText Is Nothing Then
            ' The check box is toggled by calling the view's protected OnCellContentClick through
            ' reflection, which raises CellContentClick for the current cell as a mouse click
            ' would.
            GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(l_View, {New DataGridViewCellEventArgs(prmCol, l_View.CurrentCell.RowIndex)})
        ElseIf l_View.BeginEdit(True) Then
            l_View.EditingControl.Text = prmText
            ' EndEdit commits the typed text to the cell before the next step reads or saves it.
            l_View.EndEdit()
        End If
    End Sub

    ''' <summary>
    ''' Every call wipes both group tables and seeds the same five groups, signs in as the given
    ''' user, and clicks the User Groups menu, with the drive and the replies handed to an Answerer
    ''' set up before the click; the Answerer is disposed once the click returns and is then
    ''' returned so callers can read its Messages.
    ''' </summary>
    Private Shared Function OpenGroups(ByVal prmUserID As String, ByVal prmGroupID As String, ByVal prmDrive As Action(Of Form), ByVal ParamArray prmReplies() As DialogResult) As Answerer
        TestDatabase.Query("Delete From GALIMG.IMGUSRGRP")
        TestDatabase.Query("Delete From GALIMG.IMGUSRGRPRUL")
        ' Each array is name, imaging group, then rule IDs, so WRITERS starts with rules 2 and 3
        ' and every other group starts with one rule.
        MakeGroups({"ADMINISTRATOR", "UGRP", 1}, {"VIEW ONLY", "UGRP", 2}, {"READERS", "UGRP", 2}, {"WRITERS", "UGRP", 2, 3}, {"EMPTY", "UGRP", 2})
        Using l_Main As New frmMain()
            l_Main.CurrentUser = TestDatabase.SignIn(prmUserID, prmGroupID, 1)
            Dim l_Answerer As New Answerer(prmDrive, prmReplies)
            l_Main.mnuUserGroups.PerformClick()
            l_Answerer.Dispose()
            Return l_Answerer
        End Using
    End Function

    ''' <summary>Makes the groups (name, imaging group, rule IDs).</summary>
    Private Shared Sub MakeGroups(ByVal ParamArray prmGroups()() As Object)
        For Each l_Group In prmGroups
            TestDatabase.Query("Insert Into GALIMG.IMGUSRGRP Values(?,?)", l_Group(0), l_Group(1))
            ' Skip(2) drops the name and the imaging group, and each remaining item becomes a
            ' Short rule ID, so a group given no IDs gets no rule rows.
            For Each l_Rule As Short In l_Group.Skip(2)
                TestDatabase.Query("Insert Into GALIMG.IMGUSRGRPRUL Values(?,?,?)", l_Group(0), l_Rule, l_Group(1))
            Next
        Next
    End Sub

    <Fact>
    Public Sub AddMoveTickDeleteAndSaveWriteTheGroupsRulesAndLog()
        ' The imaging-group table is reset to UGRP and UGRP2 so that READERS can be moved into
        ' UGRP2.
        TestDatabase.Query("Delete From GALIMG.IMGGRP")
        TestDatabase.Query("Insert Into GALIMG.IMGGRP Values('UGRP'),('UGRP2')")
        Dim l_RuleCols As String() = Nothing
        OpenGroups("GAL", "UGRP", Sub(f As frmUserGroups)
                                      Dim grd = f.grd
                                      ' Rule columns start at grid column 5, so column 6 is "2
                                      ' View Only", 7 is "3 Scan" and 8 is "4 Edit" in the list
                                      ' checked below.
                                      l_RuleCols = Enumerable.Range(5, grd.Cols.Count - 5).Select(Function(c) grd.Cols(c).Name & " " & grd.Cols(c).Caption).ToArray
                                      ' The last grid row is the blank row for a new entry; the
                                      ' second test counts it out.
                                      Dim l_Row As Integer = grd.Rows.Count - 1
                                      UserEdit(grd, l_Row, 0, "CLERKS")
                                      ' Column 7 is the Scan rule, yet the check further down
                                      ' requires CLERKS to hold rules 3 and 4 after saving, and
                                      ' requires WRITERS, clicked on columns 6 and 8, to hold rule
                                      ' 4 alone.
                                      UserEdit(grd, l_Row, 7)
                                      l_Row = grd.FindRow("WRITERS", "USRGRPID")
                                      UserEdit(grd, l_Row, 6)
                                      UserEdit(grd, l_Row, 8)
                                      ' Column 1 holds the imaging group, so typing UGRP2 moves
                                      ' READERS out of UGRP.
                                      UserEdit(grd, grd.FindRow("READERS", "USRGRPID"), 1, "UGRP2")
                                      ' The pop-up Delete works on the current row, so the row is
                                      ' set first.
                                      grd.Row = grd.FindRow("EMPTY", "USRGRPID")
                                      f.mnuPopUpDelete.PerformClick()
                                      f.btnSave.PerformClick()
                                      f.Close()
                                  End Sub)
        ' The rule columns follow this fixed order rather than rule ID order, so 23 E-File sits
        ' between 14 and 15.
        Assert.Equal("1 Administrator|2 View Only|3 Scan|4 Edit|5 Rule 5|6 Rule 6|8 Rule 8|14 Rule 14|23 E-File|15 Access Annotations|16 Document Queue|17 Rule 17|9 Rule 9|10 Rule 10|11 Rule 11|12 Rule 12|13 Rule 13|19 Rule 19|22 Rule 22|24 Rule 24|18 View Impounded|20 View Confidential|21 View Sealed", String.Join("|", l_RuleCols))
        ' EMPTY must be gone, CLERKS must sit in UGRP, and READERS must now be in UGRP2.
        Assert.Equal("ADMINISTRATOR UGRP,CLERKS UGRP,READERS UGRP2,VIEW ONLY UGRP,WRITERS UGRP", TestDatabase.Scalar("Select string_agg(USRGRPID||' '||GRPID, ',' Order By USRGRPID) As N From GALIMG.IMGUSRGRP Where GRPID In ('UGRP','UGRP2')"))
        Assert.Equal("CLERKS 3,CLERKS 4,WRITERS 4", TestDatabase.Scalar("Select string_agg(USRGRPID||' '||RULID, ',' Order By USRGRPID, RULID) As N From GALIMG.IMGUSRGRPRUL Where GRPID = 'UGRP' And USRGRPID In ('CLERKS','WRITERS')"))
        ' One log row is expected for each group touched: Added, Deleted or Modified, followed by
        ' the group's name.
        Assert.Equal("User_Group_Added CLERKS,User_Group_Deleted EMPTY,User_Group_Modified READERS,User_Group_Modified WRITERS", TestDatabase.Scalar("Select string_agg(ACTION||' '||EVNTDESC, ',' Order By ACTION, EVNTDESC) As N From GALIMG.IMGEVNTLOG Where USRID = 'GAL' And EVNTDESC In ('CLERKS','EMPTY','READERS','WRITERS')"))
    End Sub

    <Fact>
    Public Sub GroupsOfOneNameInTwoImagingGroupsHaveARowEach()
        TestDatabase.Query("Delete From GALIMG.IMGUSRGRP")
        TestDatabase.Query("Delete From GALIMG.IMGUSRGRPRUL")
        ' OpenGroups is not used here because it would wipe these two READERS groups and seed its
        ' own five.
        MakeGroups({"READERS", "UGRP", 2, 3}, {"READERS", "UGRP2", 2, 4})
        Dim l_Rows As String() = Nothing
        Using l_Main As New frmMain(), l_Answerer As New Answerer(Sub(f As frmUserGroups)
                                                                     ' Starting at row 1 skips the header, and taking
                                                                     ' Count - 2 rows leaves out the blank new-entry row
                                                                     ' at the end.
                                                                     l_Rows = Enumerable.Range(1, f.grd.Rows.Count - 2).Select(Function(r) f.grd.ItemString(r, "USRGRPID") & " " & f.grd.ItemString(r, "GRPID")).ToArray
                                                                     f.Close()
                                                                 End Sub)
            l_Main.CurrentUser = TestDatabase.SignIn("GAL", "UGRP", 1)
            l_Main.mnuUserGroups.PerformClick()
        End Using
        Assert.Equal({"READERS UGRP", "READERS UGRP2"}, l_Rows)
    End Sub

    <Fact>
    Public Sub SaveRefusesABlankNameAnApostropheNoRuleAndADuplicate()
        ' Four OK replies close the four refusals, and the final No answers the save prompt raised
        ' on Close, so nothing entered is written.
        Dim l_Answerer = OpenGroups("UGADMIN", "UGRP", Sub(f As frmUserGroups)
                                                           Dim l_Row As Integer = f.grd.Rows.Count - 1
                                                           ' Each name is typed into the same new-entry row and
                                                           ' saved: O'BRIEN fails the apostrophe check, "" the
                                                           ' blank check, and NEW the rule check, since no rule
                                                           ' is ticked for it.
                                                           For Each l_Name In {"O'BRIEN", "", "NEW", "WRITERS"}
                                                               UserEdit(f.grd, l_Row, 0, l_Name)
                                                               ' Column 8 is ticked so that WRITERS passes the rule
                                                               ' check and reaches the duplicate check.
                                                               If l_Name = "WRITERS" Then UserEdit(f.grd, l_Row, 8)
                                                               f.btnSave.PerformClick()
                                                           Next
                                                           f.Close()
                                                       End Sub, DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.No)
        Assert.Equal({"The user group name cannot contain an apostrophe.", "The User group cannot be blank.", "At least one rule must be selected.", "Duplicate user group name", "Do you want to save your changes?"}, l_Answerer.Messages)
        ' Only the five seeded UGRP groups may remain after all four refusals.
        Assert.Equal(5, TestDatabase.Scalar("Select count(*) As N From GALIMG.IMGUSRGRP Where GRPID = 'UGRP'"))
    End Sub

    <Fact>
    Public Sub FilingTypeOverrideListsTheUnshownSecureTypesAndSavesItsTicks()
        TestDatabase.Query("Delete From GALIMG.IMGFILECODES")
        ' Adoption is filing code 1 with event code 101, which matches the existing IMGFCSEC row
        ' for READERS, so it is expected to show as ticked.
        TestDatabase.Query("Insert Into GALIMG.IMGFILECODES Values(1,101,'Adoption',1,'I','Y'),(2,102,'Custody',1,'C','Y'),(3,103,'Grand Jury',1,'S','Y'),(4,104,'Plain',1,'N','Y'),(5,105,'Old',1,'I','N'),(6,106,'Paper',0,'C','Y')")
        TestDatabase.Query("Delete From GALIMG.IMGFCSEC")
        TestDatabase.Query("Insert Into GALIMG.IMGFCSEC Values(1,101,'CIRCUIT CLERK','UGRP','READERS')")
        Dim l_Listed As String() = Nothing
        OpenGroups("CCUSER", "CIRCUIT CLERK", Sub(f)
                                                  If TypeOf f Is frmFilingTypes Then
                                                      Dim grd = CType(f, frmFilingTypes).grd
                                                      ' Starting at row 1 skips the header, and each entry
                                                      ' pairs the description with the SELECT column's Y
                                                      ' or N.
                                                      l_Listed = Enumerable.Range(1, grd.Rows.Count - 1).Select(Function(r) grd.ItemString(r, "FCDESC") & " " & grd.CellCheckedYN(r, "SELECT")).ToArray
                                                      ' Column 2 is clicked on both rows, unticking
                                                      ' Adoption and ticking Custody, so after saving only
                                                      ' Custody (2, 102) remains in IMGFCSEC.
                                                      UserEdit(grd, 1, 2)
                                                      UserEdit(grd, 2, 2)
                                                      CType(f, frmFilingTypes).btnSave.PerformClick()
                                                      Return
                                                  End If
                                                  Dim l_Form As frmUserGroups = f
                                                  Dim l_Row As Integer = l_Form.grd.FindRow("READERS", "USRGRPID")
                                                  ' Before the override opens, READERS gets the last
                                                  ' rule column ticked.
                                                  UserEdit(l_Form.grd, l_Row, l_Form.grd.Cols.Count - 1)
                                                  ' The Filing Type pop-up acts on the current row, so
                                                  ' READERS is made current first.
                                                  l_Form.grd.Row = l_Row
                                                  l_Form.mnuPopUpFilingType.PerformClick()
                                                  l_Form.Close()
                                              End Sub, DialogResult.No)
        ' Only Adoption and Custody are listed out of the six codes inserted, and Adoption alone
        ' starts ticked.
        Assert.Equal({"Adoption Y", "Custody N"}, l_Listed)
        Assert.Equal("2 102 CIRCUIT CLERK UGRP READERS", TestDatabase.Scalar("Select string_agg(IMGFCID||' '||EVTCOD||' '||OWNERGRPID||' '||GRPID||' '||USRGRPID, ',') As N From GALIMG.IMGFCSEC"))

        ' A group that sees every secure kind has no type to override.
        l_Listed = Nothing
        OpenGroups("CCUSER", "CIRCUIT CLERK", Sub(f)
                                                  If TypeOf f Is frmFilingTypes Then
                                                      l_Listed = Enumerable.Range(1, CType(f, frmFilingTypes).grd.Rows.Count - 1).Select(Function(r) CType(f, frmFilingTypes).grd.ItemString(r, "FCDESC")).ToArray
                                                      ' The form is closed without saving, so IMGFCSEC
                                                      ' keeps the row written in the first pass.
                                                      f.Close()
                                                      Return
                                                  End If
                                                  Dim l_Form As frmUserGroups = f
                                                  Dim l_Row As Integer = l_Form.grd.FindRow("READERS", "USRGRPID")
                                                  ' The last three grid columns are each toggled for
                                                  ' READERS.
                                                  For l_Col As Integer = l_Form.grd.Cols.Count - 3 To l_Form.grd.Cols.Count - 1
                                                      UserEdit(l_Form.grd, l_Row, l_Col)
                                                  Next
                                                  l_Form.grd.Row = l_Row
                                                  l_Form.mnuPopUpFilingType.PerformClick()
                                                  l_Form.Close()
                                              End Sub, DialogResult.No)
        Assert.Empty(l_Listed)
    End Sub

End Class
