''' <summary>List of common date ranges; choosing one sets BeginDate and EndDate and raises SelectionChanged.</summary>
Public Class OBVOTIXDateRange
    Inherits ComboBox

    Public Property BeginDate As Date
    Public Property EndDate As Date

    Public Event SelectionChanged As EventHandler

    Public Sub New()
        ' DropDownList allows only the listed ranges. Their order matters, because index pairs
        ' decide each range.
        DropDownStyle = ComboBoxStyle.DropDownList
        Items.AddRange({"Today", "Yesterday", "This Week", "Last Week", "This Month", "Last Month", "This Year", "Last Year"})
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        If SelectedIndex < 0 Then Return
        Dim l_Today As Date = Date.Today
        ' Items come in pairs: the current range, then the one before it.
        Dim l_Back As Integer = SelectedIndex Mod 2

        ' Index \ 2 picks the kind of range: 0 a day, 1 a week, 2 a month, 3 a year.
        Select Case SelectedIndex \ 2
            Case 0
                BeginDate = l_Today.AddDays(-l_Back)
                EndDate = BeginDate
            Case 1
                ' Weeks start on Sunday, since DayOfWeek counts from Sunday as 0. On a Wednesday
                ' (3), This Week starts 3 days back and Last Week 10 days back; each ends six days
                ' later.
                BeginDate = l_Today.AddDays(-l_Today.DayOfWeek - 7 * l_Back)
                EndDate = BeginDate.AddDays(6)
            Case 2
                BeginDate = New Date(l_Today.Year, l_Today.Month, 1).AddMonths(-l_Back)
                ' The month ends the day before the next month's 1st, so a month of 30 days ends
                ' on the 30th.
                EndDate = BeginDate.AddMonths(1).AddDays(-1)
            Case 3
                BeginDate = New Date(l_Today.Year - l_Back, 1, 1)
                EndDate = BeginDate.AddYears(1).AddDays(-1)
        End Select
        ' Raised after both dates are set, whenever an item becomes selected, including a
        ' selection made in code.
        RaiseEvent SelectionChanged(Me, e)
    End Sub
End Class
