''' <summary>
''' Names every kind of imaging event that can be logged, and writes one log row per call through a
''' short-lived IMGEVNTLOG. The caller passes the event together with the case and other
''' identifiers, and the enum member's name is stored as text.
''' </summary>
Module ImagingLogEvents

    ''' <summary>
    ''' Members are stored by name through ToString, for example "Case_Added", so renaming a member
    ''' changes the text written, while reordering members does not.
    ''' </summary>
    Public Enum LogEvents
        SystemConfig_Modified

        Case_Added
        Case_Deleted
        Case_MarkDeleted
        Case_Modified
        Case_Restored

        Litigant_Added
        Litigant_Deleted
        Litigant_MarkDeleted
        Litigant_Modified
        Litigant_AllFilesCopied
        Litigant_Restored

        Folder_Added
        Folder_Modified
        Folder_Deleted
        Folder_Copied
        Folder_Restored

        File_Imported
        File_Scan
        File_Modified
        File_Deleted
        File_MarkDeleted
        File_Copied
        File_Added
        File_ImportedEFile
        File_Restored
        File_ImportProbationInbox
        File_JudgeCopyCreated
        File_JudgeCopyDeleted
        File_RedactCreated
        File_RedactOrigRestore

        Hyperlink_Added
        Hyperlink_Deleted
        Hyperlink_Auto_Added
        Hyperlink_Restored

        User_Added
        User_Modified
        User_Deleted

        User_Group_Added
        User_Group_Deleted
        User_Group_Modified

        Batch_Scan
        Batch_DragDrop
        Batch_Copied

        CaseLock_Deleted

        Repository_NotFound

        Queue_Sent
        Queue_Received
        Queue_Deleted
    End Enum

    Public Sub ReportLogEvent(ByVal prmGroupID As String, ByVal prmUserID As String, ByVal LoggingEvent As LogEvents, ByVal prmEventDesc As String, ByVal prmImgGrpID As Integer, ByVal prmCaseYear As Int16, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer, ByVal prmMiscName As String, ByVal prmInvID As Integer, ByVal prmClientNo As Integer)

        'item #31 description was too long exceeding the column length
        If prmEventDesc.Length > 100 Then prmEventDesc = prmEventDesc.Remove(100)

        Dim LogEventWriter As New IMGEVNTLOG
        ' Insert takes the client number before the invoice ID, the reverse of the order in this
        ' method's parameters.
        LogEventWriter.Insert(prmGroupID, prmUserID, prmEventDesc, prmImgGrpID, prmCaseYear, prmCaseType, prmCaseSequence, prmMiscName, prmClientNo, prmInvID, LoggingEvent.ToString)
        ' The writer is disposed right after the single insert, so each logged event opens and
        ' releases its own writer.
        LogEventWriter.Dispose()


    End Sub

End Module
