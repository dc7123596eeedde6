Namespace Imaging

    ''' <summary>
    ''' The signed-in imaging user: the user's GALIMG.IMGUSR row and the rules of the user's group
    ''' (GALIMG.IMGUSRGRPRUL).
    ''' </summary>
    Public Class ImagingUser

        ''' <summary>
        ''' GALIMG.IMGRUL's "View Only" rule.
        ''' </summary>
        Private Const jmViewOnlyRule As Short = 2

        Private Rules As New List(Of Short)

        Public Property UserID As String
        Public Property UserName As String
        Public Property GroupID As String
        Public Property UserGroupID As String

        ''' <summary>
        ''' Court-system (JIMS) user data that the imaging tables don't hold: public menu user,
        ''' public defender group and attorney.
        ''' </summary>
        Public Property MNUPUB As Boolean
        Public Property PDUsrGrp As String
        Public Property PDAttorneyRGS As String

        ''' <summary>
        ''' An ID with no IMGUSR row gives a user with no group and no rules.
        ''' </summary>
        Public Sub New(ByVal prmUserID As String)
            UserID = prmUserID.Trim
            Using l_User As New IMGUSR
                If l_User.GetUser(UserID) Then
                    UserName = l_User.UserName
                    GroupID = l_User.GroupID
                    UserGroupID = l_User.UserGroupID
                    Using l_Reader As New Connection.DataReader
                        l_Reader.Connect("Select RULID From GALIMG.IMGUSRGRPRUL Where USRGRPID = ? And GRPID = ?", UserGroupID, GroupID)
                        While l_Reader.Read()
                            Rules.Add(l_Reader.GetShort("RULID"))
                        End While
                    End Using
                End If
            End Using
        End Sub

        Public ReadOnly Property ViewOnly As Boolean
            Get
                Return Rules.Contains(jmViewOnlyRule)
            End Get
        End Property

        Public ReadOnly Property IsClerkGroup As Boolean
            Get
                Return GroupID = GlobalConstants.jmClerkGroup
            End Get
        End Property

    End Class

End Namespace
