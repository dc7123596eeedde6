Imports OBVOTIX.Imaging

''' <summary>
''' The test database that test.sh loads before the tests; each test adds the rows it needs.
''' </summary>
Friend Module TestDatabase

    Public Const Password As String = "secret"

    ''' <summary>
    ''' Runs a statement as the data source's own user, who may create roles.
    ''' </summary>
    Public Function Query(ByVal prmSQL As String, ByVal ParamArray prmValues() As Object) As DataReader
        If Database.Active.ApplicationName <> "" Then Database.Active.Close()
        Dim l_Reader As New DataReader()
        l_Reader.Connect(prmSQL, prmValues)
        Return l_Reader
    End Function

    ''' <summary>
    ''' The value of the column named N in the first row.
    ''' </summary>
    Public Function Scalar(ByVal prmSQL As String, ByVal ParamArray prmValues() As Object) As Object
        Using l_Reader As DataReader = Query(prmSQL, prmValues)
            Return If(l_Reader.Read(), l_Reader("N"), Nothing)
        End Using
    End Function

    ''' <summary>
    ''' Makes a court user with an imaging user row and its group's rules, puts the password in the
    ''' inter-process server's store, signs in without the licence check, with imaging access, and
    ''' returns the user.
    ''' </summary>
    Public Function SignIn(ByVal prmUserID As String, ByVal prmGroupID As String, ByVal ParamArray prmRules() As Short) As ImagingUser
        If Scalar("Select count(*) As N From pg_roles Where rolname = ?", prmUserID) = 0 Then
            Query("Create Role """ & prmUserID & """ Login Password '" & Password & "'")
        End If
        Query("Delete From GALIMG.IMGUSR Where USRID = ?", prmUserID)
        Query("Insert Into GALIMG.IMGUSR Values(?,?,?,?,'Y','N')", prmUserID, prmGroupID, prmGroupID & "USERS", "User " & prmUserID)
        Query("Delete From GALIMG.IMGUSRGRPRUL Where USRGRPID = ? And GRPID = ?", prmGroupID & "USERS", prmGroupID)
        For Each l_Rule As Short In prmRules
            Query("Insert Into GALIMG.IMGUSRGRPRUL(USRGRPID,RULID,GRPID) Values(?,?,?)", prmGroupID & "USERS", l_Rule, prmGroupID)
        Next
        SetPassword(prmUserID, Password)
        Registry.SaveGALSetting("Program Options", "", "IMGAccess", "Y")
        Assert.True(LogIn.LogIntoImaging(Nothing, prmUserID, False, True))
        Return New ImagingUser(prmUserID)
    End Function

    Public Sub SetPassword(ByVal prmUserID As String, ByVal prmPassword As String)
        Directory.CreateDirectory(InterProcessServer.StorePath)
        File.WriteAllText(Path.Combine(InterProcessServer.StorePath, prmUserID), prmPassword)
    End Sub

End Module
