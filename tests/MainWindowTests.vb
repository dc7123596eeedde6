''' <summary>
''' The main window's menu, behind the licence check: each item opens its screen for the user.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub EachMenuItemOpensItsScreenForTheSignedInUser()
        ' Each Administration item is clicked in menu order. The callback records the opened
        ' form's name and closes it so the click returns, and no message box may appear. The
        ' expected list fixes both which screens open and their order.
        Dim l_Opened As New List(Of String)
        Using l_Main As New frmMain()
            l_Main.CurrentUser = TestDatabase.SignIn("MENUUSER", "CIRCUIT CLERK", 1)
            Using l_Answerer As New Answerer(Sub(f)
                                                 l_Opened.Add(f.Name)
                                                 f.Close()
                                             End Sub)
                For Each l_Item As ToolStripMenuItem In l_Main.mnuAdministration.DropDownItems
                    l_Item.PerformClick()
                Next
                Assert.Empty(l_Answerer.Messages)
            End Using
        End Using
        Assert.Equal({"frmSystemConfig", "frmUser", "frmUserGroups", "frmPCJImport", "frmMiscConvert", "frmCaseLocks", "frmEditSeals"}, l_Opened)
    End Sub

End Class
