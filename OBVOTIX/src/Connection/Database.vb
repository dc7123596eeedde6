Imports System.Data.Odbc

Namespace Connection

    ''' <summary>
    ''' The court's database, reached through the ODBC data source that the machine's settings
    ''' name (odbc.ini). The database that was opened last with prmActive set is the one every
    ''' DataReader works on.
    ''' </summary>
    Public Class Database
        Implements IDisposable

        Public Enum ErrorHandlingOption
            None
            ReturnErrorText
        End Enum

        ''' <summary>
        ''' Data source name that Open puts in the connection string as DSN.
        ''' </summary>
        Public Const DataSourceName As String = "OBVOTIX"

        ''' <summary>
        ''' Shared by the whole process: the database DataReader works on. Open sets it when
        ''' m_Active_OnOpen is True, and Close of that same instance clears it.
        ''' </summary>
        Private Shared m_Active As Database
        ''' <summary>
        ''' Fixed at construction. It decides whether a successful Open makes this instance the
        ''' active one.
        ''' </summary>
        Private ReadOnly m_Active_OnOpen As Boolean

        Public Property ErrorHandling As ErrorHandlingOption = ErrorHandlingOption.None
        Public ReadOnly Property ApplicationName As String
        ''' <summary>
        ''' Friend, so DataReader can build commands on it. It is Nothing until Open succeeds and
        ''' again after Close.
        ''' </summary>
        Friend Property OdbcConnection As OdbcConnection

        Public Sub New(ByVal prmApplicationName As String, ByVal prmActive As Boolean)
            ApplicationName = prmApplicationName
            m_Active_OnOpen = prmActive
        End Sub

        ''' <summary>
        ''' The open database; with none open, the one the data source's own user names.
        ''' </summary>
        Public Shared ReadOnly Property Active As Database
            Get
                ' With no active database, opens one with no user ID, so the data source's own
                ' login applies, and with no message. Open sets m_Active itself. If that open
                ' fails, m_Active stays Nothing, the property returns Nothing, and the next read
                ' tries again.
                If m_Active Is Nothing Then
                    Dim l_Database As New Database("", True)
                    l_Database.Open("", "", True)
                End If
                Return m_Active
            End Get
        End Property

        ''' <summary>
        ''' If the connection fails, returns False and keeps whatever connection this instance
        ''' already had, because Close runs only after a successful open. On success, the old
        ''' connection is replaced and, when the active flag is set, any other active database is
        ''' closed.
        ''' </summary>
        Public Function Open(ByVal prmUserID As String, ByVal prmPassword As String, Optional ByVal prmSuppressMessage As Boolean = False) As Boolean
            Dim l_Builder As New OdbcConnectionStringBuilder()
            l_Builder("DSN") = DataSourceName
            ' With an empty user ID, no UID or PWD is added and the data source's stored login is
            ' used.
            If prmUserID <> "" Then
                l_Builder("UID") = prmUserID
                l_Builder("PWD") = prmPassword
            End If
            ' Values are sent as quoted text, so the server casts them to each column's type.
            l_Builder("UseServerSidePrepare") = "0"
            Dim l_Connection As New OdbcConnection(l_Builder.ConnectionString)
            Try
                l_Connection.Open()
            Catch ex As OdbcException
                ' A failed connection never becomes OdbcConnection, so Close could not reach it;
                ' it is disposed here.
                l_Connection.Dispose()
                If Not prmSuppressMessage Then
                    MsgBox("Unable to connect to the database: " & ex.Message, MsgBoxStyle.Exclamation, ApplicationName)
                End If
                Return False
            End Try
            ' Close also clears m_Active if this instance was the active one. The lines below set
            ' it again, because the active flag has not changed.
            Close()
            OdbcConnection = l_Connection
            If m_Active_OnOpen Then
                ' Opening database B as active while A is active disposes A's connection, so one
                ' active connection is kept.
                If m_Active IsNot Nothing AndAlso m_Active IsNot Me Then m_Active.Close()
                m_Active = Me
            End If
            Return True
        End Function

        ''' <summary>
        ''' Asks for a user ID and password; the user ID can be changed only when prmAllowUserChange
        ''' is set.
        ''' </summary>
        Public Shared Function ShowLoginForm(ByRef prmUserID As String, ByRef prmPassword As String, ByVal prmAllowUserChange As Boolean) As DialogResult
            ' Builds the dialog in code, and Using disposes the form and its controls afterwards.
            ' The ByRef arguments change only on OK; Cancel leaves the caller's values. Enter
            ' presses OK and Esc presses Cancel through AcceptButton and CancelButton.
            Using l_Form As New Form(), l_User As New TextBox(), l_Password As New TextBox(),
                  l_OK As New Button(), l_Cancel As New Button()
                l_Form.Text = "Log In"
                l_Form.FormBorderStyle = FormBorderStyle.FixedDialog
                l_Form.StartPosition = FormStartPosition.CenterScreen
                l_Form.ClientSize = New Size(260, 100)
                l_User.SetBounds(10, 10, 240, 20)
                l_User.Text = prmUserID
                ' The passed user ID is still shown, but it cannot be edited.
                l_User.ReadOnly = Not prmAllowUserChange
                ' The password box starts empty, whatever prmPassword held.
                l_Password.SetBounds(10, 40, 240, 20)
                l_Password.UseSystemPasswordChar = True
                l_OK.SetBounds(90, 70, 75, 23)
                l_OK.Text = "OK"
                l_OK.DialogResult = DialogResult.OK
                l_Cancel.SetBounds(175, 70, 75, 23)
                l_Cancel.Text = "Cancel"
                l_Cancel.DialogResult = DialogResult.Cancel
                l_Form.Controls.AddRange(New Control() {l_User, l_Password, l_OK, l_Cancel})
                l_Form.AcceptButton = l_OK
                l_Form.CancelButton = l_Cancel
                Dim l_Result As DialogResult = l_Form.ShowDialog()
                If l_Result = DialogResult.OK Then
                    prmUserID = l_User.Text
                    prmPassword = l_Password.Text
                End If
                Return l_Result
            End Using
        End Function

        Public Sub Close()
            ' A second Close finds OdbcConnection already Nothing and skips the dispose.
            If OdbcConnection IsNot Nothing Then
                OdbcConnection.Dispose()
                OdbcConnection = Nothing
            End If
            ' Clearing m_Active makes the next Database.Active open a new default connection.
            If m_Active Is Me Then m_Active = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

End Namespace
