''' <summary>
''' Case locks (frmCaseLocks through CaseLocks.Show).
''' </summary>
Public Class CaseLocksTests

    <Fact>
    Public Sub TheLocksAreListedAndTheCheckedOnesRemovedAndLogged()
        ' The signed-in user's ID and group are the values the event-log row at the end is
        ' expected to carry.
        Dim l_User = TestDatabase.SignIn("LOCKADMIN", "LOCKGROUP", 1)
        TestDatabase.Query("Delete From GALIMG.IMGRECLOCK")
        ' Two locks held by other users; dates are yyyyMMdd numbers and times are hhmm numbers.
        ' The asserts below expect 24CM15 in the first data row, and 20240106 to show as
        ' 01/06/2024.
        TestDatabase.Query("Insert Into GALIMG.IMGRECLOCK Values('24CM15','CLERK1','PC1','LOCKGROUP',20240105,930),('24CM16','CLERK2','PC2','OTHER',20240106,1000)")

        Dim l_Listed As New List(Of String)
        ' The handler runs once frmCaseLocks is shown. It ticks SELECT in the first row below the
        ' fixed rows, clicks Remove, and records what is still listed. Closing the form lets Show
        ' return.
        Using l_Answerer As New Answerer(Sub(f)
                                             Dim l_Grid As OBVOTIXGrid = CType(f, frmCaseLocks).grd
                                             l_Grid.CellCheckedBoolean(l_Grid.Rows.Fixed, "SELECT") = True
                                             CType(f, frmCaseLocks).btnRemove.PerformClick()
                                             For l_Row As Integer = l_Grid.Rows.Fixed To l_Grid.Rows.Count - 1
                                                 l_Listed.Add(String.Join("|", {"LOCKKEY", "LOCKUSRID", "LOCKCOMPUTER", "LOCKGRPID", "LOCKDATE"}.Select(Function(c) l_Grid.ItemString(l_Row, c))))
                                             Next
                                             f.Close()
                                         End Sub)
            Call New CaseLocks().Show(l_User)
            ' The removal asks nothing and reports nothing.
            Assert.Empty(l_Answerer.Messages)
        End Using

        Assert.Equal({"24CM16|CLERK2|PC2|OTHER|01/06/2024"}, l_Listed)
        Assert.Equal("24CM16", TestDatabase.Scalar("Select string_agg(LOCKKEY, ',') As N From GALIMG.IMGRECLOCK"))
        ' The log row joins the group, the signed-in user and the removed key.
        Assert.Equal("LOCKGROUP|LOCKADMIN|24CM15", TestDatabase.Scalar("Select GRPID || '|' || USRID || '|' || EVNTDESC As N From GALIMG.IMGEVNTLOG Where ACTION = 'CaseLock_Deleted'"))
    End Sub

End Class
