''' <summary>
''' The error report that the unhandled-error handlers send every error to (ErrorLog.ReportError).
''' </summary>
Public Class ErrorLogTests

    ''' <summary>
    ''' Throws and catches a three-level chain (InvalidOperationException over ApplicationException
    ''' over IOException), so each exception has been thrown and has a stack trace. The report must
    ''' show every inner message.
    ''' </summary>
    Private Shared Function NestedError() As Exception
        Try
            Try
                Throw New IOException("disk gone")
            Catch ex As Exception
                Throw New InvalidOperationException("save failed", New ApplicationException("write failed", ex))
            End Try
        Catch ex As Exception
            Return ex
        End Try
    End Function

    ''' <summary>
    ''' Picks the last-written file with the given extension in the desktop dump folder. Last throws
    ''' if the folder holds no such file.
    ''' </summary>
    Private Shared Function NewestDump(ByVal prmExtension As String) As String
        Dim l_Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "OBVOTIX Imaging Dump Files")
        Return New DirectoryInfo(l_Folder).GetFiles("*" & prmExtension).OrderBy(Function(f) f.LastWriteTimeUtc).Last.FullName
    End Function

    <Fact>
    Public Sub ReportWritesTheLogAndTheDumpAndOffersMail()
        Dim l_Log As String = Path.Combine(App.App.Path, "Error.log")
        File.Delete(l_Log)
        ' The configuration names the county as sign-in writes it.
        TestDatabase.Query("Insert Into GALCRT.ARYCTY Values('OH003','ASHLAND')")
        ' Pointing the configuration at OH003 and then rewriting the deleted config file makes
        ' each log entry's County line read ASHLAND.
        TestDatabase.Query("Update GALIMG.IMGCFG Set NCICOD = 'OH003'")
        File.Delete(FileHandling.GetConfigFilePath())
        ImagingSharedSubs.UpdateConfigSettings(False)

        ' OK answers the error box and No declines mail, so the third message is the plain
        ' diagnostic-file notice. The given user ID and message must then appear in the text dump.
        Using l_Answerer As New Answerer(DialogResult.OK, DialogResult.No)
            ErrorLog.ReportError(NestedError(), "Jane Clerk", "JCLERK", "Could not save")
            Assert.Equal("Error: Could not save", l_Answerer.Messages(0))
            Assert.StartsWith("A diagnostic file, ", l_Answerer.Messages(2))
        End Using
        Dim l_Dump As String = File.ReadAllText(NewestDump(".txt"))
        Assert.Contains("User ID: JCLERK", l_Dump)
        Assert.Contains("Error Message: Could not save", l_Dump)
        Assert.Contains("write failed", l_Dump)
        Assert.Contains("disk gone", l_Dump)
        Assert.True(File.Exists(NewestDump(".jpg")))

        ' Waits one second so the second dump is written later than the first and NewestDump picks
        ' it.
        Threading.Thread.Sleep(1000)
        ' Yes tries the mail host, which can't be reached here: the files stay.
        Using l_Answerer As New Answerer(DialogResult.OK, DialogResult.Yes)
            ' With no user or message given, the box shows the outer exception's own message, and
            ' the dump carries no User ID or Error Message lines.
            ErrorLog.ReportError(NestedError())
            Assert.Equal("Error: save failed", l_Answerer.Messages(0))
            Assert.StartsWith("Error sending email - a diagnostic file, ", l_Answerer.Messages(2))
        End Using
        l_Dump = File.ReadAllText(NewestDump(".txt"))
        Assert.DoesNotContain("User ID:", l_Dump)
        Assert.DoesNotContain("Error Message:", l_Dump)
        Assert.Contains("disk gone", l_Dump)

        ' Splitting on the entry header and skipping the text before the first header leaves one
        ' piece per report. The log was deleted at the start, so two reports give exactly two
        ' pieces.
        Dim l_Entries() As String = File.ReadAllText(l_Log).Split({"***   Error    ***"}, StringSplitOptions.None).Skip(1).ToArray
        Assert.Equal(2, l_Entries.Length)
        Assert.Contains("PCJIMS Imaging User ID: JCLERK", l_Entries(0))
        Assert.Contains("Error Message: Could not save", l_Entries(0))
        Assert.DoesNotContain("User ID", l_Entries(1))
        Assert.DoesNotContain("Error Message", l_Entries(1))
        For Each l_Entry As String In l_Entries
            Assert.Contains("County: ASHLAND", l_Entry)
            Assert.Contains("InnerException: System.ApplicationException: write failed", l_Entry)
            Assert.Contains("InnerException: System.IO.IOException: disk gone", l_Entry)
        Next
    End Sub

End Class
