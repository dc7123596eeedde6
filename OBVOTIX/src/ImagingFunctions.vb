Imports OBVOTIX.Imaging
Imports OBVOTIX.Connection
Imports System.IO

Module ImagingFunctions
    ''' <summary>
    ''' Gets a configuration item for the Imaging application.
    ''' </summary>
    ''' <param name="prmItem">Configuration item name/description.</param>
    ''' <returns>Configuration setting value.</returns>
    Public Function GetConfigItem(ByVal prmItem As String) As String
        ' A new reader is created and disposed on every call, so each wrapper below reads the
        ' configuration again.
        Dim c As ImgCfgXml = New ImgCfgXml
        Dim str As String = c.GetCountyConfigValue(prmItem)
        c.Dispose()

        Return str
    End Function

    ''' <summary>
    ''' Gets the main Imaging path.
    ''' </summary>
    ''' <returns>Imaging path.</returns>
    Public Function GALImagingPath() As String
        Return "Talrazo Associates, Ltd\OBVOTIX Imaging"
    End Function

    ''' <summary>
    ''' Gets the ConnectJIMS value, indicating if connectivity to JIMS is desired.
    ''' </summary>
    ''' <returns>Value indicating if connectivity to JIMS is desired.</returns>
    Public Function ConnectToJIMS() As String
        Return GetConfigItem("ConnectJIMS")
    End Function

    ''' <summary>
    ''' Gets the county's NCIC Code.
    ''' </summary>
    ''' <returns>Local county's NCIC code.</returns>
    ''' <remarks>Used to determine certain functionality with-in the Imaging client application.</remarks>
    Public Function NCICCode() As String
        Return GetConfigItem("NCIC")
    End Function

    Public Function GetCountyName() As String
        Return GetConfigItem("Name")
    End Function

    ''' <summary>
    ''' Gets the Imaging DB version, in numeric format (ie. 22).
    ''' </summary>
    ''' <returns>Imaging DB version, in numeric format (ie. 22).</returns>
    ''' <remarks>Indicates if the Imaging DB needs to be updated when an Imaging upgrade is done.</remarks>
    Public Function DBVer() As Integer
        ' CInt throws if the stored value is empty or not numeric.
        Return CInt(GetConfigItem("DBVer"))
    End Function

    ''' <summary>
    ''' Gets the Imaging Addon configuration value.
    ''' </summary>
    ''' <returns>Imaging AddOn configuration value.</returns>
    ''' <remarks>The AddOn value indicates if the Court system connects to the DS400 scanner device.</remarks>
    Public Function ImagingAddOns() As Integer
        ' This reads the "Printer" setting, and CInt throws if it is not numeric.
        Return CInt(GetConfigItem("Printer"))
    End Function

    ''' <summary>
    ''' Gets the Annotations value, indicating if the Imaging user must Sign in
    ''' each time they access annotations with-in Imaging.
    ''' </summary>
    ''' <returns>Annotations configuration value.</returns>
    Public Function AnnotationUse() As String
        Return GetConfigItem("Annotations")
    End Function

    ''' <summary>
    ''' Gets the current Imaging version on the Server (ie. 6.1.xxxx.xxxx).
    ''' </summary>
    ''' <returns>Imaging version on Server (ie. 6.1.xxxx.xxxx).</returns>
    ''' <remarks>Used to provide a high-level of security on the server and to provide Auto-Updating on the client machines.</remarks>
    Public Function SecureVersion() As String
        Return GetConfigItem("SecureVersion")
    End Function

    ''' <summary>
    ''' Update the XML configuration files with data from SQL.
    ''' </summary>
    ''' <param name="prmUpdateNonDBFiles">Includes updating MPL Configuration.</param>
    Public Sub UpdateConfigSettings(ByVal prmUpdateNonDBFiles As Boolean)
        Dim u As IMGCFG = New IMGCFG
        u.UpdateXML(prmUpdateNonDBFiles)
        u.Dispose()
    End Sub

    ''' <summary>
    ''' Verifies that the local Imaging version is compatible with the Server.
    ''' </summary>
    ''' <returns>True or False, indicating if the current version is ok to run.</returns>
    Public Function ValidVersion() As Boolean
        ' Only the first three dot-separated parts are compared, so both version strings need at
        ' least three numeric parts or CShort throws.
        Dim cVer As String() = SecureVersion.Split(CChar("."))
        Dim lVer As String() = Registry.GetGALSetting("OBVOTIX Imaging", "", "VersionString.NET", "").Split(CChar("."))
        ' With no local version recorded, the split yields one empty part and the check passes.
        If Not String.IsNullOrEmpty(lVer(0)) Then
            ' The parts are compared in order, and a lower local version is rejected.
            If New Version(CShort(lVer(0)), CShort(lVer(1)), CShort(lVer(2))) < New Version(CShort(cVer(0)), CShort(cVer(1)), CShort(cVer(2))) Then
                Return False
            Else
                Return True
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Formats and returns a litigant's name.
    ''' </summary>
    ''' <param name="prmLitType">Litigant type (ie. D, P, JV)</param>
    ''' <param name="prmLitNum">Litigant number</param>
    ''' <param name="prmLitName">Litigant name</param>
    ''' <returns>Formatted litigant name</returns>
    ''' <remarks>If a litigant type and number are supplied, the litigant name is returned as DEF-001 LastName, FirstName MI; Otherwise, just the litigant name is returned.</remarks>
    Public Function FormatLitigantName(prmLitType As String, prmLitNum As Integer, prmLitName As String) As String
        ' The prefix is used only when both a type and a positive number are given. Otherwise the
        ' name alone is returned, and prmLitName must not be Nothing in either branch.
        If Not String.IsNullOrEmpty(prmLitType) And prmLitNum > 0 Then
            ' The type is padded to at least two characters and the number to three digits, so
            ' ("D", 7, "Smith, John") gives "D -007 Smith, John" and ("JV", 12, ...) gives "JV-012
            ' ...".
            Return String.Format("{0,-2}", prmLitType) & "-" & String.Format("{0:D3}", prmLitNum) & " " & prmLitName.Trim
        Else
            Return prmLitName.Trim
        End If
    End Function

    ''' <summary>
    ''' Gets a litigant's name, based on the supplied LIT ID.
    ''' </summary>
    ''' <param name="prmLITID">Primary Key to IMGLIT table</param>
    ''' <returns>Litigant name</returns>
    Public Function GetLitName(prmLITID As Integer) As String
        Dim l As IMGLIT
        Dim lName As String = String.Empty
        ' An ID of zero or less returns an empty name without touching the database.
        If prmLITID > 0 Then
            l = New IMGLIT
            lName = l.GetLitigantName(prmLITID)
            l.Dispose()
        End If

        Return lName
    End Function

    ''' <summary>
    ''' Verifies if the document should be shown, based on JIMS criteria
    ''' </summary>
    ''' <param name="CaseType">Case Type (ie. CM, DC)</param>
    ''' <param name="SubType">Case Subtype Code (ie. 1, 10)</param>
    ''' <param name="Impounded">Indicates if the case is flagged as secured i.e. Sealed, Impounded, Confidential</param>
    ''' <returns>True if the document should be excluded; Otherwise False is returned.</returns>
    Public Function JIMSSecuredCase(CaseType As String, SubType As Integer, Impounded As String) As Boolean
        ' Any impound flag other than empty or "N" excludes the document, whatever the case type.
        If (Not String.IsNullOrEmpty(Impounded) AndAlso Impounded <> "N") Then Return True

        Select Case CaseType
            ' These case types are always excluded.
            Case "AD", "MH", "J", "JA", "JD" : Return True
            Case Else
                If SubType > 0 Then
                    Dim dr As DataReader = New DataReader
                    dr.Connect("Select SUBIMP FROM GALCRT.ARYSUB WHERE SUBCOD = ?", SubType)
                    ' A subtype with no row in ARYSUB is treated as not secured.
                    If dr.HasRows Then
                        dr.Read()

                        If dr.GetString("SUBIMP") <> "N" Then
                            dr.Dispose()
                            Return True
                        End If
                    End If

                    dr.Dispose()
                End If
        End Select

        Return False
    End Function

    ''' <summary>
    ''' Attempts to open the file using the OS shell
    ''' </summary>
    ''' <param name="prmFileName">Complete file path</param>
    Public Sub ShellToApp(ByVal prmFileName As String)
        Try
            ' The file is opened with whatever application the shell associates with its type.
            Process.Start(prmFileName)
        Catch ex As Exception
            Dim msg As String = "PCJIMS Imaging is unable to open this document. Make sure that there is an application associated with the selected file type."
            MsgBox(msg, MsgBoxStyle.Information, "PCJIMS Imaging - Error")
        End Try
    End Sub

    Public Function GetEFileLocation() As String
        Dim loc As String = String.Empty
        ' An empty string is returned when the eFile location option is not available.
        If IsProgramAvailable(GalProgramOption.eFileLocation) Then
            Dim ims As ImageStorage = New ImageStorage
            loc = ims.GetRepositoryPath
            ims.Dispose()
        End If

        Return loc
    End Function

    ''' <summary>
    ''' Copies file to temporary location.
    ''' </summary>
    ''' <param name="prmFilePath">Fully qualified file path</param>
    ''' <returns>String - fully qualified file path</returns>
    Public Function CopyFileForImport(ByVal prmFilePath As String, ByVal prmFileName As String) As String
        Dim extension As String = Path.GetExtension(prmFilePath)
        Dim fileName As String
        If String.IsNullOrEmpty(prmFileName) Then
            ' Only a name taken from the path is upper-cased; a supplied name is kept as given
            ' apart from clean-up.
            fileName = Path.GetFileNameWithoutExtension(prmFilePath).ToUpper
            fileName = CleanUpFileName(fileName)
        Else
            fileName = CleanUpFileName(prmFileName)
        End If

        Dim fullPath As String = GetTempLocation(0) & fileName & extension

        Dim fileExist As Boolean = True
        Dim extend As Integer = 1
        ' A counter is appended until the name is free, so if REPORT.pdf exists the copy goes to
        ' REPORT1.pdf, then REPORT2.pdf, and so on.
        While fileExist
            If File.Exists(fullPath) Then
                fullPath = GetTempLocation(0) & fileName & extend.ToString & extension
                extend += 1
            Else
                fileExist = False
            End If
        End While

        ' The free name is chosen before the source is checked, and a missing source returns an
        ' empty path with nothing copied.
        If File.Exists(prmFilePath) Then
            File.Copy(prmFilePath, fullPath)
        Else
            fullPath = String.Empty
        End If

        Return fullPath
    End Function

    ''' <summary>
    ''' Gets the date label for the given appeal document type.
    ''' </summary>
    ''' <returns>Date label</returns>
    Public Function GetFileDateLabel(prmDocType As GlobalConstants.EAppealDocType) As String
        ' Document types not listed below keep the "Filed date:" label.
        Dim s As String = "Filed date:"

        Select Case prmDocType
            Case GlobalConstants.EAppealDocType.AppealDetail : s = "Filed date:"
            Case GlobalConstants.EAppealDocType.HearingDetail : s = "Hearing date:"
            Case GlobalConstants.EAppealDocType.PetitionDetail : s = "Submitted date:"
            Case GlobalConstants.EAppealDocType.AgreementDetail : s = "Filed date:"
        End Select

        Return s
    End Function

    ''' <summary>
    ''' Returns the access permission for viewing imaging document based on different criteria, usually 
    ''' case type and total number of warrants on the case.
    ''' </summary>
    ''' <param name="prmCurrentUser">Imaging User object</param>
    ''' <param name="prmCourtCase">Criminal case object</param>
    ''' <param name="prmLitType">Litigant type for the case</param>
    ''' <param name="prmLitNum">Litigant number for the case</param>
    ''' <param name="CompareDate">Document compare date</param>
    ''' <returns>Boolean</returns>
    Public Function GetWarrantAccess(prmCurrentUser As ImagingUser, ByVal prmCourtCase As JIMSCase,
                            ByVal prmLitType As String, ByVal prmLitNum As Int16, ByVal CompareDate As Integer) As Boolean
        Dim retValue As Boolean = False
        If prmCourtCase Is Nothing Then Return True
        ' Only criminal cases viewed by view-only or public-menu users are restricted. Because
        ' And/Or evaluate both sides, prmCurrentUser is read for every non-null case.
        If TypeOfCase.GetTypeOfCase(prmCourtCase.CaseType) = TypeOfCase.CourtCaseType.Criminal And (prmCurrentUser.ViewOnly Or prmCurrentUser.MNUPUB) Then
            ' If no litigant matches the type and number, access stays False.
            For Each l As JIMSLitigants In prmCourtCase.Litigants
                If l.LitigantType = prmLitType And l.LitigantNum = prmLitNum Then
                    If l.OutStandingWarrant = False Then
                        retValue = True
                    Else
                        ' With an outstanding warrant, only documents dated before the warrant
                        ' date are viewable.
                        retValue = CompareDate < l.WarrantDate
                    End If
                    Exit For
                End If
            Next
        Else
            retValue = True
        End If

        Return retValue
    End Function

    Public Function IsImgCaseOpen(ByVal prmCaseYear As Int16, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer, ByVal prmMiscName As String, ByVal prmClientNo As Integer) As Boolean
        Dim retValue As Boolean = False
        For Each frm As Form In System.Windows.Forms.Application.OpenForms
            If frm.Name = "frmImageViewer" Then
                Dim ccase As String
                ' The key matches the viewer's Tag: year, type and sequence when a year is given
                ' (24, "CM", 15 gives "24CM15"), otherwise the client number, otherwise the misc
                ' name.
                If prmCaseYear > 0 Then
                    ccase = prmCaseYear.ToString & prmCaseType & prmCaseSequence.ToString
                ElseIf prmClientNo > 0 Then
                    ccase = prmClientNo.ToString
                Else
                    ccase = prmMiscName
                End If

                ' Every viewer form must have a Tag set, since ToString is called on it.
                If frm.Tag.ToString = ccase Then
                    retValue = True
                    ' Each matching viewer is restored and brought forward, not just the first
                    ' one.
                    If frm.WindowState = FormWindowState.Minimized Then
                        frm.WindowState = FormWindowState.Normal
                    End If
                    frm.BringToFront()
                End If
            End If
        Next

        Return retValue
    End Function

    Public Function IsJudgeRecused(Judge As String, CaseYear As Int16, CaseType As String, CaseSequence As Integer, Optional CaseLitigantType As String = "", Optional CaseLitigantNumber As Int16 = 0) As Boolean
        Dim drCases As DataReader = New DataReader
        ' Only appeal and criminal cases issue a query, and a criminal recusal is narrowed to the
        ' given litigant.
        Select Case TypeOfCase.GetTypeOfCase(CaseType)
            Case TypeOfCase.CourtCaseType.Appeal
                drCases.Connect("Select * From GALCRT.RECUSE Where RCSYER=? And RCSTYP=? And RCSSEQ=? And RCSJDG=?",
                                    CaseYear, CaseType, CaseSequence, Judge)
            Case TypeOfCase.CourtCaseType.Criminal
                drCases.Connect("Select * From GALCRT.RECUSE Where RCSYER=? And RCSTYP=? And RCSSEQ=? And RCSLTP=? And RCSLIT=? And RCSJDG=?",
                                    CaseYear, CaseType, CaseSequence, CaseLitigantType, CaseLitigantNumber, Judge)
        End Select

        Dim result As Boolean = drCases.HasRows
        drCases.Dispose()

        Return result
    End Function
    ''' <summary>
    ''' An interface to open the document viewer and view the document.
    ''' </summary>
    ''' <param name="prmPDFFilePath">PDF file to be opened in the document viewer.</param>
    ''' <param name="prmDocName">Document name to be displayed in the document viewer.</param>
    Public Sub OpenDocument(ByVal prmPDFFilePath As String, ByVal prmDocName As String)
        If File.Exists(prmPDFFilePath) Then
            ' The viewer is modal and read-only: opening, saving, annotating, signing, printing
            ' and page removal are all turned off.
            With New frmPDFViewer
                .DocumentName = prmPDFFilePath
                .DocumentDisplayName = prmDocName
                .IsImagingDoc = True
                .AllowOpen = False
                .AllowSave = False
                .AllowAnnotationsEdit = False
                .AllowAnnotationsAccesss = False
                .AllowSignature = False
                .AllowPrint = False
                .AllowPageRemoval = False
                .ShowDialog()
            End With
        Else
            MsgBox("File cannot be found.", MsgBoxStyle.Information, "PCJIMS Imaging - Error")
        End If
    End Sub

    Public Function GetSecuredDesc(ByVal prmStatus As String) As String
        Dim s As String = "None"
        Select Case prmStatus
            ' Both "I" and "Y" are shown as impounded.
            Case "I", "Y" : s = "Impounded"
            Case "C" : s = "Confidential"
            Case "S" : s = "Sealed"
        End Select

        Return s
    End Function

    ''' <summary>
    ''' Returns the value for storing in DOCSECURE
    ''' </summary>
    ''' <param name="prmSecure">Value</param>
    ''' <returns>Value</returns>
    Public Function GetSecuredValue(ByVal prmSecure As String) As String
        Select Case prmSecure
            ' "I" and "Y" are swapped when stored. Empty or Nothing becomes "N", and any other
            ' code is stored unchanged.
            Case "I" : Return "Y"
            Case "Y" : Return "I"
            Case Else
                If String.IsNullOrEmpty(prmSecure) Then
                    Return "N"
                Else
                    Return prmSecure
                End If
        End Select
    End Function

    Public Function GetSecurePDCase(CaseYear As Int16, CaseType As String, CaseSequence As Integer, CaseLitigantType As String, CaseLitigantNumber As Int16, PDUser As ImagingUser) As Boolean
        Dim rtn As Boolean = False
        ' ADMIN group users may always view.
        If PDUser.PDUsrGrp = "ADMIN" Then Return True
        Dim drview As DataReader = New DataReader
        drview.Connect("Select DEFATYATR, DEFATYCLK from GALDEF.DEFATYDTA WHERE DEFATYYER = ? AND DEFATYTYP = ? AND DEFATYSEQ = ? AND DEFATYLTP = ? AND DEFATYLIT = ?",
            CaseYear, CaseType, CaseSequence, CaseLitigantType, CaseLitigantNumber)
        ' Only the first attorney row is checked. Access is given when its clerk is this user or
        ' its attorney matches the user's PDAttorneyRGS, and with no row access is denied.
        If drview.HasRows Then
            drview.Read()
            If drview.GetString("DEFATYCLK") = PDUser.UserID Then
                rtn = True
            ElseIf drview.GetString("DEFATYATR") = PDUser.PDAttorneyRGS Then
                rtn = True
            End If
        End If
        drview.Dispose()

        Return rtn
    End Function
End Module
