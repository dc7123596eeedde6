Imports OBVOTIX.Connection
Imports System.IO
Imports OBVOTIX.FolderFunctions

Friend Module ImagingPropagateXML
    'The Propagate XML subs will take and execute the SQL statement passed, the name of the XML file will be derived from the
    'FROM portion of the SQL statement.
    Sub PropagateXML(SQL As String, Optional OverrideFilename As String = "")

        Dim strTableName As String
        If String.IsNullOrEmpty(OverrideFilename) Then
            ' InStr gives the position of the "." and +1 skips it, so six characters from the "A"
            ' are taken. Example: "...From GALCRT.ARYLTP" gives "ARYLTP", and the file becomes
            ' ARYLTP.XML. Without ".ARY" in the SQL, InStr returns 0 and the first six characters
            ' of the SQL are used, so pass OverrideFilename instead.
            strTableName = Mid(SQL, InStr(SQL, ".ARY") + 1, 6)
        Else
            strTableName = OverrideFilename
        End If
        'strTableName = has to be a 6 char GAL table name
        Dim strXMLFilename As String = Path.Combine(GALClientFilesPath(), strTableName & ".XML")

        ' The old file is removed first so an empty result leaves no stale XML behind. File.Delete
        ' does not fail when the file is absent.
        Call System.IO.File.Delete(strXMLFilename)
        Using adoXML As New OBVOTIX.Connection.DataReader(SQL)
            ' No rows means no file is written at all.
            If adoXML.HasRows Then
                adoXML.WriteXml(strXMLFilename)
            End If
            adoXML.Close()
        End Using
    End Sub
    Sub PropagateIMGTables()
        'return 3 xml files for core imaging tables:
        'GALCRT.ARYLTP, GALCRT.ARYTYP, and GALCRT.ARYCTY (global table)
        PropagateXML("Select LTPCOD,LTPLIT From GALCRT.ARYLTP")
        PropagateXML("Select TYPCTP,TYPDSC From GALCRT.ARYTYP")
        PropagateXML("Select CTYNCI,CTYNAM From GALCRT.ARYCTY")
    End Sub

End Module
