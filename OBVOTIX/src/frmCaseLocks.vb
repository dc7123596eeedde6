Imports OBVOTIX.Connection
Imports OBVOTIX.Imaging

Friend Class frmCaseLocks
    Private CurrentUser As ImagingUser
    ''' <summary>
    ''' Made in New, reused by every LoadGrid, and disposed in FormClosed.
    ''' </summary>
    Private adoIMGRECLOCK As DataReader

    Private Sub LoadGrid()
        Try
            grd.BeginUpdate()
            ' Clearing first lets LoadGrid run again after a removal without doubling rows.
            grd.RemoveNonFixedRows()
            adoIMGRECLOCK.Connect("Select LOCKKEY,LOCKUSRID,LOCKCOMPUTER,LOCKGRPID,LOCKDATE From GALIMG.IMGRECLOCK Order By LOCKKEY")
            Do While adoIMGRECLOCK.Read
                ' AddItem appends a row with the key in its first column, so Rows.Count - 1
                ' addresses that new row for the remaining columns.
                grd.AddItem(adoIMGRECLOCK.GetString("LOCKKEY"))
                grd.ItemString(grd.Rows.Count - 1, "LOCKUSRID") = adoIMGRECLOCK.GetString("LOCKUSRID")
                grd.ItemString(grd.Rows.Count - 1, "LOCKCOMPUTER") = adoIMGRECLOCK.GetString("LOCKCOMPUTER")
                grd.ItemString(grd.Rows.Count - 1, "LOCKGRPID") = adoIMGRECLOCK.GetString("LOCKGRPID")
                ' LOCKDATE is an integer date, shown as a month/day/year text, e.g. 20240315 as
                ' 03/15/2024.
                grd.ItemString(grd.Rows.Count - 1, "LOCKDATE") = adoIMGRECLOCK.GetIntegerAsDate("LOCKDATE", "####/##/##", "MM/dd/yyyy", False)
            Loop
            grd.AutoSizeCols()
            grd.ProtectGrid()
            ' Only SELECT stays editable, so the user can tick rows but not change lock data.
            grd.UnprotectCol("SELECT")
            grd.EndUpdate()
        Catch ex As Exception
            Call ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")
        End Try
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        Cursor = Cursors.WaitCursor
        Try
            ' Starts past the fixed header rows, so only lock rows are checked.
            For l_Row As Integer = grd.Rows.Fixed To grd.Rows.Count - 1
                If grd.CellCheckedBoolean(l_Row, "SELECT") Then
                    ' Each ticked lock is removed and logged in turn; an exception ends the loop,
                    ' so later ticked rows stay until the next Remove.
                    RecordLock.RemoveRecordLock(grd.ItemString(l_Row, "LOCKKEY"))
                    Call ImagingLogEvents.ReportLogEvent(CurrentUser.GroupID, CurrentUser.UserID, ImagingLogEvents.LogEvents.CaseLock_Deleted, grd.ItemString(l_Row, "LOCKKEY"), 0, 0, "", 0, "", 0, 0)
                End If
            Next
        Catch ex As Exception
            Call ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")
        End Try
        ' Runs after the Catch, so the grid always shows the locks left in the table, whether or
        ' not every removal worked.
        Call LoadGrid()
        Cursor = Cursors.Default
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmCaseLocks_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Restores the saved location and size, kept inside the screen's working area, without
        ' centring.
        Call ScreenPos.CheckScreenPos(Me, False, True, True, True)
    End Sub

    Private Sub frmCaseLocks_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call LoadGrid()
    End Sub

    Private Sub frmCaseLocks_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Call ScreenPos.SaveScreenPos(Me)
        adoIMGRECLOCK.Dispose()
    End Sub

    ''' <summary>
    ''' The user is kept for log events and error reports; the reader must exist before Load runs
    ''' LoadGrid.
    ''' </summary>
    Public Sub New(ByVal prmUser As ImagingUser)
        Call InitializeComponent()

        CurrentUser = prmUser
        adoIMGRECLOCK = New DataReader
    End Sub
End Class
