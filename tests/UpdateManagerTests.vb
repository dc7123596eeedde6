Imports System.Net
Imports System.Reflection
Imports OBVOTIX.UpdateManager

''' <summary>
''' OBVOTIX Update Manager started as its user starts it (Main with an installed program's .exe),
''' against an update site that the test serves from a temp folder on this machine.
''' </summary>
Public Class UpdateManagerTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so each test gets its own site and
    ''' port.
    ''' </summary>
    Private ReadOnly m_Site As New UpdateSite()
    ''' <summary>
    ''' The installed program folder, which the constructor wipes and rebuilds for each test.
    ''' </summary>
    Private ReadOnly m_Program As String = Path.Combine(FolderFunctions.GALProgramFilesPath(), "OBVOTIX Imaging")
    ''' <summary>
    ''' The installed .exe is a copy of the main imaging assembly. Main is given this path and
    ''' refuses a file that is not executable.
    ''' </summary>
    Private ReadOnly m_Exe As String = Path.Combine(m_Program, "OBVOTIX.exe")
    ''' <summary>
    ''' Tests read update outcomes from this log in the program's Temp folder.
    ''' </summary>
    Private ReadOnly m_Log As String = Path.Combine(m_Program, "Temp", "OBVOTIXImaging_Update.log")
    ' Installed Alpha.dll and Beta.dll are file version 1.0.0.0; the site's Alpha.dll is newer.
    Private ReadOnly m_Old As String = GetType(UpdateManagerTests).Assembly.Location
    ''' <summary>
    ''' The newer file is another assembly whose file version is above the test assembly's. Its
    ''' version string goes into the _Latest listing, so Alpha compares as newer.
    ''' </summary>
    Private ReadOnly m_New As String = GetType(Xunit.Abstractions.ITest).Assembly.Location
    Private ReadOnly m_NewVersion As String = Diagnostics.FileVersionInfo.GetVersionInfo(m_New).FileVersion
    ' A folder whose path is shorter than the <GALCOMMONDIR> that names it.
    Private ReadOnly m_Common As String = Path.Combine(Path.GetTempPath(), "obvc")

    ''' <summary>
    ''' Installs Alpha and Beta at the old version and fills the site: the masterlist of controlled
    ''' files, a mapping of the Program Files group to the target directory, and a newer Alpha. It
    ''' also points the registry at the site.
    ''' </summary>
    Public Sub New()
        If Directory.Exists(m_Program) Then Directory.Delete(m_Program, True)
        Directory.CreateDirectory(m_Program)
        File.Copy(GetType(frmMain).Assembly.Location, m_Exe)
        File.Copy(m_Old, Path.Combine(m_Program, "Alpha.dll"))
        File.Copy(m_Old, Path.Combine(m_Program, "Beta.dll"))
        ' Only files named here are under update control. Delta.dll is missing, so its _Latest
        ' line is ignored and the file is never fetched.
        m_Site.Add("masterlist.txt", "Alpha.dll" & vbLf & "Beta.dll" & vbLf & "Gamma.dll" & vbLf & "jimasimagingviewer.dll" & vbLf & "Data.DA0" & vbLf & "Epsilon.dll")
        m_Site.Add("OBVOTIX Imaging/OBVOTIXImaging1_FGI.txt", "' IS:AppName OBVOTIX Imaging" & vbLf & "[Program Files]" & vbLf & "Target=<TARGETDIR>" & vbLf & "SelfRegistering=No")
        File.Copy(m_New, Path.Combine(m_Site.Folder, "OBVOTIX Imaging", "Alpha.dll"))
        Latest("' IS:UpdateAvailable True")
        Registry.SaveGALSetting("OBVOTIX", "", "OBVOTIXUpdateURL.NET", "http://" & m_Site.Address & "/update")
        ' The connectivity check is sent to the local site, so it passes without internet access.
        Registry.SaveGALSetting(Updater.SettingsName, "", "InternetCheckHost", m_Site.Address)
        ' Clearing the saved version lets tests check whether a finished update writes 1.0.1.
        Registry.SaveGALSetting("OBVOTIX Imaging", "", "VersionString.NET", "")
    End Sub

    ''' <summary>The _Latest file: prmHeader, then Alpha (newer), Beta (same), Delta (not under update control) and prmMore.</summary>
    Private Sub Latest(ByVal prmHeader As String, ParamArray prmMore() As String)
        ' Each file line is tab-separated group, name, file version and byte size. The downloaded
        ' file is checked against that size.
        Dim l_Lines As New List(Of String) From {"' IS:VersionString 1.0.1", prmHeader,
            String.Join(vbTab, "Program Files", "Alpha.dll", m_NewVersion, FileLen(m_New)),
            String.Join(vbTab, "Program Files", "Beta.dll", "1.0.0.0", FileLen(m_Old)),
            String.Join(vbTab, "Program Files", "Delta.dll", "1.0.0.0", "1")}
        ' Lines are joined with CRLF, and any prmMore lines follow the three file lines.
        m_Site.Add("OBVOTIX Imaging/OBVOTIXImaging1_Latest.txt", String.Join(vbCrLf, l_Lines.Concat(prmMore)))
    End Sub

    ''' <summary>
    ''' Runs Main with prmArgument. Once the update has ended, the status window goes to prmOnForm
    ''' and is closed with Exit; every other window goes to prmOnForm.
    ''' </summary>
    Private Function Run(ByVal prmArgument As String, ByVal prmOnForm As Action(Of Form), ParamArray prmReplies() As DialogResult) As List(Of String)
        ' Main reads its argument from the application's command line. Setting the non-public
        ' InternalCommandLine by reflection makes Main see prmArgument as if the program had been
        ' started with it.
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).
            SetValue(UpdateManager.My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)({prmArgument}))
        Using l_Timer As New Timer With {.Interval = 50},
              l_Answerer As New Answerer(Sub(f)
                                             ' The status window is not passed on at once. It is
                                             ' kept in the timer's Tag and the timer started, so
                                             ' prmOnForm sees it only after the update has ended.
                                             If TypeOf f Is frmStatus Then
                                                 l_Timer.Tag = f
                                                 l_Timer.Start()
                                             ElseIf prmOnForm IsNot Nothing Then
                                                 prmOnForm(f)
                                             End If
                                         End Sub, prmReplies)
            ' A tick that comes inside a dialog's message loop has a deeper stack than one in the
            ' status window's own loop, and waits: the status window is closed from its own loop.
            Dim l_Depth As Integer = Integer.MaxValue
            AddHandler l_Timer.Tick, Sub()
                                         Dim l_Status As frmStatus = l_Timer.Tag
                                         Dim l_Now As Integer = New Diagnostics.StackTrace().FrameCount
                                         l_Depth = Math.Min(l_Depth, l_Now)
                                         ' An enabled Exit button is taken as the sign that the
                                         ' update has ended. Until then, and during ticks inside
                                         ' nested loops, the tick does nothing and fires again 50
                                         ' ms later.
                                         If l_Now > l_Depth OrElse Not l_Status.btnExit.Enabled Then Return
                                         l_Timer.Stop()
                                         ' prmOnForm sees the status window, if it has not already
                                         ' been disposed, before Exit closes it.
                                         If prmOnForm IsNot Nothing AndAlso Not l_Status.IsDisposed Then prmOnForm(l_Status)
                                         l_Status.btnExit.PerformClick()
                                     End Sub
            ' Main runs the whole update on this thread and returns after the status window has
            ' closed.
            UpdateManager.Main.Main()
            ' Main's Application.Exit leaves a quit message; take it, so that later windows stay open.
            Application.DoEvents()
            Return l_Answerer.Messages
        End Using
    End Function

    ''' <summary>
    ''' Returns an installed file's bytes, for comparison with m_Old or m_New.
    ''' </summary>
    Private Function Installed(ByVal prmName As String) As Byte()
        Return File.ReadAllBytes(Path.Combine(m_Program, prmName))
    End Function

    <Fact>
    Public Sub UpdateReplacesTheNewerFileAfterASizeCheckAndKeepsTheVersion()
        ' Alpha.dll's first download will be half its length, so the size check fails and the file
        ' is fetched again.
        m_Site.ShortOnce.Add("Alpha.dll")
        ' A second group goes to the folder that its target's variable names.
        Registry.SaveGALSetting("", "", "CommonFilesPath", m_Common)
        m_Site.Add("OBVOTIX Imaging/OBVOTIXImaging1_FGI.txt", "' IS:AppName OBVOTIX Imaging" & vbLf & "[Program Files]" & vbLf & "Target=<TARGETDIR>" & vbLf & "SelfRegistering=No" & vbLf & "[Common]" & vbLf & "Target=<GALCOMMONDIR>" & vbLf & "SelfRegistering=No")
        File.Copy(m_New, Path.Combine(m_Site.Folder, "OBVOTIX Imaging", "Epsilon.dll"))
        ' Epsilon.dll is listed in the Common group, so it is installed under m_Common rather than
        ' the program folder.
        Latest("' IS:UpdateAvailable True", String.Join(vbTab, "Common", "Epsilon.dll", m_NewVersion, FileLen(m_New)))
        ' The update finishes with no message boxes, and Run's timer then clicks Exit.
        Assert.Empty(Run(m_Exe, Nothing))

        Assert.Equal(File.ReadAllBytes(m_New), Installed("Alpha.dll"))
        Assert.Equal(File.ReadAllBytes(m_Old), Installed("Beta.dll"))
        Assert.Equal(File.ReadAllBytes(m_New), File.ReadAllBytes(Path.Combine(m_Common, "Epsilon.dll")))
        ' The first copy came short: it was fetched again. Files the site holds the same or
        ' doesn't control are not fetched.
        Assert.Equal(2, m_Site.Requests.Where(Function(r) r = "Alpha.dll").Count)
        Assert.DoesNotContain("Beta.dll", m_Site.Requests)
        Assert.DoesNotContain("Delta.dll", m_Site.Requests)
        Dim l_Log As String = File.ReadAllText(m_Log)
        ' The log records the size mismatch on Alpha and skips Beta, whose version and size match
        ' the site's.
        Assert.Contains("Error: File size mismatch:  Alpha.dll", l_Log)
        Assert.Matches("Skipping update of "".*Beta\.dll""", l_Log)
        ' After a successful update no backup of Alpha is left in Temp.
        Assert.False(File.Exists(Path.Combine(m_Program, "Temp", "Alpha.dll.backup")))
        ' The version string from _Latest is saved only when the update completes.
        Assert.Equal("1.0.1", Registry.GetGALSetting("OBVOTIX Imaging", "", "VersionString.NET", ""))
    End Sub

    Private Function HoldOpen(ByVal prmName As String) As Process
        ' exec replaces sh with sleep, which keeps the file open as its stdin for 600 seconds. The
        ' process keeps the started ID and shows as sleep until killed.
        Return Process.Start(New ProcessStartInfo("sh", "-c ""exec sleep 600 < '" & Path.Combine(m_Program, prmName) & "'""") With {.UseShellExecute = False})
    End Function

    <Fact>
    Public Sub ViewLogShowsTheUpdatedFileAndTheFailedRegistrationAndSaveWritesThem()
        ' The COM assembly can't be unregistered or registered here (no RegAsm under Mono).
        File.Copy(m_New, Path.Combine(m_Site.Folder, "OBVOTIX Imaging", "jimasimagingviewer.dll"))
        ' jimasimagingviewer.dll is in the masterlist and listed as newer. Its registration step
        ' fails here, and the log lists it under "Could not register:".
        Latest("' IS:UpdateAvailable True", String.Join(vbTab, "Program Files", "jimasimagingviewer.dll", m_NewVersion, FileLen(m_New)))
        Dim l_Saved As String = Path.Combine(m_Program, "saved.txt")
        Dim l_Shown As String() = Nothing
        Dim l_ShownBefore As String() = Nothing
        ' The log is viewed twice with View Log.
        Dim l_Messages = Run(m_Exe, Sub(f)
                                        Dim l_Viewer = TryCast(f, frmLogViewer)
                                        If TypeOf f Is frmStatus Then
                                            CType(f, frmStatus).btnViewLog.PerformClick()
                                            CType(f, frmStatus).btnViewLog.PerformClick()
                                        ElseIf l_Viewer IsNot Nothing Then
                                            l_ShownBefore = l_Shown
                                            l_Shown = l_Viewer.lstLog.Items.Cast(Of String).ToArray
                                            ' l_ShownBefore is Nothing only on the first viewing,
                                            ' so only that viewing saves.
                                            If l_ShownBefore Is Nothing Then l_Viewer.btnSave.PerformClick()
                                            l_Viewer.btnExit.PerformClick()
                                        ElseIf f.Text = "Save As" Then
                                            ' The Save As dialog is driven through its controls:
                                            ' the editable combo box takes the file name, then its
                                            ' Save button is clicked.
                                            f.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = l_Saved
                                            f.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                                        End If
                                    End Sub)

        Assert.Empty(l_Messages)
        ' A replaced file is listed indented four spaces, followed by a tab and its old version ->
        ' new version.
        Assert.Contains("    Alpha.dll" & vbTab & "1.0.0.0 -> " & m_NewVersion, l_Shown)
        ' Viewed twice, the failed registration is listed once.
        Assert.Single(l_Shown.SkipWhile(Function(l) l <> "Could not register:"), Function(l) l.EndsWith("jimasimagingviewer.dll" & vbTab & m_NewVersion))
        ' The second view matches the first, so viewing the log adds nothing to it.
        Assert.Equal(l_ShownBefore, l_Shown)
        ' The saved file holds the viewer's lines, one for one.
        Assert.Equal(l_Shown, File.ReadAllLines(l_Saved))
    End Sub

    <Fact>
    Public Sub AFileHeldOpenWaitsInTheFileLocksWindowAndCancelAborts()
        ' A .DA0 file is always updated, but only as the other files are.
        File.Copy(m_Old, Path.Combine(m_Program, "Data.DA0"))
        File.Copy(m_New, Path.Combine(m_Site.Folder, "OBVOTIX Imaging", "Data.DA0"))
        ' Data.DA0 is installed at the old version and listed newer on the site.
        Latest("' IS:UpdateAvailable True", String.Join(vbTab, "Program Files", "Data.DA0", m_NewVersion, FileLen(m_New)))
        Dim l_Locked As New List(Of String)
        ' With Alpha held open, the locks window lists the holder, and Cancel confirmed Yes aborts
        ' the update.
        Using l_Holder As Process = HoldOpen("Alpha.dll")
            Try
                Dim l_Messages = Run(m_Exe, Sub(f)
                                                Dim l_Locks = TryCast(f, frmFileLocks)
                                                If l_Locks Is Nothing Then Return
                                                l_Locked.AddRange(l_Locks.lstProcesses.Items.Cast(Of String))
                                                l_Locks.btnCancel.PerformClick()
                                            End Sub, DialogResult.Yes)
                Assert.Equal({"Are you sure you want to cancel the update?"}, l_Messages)
                ' There is exactly one lock entry, naming sleep with the holder's process ID.
                Assert.EndsWith("sleep (process " & l_Holder.Id & ")", Assert.Single(l_Locked))
            Finally
                ' Killing in Finally ensures a failed assert does not leave sleep running for 600
                ' seconds.
                l_Holder.Kill()
            End Try
        End Using
        ' Neither file was replaced: Alpha was locked and Data.DA0 goes only with the others.
        Assert.Equal(File.ReadAllBytes(m_Old), Installed("Alpha.dll"))
        Assert.Equal(File.ReadAllBytes(m_Old), Installed("Data.DA0"))
        Assert.Contains("User cancelled file lock wait... Aborting.", File.ReadAllText(m_Log))
        ' An aborted update does not save the version.
        Assert.Equal("", Registry.GetGALSetting("OBVOTIX Imaging", "", "VersionString.NET", ""))
    End Sub

    <Fact>
    Public Sub CancelAnsweredNoKeepsWaitingAndTheUpdateGoesOnOnceTheFileIsFree()
        ' Answering No keeps the locks window's DialogResult at None, so it goes on waiting.
        ' Killing the holder then frees Alpha and the update completes.
        Dim l_Result As DialogResult
        Using l_Holder As Process = HoldOpen("Alpha.dll")
            Dim l_Messages = Run(m_Exe, Sub(f)
                                            Dim l_Locks = TryCast(f, frmFileLocks)
                                            If l_Locks Is Nothing Then Return
                                            l_Locks.btnCancel.PerformClick()
                                            l_Result = l_Locks.DialogResult
                                            l_Holder.Kill()
                                        End Sub, DialogResult.No)
            Assert.Equal({"Are you sure you want to cancel the update?"}, l_Messages)
        End Using
        Assert.Equal(DialogResult.None, l_Result)
        Assert.Equal(File.ReadAllBytes(m_New), Installed("Alpha.dll"))
        Assert.Equal("1.0.1", Registry.GetGALSetting("OBVOTIX Imaging", "", "VersionString.NET", ""))
    End Sub

    <Fact>
    Public Sub SiteMarkedDownAbortsWhenTheCountyIsNotWhitelisted()
        ' Only a whole line names the county.
        TestDatabase.Query("Update GALCRT.ARYSFT Set SFTCO = ?", "Clay")
        ' A no.html file on the site marks it down. CLAYTON contains Clay but is not a whole-line
        ' match, so the county is not whitelisted and _Latest is never asked for.
        m_Site.Add("no.html", "")
        m_Site.Add("wlist.txt", "BROWN" & vbLf & "CLAYTON")
        Assert.Equal({"Sorry, but the JIMS Update site is temporarily unavailable.  Please try again later."}, Run(m_Exe, Nothing))
        Assert.DoesNotContain("OBVOTIXImaging1_Latest.txt", m_Site.Requests)
    End Sub

    <Fact>
    Public Sub ASiteSetWithoutItsSchemeIsAskedOverHttps()
        ' Main adds https to a URL given without a scheme. The local site listens only on http, so
        ' the fetch fails and no request reaches it.
        Registry.SaveGALSetting("OBVOTIX", "", "OBVOTIXUpdateURL.NET", m_Site.Address & "/update")
        Assert.Equal({"There are no updates available at this time." & vbCrLf & vbCrLf & "Could not retrieve file: https://" & m_Site.Address & "/update/OBVOTIX Imaging/OBVOTIXImaging1_Latest.txt"}, Run(m_Exe, Nothing))
        Assert.DoesNotContain("OBVOTIXImaging1_Latest.txt", m_Site.Requests)
    End Sub

    <Fact>
    Public Sub ABadArgumentOrASecondInstanceIsRefused()
        ' A .dll given as the argument is refused as not executable.
        Assert.Equal({"The given file path is not an executable file." & vbCrLf & vbCrLf & "Aborting..."}, Run(Path.Combine(m_Program, "Alpha.dll"), Nothing))

        ' The first instance stops at the site's message and holds its lock until it ends.
        m_Site.Add("no.html", "")
        ' A separate process runs the update manager on the same .exe. With the site marked down
        ' it stops at its message box and keeps its single-instance lock.
        Using l_First As Process = Process.Start(New ProcessStartInfo("mono", """" & GetType(frmStatus).Assembly.Location & """ """ & m_Exe & """") With {.UseShellExecute = False})
            Try
                Dim l_Until As Date = Now.AddSeconds(60)
                ' Waits up to 60 seconds for the log to appear, as the sign that the first
                ' instance has started.
                Do Until File.Exists(m_Log) OrElse Now > l_Until
                    Threading.Thread.Sleep(100)
                Loop
                ' While that instance runs, a second one is refused with a single message.
                Assert.Equal({"Only one instance of this application may run at a time."}, Run(m_Exe, Nothing))
            Finally
                ' The first instance is killed in Finally so it cannot outlive the test.
                l_First.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AnErrorInTheWindowIsReportedAndTheProgramEnds()
        ' The window's next painting fails once.
        Dim l_Failed As Boolean
        ' The callback's window gets a Paint handler that throws once, and Refresh paints right
        ' away. The error handler's message, ending in "Broken", must be the first one raised.
        Dim l_Messages = Run(m_Exe, Sub(f)
                                        AddHandler f.Paint, Sub()
                                                                If l_Failed Then Return
                                                                l_Failed = True
                                                                Throw New InvalidOperationException("Broken")
                                                            End Sub
                                        f.Refresh()
                                    End Sub)
        Assert.Equal("An unexpected error occurred:" & vbCrLf & vbCrLf & "Broken", l_Messages.First)
    End Sub

    <Fact>
    Public Sub LatestFileCanStopTheUpdateWithItsMessage()
        ' A line that can't be read stops the update, and View Log shows it.
        Dim l_Shown As String() = Nothing
        ' A line with no tabs cannot be parsed. The message ends with a CRLF and then the problem
        ' line.
        Latest("' IS:UpdateAvailable True", "Gamma.dll")
        Assert.Equal({"There was a problem reading the list of updates - the file is probably corrupt.  Please run JIMS Update again.  Problem line:  " & vbCrLf & "Gamma.dll"},
                     Run(m_Exe, Sub(f)
                                    ' From the status window, View Log is clicked. The next window
                                    ' the callback sees is the log viewer, whose lines are copied
                                    ' before it is closed.
                                    If TypeOf f Is frmStatus Then CType(f, frmStatus).btnViewLog.PerformClick() : Return
                                    l_Shown = CType(f, frmLogViewer).lstLog.Items.Cast(Of String).ToArray
                                    f.Close()
                                End Sub))
        Assert.Contains("Warnings:", l_Shown)
        Assert.Contains("Gamma.dll", l_Shown)
        Assert.Equal("", Registry.GetGALSetting("OBVOTIX Imaging", "", "VersionString.NET", ""))

        ' With updates marked unavailable, the custom message follows the standard text after a
        ' blank line.
        Latest("' IS:UpdateAvailable False" & vbCrLf & "' IS:CustomMessage Back on Monday.")
        Assert.Equal({"Sorry, but updates for this product are temporarily disabled." & vbCrLf & vbCrLf & "Back on Monday."}, Run(m_Exe, Nothing))

        ' Versions compare by number: 1.0.9 is below 1.0.10.
        Registry.SaveGALSetting("OBVOTIX Imaging", "", "VersionString.NET", "1.0.9")
        ' Compared as numbers, installed 1.0.9 is below the 1.0.10 minimum. Compared as text,
        ' 1.0.9 would sort after 1.0.10.
        Latest("' IS:MinVer 1.0.10")
        Assert.Equal({"Sorry, but the updates are currently restricted to versions greater than or equal to 1.0.10."}, Run(m_Exe, Nothing))
        ' The minimum-version refusal comes before any file is fetched.
        Assert.DoesNotContain("Alpha.dll", m_Site.Requests)
    End Sub

    <Fact>
    Public Sub AFailedCopyPutsBackTheFilesAlreadyReplaced()
        ' Gamma.dll's place is a link into a missing folder, so its copy fails after Alpha.dll was replaced.
        Process.Start("ln", "-s /nonexistent/Gamma.dll """ & Path.Combine(m_Program, "Gamma.dll") & """").WaitForExit()
        File.Copy(m_Old, Path.Combine(m_Site.Folder, "OBVOTIX Imaging", "Gamma.dll"))
        ' Gamma.dll is controlled and listed, so the update tries to copy it onto the broken link
        ' and fails there.
        Latest("' IS:UpdateAvailable True", String.Join(vbTab, "Program Files", "Gamma.dll", "1.0.0.0", FileLen(m_Old)))
        Assert.Empty(Run(m_Exe, Nothing))

        ' Alpha.dll, already replaced, is put back from its backup.
        Assert.Equal(File.ReadAllBytes(m_Old), Installed("Alpha.dll"))
        Assert.Matches("Restoring .*Alpha\.dll", File.ReadAllText(m_Log))
        ' A failed update does not save the version.
        Assert.Equal("", Registry.GetGALSetting("OBVOTIX Imaging", "", "VersionString.NET", ""))
    End Sub

    ''' <summary>
    ''' Stops the site and deletes its folder. It also resets the county name set by the whitelist
    ''' test, removes the CommonFilesPath setting and deletes m_Common.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_Site.Dispose()
        TestDatabase.Query("Update GALCRT.ARYSFT Set SFTCO = ''")
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\Talrazo Associates, Ltd").DeleteValue("CommonFilesPath", False)
        If Directory.Exists(m_Common) Then Directory.Delete(m_Common, True)
    End Sub

    ''' <summary>
    ''' The update site: a temp folder served over HTTP on this machine (URL path /update/...),
    ''' noting each file asked for; a file in ShortOnce is sent cut short the next time.
    ''' </summary>
    Private Class UpdateSite
        Implements IDisposable

        ''' <summary>
        ''' Folder ends in a random temp folder plus "update", so a URL path /update/... maps onto
        ''' it from the parent, and Dispose deletes that random parent.
        ''' </summary>
        Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "update")
        Public ReadOnly Requests As New List(Of String)
        Public ReadOnly ShortOnce As New HashSet(Of String)
        Public ReadOnly Address As String
        Private ReadOnly m_Listener As New HttpListener

        Public Sub New()
            ' Binding port 0 makes the system pick a free port. The listener is then stopped so
            ' that HttpListener can take the port.
            Dim l_Port As New Sockets.TcpListener(IPAddress.Loopback, 0)
            l_Port.Start()
            Address = "127.0.0.1:" & CType(l_Port.LocalEndpoint, IPEndPoint).Port
            l_Port.Stop()
            m_Listener.Prefixes.Add("http://" & Address & "/")
            m_Listener.Start()
            ' A background thread does not keep the test process alive.
            Call New Threading.Thread(AddressOf Serve) With {.IsBackground = True}.Start()
        End Sub

        ''' <summary>
        ''' prmPath may name subfolders, which are created as needed. An existing file is
        ''' overwritten.
        ''' </summary>
        Public Sub Add(ByVal prmPath As String, ByVal prmText As String)
            Dim l_File As String = Path.Combine(Folder, prmPath)
            Directory.CreateDirectory(Path.GetDirectoryName(l_File))
            File.WriteAllText(l_File, prmText)
        End Sub

        Private Sub Serve()
            Do
                Dim l_Context As HttpListenerContext
                Try
                    ' GetContext throws once Dispose has closed the listener, and the loop ends
                    ' there.
                    l_Context = m_Listener.GetContext()
                Catch ex As Exception
                    Return
                End Try
                ' The URL path is mapped onto Folder's parent: /update/masterlist.txt becomes
                ' <random>/update/masterlist.txt.
                Dim l_File As String = Path.Combine(Path.GetDirectoryName(Folder), l_Context.Request.Url.LocalPath.TrimStart("/"c))
                SyncLock Requests
                    ' Each request, found or not, records only the file name, so tests check names
                    ' such as Alpha.dll.
                    Requests.Add(Path.GetFileName(l_File))
                End SyncLock
                If File.Exists(l_File) Then
                    Dim l_Data As Byte() = File.ReadAllBytes(l_File)
                    ' Remove returns True only while the name is in the set, so the file is cut
                    ' short once. A 10-byte file is sent as 5 bytes.
                    If ShortOnce.Remove(Path.GetFileName(l_File)) Then Array.Resize(l_Data, l_Data.Length \ 2)
                    ' A HEAD request gets the status without a body.
                    If l_Context.Request.HttpMethod <> "HEAD" Then l_Context.Response.OutputStream.Write(l_Data, 0, l_Data.Length)
                Else
                    l_Context.Response.StatusCode = 404
                End If
                ' Closing the response sends it, including the 404 for a missing file.
                l_Context.Response.Close()
            Loop
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Listener.Close()
            Directory.Delete(Path.GetDirectoryName(Folder), True)
        End Sub

    End Class

End Class
