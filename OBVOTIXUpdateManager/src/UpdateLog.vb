''' <summary>
''' What an update did, for the log viewer: updated files, warnings and registration failures.
''' </summary>
Public Class UpdateLog

    Private ReadOnly Updated As New List(Of String)
    Private ReadOnly Warnings As New List(Of String)
    Private ReadOnly UnregisterFailed As New List(Of String)
    Private ReadOnly RegisterFailed As New List(Of String)
    Private ReadOnly Started As Date = Now

    ''' <summary>A warning already in the log is not added again.</summary>
    Public Sub AddWarning(prmText As String)
        If Not Warnings.Contains(prmText) Then Warnings.Add(prmText)
    End Sub

    Public Sub AddUpdatedFile(prmFilename As String, prmOldVersion As String, prmNewVersion As String)
        Updated.Add(prmFilename & vbTab & prmOldVersion & " -> " & prmNewVersion)
    End Sub

    Public Sub AddUnregisterFailedFile(prmText As String)
        If Not UnregisterFailed.Contains(prmText) Then UnregisterFailed.Add(prmText)
    End Sub

    Public Sub AddRegisterFailedFile(prmText As String)
        If Not RegisterFailed.Contains(prmText) Then RegisterFailed.Add(prmText)
    End Sub

    ''' <summary>The log as lines separated by vbCrLf, one heading per kind of entry.</summary>
    Public Overrides Function ToString() As String
        Dim l_Lines As New List(Of String) From {Globals.AppProductName & " update, " & Started.ToString()}
        For Each l_Section In {Tuple.Create("Updated files:", Updated), Tuple.Create("Warnings:", Warnings),
                               Tuple.Create("Could not unregister:", UnregisterFailed), Tuple.Create("Could not register:", RegisterFailed)}
            If l_Section.Item2.Count > 0 Then
                l_Lines.Add(String.Empty)
                l_Lines.Add(l_Section.Item1)
                l_Lines.AddRange(l_Section.Item2.Select(Function(s) "    " & s))
            End If
        Next
        If Updated.Count = 0 Then l_Lines.Add("No files were updated.")
        Return String.Join(vbCrLf, l_Lines)
    End Function

End Class
