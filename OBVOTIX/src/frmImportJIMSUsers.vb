Imports OBVOTIX.Connection
Imports OBVOTIX.Imaging

''' <summary>
''' Lists the court system's users that are not imaging users yet; Import adds the chosen one to
''' the current user's imaging group and leaves its ID in ReturnUserID.
''' </summary>
Friend Class frmImportJIMSUsers
    Private CurrentUser As ImagingUser
    ''' <summary>
    ''' Made in New and disposed in FormClosed.
    ''' </summary>
    Private adoGENUSR As DataReader

    ''' <summary>
    ''' Stays "" unless an import succeeds, so the caller can tell an import from a cancel.
    ''' </summary>
    Public Property ReturnUserID() As String = ""

    Private Sub LoadGrid()
        Try
            grd.BeginUpdate()
            grd.RemoveNonFixedRows()
            ' The subquery leaves out IDs already in GALIMG.IMGUSR, so an imported user drops off
            ' this list.
            adoGENUSR.Connect("Select USRID,USRNAME From GALGEN.GENUSR Where USRID Not In (Select USRID From GALIMG.IMGUSR) Order By USRID")
            Do While adoGENUSR.Read
                grd.AddItem(adoGENUSR.GetString("USRID"))
                grd.ItemString(grd.Rows.Count - 1, "USRNAME") = adoGENUSR.GetString("USRNAME")
            Loop
            grd.AutoSizeCols()
            grd.ProtectGrid()
            grd.EndUpdate()
            ' With only fixed rows left there is no one to import, so the button is disabled.
            btnImport.Enabled = grd.Rows.Count > grd.Rows.Fixed
        Catch ex As Exception
            Call ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")
        End Try
    End Sub

    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImport.Click
        ' A current row inside the fixed header means no user is chosen.
        If grd.Row < grd.Rows.Fixed Then Return

        Try
            Dim l_UserID As String = grd.ItemString(grd.Row, "USRID")
            Dim l_IMGUSR As New IMGUSR
            ' The new user joins the current user's imaging group with the view-only user group.
            l_IMGUSR.Insert(l_UserID, CurrentUser.GroupID, GlobalConstants.jmViewOnlyGroup, grd.ItemString(grd.Row, "USRNAME"), "Y", "N")
            l_IMGUSR.Dispose()
            ' The event is logged only after the insert succeeds; an exception skips it,
            ' ReturnUserID and Close, leaving the form open.
            Call ImagingLogEvents.ReportLogEvent(CurrentUser.GroupID, CurrentUser.UserID, ImagingLogEvents.LogEvents.User_Added, l_UserID, 0, 0, "", 0, "", 0, 0)

            ' Set before Close, so the value is in place when the caller resumes.
            ReturnUserID = l_UserID
            Me.Close()
        Catch ex As Exception
            Call ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmImportJIMSUsers_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Call ScreenPos.CheckScreenPos(Me, False, True, True, True)
    End Sub

    Private Sub frmImportJIMSUsers_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call LoadGrid()
    End Sub

    Private Sub frmImportJIMSUsers_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Bounds are saved before the reader is disposed, for the next time the form opens.
        Call ScreenPos.SaveScreenPos(Me)
        adoGENUSR.Dispose()
    End Sub

    Public Sub New(ByVal prmUser As ImagingUser)
        Call InitializeComponent()

        CurrentUser = prmUser
        adoGENUSR = New DataReader
    End Sub
End Class
