''' <summary>
''' Signing in to OBVOTIX Imaging (LogIn.LogIntoImaging and the main window that calls it).
''' </summary>
Public Class LogInTests

    <Fact>
    Public Sub NoPasswordFromTheSuiteStopsWithAMessage()
        ' With no stored password file for the user, sign-in returns False after exactly one
        ' message.
        File.Delete(Path.Combine(InterProcessServer.StorePath, "NOPASS"))
        Using l_Answerer As New Answerer()
            Assert.False(LogIn.LogIntoImaging(Nothing, "NOPASS", False))
            Assert.Equal({"There was a problem retrieving login credentials for Imaging."}, l_Answerer.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        TestDatabase.SignIn("WRONGPW", "CIRCUIT CLERK")
        TestDatabase.SetPassword("WRONGPW", "not the password")
        ' The stored password differs from the role's password, so sign-in is refused.
        Assert.False(LogIn.LogIntoImaging(Nothing, "WRONGPW", False, True))
    End Sub

    <Fact>
    Public Sub WithoutTheLicenceCheckTheConfigurationIsWrittenOnlyWithImagingAccess()
        TestDatabase.SignIn("ACCESS", "CIRCUIT CLERK")
        File.Delete(FileHandling.GetConfigFilePath())
        ' With IMGAccess at N, sign-in still succeeds but writes no configuration file. Set back
        ' to Y, the same call writes the file.
        Registry.SaveGALSetting("Program Options", "", "IMGAccess", "N")
        Assert.True(LogIn.LogIntoImaging(Nothing, "ACCESS", False, True))
        Assert.False(File.Exists(FileHandling.GetConfigFilePath()))
        Registry.SaveGALSetting("Program Options", "", "IMGAccess", "Y")
        ' The caller's database is the one opened.
        Dim l_Database As Database = Nothing
        ' The variable passed in starts as Nothing and afterwards holds the active database.
        Assert.True(LogIn.LogIntoImaging(l_Database, "ACCESS", False, True))
        Assert.Same(Database.Active, l_Database)
        Assert.True(File.Exists(FileHandling.GetConfigFilePath()))
    End Sub

    <Fact>
    Public Sub TheLicenceServerRefusesAndTheMainWindowCloses()
        ' Showing the main window runs its own sign-in. When the licence check there fails, the
        ' window is closed or hidden with no current user, and one message names the program.
        TestDatabase.SignIn(Environment.UserName, "CIRCUIT CLERK")
        Using l_Answerer As New Answerer(), l_Main As New frmMain()
            l_Main.Show()
            ' DoEvents lets the window's load-time sign-in and close run before the asserts.
            Application.DoEvents()
            Assert.True(l_Main.IsDisposed OrElse Not l_Main.Visible)
            Assert.Null(l_Main.CurrentUser)
            Assert.Equal({"No licence is available for OBVOTIX Imaging.exe."}, l_Answerer.Messages)
        End Using
    End Sub

End Class
