''' <summary>
''' What an update did, for the log viewer: updated files, warnings and registration failures.
''' </summary>
Public Class UpdateLog

    Private ReadOnly l_Updated As New List(Of String)
    Private ReadOnly l_Warnings As New List(Of String)
    Private ReadOnly l_UnregisterFailed As New List(Of String)
    Private ReadOnly l_RegisterFailed As New List(Of String)
    Private ReadOnly l_Started As Date = Now

    Public Sub AddWarning(prmText As String)
        l_Warnings.Add(prmText)
    End Sub

    Public Sub AddUpdatedFile(prmFilename As String, prmOldVersion As String, prmNewVersion As String)
        l_Updated.Add(prmFilename & vbTab & prmOldVersion & " -> " & prmNewVersion)
    End Sub

    Public Sub AddUnregisterFailedFile(prmText As String)
        l_UnregisterFailed.Add(prmText)
    End Sub

    Public Sub AddRegisterFailedFile(prmText As String)
        l_RegisterFailed.Add(prmText)
    End Sub

    ''' <summary>The log as lines separated by vbCrLf, one heading per kind of entry.</summary>
    Public Overrides Function ToString() As String
        Dim l_Lines As New List(Of String) From {Globals.AppProductName & " update, " & l_Started.ToString()}
        For Each l_Section In {Tuple.Create("Updated files:", l_Updated), Tuple.Create("Warnings:", l_Warnings),
                               Tuple.Create("Could not unregister:", l_UnregisterFailed), Tuple.Create("Could not register:", l_RegisterFailed)}
            If l_Section.Item2.Count > 0 Then
                l_Lines.Add(String.Empty)
                l_Lines.Add(l_Section.Item1)
                l_Lines.AddRange(l_Section.Item2.Select(Function(s) "    " & s))
            End If
        Next
        If l_Updated.Count = 0 Then l_Lines.Add("No files were updated.")
        Return String.Join(vbCrLf, l_Lines)
    End Function

End Class
