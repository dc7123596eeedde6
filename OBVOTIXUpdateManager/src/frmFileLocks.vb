' Shows which processes hold locks on the update's files and waits until none remain. When the
' dialog is shown, a background worker calls RefreshLocks every 1.5 seconds. RefreshLocks asks
' FileLocks for the locking processes and fills the list box on the UI thread. An empty list ends
' the dialog with OK, and a confirmed Cancel ends it with Cancel.
Imports System.ComponentModel
Imports OBVOTIX.SharedModules
Public Class frmFileLocks

    ''' <summary>
    ''' Paths from the constructor; every refresh checks locks on these files.
    ''' </summary>
    Private UpdateFiles As String()
    Public ReadOnly Property LockCount As Integer
        Get
            ' Reflects the list box after the latest refresh, not a fresh query.
            Return Me.lstProcesses.Items.Count
        End Get
    End Property
    ''' <summary>
    ''' When CheckForParentProcess is True, the first locking process whose main module path matches
    ''' AppEXEPath (case-insensitive) is closed or killed. It is dropped from the list if it exits
    ''' within one second.
    ''' </summary>
    Public Sub RefreshLocks(Optional ByVal CheckForParentProcess As Boolean = False)
        Dim procs = FileLocks.GetProcessesLockingFile(UpdateFiles)
        If CheckForParentProcess Then
            For i = 0 To procs.Count - 1
                ' Errors for a process, such as MainModule being inaccessible, are ignored and the
                ' loop moves on.
                Try
                    If procs(i).MainModule IsNot Nothing Then
                        If procs(i).MainModule.FileName.ToLower() = AppEXEPath.ToLower() Then
                            ShouldRestartParentProgram = True
                            ' this is the OBVOTIX program, we're going to close it since it'll interfere with the update
                            If Not procs(i).CloseMainWindow() Then
                                ' if it can't close by itself, then we will kill it.
                                procs(i).Kill()
                            End If


                            ' wait for up to 1 second
                            If procs(i).WaitForExit(1000) Then
                                ' if it exits, remove it from the list
                                procs.RemoveAt(i)
                            End If

                            Exit For
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
        End If

        AddProcessesToListBox(procs)
    End Sub

    Private Delegate Sub RefreshLocksDelegate()
    Private Delegate Sub AddProcessesToListBoxDelegate(Procs As List(Of Process))
    Private Sub AddProcessesToListBox(Procs As List(Of Process))
        ' The worker thread calls this, so it re-runs itself on the UI thread. Invoke waits, so
        ' LockCount read afterwards sees the new items.
        If Me.InvokeRequired Then
            Dim del As New AddProcessesToListBoxDelegate(AddressOf AddProcessesToListBox)
            Me.Invoke(del, Procs)
            Exit Sub
        End If
        lstProcesses.Items.Clear()
        For Each proc In Procs
            lstProcesses.Items.Add(FileLocks.GetProcessDescription(proc))
        Next
    End Sub

    Private WithEvents TimerBackgroundWorker As BackgroundWorker
    Private Sub TimerBackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles TimerBackgroundWorker.DoWork
        ' Stops on cancellation, when FormClosing clears the field, or when no locks remain.
        While TimerBackgroundWorker IsNot Nothing AndAlso Not CType(sender, BackgroundWorker).CancellationPending
            Me.RefreshLocks(False)
            If Me.LockCount = 0 Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Exit While
            End If
            System.Threading.Thread.Sleep(1500)
        End While
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Dim resp = MsgBox("Are you sure you want to cancel the update?", vbQuestion Or vbYesNo Or vbDefaultButton2, "Cancel Confirmation")
        ' Answering No keeps the dialog open and polling.
        If resp = vbYes Then Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub frmFileLocks_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        TimerBackgroundWorker = New BackgroundWorker()
        TimerBackgroundWorker.WorkerSupportsCancellation = True
        TimerBackgroundWorker.RunWorkerAsync()
    End Sub

    Private Sub frmFileLocks_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        TimerBackgroundWorker.CancelAsync()
        TimerBackgroundWorker = Nothing
    End Sub

    Public Sub New(ByVal UpdateFiles As String())

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.UpdateFiles = UpdateFiles

    End Sub
End Class
