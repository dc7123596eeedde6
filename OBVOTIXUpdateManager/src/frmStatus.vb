Imports OBVOTIX.UpdateManager.InstallShieldVariables
Imports System.IO

Public Class frmStatus

    ''' <summary>
    ''' Each delegate matches one UI-touching method, so that the method can call itself again
    ''' through Me.Invoke when the background update worker calls it off the UI thread.
    ''' </summary>
    Private Delegate Sub SetStatusDelegate(Status As String)
    Private Delegate Sub AddDetailDelegate(Detail As String)
    Private Delegate Sub SetOverallProgressDelegate(Value As Integer, Maximum As Integer)
    Private Delegate Sub SetFileProgressDelegate(PercentDone As Integer)
    Private Delegate Sub SetDownloadRateDelegate(BytesPerSecond As Integer)
    Private Delegate Function AskToDownloadDelegate(UpdatesToDo As Boolean) As Boolean
    Private Delegate Function HasFileLocksDelegate() As Boolean

    ''' <summary>
    ''' Runs the whole check, download and apply sequence off the UI thread. FormClosing uses a
    ''' non-Nothing value to mean work is still in progress.
    ''' </summary>
    Private WithEvents UpdateWorker As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Created at the start of each DoWork run and set to Nothing in its Finally block, so the
    ''' download helpers only work during a run. Its events feed the rate label, the file progress
    ''' bar and the event log.
    ''' </summary>
    Private WithEvents DL As FileDownloader

    'Structure to hold the list of remote files
    Private RemoteFiles As FileGroupCollection

    ''' <summary>
    ''' Non-fatal problems collected during the run. AskToDownload refuses to continue when this
    ''' holds anything, and the view-log button copies these entries into the update log as
    ''' warnings.
    ''' </summary>
    Private Errors As List(Of String)
    ''' <summary>
    ''' Plain file names of every file CopyFiles replaced in this run.
    ''' </summary>
    Private UpdatedFiles As List(Of String)

    'Variables to hold collections
    Private UpdateFiles As FileGroupCollection              'Files to be updated
    ''' <summary>
    ''' Filled by UnregisterObsolete when a component cannot be unregistered. The view-log button
    ''' reports these entries with their file versions.
    ''' </summary>
    Private UnregisterFailedFiles As FileGroupCollection    'Files that failed to unregister
    ''' <summary>
    ''' Filled by RegisterUpdates, and by RestoreBackupFiles on rollback, when a component cannot be
    ''' registered.
    ''' </summary>
    Private RegisterFailedFiles As FileGroupCollection      'Files that failed to register

    'Variables for Update details - version and size
    Private RemoteFileDetails As UpdateFileCollection
    ''' <summary>
    ''' Keyed by plain file name, not full path; DownloadUpdates looks up the expected size here to
    ''' validate each download.
    ''' </summary>
    Private UpdateDetails As UpdateFileCollection

    Private Retried As Boolean

    Private EventLog As EventLog
    Private log As UpdateLog

    ''' <summary>
    ''' Passed to SetWindowPos as the insert-after window, so this form stays above non-topmost
    ''' windows. The two flags keep the current position and size, so the zero X, Y, CX and CY
    ''' arguments are ignored.
    ''' </summary>
    Private Const HWND_TOPMOST As Integer = -1
    Private Const SWP_NOSIZE = &H1
    Private Const SWP_NOMOVE = &H2
    Private Declare Function SetWindowPos Lib "user32.dll" Alias "SetWindowPos" (hWnd As IntPtr, hWndInsertAfter As Integer, X As Integer, Y As Integer, CX As Integer, CY As Integer, [uFlags] As UInteger) As Boolean

    Private Declare Function SetForegroundWindow Lib "user32.dll" Alias "SetForegroundWindow" (hWnd As IntPtr) As Boolean

    ''' <summary>
    ''' Lower-case file names of assemblies registered through RegAsm rather than self-registration.
    ''' Callers lower-case the file name before the Contains test, so the match ignores case.
    ''' </summary>
    Private ReadOnly COMEnabledAssemblies As String() = {"jimasimagingviewer.dll"}

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Every status change is also written to the detail list through AddDetail, so the list keeps
    ''' a full history while the label shows only the latest message.
    ''' </summary>
    Private Sub SetStatus(Status As String)
        If Me.InvokeRequired Then
            Dim d As New SetStatusDelegate(AddressOf SetStatus)
            ' Invoke blocks the worker thread until the UI thread has applied the change, so
            ' status lines appear in the order they were issued.
            Me.Invoke(d, New Object() {Status})
        Else
            lblStatus.Text = Status
            AddDetail(Status)
        End If
    End Sub

    Private Sub AddDetail(Detail As String)
        If Me.InvokeRequired Then
            Dim d As New AddDetailDelegate(AddressOf AddDetail)
            Me.Invoke(d, New Object() {Detail})
        Else
            lstStatus.Items.Add(Detail)
            ' Selecting the last item scrolls the list so the newest line stays visible.
            lstStatus.SelectedIndex = lstStatus.Items.Count - 1
        End If
    End Sub

    Private Sub SetOverallProgress(Value As Integer, Maximum As Integer)
        If Me.InvokeRequired Then
            Dim d As New SetOverallProgressDelegate(AddressOf SetOverallProgress)
            Me.Invoke(d, New Object() {Value, Maximum})
        Else
            ' Maximum is set before Value, so a new Value above the old maximum is not rejected
            ' while the bar is being resized.
            prgOverall.Maximum = Maximum
            prgOverall.Value = Value
        End If
    End Sub

    Private Sub SetFileProgress(PercentDone As Integer)
        If Me.InvokeRequired Then
            Dim d As New SetFileProgressDelegate(AddressOf SetFileProgress)
            Me.Invoke(d, New Object() {PercentDone})
        Else
            prgFile.Value = PercentDone
        End If
    End Sub

    Private Sub SetDownloadRate(BytesPerSecond As Integer)
        If Me.InvokeRequired Then
            Dim d As New SetDownloadRateDelegate(AddressOf SetDownloadRate)
            Me.Invoke(d, New Object() {BytesPerSecond})
        Else
            ' -1 is the sentinel that clears the label; StatusForm_Load uses it so nothing shows
            ' before the first download starts.
            If BytesPerSecond = -1 Then
                lblBytesPerSecond.Text = String.Empty
            ElseIf BytesPerSecond >= 1048576 Then
                Dim MegabytesPerSecond As Double = BytesPerSecond / 1048576  '2^20
                lblBytesPerSecond.Text = String.Format("{0:0.0} MB/sec", MegabytesPerSecond)
            ElseIf BytesPerSecond >= 1024 Then
                Dim KilobytesPerSecond As Double = BytesPerSecond / 1024    '2^10
                lblBytesPerSecond.Text = String.Format("{0:0.0} KB/sec", KilobytesPerSecond)
            Else
                lblBytesPerSecond.Text = String.Format("{0} B/sec", BytesPerSecond)
            End If
            ' The status strip is refreshed right away so the label repaints during fast rate
            ' events.
            stsStatus.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' First gate in DoWork. The GALException ends the run and reaches RunWorkerCompleted as
    ''' e.Error, whose message is shown to the user.
    ''' </summary>
    Private Sub CheckInternetConnection()
        SetStatus("Detecting internet connection...")
        If Not Internet.IsInternetAccessible("www.google.com") Then
            Me.EventLog.Add("Internet connection disabled or inaccessible.")
            Throw New GALException("No internet connection was detected.")
        End If
    End Sub

    Private Sub CheckUpdateSiteAvailable()
        Me.EventLog.Add("Checking availability of JIMS Update site.")
        'Look for the "no.html" flag file.  If it exists and the user is not whitelisted, do not update.
        If DL.FileExists(Globals.MainUpdateURL & "no.html") Then
            If Not IsWhitelisted() Then
                Me.EventLog.Add("Updates down, and not Whitelisted; bailing out...")
                Throw New GALException("Sorry, but the JIMS Update site is temporarily unavailable.  Please try again later.")
            End If
        Else
            Me.EventLog.Add("JIMS Update site appears up.")
            'Look for the blacklist file.  If the county is listed, prevent updates.
            If IsBlacklisted() Then
                Me.EventLog.Add("Updates are available, but are currently disabled.  Code:  BL1")
                Throw New GALException("Sorry, but the JIMS Update site is temporarily unavailable.  Please try again later.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares the county name in upper case with each trimmed, upper-cased line of the named
    ''' list, first from the main update URL and then from the app update URL. A match in either
    ''' list returns True. A failed download of one list just moves on to the next.
    ''' </summary>
    Private Function IsCountyListedInFile(Filename As String) As Boolean
        Dim CountyName As String = New IMGARYSFT().CountyName.Trim.ToUpper
        Dim DownloadedList As String = Path.Combine(Globals.TempPath, Filename)

        If DL.DownloadAsText(Globals.MainUpdateURL & Filename, DownloadedList) Then
            Using sr As New StreamReader(New FileStream(DownloadedList, FileMode.Open, FileAccess.Read))
                While Not sr.EndOfStream
                    Dim tmp As String = sr.ReadLine.ToUpper
                    ' The whole line must equal the county name. A line holding the name plus
                    ' other text does not match.
                    If tmp.Trim = CountyName Then Return True
                End While
            End Using
        End If
        ' The main-URL copy is deleted before the same local path is reused for the app-URL copy.
        File.Delete(DownloadedList)

        If DL.DownloadAsText(Globals.AppUpdateURL & Filename, DownloadedList) Then
            Using sr As New StreamReader(New FileStream(DownloadedList, FileMode.Open, FileAccess.Read))
                While Not sr.EndOfStream
                    Dim tmp As String = sr.ReadLine.ToUpper
                    If tmp.Trim = CountyName Then Return True
                End While
            End Using
        End If

        Return False
    End Function

    Private Function IsWhitelisted() As Boolean
        Return IsCountyListedInFile("wlist.txt")
    End Function

    Private Function IsBlacklisted() As Boolean
        Return IsCountyListedInFile("blist.txt")
    End Function

    Private Sub DownloadLatestFile()
        Me.EventLog.Add("Attempting to get _Latest file.  Fetching:  " & Globals.LatestFile)
        ' Every later step reads this local copy: the enabled flag, the minimum version, the file
        ' list and the version string.
        If DL.DownloadAsText(Globals.AppUpdateURL & Globals.LatestFile, Path.Combine(Globals.TempPath, Globals.LatestFile)) Then
            Me.EventLog.Add("Success getting _Latest file.")
        Else
            Me.EventLog.Add("Failed to get _Latest file.")
            Errors.Add("Could not retrieve file: " & Globals.AppUpdateURL & Globals.LatestFile)
            Throw New GALException("There are no updates available at this time." & vbNewLine & vbNewLine &
                                   "Could not retrieve file: " & Globals.AppUpdateURL & Globals.LatestFile)
        End If
    End Sub

    ''' <summary>
    ''' The Available flag in the downloaded _Latest file can switch updates off. Only a whitelisted
    ''' county gets past that, and anyone else gets a GALException whose message can carry the
    ''' file's custom message.
    ''' </summary>
    Private Sub CheckThatUpdatesAreEnabled()
        'Make sure the updates are available.
        If Not InstallShieldVariables.GetInstallShieldBooleanFromFile(Path.Combine(Globals.TempPath, Globals.LatestFile), VariablesOption.Available, True) Then
            'They are not available; however, if the county is whitelisted, let it through.
            If Not IsWhitelisted() Then
                Me.EventLog.Add("The _Latest file indicates that updates are currently unavailable, and your county is not whitelisted.")
                Dim Message As String = "Sorry, but updates for this product are temporarily disabled."

                Dim CustomMessage As String = InstallShieldVariables.GetInstallShieldStringFromFile(Path.Combine(Globals.TempPath, Globals.LatestFile), VariablesOption.CustomMessage)
                If Not String.IsNullOrEmpty(CustomMessage) Then
                    Me.EventLog.Add("A custom message was found in the _Latest file.  It will be shown to the user.  Custom Message:  " & CustomMessage)
                    ' The custom text is added after a blank line under the standard apology, so
                    ' the dialog shows both.
                    Message &= vbNewLine & vbNewLine & CustomMessage
                End If

                Throw New GALException(Message)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the minimum version from the _Latest file. An empty value means no restriction.
    ''' Otherwise the run stops when the installed version is lower, for example installed 4.1
    ''' against required 4.2.
    ''' </summary>
    Private Sub CheckMinimumVersionRequirements()
        'Make sure the main minimum version requirements are met
        Dim VersionRequired As PatchVersion = New PatchVersion(InstallShieldVariables.GetInstallShieldStringFromFile(Path.Combine(Globals.TempPath, Globals.LatestFile), VariablesOption.MinVerRequired))

        'Is there a version requirement?
        If Not VersionRequired.IsEmpty Then
            'Yes, check it.
            If Globals.AppVersion < VersionRequired Then
                ' Both versions are logged so support can see why the run was refused.
                Me.EventLog.Add("The _Latest file indicates that the user did not have a new enough version to access the available updates." & _
                    "  User version:  " & Globals.AppVersion.ToString() & _
                    vbTab & "Required version:  " & VersionRequired.ToString())

                Dim Message As String = "Sorry, but the updates are currently restricted to versions greater than or equal to " & _
                    VersionRequired.ToString() & "."

                Dim CustomMessage As String = InstallShieldVariables.GetInstallShieldStringFromFile(Path.Combine(Globals.TempPath, Globals.LatestFile), VariablesOption.CustomMessage)
                If Not String.IsNullOrEmpty(CustomMessage) Then
                    Me.EventLog.Add("A custom message was found in the _Latest file.  It will be shown to the user.  Custom Message:  " & CustomMessage)
                    Message &= vbNewLine & vbNewLine & CustomMessage
                End If

                Throw New GALException(Message)
            End If
        End If
    End Sub

    ''' <summary>
    ''' masterlist.txt must be on disk before ParseLatestFile runs, because FileIsUnderUpdateControl
    ''' reads it for every listed file. A failed download stops the run here.
    ''' </summary>
    Private Sub DownloadUpdateControlList()
        Me.EventLog.Add("Getting 'UpdaterControlList'.")
        If DL.DownloadAsText(Globals.MainUpdateURL & "masterlist.txt", Path.Combine(Globals.TempPath, "masterlist.txt")) Then
            Me.EventLog.Add("Success getting 'UpdateControlList'.")
        Else
            Me.EventLog.Add("Failed to get 'UpdateControlList'.")
            Errors.Add("Error retrieving file:  masterlist.txt from:  " & Globals.AppUpdateURL)

            Throw New GALException("Error retrieving file:  masterlist.txt from:  " & Globals.AppUpdateURL)
        End If
    End Sub

    ''' <summary>
    ''' The _FGI file supplies each group's Target folder to GetTargetPathForGroup. BuildUpdateInfo,
    ''' CopyFiles and RestoreBackupFiles all depend on it, so a failed download stops the run.
    ''' </summary>
    Private Sub DownloadFGIFile()
        Me.EventLog.Add("Attempting to get _FGI file:  " & Globals.FGIFile)
        If DL.DownloadAsText(Globals.AppUpdateURL & Globals.FGIFile, Path.Combine(Globals.TempPath, Globals.FGIFile)) Then
            Me.EventLog.Add("Success getting _FGI file.")
        Else
            Me.EventLog.Add("Failed to get _FGI file.")
            Errors.Add("Error retrieving file:  " & Globals.FGIFile & " from:  " & Globals.AppUpdateURL)

            Throw New GALException("Error retrieving file:  " & Globals.FGIFile & " from:  " & Globals.AppUpdateURL)
        End If
    End Sub

    ''' <summary>
    ''' Fills RemoteFiles and RemoteFileDetails from the _Latest file and sets Globals.NewVersion.
    ''' The run must create the collections before this is called, since every data line is written
    ''' straight into them.
    ''' </summary>
    Private Sub ParseLatestFile()
        Dim Line As String = String.Empty
        Me.EventLog.Add("Parsing _Latest file.")

        If Not System.IO.File.Exists(Path.Combine(Globals.TempPath, Globals.LatestFile)) Then
            ' A missing file only adds an error here. AskToDownload will then stop a check-first
            ' run, while an unattended run goes on with empty collections.
            Errors.Add("There was a problem accessing the downloaded list of updates.  Please run JIMS Update again.")
        Else
            Try
                Using sr As New StreamReader(Path.Combine(Globals.TempPath, Globals.LatestFile))
                    While Not sr.EndOfStream
                        Line = sr.ReadLine
                        ' A data line is any non-empty line that does not start with an
                        ' apostrophe. Its tab-separated fields are group, file name, file version
                        ' and size in bytes.
                        If Line <> String.Empty And Microsoft.VisualBasic.Left(Line, 1) <> "'" Then
                            Dim Fields As String() = Split(Line, vbTab)
                            Dim groupname = Fields(0)
                            Dim filename = Fields(1)

                            If FileIsUnderUpdateControl(filename) Then
                                RemoteFiles(groupname).Files(filename) = filename
                                ' A line with fewer than four fields, or a size that CInt cannot
                                ' convert, throws. The Catch below reports that line as the
                                ' problem line.
                                RemoteFileDetails(filename) = New UpdateFileInfo(filename, New FileVersion(Fields(2)), CInt(Fields(3)))
                            End If
                        ElseIf Line.Contains("IS:VersionString") Then
                            Globals.NewVersion = New PatchVersion(Line.Substring(Line.IndexOf("IS:VersionString") + "IS:VersionString".Length + 1))
                        End If
                    End While
                End Using
            Catch ex As Exception
                Errors.Add("There was a problem reading the list of updates - the file is probably corrupt.  Please run JIMS Update again.  Problem line:  " & vbNewLine & Line)
                Throw New GALException(Globals.ERR_PARSE_LATEST_FILE & vbNewLine & Line)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Case-insensitive substring search of masterlist.txt. The file is controlled if any line
    ''' contains its upper-cased plain name, so FOO.DLL matches a line like C:\APP\FOO.DLL. When the
    ''' list is missing every file is reported as not controlled, and the absence is recorded each
    ''' time.
    ''' </summary>
    Private Function FileIsUnderUpdateControl(Filename As String) As Boolean
        Dim list As String = Path.Combine(Globals.TempPath, "masterlist.txt")
        If System.IO.File.Exists(list) Then
            ' Only the plain name is compared, so a path in the _Latest file does not affect the
            ' match.
            Dim strFilename = Path.GetFileName(Filename).ToUpper
            Using sr As New StreamReader(list)
                While Not sr.EndOfStream
                    Dim tmp As String = sr.ReadLine.ToUpper
                    If tmp.Contains(strFilename) Then Return True
                End While
            End Using
        Else
            Me.EventLog.Add("Could not find UpdateControl list!")
            Errors.Add("Could not find UpdateControl list!")
        End If

        Return False
    End Function

    ''' <summary>
    ''' Resolves each remote group's target folder and offers every file to AddFileToDownload under
    ''' its full local path. Returns True if at least one file needs updating; this value drives
    ''' both the confirmation prompt and whether DownloadUpdates runs.
    ''' </summary>
    Private Function BuildUpdateInfo() As Boolean
        Dim TargetPath As String
        Dim UpdateSomethingFound As Boolean

        For Each fg As FileGroup In RemoteFiles.Items
            TargetPath = GetTargetPathForGroup(fg.Name)
            For Each strFilename As String In fg.Files.Values
                If AddFileToDownload(fg.Name, Path.Combine(TargetPath, strFilename)) Then
                    UpdateSomethingFound = True
                End If
            Next
        Next

        If Not UpdateSomethingFound Then
            AddDetail("Nothing to update!")
        End If

        Return UpdateSomethingFound
    End Function

    ''' <summary>
    ''' Adds the file to UpdateFiles under its group, keyed by full path so CopyFiles writes to the
    ''' right folder. It also adds an UpdateDetails entry keyed by plain name, taking the expected
    ''' version and size from RemoteFileDetails. This happens when the local file is missing or
    ''' CompareVersions reports a difference.
    ''' </summary>
    Private Function AddFileToDownload(GroupName As String, Filename As String) As Boolean
        Dim PlainFilename As String = System.IO.Path.GetFileName(Filename)

        'If the file does not exist:
        If Not System.IO.File.Exists(Filename) Then
            ' At this point, we know the file does not exist.  We want to add it to the files to download.
            Me.EventLog.Add("Server says client needs a file they don't have at all:" & vbTab & Filename)

            Me.EventLog.Add("Adding """ & Filename & """ to UpdateFiles.")

            UpdateFiles(GroupName).Files(Filename) = Filename       'Add the file name with path - before, it had just the filename, and it would download to the root.
            ' The RemoteFileDetails lookup uses the plain name, matching how ParseLatestFile keyed
            ' it.
            UpdateDetails(PlainFilename) = New UpdateFileInfo(PlainFilename, RemoteFileDetails(PlainFilename).Version, RemoteFileDetails(PlainFilename).Size)

            AddFileToDownload = True
        ElseIf CompareVersions(RemoteFileDetails(PlainFilename), Filename) Then
            Me.EventLog.Add("Result: Different")
            Me.EventLog.Add("Adding """ & Filename & """ to UpdateFiles.")
            UpdateFiles(GroupName).Files(Filename) = Filename       'Add the file name with path - before, it had just the filename, and it would download to the root.
            UpdateDetails(PlainFilename) = New UpdateFileInfo(PlainFilename, RemoteFileDetails(PlainFilename).Version, RemoteFileDetails(PlainFilename).Size)

            AddFileToDownload = True
        Else
            Me.EventLog.Add("Result: Same")
            Me.EventLog.Add("Skipping update of """ & Filename & """.")
            AddFileToDownload = False
        End If
        ' A blank log line separates the entries for each file.
        Me.EventLog.Add(String.Empty)
    End Function

    ''' <summary>
    ''' Returns True when the server copy should replace the local file. Files with .DA0 in the name
    ''' always update. Files without a server version compare by size. All others compare by
    ''' version, so any difference triggers an update, including a server version lower than the
    ''' local one.
    ''' </summary>
    Private Function CompareVersions(ServerFile As UpdateFileInfo, LocalFilename As String) As Boolean
        'File exists locally; new copy is on the server.  Compare versions.
        Dim ClientFileVersion As FileVersion = FileVersion.FromFile(LocalFilename)
        Try
            Me.EventLog.Add("Comparing client file:" & vbTab & LocalFilename)
            Me.EventLog.Add("Client version:" & vbTab & ClientFileVersion.ToString())
            Me.EventLog.Add("Remote file:" & vbTab & ServerFile.Name)
            Me.EventLog.Add("Remote version:" & vbTab & ServerFile.Version.ToString())

            ' The test looks for the text anywhere in the upper-cased name, not only at the end.
            If ServerFile.Name.ToUpper.Contains(".DA0") Then
                'Due to some compression issues, this file won't pass properly.  Force an update.
                CompareVersions = True
            ElseIf ServerFile.Version.IsEmpty Then
                'The file has no version #.  Compare file sizes.
                Dim tmp As String = "File does not contain version information.  Comparing file size." & vbNewLine
                tmp &= "Client file:" & vbTab & FileLen(LocalFilename) & vbNewLine
                tmp &= "Remote (our) file:" & vbTab & ServerFile.Size.ToString

                Me.EventLog.Add(tmp)
                ' For example, a server size of 2048 against a local length of 2050 returns True;
                ' equal sizes return False.
                Return ServerFile.Size <> FileLen(LocalFilename)
            Else
                'The server file has a version #.  Compare versions.
                Return ServerFile.Version <> ClientFileVersion
            End If
        Catch ex As IOException
            ' When an exception is caught the function returns its default value False, so the
            ' file is treated as unchanged. The error is left for the user to review.
            Errors.Add("SUPDTA ERR:  There was in error in comparing file versions.  Please contact GAL tech support.   File1:  " & ServerFile.Name & vbNewLine & "   File2:  " & LocalFilename)
        Catch ex As Exception
            Errors.Add("There was in error in comparing file versions.  Please contact GAL tech support." & vbNewLine & vbTab & "Remote File:  " & ServerFile.Name & vbNewLine & vbTab & "Client File:  " & LocalFilename)
        End Try
    End Function

    ''' <summary>
    ''' Reads the group's Target property from the _FGI file and replaces each &lt;NAME&gt; token
    ''' with the directory value InstallShieldVariables resolves from that file. For example,
    ''' &lt;A&gt;\Bin becomes the resolved value of &lt;A&gt; followed by \Bin.
    ''' </summary>
    Private Function GetTargetPathForGroup(GroupName As String) As String
        Dim tmpTarget, tmpVariable As String
        Dim VariableStart, VariableEnd As Integer

        tmpTarget = New FGIFileObject(Path.Combine(Globals.TempPath, Globals.FGIFile)).PropertyValue(GroupName, "Target")
        VariableStart = tmpTarget.IndexOf("<")

        While VariableStart >= 0
            VariableEnd = tmpTarget.IndexOf(">", VariableStart)
            tmpVariable = tmpTarget.Substring(VariableStart, VariableEnd - VariableStart + 1)
            tmpTarget = tmpTarget.Replace(tmpVariable, InstallShieldVariables.GetInstallShieldDirectoryVariable(tmpVariable, Path.Combine(Globals.TempPath, Globals.FGIFile)))
            ' The search starts again at the old token position, because the replacement text now
            ' occupies that place and may be shorter or longer.
            VariableStart = tmpTarget.IndexOf("<", VariableStart)
        End While

        Return tmpTarget
    End Function

    ''' <summary>
    ''' Runs on the UI thread so the message box gets this form as owner. Returns False to stop
    ''' before downloading: when the user answers No, when nothing needs updating, or when errors
    ''' were recorded. Returns True straight away when no confirmation is requested.
    ''' </summary>
    Private Function AskToDownload(UpdatesToDo As Boolean) As Boolean
        If Me.InvokeRequired Then
            Dim d As New AskToDownloadDelegate(AddressOf AskToDownload)
            ' Invoke returns an Object, which converts back to the Boolean result of the call made
            ' on the UI thread.
            Return Me.Invoke(d, New Object() {UpdatesToDo})
        Else
            If Globals.CheckFirst Then
                Me.EventLog.Add("Checking for updates first - confirmation will be required.")
                SetStatus("Check complete.")
                Me.EventLog.Add("Updates available:  " & UpdatesToDo)
                If Errors.Count = 0 Then
                    If UpdatesToDo Then
                        If MsgBox("There are updates available.  Would you like to retrieve them now?", MsgBoxStyle.YesNo) = vbNo Then Return False
                    Else
                        SetStatus("There are no updates available at this time.")
                        Return False
                    End If
                Else
                    SetStatus("There were errors.  Please view the log.")
                    Return False
                End If
            Else
                Me.EventLog.Add("Continuing with update process without confirmation.")
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Copies each downloaded file from the temp folder over its target, backing up any existing
    ''' target first. The first missing download or copy failure restores every backup taken so far
    ''' and returns False, and DoWork then cancels the run. Backups are deleted only after every
    ''' file has been copied.
    ''' </summary>
    Private Function CopyFiles() As Boolean
        ' Maps each backup path in the temp folder to the target file it came from;
        ' RestoreBackupFiles uses the pair to copy it back.
        Dim BackupFiles As New Dictionary(Of String, String)
        Dim destDir As String
        Dim DownloadedFilename As String, BackupFilename As String
        Dim OriginalFileVersion As String, NewFileVersion As String

        For Each fg As FileGroup In UpdateFiles.Items
            destDir = GetTargetPathForGroup(fg.Name)
            ' The target folder is created if needed, because a group can bring files into a
            ' folder the install does not have yet.
            IO.Directory.CreateDirectory(destDir)
            For Each filename As String In fg.Files.Values
                DownloadedFilename = Path.Combine(Globals.TempPath, Path.GetFileName(filename))
                ' Backups are named by plain file name, so two groups with the same file name
                ' would share one backup path.
                BackupFilename = Path.Combine(Globals.TempPath, Path.GetFileName(filename) & ".backup")
                AddDetail("  Updating:  " & Path.GetFileName(filename))
                If Not File.Exists(DownloadedFilename) Then
                    Me.EventLog.Add("Could not locate: " & DownloadedFilename)
                    Errors.Add("There was an error copying an updated file:  " & DownloadedFilename)

                    RestoreBackupFiles(BackupFiles)

                    Return False
                Else
                    If File.Exists(filename) Then
                        OriginalFileVersion = FileVersion.FromFile(filename).ToString()
                    Else
                        OriginalFileVersion = "N/A"
                    End If

                    If File.Exists(DownloadedFilename) Then
                        NewFileVersion = FileVersion.FromFile(DownloadedFilename).ToString()
                    Else
                        NewFileVersion = $"ERROR: COULT NOT GET FILE VERSION FOR '{DownloadedFilename}'"
                    End If

                    Try
                        If File.Exists(filename) Then
                            File.Copy(filename, BackupFilename, True)
                            ' Recorded only after the backup copy succeeds, so a rollback never
                            ' tries to restore a backup that was not made.
                            BackupFiles.Add(BackupFilename, filename)
                        End If

                        File.Copy(DownloadedFilename, filename, True)

                        ' The download is removed once copied, so the temp folder keeps only files
                        ' still waiting.
                        File.Delete(DownloadedFilename)

                        log.AddUpdatedFile(Path.GetFileName(filename), OriginalFileVersion, NewFileVersion)
                        UpdatedFiles.Add(Path.GetFileName(filename))
                    Catch ex As Exception
                        Me.EventLog.Add("Could not update: " & Path.GetFileName(filename))
                        Me.EventLog.Add("Error:  " & ex.GetType.ToString)
                        Me.EventLog.Add("Message:  " & ex.Message)
                        Errors.Add("An unknown error occurred." & vbTab & "Function:  CopyFiles" & vbTab & "  Error:  " & ex.GetType().ToString & " - " & ex.Message)

                        RestoreBackupFiles(BackupFiles)

                        Return False
                    End Try
                End If
            Next
        Next

        ' If we got here, all of our files have been copied.  We are going to leave these open for possible rollback until we are completely done.
        Me.EventLog.Add(String.Empty)
        Me.EventLog.Add("Removing backup files")
        For Each KeyName As String In BackupFiles.Keys
            File.Delete(KeyName)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Copies each backup back over its target. It then registers the restored files again, because
    ''' UnregisterObsolete unregistered them before copying. The rules are the same as in
    ''' RegisterUpdates: self-registering groups use RegSvr32, and listed COM assemblies use RegAsm.
    ''' </summary>
    Private Sub RestoreBackupFiles(BackupFiles As Dictionary(Of String, String))
        Me.EventLog.Add(String.Empty)
        Me.EventLog.Add("Restoring backup files")
        Try
            For Each BackupFilename As String In BackupFiles.Keys
                Me.EventLog.Add("Restoring " & BackupFiles(BackupFilename))
                File.Copy(BackupFilename, BackupFiles(BackupFilename), True)
                File.Delete(BackupFilename)
            Next

            Dim IsSelfRegistering As Boolean
            'Re-register the re-enabled components.
            For Each fg As FileGroup In UpdateFiles.Items
                IsSelfRegistering = (fg.Properties("SelfRegistering").ToUpper = "YES")
                For Each filename As String In fg.Files.Values
                    ' Only files with a backup were replaced by this run, so they are the only
                    ' ones registered again.
                    If BackupFiles.ContainsValue(filename) Then
                        If IsSelfRegistering Then
                            If Not RegSvr32.RegServer(filename) Then
                                RegisterFailedFiles(fg.Name).Files(filename) = filename
                            End If
                        ElseIf COMEnabledAssemblies.Contains(Path.GetFileName(filename).ToLower) Then
                            If Not RegAsmCalls.RegAsm(filename, RegAsmCalls.RegAsmAction.Register) Then
                                RegisterFailedFiles(fg.Name).Files(filename) = filename
                            End If
                        End If
                    End If
                Next
            Next

            ' Clearing the dictionary stops CopyFiles from deleting the backups afterwards.
            BackupFiles.Clear()
        Catch ex As Exception
            Me.EventLog.Add("Could not restore backup files")
            Me.EventLog.Add("Error:  " & ex.GetType.ToString)
            Me.EventLog.Add("Message:  " & ex.Message)
            Errors.Add("An unknown error occurred." & vbTab & "Function:  RestoreBackupFiles" & vbTab & "  Error:  " & ex.GetType().ToString & " - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the user gives up waiting for locked files, and DoWork cancels the run. It
    ''' runs on the UI thread because it may show a modal lock window owned by this form.
    ''' </summary>
    Private Function HasFileLocks() As Boolean
        If Me.InvokeRequired Then
            Dim d As New HasFileLocksDelegate(AddressOf HasFileLocks)
            Return Me.Invoke(d)
        Else
            Dim toCheck As New List(Of String)
            For Each fg As FileGroup In UpdateFiles.Items
                For Each filename As String In fg.Files.Values
                    toCheck.Add(filename)
                Next
            Next
            Dim FLW As New frmFileLocks(toCheck.ToArray)
            ' Locks are checked once before deciding whether to show the window at all, so the
            ' dialog only appears when something holds a file open.
            FLW.RefreshLocks(True)
            If FLW.LockCount > 0 Then
                Me.EventLog.Add("Had file locks... waiting for close.")
                If FLW.ShowDialog(Me) = DialogResult.Cancel Then
                    Me.EventLog.Add("User cancelled file lock wait... Aborting.")
                    FLW.Dispose()
                    Return True
                Else
                    Me.EventLog.Add("All file locks were released.")
                    FLW.Dispose()
                End If
            Else
                FLW.Dispose()
            End If
            FLW = Nothing
        End If

        Return False
    End Function

    ''' <summary>
    ''' Runs before CopyFiles so old components are unregistered while their files still exist.
    ''' Self-registering groups use RegSvr32. Listed COM assemblies use RegAsm, followed by a
    ''' registry cleanup of the types the assembly exported.
    ''' </summary>
    Private Sub UnregisterObsolete()
        Dim IsSelfRegistering As Boolean
        Dim types() As String
        For Each fg As FileGroup In UpdateFiles.Items
            IsSelfRegistering = (fg.Properties("SelfRegistering").ToUpper = "YES")
            For Each filename As String In fg.Files.Values
                If IsSelfRegistering Then
                    If Not RegSvr32.UnRegServer(filename) Then
                        UnregisterFailedFiles(fg.Name).Files(filename) = filename
                    End If
                Else
                    If COMEnabledAssemblies.Contains(Path.GetFileName(filename).ToLower) Then
                        ' Type names are read before unregistering, while the old assembly is
                        ' still on disk, so the cleanup can remove them after RegAsm succeeds.
                        types = RegistryCleanup.GetExportedTypeNames(filename)
                        If RegAsmCalls.RegAsm(filename, RegAsmCalls.RegAsmAction.Unregister) Then
                            RegistryCleanup.CleanupExportedTypes(types)
                        Else
                            UnregisterFailedFiles(fg.Name).Files(filename) = filename
                        End If
                        types = Nothing
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Registers the newly copied files by the same rules used to unregister them. Failures are
    ''' collected rather than thrown, so one failed registration does not stop the rest.
    ''' </summary>
    Private Sub RegisterUpdates()
        Dim IsSelfRegistering As Boolean
        For Each fg As FileGroup In UpdateFiles.Items
            IsSelfRegistering = (fg.Properties("SelfRegistering").ToUpper = "YES")
            For Each filename As String In fg.Files.Values
                If IsSelfRegistering Then
                    If Not RegSvr32.RegServer(filename) Then
                        RegisterFailedFiles(fg.Name).Files(filename) = filename
                    End If
                Else
                    If COMEnabledAssemblies.Contains(Path.GetFileName(filename).ToLower) Then
                        If Not RegAsmCalls.RegAsm(filename, RegAsmCalls.RegAsmAction.Register) Then
                            RegisterFailedFiles(fg.Name).Files(filename) = filename
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Downloads each file in UpdateFiles into the temp folder under its plain name. A download
    ''' counts as good only when its length equals the expected size in UpdateDetails. Up to 5
    ''' attempts are made per file, and the fifth failure throws and ends the run.
    ''' </summary>
    Private Sub DownloadUpdates()
        Dim SourceFile As String
        Dim LocalFile As String
        Dim intTotal As Integer
        Dim intCurrent As Integer
        Dim fiDownload As FileInfo

        'Count the total files to be downloaded for the overall progress bar
        For Each fg As FileGroup In UpdateFiles.Items
            intTotal += fg.Files.Count
        Next
        ' The extra step keeps the bar short of full during downloads. For example, 3 files give a
        ' maximum of 4, and the bar shows 0, 1 and 2 before each download; RunWorkerCompleted
        ' fills it on success.
        intTotal += 1 ' Add 1 for the VersionString file

        For Each fg As FileGroup In UpdateFiles.Items
            For i As Integer = 0 To fg.Files.Count - 1
                ' Progress is set before the counter increments, so the bar shows files finished,
                ' not the one in progress.
                SetOverallProgress(intCurrent, intTotal)
                intCurrent += 1
                SourceFile = Path.GetFileName(fg.Files(i))
                If Not String.IsNullOrEmpty(SourceFile) Then
                    AddDetail("  Retrieving:  " & SourceFile)
                    LocalFile = Path.Combine(Globals.TempPath, SourceFile)

                    Me.EventLog.Add(String.Empty)
                    For intAttempts As Integer = 1 To 5
                        If DL.DownloadAsBinary(Globals.AppUpdateURL & SourceFile, LocalFile) Then
                            ' Validate the file size.
                            ' If it matches, continue.  If not, retry up to 5 times.
                            fiDownload = New FileInfo(LocalFile)
                            Me.EventLog.Add(String.Format("Checking file size: {0}, Expected: {1}, Found {2}", SourceFile, UpdateDetails(SourceFile).Size, fiDownload.Length))
                            ' The expected size is the one listed in the _Latest file; for
                            ' example, an expected 40960 against a download of 40000 forces a
                            ' retry.
                            If UpdateDetails(SourceFile).Size = fiDownload.Length Then
                                Exit For
                            Else
                                ' File size mismatch.  Re-download.
                                AddDetail("  File size mismatch:  " & SourceFile)
                                Me.EventLog.Add("Error: File size mismatch:  " & SourceFile)
                            End If
                        Else
                            AddDetail("  Error retrieving:  " & SourceFile)
                            Me.EventLog.Add("Error retrieving:  " & SourceFile)
                        End If

                        ' Reached after each failed attempt, so attempts 1 to 4 log a retry and
                        ' attempt 5 throws.
                        If intAttempts = 5 Then
                            AddDetail("  Download failed...")
                            Me.EventLog.Add("Download failed...")
                            Me.EventLog.Add(String.Empty)
                            Throw New GALException("Error downloading """ & SourceFile & """")
                        Else
                            AddDetail("  Retrying (attempt #" & intAttempts + 1 & ")...")
                            Me.EventLog.Add("Retrying (attempt #" & intAttempts + 1 & ")...")
                        End If
                    Next
                End If
            Next
        Next
        Me.EventLog.Add(String.Empty)
    End Sub

    ''' <summary>
    ''' Starts the parent program and waits up to about 1000 ms for its main window to appear,
    ''' polling every 10 ms. It then brings this form back to the foreground.
    ''' </summary>
    Private Sub RestartParentProgram()
        'Start the parent program
        Dim p As Process = Process.Start(Globals.AppEXEPath)
        Dim t As Integer = My.Computer.Clock.TickCount + 1000
        While p.MainWindowHandle = IntPtr.Zero And My.Computer.Clock.TickCount < t
            Threading.Thread.Sleep(10)
            ' Refresh is needed because Process caches MainWindowHandle; without it the loop would
            ' keep seeing the first value until the timeout.
            p.Refresh()
        End While
        SetForegroundWindow(Me.Handle)
        Me.Focus()
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.EventLog.Add("btnExit_Click")
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the collected errors and registration failures into the update log before showing it.
    ''' Each failed file is listed with its current file version, separated by a tab.
    ''' </summary>
    Private Sub btnViewLog_Click(sender As Object, e As EventArgs) Handles btnViewLog.Click
        ' Add all warnings  (Files locks/problems), unregister and register failed files to the log
        For Each Err As String In Errors
            log.AddWarning(Err)
        Next

        If UnregisterFailedFiles IsNot Nothing Then
            For Each fg As FileGroup In UnregisterFailedFiles.Items
                For Each filename As String In fg.Files.Values
                    Dim vInfo As FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(filename)
                    log.AddUnregisterFailedFile(filename + vbTab + vInfo.FileVersion)
                Next
            Next
        End If

        If RegisterFailedFiles IsNot Nothing Then
            For Each fg As FileGroup In RegisterFailedFiles.Items
                For Each filename As String In fg.Files.Values
                    Dim vInfo As FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(filename)
                    log.AddRegisterFailedFile(filename + vbTab + vInfo.FileVersion)
                Next
            Next
        End If

        Using w As New frmLogViewer(log)
            w.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' The downloader raises these events on the worker thread; the Set helpers switch to the UI
    ''' thread.
    ''' </summary>
    Private Sub DL_DownloadRateChanged(sender As Object, e As DownloadRateChangedEventArgs) Handles DL.DownloadRateChanged
        SetDownloadRate(e.BytesPerSecond)
    End Sub

    Private Sub DL_FileProgress(sender As Object, e As FileProgressEventArgs) Handles DL.FileProgress
        SetFileProgress(e.PercentDone)
    End Sub

    Private Sub DL_StatusChanged(sender As Object, e As StatusChangedEventArgs) Handles DL.StatusChanged
        Me.EventLog.Add(e.Status)
    End Sub

    ''' <summary>
    ''' Each check throws to stop the run, and the order matters. The _Latest file is needed by the
    ''' enable and version checks and by parsing. masterlist.txt must be present before parsing
    ''' filters files. The _FGI file must be present before BuildUpdateInfo resolves target folders.
    ''' </summary>
    Private Sub UpdateWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles UpdateWorker.DoWork
        Try
            SetStatus("Performing update...")
            DL = New FileDownloader()
            CheckInternetConnection()
            CheckUpdateSiteAvailable()

            SetStatus("Retrieving update version info...")

            Me.EventLog.Add("Version for " & Globals.AppName & "/" & Globals.AppProductName & ":  " & Globals.AppVersion.ToString())

            'Download the _Latest file.  If it is not there, bail out.
            DownloadLatestFile()

            'Make sure the updates are available.
            CheckThatUpdatesAreEnabled()

            'Make sure the main minimum version requirements are met
            CheckMinimumVersionRequirements()

            'Download the update control list.
            DownloadUpdateControlList()

            'Download the _FGI file.
            DownloadFGIFile()

            SetStatus("Comparing version info...")

            'Create the empty file collections.
            CreateFileCollections()

            'Now we need to parse the latest file to build a list of files to the get
            ParseLatestFile()

            Me.EventLog.Add("_Latest file parsed.")

            Me.EventLog.Add("Building update info.")

            Dim UpdatesToDo As Boolean = BuildUpdateInfo()

            Me.EventLog.Add("Update info built.  Work to do:  " & UpdatesToDo)

            'Ask the user if they want to download at this point, if the updates are available and the user wants to ask.
            If Not AskToDownload(UpdatesToDo) Then
                ' Setting Cancel makes RunWorkerCompleted see e.Cancelled, which reports the abort
                ' and closes the form.
                e.Cancel = True
                Exit Sub
            End If

            If UpdatesToDo Then
                Me.EventLog.Add("There are updates to get.  Retrieving.")
                SetStatus("Retrieving updated files...")
                DownloadUpdates()
                ' The file bar is reset after the last download so it can show the apply phase.
                SetFileProgress(0)

                SetStatus("Checking for file locks...")
                If HasFileLocks() Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' This registry value is written before any file is touched, so it is already set
                ' even if the copy phase rolls back.
                Registry.SaveRegSetting(jmSettingType.AllUsersLocalMachine, "SOFTWARE\Talrazo Associates, Ltd\" & Globals.AppProductName, "ForcePropagate", "1")

                SetStatus("Applying updates...")
                Me.EventLog.Add("Unregistering old versions of components.")
                UnregisterObsolete()
                Me.EventLog.Add("Updating old versions of components.")
                ' CopyFiles has already restored its backups when it returns False; registration
                ' is skipped because the old files are back in place.
                If Not CopyFiles() Then
                    e.Cancel = True
                    Exit Sub
                End If
                SetFileProgress(100)
                Me.EventLog.Add("Registering new versions of components.")
                RegisterUpdates()
            Else
                Me.EventLog.Add("There was no work to do.")
            End If

            Me.EventLog.Add("Updating app version info for app:  " & Globals.AppProductName & ".  Old version:  " & Globals.AppVersion.ToString() & ".  New version:  " & Globals.NewVersion.ToString)
            ' The new version string is saved whenever the run reaches here, including runs with
            ' no files to update, so the installed version is recorded as the _Latest version.
            Registry.SaveGALSetting(Globals.AppProductName, String.Empty, "VersionString.NET", Globals.NewVersion.ToString)

            ' The downloaded control files are deleted only on success; failed runs leave them in
            ' the temp folder until the next Load clears it.
            File.Delete(Path.Combine(Globals.TempPath, Globals.LatestFile))
            File.Delete(Path.Combine(Globals.TempPath, Globals.FGIFile))
            File.Delete(Path.Combine(Globals.TempPath, "masterlist.txt"))
        Catch ex As GALException
            'The GAL exceptions have already been passed through the UserLoggedException
            Throw
        Catch ex As Exception
            Me.EventLog.Add("Error in UpdateWorker_DoWork:  " & ex.Message)
            Me.EventLog.Add("StackTrace:  " & ex.StackTrace)
            If Not ex.InnerException Is Nothing Then
                Me.EventLog.Add("InnerException:  " & ex.InnerException.Message)
                Me.EventLog.Add("StackTrace:  " & ex.InnerException.StackTrace)
            End If
            Throw
        Finally
            DL = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork ends. Clearing UpdateWorker here is what allows
    ''' FormClosing to let the form close.
    ''' </summary>
    Private Sub UpdateWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles UpdateWorker.RunWorkerCompleted
        If e.Cancelled Then SetStatus("Update aborted!")
        If e.Error IsNot Nothing Then
            SetStatus("Update failed!")
            MsgBox(e.Error.Message, vbInformation, My.Application.Info.ProductName)
        End If

        UpdateWorker = Nothing

        ' The log is sent in every case except when CheckFirst and SuppressUI are both set.
        If Not Globals.CheckFirst Or Not Globals.SuppressUI Then
            SetStatus("Sending log...")
            Me.EventLog.Send()
        End If

        btnViewLog.Enabled = True
        btnExit.Enabled = True

        ' The success tasks run only when DoWork neither threw nor cancelled. Those tasks are
        ' filling the bars, offering the error list and restarting the parent program.
        If e.Error Is Nothing AndAlso Not e.Cancelled Then
            SetStatus("Done!")
            SetOverallProgress(100, 100)
            SetFileProgress(100)

            If Not Errors Is Nothing AndAlso Errors.Count > 0 AndAlso
                MsgBox("There may be additional error messages that could assist tech support in tracking down the problem.  Would you like to view them?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = vbYes Then
                btnViewLog.PerformClick()
            End If

            If Globals.ShouldRestartParentProgram Then
                RestartParentProgram()
            End If
        End If
        ' Closes the form automatically for silent runs and for cancelled runs, even when the
        ' parent program was not restarted.
        If Globals.SuppressUI Or e.Cancelled Then btnExit.PerformClick()
    End Sub

    ''' <summary>
    ''' The form is made topmost as soon as its window handle exists, so it stays above the program
    ''' being updated.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        Me.Focus()
        SetWindowPos(Me.Handle, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
    End Sub

    ''' <summary>
    ''' Runs after Load, so the temp folder, error lists and logs already exist when the worker
    ''' starts. A failure while merging the shortcut folders is only reported to the user, and the
    ''' update still starts.
    ''' </summary>
    Private Sub StatusForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        'JIMS patch:  Metacrfrm stores its folder paths in different points in the registry.
        'This code moves the shortcut paths over, since they're the least likely to break anything else to have been installed under the old path.

        'Move shortcuts and start menu folder
        Try

            Dim MyPath As String = IO.Path.Combine(FolderFunctions.GetSpecialFolder(FolderFunctions.CSIDL_FOLDERS.CSIDL_PROGRAMS), "J I M A S")
            Dim PCJMyPath As String = IO.Path.Combine(FolderFunctions.GetSpecialFolder(FolderFunctions.CSIDL_FOLDERS.CSIDL_PROGRAMS), "PC JIMS")

            ' Merges the J I M A S programs folder with the PC JIMS one. The same merge is done
            ' for the per-user and the all-users programs folders.
            MergeDirectory.MergeDirectories(MyPath, PCJMyPath, False)

            MyPath = IO.Path.Combine(FolderFunctions.GetSpecialFolder(FolderFunctions.CSIDL_FOLDERS.CSIDL_COMMON_PROGRAMS), "J I M A S")
            PCJMyPath = IO.Path.Combine(FolderFunctions.GetSpecialFolder(FolderFunctions.CSIDL_FOLDERS.CSIDL_COMMON_PROGRAMS), "PC JIMS")

            MergeDirectory.MergeDirectories(MyPath, PCJMyPath, False)
        Catch ex As Exception
            MsgBox("Error moving shortcut folders: " + ex.Message, MsgBoxStyle.Information, "Error")
        End Try
        ' Cancellation is not supported, so a run always ends through DoWork finishing, throwing
        ' or setting e.Cancel.
        UpdateWorker = New System.ComponentModel.BackgroundWorker()
        UpdateWorker.WorkerReportsProgress = True
        UpdateWorker.WorkerSupportsCancellation = False
        UpdateWorker.RunWorkerAsync()

    End Sub

    Private Sub StatusForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        lstStatus.Items.Clear()
        Retried = False
        Errors = New List(Of String)
        UpdatedFiles = New List(Of String)
        ' Any earlier temp folder is deleted so files from an earlier run cannot pass the size
        ' check or be copied. A failed delete is ignored, and the folder is then created if
        ' missing.
        If Directory.Exists(Globals.TempPath) Then
            Try
                Directory.Delete(Globals.TempPath, True)
            Catch
            End Try
        End If
        Directory.CreateDirectory(Globals.TempPath)
        log = New UpdateLog()
        Me.EventLog = New EventLog()

        Me.EventLog.Add("AppEXEPath: " + Globals.AppEXEPath)
        Me.EventLog.Add("TempPath: " + Globals.TempPath)
        Me.EventLog.Add("AppProductName: " + Globals.AppProductName)
        Me.EventLog.Add("AppName: " + Globals.AppName)
        Me.EventLog.Add("AppVersion: " + Globals.AppVersion.ToString())
        Me.EventLog.Add("LatestFile: " + Globals.LatestFile)
        Me.EventLog.Add("FGIFile: " + Globals.FGIFile)
        Me.EventLog.Add("MainUpdateURL: " + Globals.MainUpdateURL)
        Me.EventLog.Add("AppUpdateURL: " + Globals.AppUpdateURL)

        AddDetail("TempPath:  " & Globals.TempPath)
        AddDetail("Logging to:  " & Me.EventLog.Filename)
        AddDetail("Load:  Done.")
        ' -1 clears the rate label until the first download reports a rate.
        SetDownloadRate(-1)
    End Sub

    ''' <summary>
    ''' The close is blocked while the worker runs, because the worker still uses the form's fields
    ''' and controls.
    ''' </summary>
    Private Sub StatusForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not Me.UpdateWorker Is Nothing Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The file collections, lists and update log are released once the form has closed.
    ''' </summary>
    Private Sub StatusForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        'Make sure any large variables are destroyed proactively on close to reduce memory hogs.
        RemoteFiles = Nothing
        UpdateFiles = Nothing
        UnregisterFailedFiles = Nothing
        RegisterFailedFiles = Nothing
        RemoteFileDetails = Nothing
        UpdateDetails = Nothing
        Errors = Nothing
        UpdatedFiles = Nothing
        log = Nothing

    End Sub


End Class
