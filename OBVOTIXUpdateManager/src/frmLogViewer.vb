Imports System.IO

''' <summary>
''' Shows an UpdateLog one line per list item, with the list scrolled wide enough for the longest
''' line, and can save those lines to a text file. The constructor stores the log, and the Load
''' handler reads it.
''' </summary>
Public Class frmLogViewer

    Private log As UpdateLog

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim s As New SaveFileDialog
        s.DefaultExt = ".txt"
        s.Filter = "Text file (*.txt) | *.txt"
        ' StreamWriter overwrites the chosen file, and each list item becomes one line.
        If s.ShowDialog = Windows.Forms.DialogResult.OK Then
            Using w As New StreamWriter(s.FileName)
                For Each line As String In Me.lstLog.Items
                    w.WriteLine(line)
                Next
            End Using
        End If
    End Sub

    Private Sub LogViewerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ln As String
        Dim g As Graphics
        Dim LineWidth As Integer
        Dim MaxWidth As Integer = 0
        g = lstLog.CreateGraphics
        lstLog.Items.Clear()

        ' The log text is split on CRLF only, so lines separated by a bare LF stay in one item.
        For Each ln In Split(log.ToString(), vbCrLf)
            lstLog.Items.Add(ln)
            LineWidth = CInt(g.MeasureString(ln, lstLog.Font).Width)
            If LineWidth > MaxWidth Then MaxWidth = LineWidth
            ' Selects each newly added line as the list fills, and the selection is set back to
            ' the first line after the loop.
            lstLog.SelectedIndex = lstLog.Items.Count - 1
        Next

        g.Dispose()
        lstLog.SelectedIndex = 0
        ' The widest measured line in pixels, so horizontal scrolling can reach the end of the
        ' longest line.
        lstLog.HorizontalExtent = MaxWidth

    End Sub

    Public Sub New(log As UpdateLog)
        InitializeComponent()
        Me.log = log
    End Sub

End Class
