' Shared helpers for the imaging screens. Most of them create a DataReader, config or table
' object, make one query or call, dispose it, and hand back a plain value. The config getters all
' go through GetConfigItem, which reads the county configuration afresh on every call.
Imports System.Windows.Forms
Imports OBVOTIXControls
Imports JIMASPDFViewer

Module ImagingSharedSubs


    Public Function GetCourt(ByVal prmCourtCode As String) As String

        Dim DB As New ARYCTY

        Dim l_CourtName As String = DB.GetNCICDescFromCode(prmCourtCode)

        Return l_CourtName.Trim

    End Function

    ''' <summary>
    ''' eFiled documents depend only on Redacted. For other documents a judge copy wins over the
    ''' clerk flag. For example, a non-eFiled judge copy that is also redacted gets ShowAll, because
    ''' the judge check runs first.
    ''' </summary>
    Public Function GetAnnotationUse(ByVal prmEFiledDoc As Boolean, ByVal prmClerkUser As Boolean, ByVal prmJudgeCopy As Boolean, ByVal Redacted As Boolean) As AnnotationVisibilityOption

        If Not prmEFiledDoc Then

            If prmJudgeCopy Then 'admin view

                Return AnnotationVisibilityOption.ShowAll

            ElseIf prmClerkUser Then 'imaging users view

                If Redacted Then
                    Return AnnotationVisibilityOption.ShowRedacted
                Else
                    Return AnnotationVisibilityOption.ShowNonRestricted 'cannot see restricted PII
                End If

            Else

                Return AnnotationVisibilityOption.ShowSelected

            End If


        Else 'EFiled document

            If Redacted Then
                Return AnnotationVisibilityOption.ShowRedacted
            Else
                Return AnnotationVisibilityOption.ShowEFiled
            End If

        End If

    End Function

    Public Sub LoadPartyCombo(ByRef cboParty As OBVOTIXComboBox, Optional prmCaseType As String = "")

        ' A blank or all-space case type lists all six parties. Juvenile cases list only DEFENDANT
        ' and PEOPLE, and other case types list every party except PEOPLE. Items are appended, and
        ' the combo is not cleared first.
        If String.IsNullOrEmpty(prmCaseType.Trim) Then

            cboParty.AddItem("COURT")
            cboParty.AddItem("DEFENDANT")
            cboParty.AddItem("PEOPLE")
            cboParty.AddItem("PETITIONER")
            cboParty.AddItem("PLAINTIFF")
            cboParty.AddItem("RESPONDENT")

        Else

            If TypeOfCase.GetTypeOfCase(prmCaseType) = TypeOfCase.CourtCaseType.JuvenileCase Then
                cboParty.AddItem("DEFENDANT")
                cboParty.AddItem("PEOPLE")
            Else
                cboParty.AddItem("COURT")
                cboParty.AddItem("DEFENDANT")
                cboParty.AddItem("PETITIONER")
                cboParty.AddItem("PLAINTIFF")
                cboParty.AddItem("RESPONDENT")
            End If

        End If

    End Sub

    Public Function GetDefaultLitigantType(ByVal prmCaseType As String) As String

        Dim l_DefaultType As String = ""

        Dim qry As New Connection.DataReader

        ' Only the row with sequence 1 for this case type is read. If there is none, the result is
        ' an empty string.
        qry.Connect("Select RECLTPCOD from GALCRT.ARYRECLTP WHERE RECLTPSEQ = 1 AND RECLTPTYP = ?",
                    prmCaseType)

        If qry.HasRows Then
            qry.Read()
            l_DefaultType = qry.GetString("RECLTPCOD")
        End If

        qry.Dispose()

        Return l_DefaultType

    End Function

    Public Function GetConfigItem(ByVal prmItem As String) As String

        Dim XMLFile As New ImgCfgXml
        Dim l_ConfigItem As String = XMLFile.GetCountyConfigValue(prmItem)
        XMLFile.Dispose()

        Return l_ConfigItem

    End Function

    Public Function GALImagingPath() As String

        Return "Talrazo Associates, Ltd\OBVOTIX Imaging"

    End Function

    Public Function ConnectToJIMS() As String
        Return GetConfigItem("ConnectJIMS")
    End Function

    Public Function NCICCode() As String
        Return GetConfigItem("NCIC")
    End Function

    Public Function GetCountyName() As String
        Return GetConfigItem("Name")
    End Function

    Public Function DBVer() As Integer
        ' CInt throws InvalidCastException when the stored value is empty or not numeric.
        Return CInt(GetConfigItem("DBVer"))
    End Function

    Public Function ImagingAddOns() As Integer
        ' The add-on count is read from the "Printer" config key.
        Return CInt(GetConfigItem("Printer"))

    End Function

    Public Sub UpdateConfigSettings(ByVal prmUpdateNonDBFiles As Boolean)

        Dim Config As New IMGCFG
        Config.UpdateXML(prmUpdateNonDBFiles)
        Config.Dispose()

    End Sub

    Public Function FormatLitigantName(ByVal prmLitType As String, ByVal prmLitNum As Integer, ByVal prmLitName As String) As String

        If Not String.IsNullOrEmpty(prmLitType) And prmLitNum > 0 Then
            ' The type is left-aligned in two characters and the number is zero-padded to at least
            ' three digits. For example, ("P", 7, "SMITH ") gives "P -007 SMITH". If the type is
            ' empty or the number is 0 or less, only the trimmed name is returned.
            Return $"{prmLitType,-2}" & "-" & String.Format("{0:D3}", prmLitNum) & " " & prmLitName.Trim
        Else
            Return prmLitName.Trim
        End If

    End Function

    Public Function IsDuplicateFileName(ByVal prmFileName As String, ByVal prmImgGrpID As Integer) As Boolean

        Dim l_query = New Connection.DataReader

        ' Both sides are lowercased, so the name match ignores case. Only documents in this group
        ' that are not marked deleted count.
        l_query.Connect("Select I.DOCDESC, I.DOCID from GALIMG.IMGDOC AS I JOIN GALIMG.IMGGRPDOC as IGD on I.DOCID = IGD.DOCID where IGD.IMGGRPID = ? AND I.DELETED = 'N' AND lower(I.DOCDESC) = ?",
                        prmImgGrpID,
                        prmFileName.ToLower)

        Dim StopForDuplicate As Boolean = l_query.HasRows
        l_query.Close()
        l_query.Dispose()

        ' True means the caller should stop. That happens only when a same-named document exists
        ' and the user answers No.
        If StopForDuplicate Then
            If MsgBox("There is another document on this case with the same name. Continue?", MsgBoxStyle.YesNo, "PCJIMS Imaging - Documents with Same Name") = MsgBoxResult.Yes Then
                StopForDuplicate = False
            End If
        End If

        Return StopForDuplicate

    End Function

    Public Function ValidateFilingCode(ByVal prmFilingCode As Integer) As Integer

        Dim l_FilingCode As Integer = 0

        Dim IMGFIL As New Connection.DataReader

        ' A code is accepted only if it has a positive EFILECODE. Otherwise the function returns
        ' 0.
        IMGFIL.Connect("Select EVTCOD from GALIMG.IMGFILECODES WHERE EFILECODE > 0 AND EVTCOD = ?", prmFilingCode)

        If IMGFIL.HasRows Then
            IMGFIL.Read()
            l_FilingCode = IMGFIL.GetInteger("EVTCOD")
        End If
        IMGFIL.Dispose()

        Return l_FilingCode

    End Function

End Module
