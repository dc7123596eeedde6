' Wraps one PDF4NET document for a court imaging program. It opens a file from disk or starts an
' empty document, then stamps, flattens, splits, merges, signs and tags it before writing it back.
' The opening constructor loads pdfDoc, sets DocPath, reads edit permission and records the file
' size. Almost every other member then reads or edits that one pdfDoc, and most finish through
' SavePDF, which writes back to DocPath. Case and hyperlink details are held in fields and written
' into the Keywords of the document information as comma-separated fields, case fields first and
' hyperlink fields appended after them. Text searches and signature placement reopen the saved
' file at DocPath with the PDFView4NET viewer, so they see only what was last saved.
Imports O2S.Components
Imports O2S.Components.PDF4NET
Imports O2S.Components.PDF4NET.Graphics

Partial Friend Class ImgPDF : Implements IDisposable

    ''' <summary>
    ''' The document every member works on. Either constructor sets it, TryDebenu replaces it, and
    ''' Dispose releases it and sets it to Nothing; UpdatePDFCaseInformation reloads it from DocPath
    ''' when it is Nothing.
    ''' </summary>
    Private pdfDoc As PDFDocument

    ''' <summary>
    ''' Full path that SavePDF writes to and that SearchFile, SplitPDF, PrepForPrinting and
    ''' GetSignatureLocation read back from disk. TryDebenu and the two image-import methods change
    ''' it, so every later save goes to the new file.
    ''' </summary>
    Private propDocPath As String

    Private propFileName As String
    ''' <summary>
    ''' Year, type and sequence are the case number parts; BuildCaseInfo pads them in Keywords,
    ''' while MakeCaseNumberPermanent prints them unpadded.
    ''' </summary>
    Private propCaseYear As Int16
    Private propCaseType As String
    Private propCaseSequence As Integer
    ''' <summary>
    ''' The litigant type and sequence reach the document only through the Subject built in
    ''' BuildCaseInfo, not through Keywords.
    ''' </summary>
    Private propLitigantType As String
    Private propLitigantSequence As Int16
    ''' <summary>
    ''' Invoice id, client number and the three names fill fields 4 to 8 of the Keywords written by
    ''' BuildCaseInfo.
    ''' </summary>
    Private propInvID As Integer
    Private propClientNo As Integer
    Private propMiscName As String
    Private propLitName As String
    Private propFolderName As String
    ''' <summary>
    ''' The six RS fields are appended to Keywords by BuildHyperlinkInfo; a row above zero is what
    ''' makes UpdatePDFInformation append them.
    ''' </summary>
    Private propRSRow As Integer
    Private propRSDate As String
    Private propRSLine As String
    Private propRSWord As String
    Private propStartPos As Int16
    Private propHLLength As Int16
    ''' <summary>
    ''' Set only by SetSecurity, from the document's modify permission or True when there is no
    ''' security manager.
    ''' </summary>
    Private propAllowEdits As Boolean
    ''' <summary>
    ''' False from both constructors and switched to True only by AnalyzePDFForPrinting; nothing in
    ''' this class sets it back.
    ''' </summary>
    Private propPrintToPDFReader As Boolean
    ''' <summary>
    ''' Holds whatever information object the opening constructor found, or the last one given to
    ''' the PDFDocInfo setter.
    ''' </summary>
    Private propPDFDocInfo As PDFDocumentInformation


    ''' <summary>
    ''' Set by MakeAnnotationsPermanent as soon as any page has a rotation other than None, and
    ''' never cleared, so it stays True for later calls on the same object and makes PrepForPrinting
    ''' rebuild the file.
    ''' </summary>
    Private RotatedPageFound As Boolean


    ''' <summary>
    ''' Passed to MakeAnnotationsPermanent and PrepForPrinting as prmTypeOfCopy; any value above
    ''' jmNone sends each page through CopyStampIt.
    ''' </summary>
    Public Enum enumStampType As Integer
        jmNone = 0
        jmCopy = 1
        jmConfidential = 2
    End Enum


    ''' <summary>
    ''' Page coordinates of a search hit. A default instance has X and Y of zero, which
    ''' ApplyJudgeSignature reads as not found.
    ''' </summary>
    Private Structure PDFSearchResults
        Public X As Double
        Public Y As Double
        Public PageNo As Integer

        Public Sub New(ByVal prmX As Double, ByVal prmY As Double, ByVal prmPageNo As Integer)
            Me.X = prmX
            Me.Y = prmY
            Me.PageNo = prmPageNo
        End Sub
    End Structure


#Region "Properties"
    'this is full path
    Public ReadOnly Property DocPath() As String
        Get
            ' Empty after the parameterless constructor until AddSingleImage or AddMultipleImages
            ' assigns a temp path.
            Return propDocPath
        End Get
    End Property

    'this is just file name
    Public Property FileName() As String
        Get
            Return propFileName
        End Get
        Set(ByVal Value As String)
            propFileName = Value
        End Set
    End Property

    ''' <summary>
    ''' Setters on the case and hyperlink properties only change fields; nothing reaches the
    ''' document until BuildCaseInfo or BuildHyperlinkInfo runs through UpdatePDFInformation or one
    ''' of the Update methods.
    ''' </summary>
    Public Property CaseYear() As Int16
        Get
            Return propCaseYear
        End Get
        Set(ByVal value As Int16)
            propCaseYear = value
        End Set
    End Property

    Public Property CaseType() As String
        Get
            Return propCaseType
        End Get
        Set(ByVal value As String)
            propCaseType = value
        End Set
    End Property

    Public Property CaseSequence() As Integer
        Get
            Return propCaseSequence
        End Get
        Set(ByVal value As Integer)
            propCaseSequence = value
        End Set
    End Property

    Public Property LitigantType() As String
        Get
            Return propLitigantType
        End Get
        Set(ByVal value As String)
            propLitigantType = value
        End Set
    End Property

    Public Property LitigantSequence() As Int16
        Get
            Return propLitigantSequence
        End Get
        Set(ByVal value As Int16)
            propLitigantSequence = value
        End Set
    End Property

    Public Property ClientNo() As Integer
        Get
            Return propClientNo
        End Get
        Set(ByVal value As Integer)
            propClientNo = value
        End Set
    End Property

    Public Property InvID() As Integer
        Get
            Return propInvID
        End Get
        Set(ByVal value As Integer)
            propInvID = value
        End Set
    End Property

    Public Property MiscName() As String
        Get
            Return propMiscName
        End Get
        Set(ByVal value As String)
            propMiscName = value
        End Set
    End Property


    Public Property LitigantName() As String
        Get
            Return propLitName
        End Get
        Set(ByVal value As String)
            propLitName = value
        End Set
    End Property

    Public Property FolderName() As String
        Get
            Return propFolderName
        End Get
        Set(ByVal value As String)
            propFolderName = value
        End Set
    End Property

    ''' <summary>
    ''' A value above zero tells UpdatePDFInformation to append the hyperlink fields after the case
    ''' fields.
    ''' </summary>
    Public Property RecShtRow() As Integer
        Get
            Return propRSRow
        End Get
        Set(ByVal value As Integer)
            propRSRow = value
        End Set
    End Property

    Public Property RecShtDate() As String
        Get
            Return propRSDate
        End Get
        Set(ByVal value As String)
            propRSDate = value
        End Set
    End Property

    Public Property RecShtLine() As String
        Get
            Return propRSLine
        End Get
        Set(ByVal value As String)
            propRSLine = value
        End Set
    End Property

    Public Property RecShtWord() As String
        Get
            Return propRSWord
        End Get
        Set(ByVal value As String)
            propRSWord = value
        End Set
    End Property

    Public Property RSStartPos() As Int16
        Get
            Return propStartPos
        End Get
        Set(ByVal value As Int16)
            propStartPos = value
        End Set
    End Property

    Public Property HyperLinkLength() As Int16
        Get
            Return propHLLength
        End Get
        Set(ByVal value As Int16)
            propHLLength = value
        End Set
    End Property

    ''' <summary>
    ''' Counts the live page collection, so pages added by the image, exhibit or append methods are
    ''' included before any save.
    ''' </summary>
    Public ReadOnly Property PageCount() As Integer
        Get
            Return pdfDoc.Pages.Count
        End Get
    End Property

    Public Property Subject() As String
        'Doing this in case I want to do gaurd logic
        Get
            ' Reads and writes the document's own information rather than a field, so a later
            ' BuildCaseInfo overwrites a Subject set here.
            Return pdfDoc.DocumentInformation.Subject
        End Get
        Set(ByVal value As String)
            pdfDoc.DocumentInformation.Subject = value
        End Set
    End Property

    Public ReadOnly Property AllowEdits() As Boolean
        Get
            Return propAllowEdits
        End Get
    End Property

    Public ReadOnly Property PrintToPDFReader() As Boolean
        Get
            Return propPrintToPDFReader
        End Get
    End Property

    Public Property PDFDocInfo() As PDFDocumentInformation
        Get
            Return propPDFDocInfo
        End Get
        Set(ByVal value As PDFDocumentInformation)
            If pdfDoc.DocumentInformation Is Nothing Then
                pdfDoc.DocumentInformation = New PDFDocumentInformation
            End If

            ' The field and the document both end up pointing at the given object, so the getter
            ' returns exactly what was set.
            propPDFDocInfo = value
            pdfDoc.DocumentInformation = value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Called by both constructors once pdfDoc exists. A document with a security manager takes its
    ''' modify permission from it; any other is treated as editable.
    ''' </summary>
    Private Sub SetSecurity()
        If pdfDoc.SecurityManager IsNot Nothing Then
            'Here the case is that if we opened the file and so we must themn set the securitymanager.
            propAllowEdits = pdfDoc.SecurityManager.AllowModifyDocument
        Else
            propAllowEdits = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds Keywords as nine comma-separated fields: file name, year padded to four digits,
    ''' type left-aligned in a width of two, sequence padded to six, invoice id, client number, misc
    ''' name, litigant name and folder. For example, year 7, type "F" and sequence 123 give "0007,F
    ''' ,000123" for fields 1 to 3.
    ''' </summary>
    Private Sub BuildCaseInfo()
        Dim lsCaseInfo As New System.Text.StringBuilder

        lsCaseInfo.Append(propFileName)
        lsCaseInfo.Append(",")
        lsCaseInfo.Append(String.Format("{0:D4}", propCaseYear))
        lsCaseInfo.Append(",")
        ' A type longer than two characters is kept whole; a shorter one is padded with spaces on
        ' the right.
        lsCaseInfo.Append(String.Format("{0,-2}", propCaseType))
        lsCaseInfo.Append(",")
        lsCaseInfo.Append(String.Format("{0:D6}", propCaseSequence))
        lsCaseInfo.Append(",")
        lsCaseInfo.Append(propInvID.ToString)
        lsCaseInfo.Append(",")
        lsCaseInfo.Append(propClientNo.ToString)
        lsCaseInfo.Append(",")
        lsCaseInfo.Append(propMiscName)
        lsCaseInfo.Append(",")
        lsCaseInfo.Append(propLitName)
        lsCaseInfo.Append(",")
        lsCaseInfo.Append(propFolderName)

        ' Creates the information object first when the document has none, so the assignments
        ' below have something to write to.
        If pdfDoc.DocumentInformation Is Nothing Then
            pdfDoc.DocumentInformation = New PDFDocumentInformation
        End If

        pdfDoc.DocumentInformation.Title = propFileName
        ' Title is the bare file name, while Subject is the case number text that
        ' FormatGALNumbers.FormatCaseNumber builds from the case and litigant fields.
        pdfDoc.DocumentInformation.Subject = FormatGALNumbers.FormatCaseNumber(propCaseYear, propCaseType, propCaseSequence, propLitigantType, propLitigantSequence, False)
        ' Keywords is replaced whole, so any hyperlink fields appended earlier are dropped;
        ' UpdatePDFInformation appends them again when RecShtRow is above zero.
        pdfDoc.DocumentInformation.Keywords = lsCaseInfo.ToString
        ' Creator and Producer are set to a fixed program name each time case or hyperlink data is
        ' written.
        pdfDoc.DocumentInformation.Creator = "Contoso Court Systems"
        pdfDoc.DocumentInformation.Producer = "Contoso Court Systems"
    End Sub

    ''' <summary>
    ''' Appends six fields to the existing Keywords: row, date, line, word, start position and
    ''' length. After BuildCaseInfo this makes 15 fields. For example, row 12, line "3," and word
    ''' "filed" add "12,&lt;date&gt;,3,filed,&lt;start&gt;,&lt;length&gt;". Calling it again without
    ''' BuildCaseInfo adds another six fields.
    ''' </summary>
    Private Sub BuildHyperlinkInfo()
        Dim lsHLInfo As New System.Text.StringBuilder

        lsHLInfo.Append(propRSRow.ToString)
        lsHLInfo.Append(",")
        lsHLInfo.Append(propRSDate)
        lsHLInfo.Append(",")
        ' strip extra commas if found

        lsHLInfo.Append(propRSLine.TrimEnd(","c))
        lsHLInfo.Append(",")
        ' strip extra commas if found

        lsHLInfo.Append(propRSWord.TrimEnd(","c))
        lsHLInfo.Append(",")
        lsHLInfo.Append(propStartPos.ToString)
        lsHLInfo.Append(",")
        lsHLInfo.Append(propHLLength.ToString)

        If pdfDoc.DocumentInformation Is Nothing Then
            pdfDoc.DocumentInformation = New PDFDocumentInformation
        End If

        ' If Keywords is Nothing, VB concatenation treats it as empty, so the result then starts
        ' with a comma.
        pdfDoc.DocumentInformation.Keywords = pdfDoc.DocumentInformation.Keywords &
            "," & lsHLInfo.ToString
        pdfDoc.DocumentInformation.Creator = "Contoso Court Systems"
        pdfDoc.DocumentInformation.Producer = "Contoso Court Systems"
    End Sub

    ''' <summary>
    ''' Finds where the judge signs by loading the saved file into the viewer library and searching
    ''' for "JUDGE" and a run of 15 underscores. A line matches a JUDGE hit on the same page when
    ''' the JUDGE Top minus the line Top is strictly between 0 and 10. For example, JUDGE at 700 and
    ''' a line at 694 give 6, a match; a line at 700 gives 0, no match. With no match it returns the
    ''' all-zero default.
    ''' </summary>
    Private Function GetSignatureLocation() As PDFSearchResults
        Dim sig_pdfDoc As New O2S.Components.PDFView4NET.PDFDocument
        sig_pdfDoc.Load(propDocPath)

        Dim pcount As Integer
        Dim JudgeResults As O2S.Components.PDFView4NET.Text.PDFPageSearchTextResultCollection
        Dim SignatureLines As O2S.Components.PDFView4NET.Text.PDFPageSearchTextResultCollection

        Dim oSearchResults As PDFSearchResults
        Dim FoundLocation As PDFSearchResults
        Dim tc As New O2S.Components.PDFView4NET.PDFPageView
        tc.GraphicEngine = O2S.Components.PDFView4NET.PDFGraphicEngine.GDIPlus
        tc.Document = sig_pdfDoc
        ' Results come grouped by page; only the first group, JudgeResults(0), is read below, so
        ' JUDGE hits in later groups are not collected.
        JudgeResults = tc.SearchText("JUDGE",
            O2S.Components.PDFView4NET.Text.PDFHighlightSearchResultsMode.None)
        Dim X As Integer
        Dim Y2 As Double
        Dim YChange As Double
        Dim PageNo As Integer
        Dim JudgeLocations As Collection

        If JudgeResults.Count > 0 Then
            If JudgeResults(0).SearchTextResults.Count > 0 Then

                JudgeLocations = New Microsoft.VisualBasic.Collection
                For pcount = 0 To JudgeResults(0).SearchTextResults.Count - 1
                    ' Each hit is reduced to the left and top of its first text run plus the page
                    ' number of its group.
                    oSearchResults = New PDFSearchResults(JudgeResults(0).SearchTextResults(pcount).TextRuns(0).DisplayBounds.Left,
                        JudgeResults(0).SearchTextResults(pcount).TextRuns(0).DisplayBounds.Top,
                        JudgeResults(0).PageNumber)
                    JudgeLocations.Add(oSearchResults)
                Next pcount

                'find the signature line by searching for 15 under scores..adobe doesn't paint an empty box so you need to use under scores
                SignatureLines = tc.SearchText("_______________",
                    O2S.Components.PDFView4NET.Text.PDFHighlightSearchResultsMode.None)
                If SignatureLines.Count > 0 Then
                    If SignatureLines(0).SearchTextResults.Count > 0 Then
                        ' A VB Collection is indexed from 1, hence the loop starts at 1 while the
                        ' inner loops start at 0.
                        For X = 1 To JudgeLocations.Count
                            oSearchResults = CType(JudgeLocations.Item(X), PDFSearchResults)
                            Y2 = oSearchResults.Y
                            PageNo = oSearchResults.PageNo
                            For pcount = 0 To SignatureLines(0).SearchTextResults.Count - 1
                                ' Only SignatureLines(0), the first page of underscore results, is
                                ' compared, so a JUDGE on any other page never matches.
                                If PageNo = SignatureLines(0).PageNumber Then
                                    oSearchResults.X = SignatureLines(0).SearchTextResults(pcount).TextRuns(0).DisplayBounds.Left
                                    oSearchResults.Y = SignatureLines(0).SearchTextResults(pcount).TextRuns(0).DisplayBounds.Top
                                    YChange = Y2 - oSearchResults.Y
                                    'if the the difference in y is less than 10 these lines are on the same page and the same line.
                                    If YChange > 0 And YChange < 10 Then
                                        ' A later matching pair overwrites an earlier one, so the
                                        ' last JUDGE and line pair checked wins.
                                        FoundLocation = New PDFSearchResults(oSearchResults.X,
                                                                             oSearchResults.Y,
                                                                             PageNo)
                                    End If
                                End If
                            Next
                        Next X
                    End If
                End If
            End If
        End If
        ' The viewer and its loaded copy are disposed on the normal path before the location is
        ' returned.
        tc.Dispose()
        sig_pdfDoc.Close()
        sig_pdfDoc.Dispose()

        Return FoundLocation
    End Function


    ''' <summary>
    ''' Stops at the first page that yields any extracted image. The bitmaps are disposed at once
    ''' because only their count matters. Each page is cast to an imported page, so this applies to
    ''' documents loaded from a file.
    ''' </summary>
    Public Function HasImages() As Boolean
        Dim bReturn As Boolean = False

        For i As Integer = 0 To pdfDoc.Pages.Count - 1
            Dim bitmaparray() As System.Drawing.Bitmap = CType(pdfDoc.Pages(i), PDF4NET.PDFFile.PDFImportedPage).ExtractImages
            If bitmaparray.Length > 0 Then
                bReturn = True
                For X As Integer = bitmaparray.GetLowerBound(0) To bitmaparray.GetUpperBound(0)
                    bitmaparray(X).Dispose()
                Next
                Array.Clear(bitmaparray, 0, bitmaparray.Length)
                Exit For
            End If
        Next

        Return bReturn
    End Function

    ''' <summary>
    ''' First flattens every annotation, and stamps copies when prmTypeOfCopy is above jmNone. Only
    ''' if a rotated page was seen does it rebuild the file from DocPath into a new document,
    ''' drawing each page's content onto a fresh default-size page, and save that at prmNewFilePath.
    ''' When no page is rotated, nothing is written to prmNewFilePath.
    ''' </summary>
    Public Sub PrepForPrinting(ByVal prmNewFilePath As String, ByVal prmTypeOfCopy As Int16)
        Dim pf As PDF4NET.PDFFile.PDFFile
        Dim X As Integer

        MakeAnnotationsPermanent(prmTypeOfCopy)

        If RotatedPageFound Then

            Dim newPDFDocument As New PDFDocument
            newPDFDocument.SerialNumber = "YOUR-PDF4NET-SERIAL-NUMBER"
            ' The source is read from disk, so it reflects MakeAnnotationsPermanent's save only
            ' when that method flattened at least one annotation.
            pf = PDF4NET.PDFFile.PDFFile.FromFile(propDocPath)
            For X = 0 To pf.PagesCount - 1
                Dim OutputPage As PDF4NET.PDFPage
                OutputPage = newPDFDocument.AddPage
                Dim pageContent() As PDF4NET.PDFFile.PDFImportedContent = pf.ExtractPagesContent(X.ToString)
                ' Each page's imported content is scaled to the full width and height of the new
                ' page, which drops the original rotation from the output.
                OutputPage.Canvas.DrawImportedContent(pageContent(0), 0, 0, OutputPage.Width, OutputPage.Height)
            Next
            newPDFDocument.Save(prmNewFilePath)
        End If

    End Sub

    ''' <summary>
    ''' Runs only for documents of more than 10 pages or a file larger than 1024 bytes, and only
    ''' pages that contain images are measured. PrintToPDFReader becomes True when one such page has
    ''' more than 1000 objects or the running total passes 1000. For example, three image pages of
    ''' 400 objects each give totals of 400, 800 and 1200, so the loop ends on the third page and
    ''' the flag is set.
    ''' </summary>
    Public Sub AnalyzePDFForPrinting()
        Dim iI, ocount, ObjectTotal As Integer

        ObjectTotal = 0
        ' PDFFileSize comes from the opening constructor; after the parameterless one it is zero,
        ' so only the page-count test can pass.
        If (pdfDoc.Pages.Count > 10 Or PDFFileSize > 1024) Then
            For i As Integer = 0 To pdfDoc.Pages.Count - 1
                iI = 0
                ocount = 0
                Dim ipage As O2S.Components.PDF4NET.PDFFile.PDFImportedPage
                ipage = pdfDoc.Pages(i)
                Dim bitmaparray() As System.Drawing.Bitmap = ipage.ExtractImages
                iI = bitmaparray.Length
                For Each l_Bitmap As System.Drawing.Bitmap In bitmaparray
                    l_Bitmap.Dispose()
                Next
                Array.Clear(bitmaparray, 0, bitmaparray.Length)
                ' Object extraction is skipped on pages without images, so text-only pages add
                ' nothing to ObjectTotal.
                If iI > 0 Then
                    ocount = ipage.ExtractPageObjects.Count
                    ObjectTotal = ObjectTotal + ocount
                    If ocount > 1000 Then
                        propPrintToPDFReader = True
                        Exit Sub
                    End If
                End If
                If ObjectTotal > 1000 Then
                    Exit For
                End If
            Next i

            If ObjectTotal > 1000 Then
                propPrintToPDFReader = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads the saved file at DocPath into the viewer and searches one page at a time with a
    ''' current-page-only range, stopping at the first page with any hit. Unsaved changes in pdfDoc
    ''' are not searched.
    ''' </summary>
    Public Function SearchFile(ByVal prmSearchString As String) As Boolean
        Dim bFound As Boolean = False
        Dim X As Integer

        Dim pc As O2S.Components.PDFView4NET.PDFDocument = New O2S.Components.PDFView4NET.PDFDocument
        pc.Load(propDocPath)
        Dim tc As O2S.Components.PDFView4NET.PDFPageView = New O2S.Components.PDFView4NET.PDFPageView()

        tc.GraphicEngine = O2S.Components.PDFView4NET.PDFGraphicEngine.GDIPlus
        tc.Document = pc
        tc.PageDisplayLayout = O2S.Components.PDFView4NET.PDFPageDisplayLayout.Continuous
        tc.ClearSearch()
        For X = 0 To pc.PageCount - 1
            tc.PageNumber = X
            If tc.SearchText(prmSearchString, O2S.Components.PDFView4NET.Text.PDFSearchTextRange.CurrentPageOnly).Count > 0 Then
                bFound = True
                Exit For
            End If
        Next

        tc.Dispose()
        ' Errors while closing the viewer copy are swallowed, so the search result is still
        ' returned.
        Try
            pc.Close()
            pc.Dispose()
            pc = Nothing

        Catch tmpexcept As Exception
            'added to fix a problem that occured when running searches
            'This error type was locking the thread
        End Try

        Return bFound

    End Function

    ''' <summary>
    ''' The common save path: writes pdfDoc over DocPath, then reports the save through
    ''' FileHandling.FileSaveComplete. Methods that save elsewhere call pdfDoc.Save directly and
    ''' skip that report.
    ''' </summary>
    Public Sub SavePDF()
        pdfDoc.Save(propDocPath)
        FileHandling.FileSaveComplete(propDocPath)
    End Sub

    ''' <summary>
    ''' Draws a blue filing stamp at the top right of one page: FILED or E-FILED, the date, an
    ''' optional time, the clerk, the county and an optional ID line. PageNum counts from 1, so 0
    ''' and 1 both stamp the first page. The file is saved only when SaveFile is True.
    ''' </summary>
    Public Sub FileStampIt(ByVal SaveFile As Boolean,
                           Optional ByVal StampDate As String = "",
                           Optional ByVal StampTime As String = "",
                           Optional ByVal StampID As String = "",
                           Optional ByVal StampSource As String = "",
                           Optional ByVal SourceID As String = "",
                           Optional ByVal PageNum As Integer = 0)

        Dim tmpPageNum As Integer = PageNum
        ' For example, PageNum 3 becomes index 2, while 0 stays 0.
        If PageNum > 0 Then
            tmpPageNum = PageNum - 1
        End If

        Dim oBrush As New PDF4NET.Graphics.PDFBrush(New PDF4NET.Graphics.PDFRgbColor(System.Drawing.Color.Blue))
        Dim oTitleFont As New PDF4NET.Graphics.Fonts.PDFFont(PDF4NET.Graphics.Fonts.PDFFontFace.Helvetica, 20)
        Dim oDateFont As New PDF4NET.Graphics.Fonts.PDFFont(PDF4NET.Graphics.Fonts.PDFFontFace.Helvetica, 12)
        Dim oClerkFont As New PDF4NET.Graphics.Fonts.PDFFont(PDF4NET.Graphics.Fonts.PDFFontFace.TimesRoman, 10)
        Dim oCountyFont As New PDF4NET.Graphics.Fonts.PDFFont(PDF4NET.Graphics.Fonts.PDFFontFace.Helvetica, 8)
        Dim oInstrFont As New PDF4NET.Graphics.Fonts.PDFFont(PDF4NET.Graphics.Fonts.PDFFontFace.Courier, 6)
        Dim iVerticalVal As Integer

        oTitleFont.Bold = True
        oDateFont.Bold = True
        oClerkFont.Italic = True
        oCountyFont.Bold = True

        'Default date and time
        Dim tmpStampDate As String = DateTime.Today.ToString("MMM dd, yyyy").ToUpper
        Dim tmpStampTime As String = DateTime.Now.ToShortTimeString

        If Not String.IsNullOrEmpty(StampDate) Then
            tmpStampDate = StampDate
        End If
        ' Any date CDate accepts is re-emitted as abbreviated month, day without a leading zero
        ' and four-digit year; text CDate cannot parse throws.
        tmpStampDate = CDate(tmpStampDate).ToString("MMM d yyyy")

        'Special use, P&P old pdf copies.  Turn off Timestamp.  Value 0 to turn off.
        If StampTime <> "0" Then
            ' An empty time keeps the current time. A value ending in M is taken as already
            ' formatted. Any other value, such as 1430, is converted to an integer and formatted
            ' by DateTimeFunctions.GetIntlAsFormattedString.
            If Not String.IsNullOrEmpty(StampTime) Then
                If StampTime.EndsWith("M") Then
                    'Time is already formatted
                    tmpStampTime = StampTime
                Else
                    'stamp time is passed as military but we want a formatted review date and time.
                    tmpStampTime = DateTimeFunctions.GetIntlAsFormattedString(CInt(StampTime), "hh:mmtt")
                End If
            End If
            ' Every time that reaches this point passes through CDate, so all stamps print the
            ' same hh:mmtt form.
            tmpStampTime = CDate(tmpStampTime).ToString("hh:mmtt")
        Else
            ' Keeping "0" here is what makes the time line further down get skipped.
            tmpStampTime = StampTime
        End If

        Dim StampTxt As String = "FILED"
        Dim StampIDet As String = ""
        ' An ID other than empty or "0" turns the title into E-FILED. One particular source and
        ' source-ID pair gets a fixed site prefix; every other source prints as the source text
        ' followed by " ID #" and the ID.
        If Not String.IsNullOrEmpty(StampID) And StampID <> "0" Then
            StampTxt = "E-FILED"
            If StampSource = "JUDICI" And SourceID = "efiling" Then
                StampIDet = "Judici.com ID #" & StampID
            Else
                StampIDet = StampSource & " ID #" & StampID
            End If
        End If
        ' CircuitClerk and CountyName for the stamp are read from this object.
        Dim c As New IMGARYSFT

        ' Lines start at 15 and step by LineSpace, except for a 20 gap before the clerk and 10
        ' before the county. With a time and an ID the lines sit at 15, 30, 45, 65, 75 and 90.
        ' Every line is right-aligned to an x taken from the first page's width less RightMargin,
        ' whichever page is stamped.
        iVerticalVal = LineSpace

        ' do not underline, do not bold
        pdfDoc.Pages(tmpPageNum).Canvas.DrawText(StampTxt, oTitleFont, Nothing, oBrush, pdfDoc.Pages(0).Width - RightMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.MiddleRight)

        'Draw stamp date
        iVerticalVal += LineSpace
        pdfDoc.Pages(tmpPageNum).Canvas.DrawText(tmpStampDate, oDateFont, Nothing, oBrush, pdfDoc.Pages(0).Width - RightMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.MiddleRight)

        'Draw stamp time
        If StampTime <> "0" Then
            iVerticalVal += LineSpace
            pdfDoc.Pages(tmpPageNum).Canvas.DrawText(tmpStampTime, oDateFont, Nothing, oBrush, pdfDoc.Pages(0).Width - RightMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.MiddleRight)
        End If

        'Draw the court name
        Dim CircClerk As String = c.CircuitClerk
        ' A clerk name longer than 23 characters drops from size 10 to 8 so it fits the stamp
        ' width.
        If CircClerk.Length > 23 Then oClerkFont.Size = 8
        Dim CountyName As String = c.CountyName & " County, IL"

        iVerticalVal += 20
        pdfDoc.Pages(tmpPageNum).Canvas.DrawText(CircClerk, oClerkFont, Nothing, oBrush, pdfDoc.Pages(0).Width - RightMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.MiddleRight)

        'Draw county name
        iVerticalVal += 10
        pdfDoc.Pages(tmpPageNum).Canvas.DrawText(CountyName, oCountyFont, Nothing, oBrush, pdfDoc.Pages(0).Width - RightMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.MiddleRight)

        If Not String.IsNullOrEmpty(StampID) Then
            iVerticalVal += LineSpace
            pdfDoc.Pages(tmpPageNum).Canvas.DrawText(StampIDet, oInstrFont, Nothing, oBrush, pdfDoc.Pages(0).Width - RightMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.MiddleRight)
        End If

        'Save file to original path to overwrite
        If SaveFile Then SavePDF()

    End Sub

    ''' <summary>
    ''' Adds the case number as a borderless free-text annotation on the first page and flattens it
    ''' into the page content. The last two comma-separated parts of prmXY are X and Y; for example,
    ''' "a,b,120,40" gives X 120 and Y 40. "*SEQ" prints the sequence in a 40 by 20 box, and "*NUM"
    ''' prints year-type-sequence unpadded, such as 7-F-123, in a 100 by 20 box.
    ''' </summary>
    Public Sub MakeCaseNumberPermanent(ByVal SaveFile As Boolean, ByVal prmAnnotationType As String, ByVal prmXY As String)
        Dim prmArray() As String = Split(prmXY, ",")
        Dim X, Y As Double
        ' CDbl uses the current culture, and a prmXY with fewer than two parts fails on the index.
        X = CDbl(prmArray(prmArray.GetUpperBound(0) - 1))
        Y = CDbl(prmArray(prmArray.GetUpperBound(0)))

        Dim Page As PDF4NET.PDFFile.PDFImportedPage = CType(pdfDoc.Pages(0), PDF4NET.PDFFile.PDFImportedPage)
        Dim newCaptionAnnotation As Annotations.PDFFreeTextAnnotation = New Annotations.PDFFreeTextAnnotation

        ' Any other annotation type leaves the annotation without contents or a set rectangle, yet
        ' it is still added and flattened.
        Select Case prmAnnotationType
            Case "*SEQ"
                newCaptionAnnotation.Contents = propCaseSequence.ToString
                newCaptionAnnotation.DisplayRectangle = New PDF4NET.DisplayRectangle(X, Y, 40, 20)
            Case "*NUM"
                newCaptionAnnotation.Contents = propCaseYear.ToString & "-" & propCaseType.Trim & "-" & propCaseSequence.ToString
                newCaptionAnnotation.DisplayRectangle = New PDF4NET.DisplayRectangle(X, Y, 100, 20)
        End Select

        newCaptionAnnotation.BorderWidth = 0

        Page.Annotations.Add(newCaptionAnnotation)
        newCaptionAnnotation.Flatten()

        If SaveFile Then SavePDF()

        Array.Clear(prmArray, 0, prmArray.GetUpperBound(0))

    End Sub

    ''' <summary>
    ''' For each page it records whether the page is rotated, stamps the page when a copy type is
    ''' given, and flattens every annotation. The file is saved only when at least one flatten
    ''' succeeded. Any exception outside the per-annotation Try ends the page loop silently, but
    ''' changes already flagged are still saved.
    ''' </summary>
    Public Sub MakeAnnotationsPermanent(ByVal prmTypeOfCopy As Int16)
        Dim iPage, annotCount, annotFailed As Integer
        Dim bSaveChanges As Boolean
        Try
            bSaveChanges = False
            'bring back all pages
            For iPage = 0 To pdfDoc.Pages.Count - 1
                Dim page As O2S.Components.PDF4NET.PDFFile.PDFImportedPage = CType(pdfDoc.Pages(iPage), O2S.Components.PDF4NET.PDFFile.PDFImportedPage)

                ' The check stops once one rotated page is found, and the flag is never reset.
                If RotatedPageFound = False Then
                    RotatedPageFound = Not (page.Rotation = PDF4NET.PDFPageRotation.None)
                End If

                If prmTypeOfCopy > enumStampType.jmNone Then
                    CopyStampIt(prmTypeOfCopy, page)
                End If

                'cycle through all annotations and force them to be permanent
                Dim oAnnotationCollection As Annotations.PDFAnnotationCollection = page.Annotations
                ' The bound is fixed when the loop starts, and each pass flattens the first
                ' annotation in the collection that has not failed. One that fails is skipped
                ' without stopping the rest.
                annotFailed = 0
                For annotCount = 0 To oAnnotationCollection.Count - 1
                    Try
                        '' This code fixes a GDI+ Runtime Error 'Parameter is not valid."
                        '' ...PDF4NET objects on earliers version of this...
                        oAnnotationCollection(annotFailed).Flatten()
                        bSaveChanges = True
                    Catch ex As System.Exception
                        ' A failure moves the index past the annotation that would not flatten.
                        ' For example, with annotations A, B and C where A throws, later passes
                        ' work on index 1 and leave A in place.
                        annotFailed += 1
                    End Try
                Next
                page = Nothing
                oAnnotationCollection = Nothing
            Next
        Catch ex As System.Exception
        End Try

        ' Saving only when something flattened leaves the file untouched for pages with no
        ' annotations.
        If bSaveChanges Then SavePDF()

    End Sub
#End Region

#Region "FormFill Methods"
    ''' <summary>
    ''' Counts the fields in the document's form.
    ''' </summary>
    Public Function FormFillFieldsCount() As Integer
        Return pdfDoc.Form.Fields.Count
    End Function

    ''' <summary>
    ''' prmStartPageNum and prmEndPageNum count from 1 and are inclusive. The pages are read from
    ''' the saved file at DocPath, written to a new PDF named prmFileName.pdf in the temp location,
    ''' then removed from pdfDoc, which is saved back to DocPath. The returned value is the new
    ''' file's path.
    ''' </summary>
    Public Function SplitPDF(ByVal prmStartPageNum As Integer, ByVal prmEndPageNum As Integer, ByVal prmFileName As String) As String
        Dim pgs() As O2S.Components.PDF4NET.PDFFile.PDFImportedPage = O2S.Components.PDF4NET.PDFFile.PDFFile.ExtractPages(propDocPath, prmStartPageNum - 1, prmEndPageNum - 1)
        Dim newDoc As New O2S.Components.PDF4NET.PDFDocument

        newDoc.SerialNumber = "YOUR-PDF4NET-SERIAL-NUMBER"

        For icount As Integer = pgs.GetLowerBound(0) To pgs.GetUpperBound(0)
            newDoc.Pages.Add(pgs(icount))
        Next

        ' The name is appended directly to whatever GetTempLocation(0) returns, with no separator
        ' added here.
        Dim tmpSavePath As String = FileHandling.GetTempLocation(0) & prmFileName & ".pdf"
        newDoc.Save(tmpSavePath)

        ' Removing from the end backward keeps the lower indexes valid; for example, pages 2 to 4
        ' remove indexes 3, 2 and 1 in that order.
        For icount As Integer = prmEndPageNum - 1 To prmStartPageNum - 1 Step -1
            pdfDoc.Pages.RemoveAt(icount)
        Next

        Array.Clear(pgs, 0, pgs.Length)
        pgs = Nothing
        ' Saved directly rather than through SavePDF, so FileSaveComplete is not reported for this
        ' save.
        pdfDoc.Save(propDocPath)
        Return tmpSavePath
    End Function

    ''' <summary>
    ''' Adds every page of the other file after the current last page, in order, then saves over
    ''' DocPath.
    ''' </summary>
    Public Sub AppendPDF(ByVal PDFToAdd As String)
        Dim appendDoc As PDFDocument = New PDFDocument(PDFToAdd)

        appendDoc.SerialNumber = "YOUR-PDF4NET-SERIAL-NUMBER"

        For icount As Integer = 0 To appendDoc.Pages.Count - 1
            pdfDoc.Pages.Add(appendDoc.Pages(icount))
        Next
        SavePDF()
    End Sub

    ''' <summary>
    ''' InsertAtPageNum is a zero-based index, and the offset keeps the inserted pages in their
    ''' order; three pages inserted at 2 land at 2, 3 and 4.
    ''' </summary>
    Public Sub InsertPDF(ByVal PDFToInsert As String, ByVal InsertAtPageNum As Integer)
        Dim appendDoc As PDFDocument = New PDFDocument(PDFToInsert)

        appendDoc.SerialNumber = "YOUR-PDF4NET-SERIAL-NUMBER"

        For icount As Integer = 0 To appendDoc.Pages.Count - 1
            pdfDoc.Pages.Insert(InsertAtPageNum + icount, appendDoc.Pages(icount))
        Next
        SavePDF()
    End Sub

    ''' <summary>
    ''' Turns form field values into ordinary page content, so the fields can no longer be edited.
    ''' </summary>
    Public Sub MakeFormFillPermanent(ByVal SaveFile As Boolean)

        pdfDoc.Form.FlattenFormFields()
        If SaveFile Then SavePDF()

    End Sub

    ''' <summary>
    ''' Adds one page holding the whole image stretched to the page, in landscape when the image is
    ''' wider than tall. It saves to FileName.pdf in the temp location and makes that the new
    ''' DocPath. On failure it shows a message and returns an empty string; the path changes only if
    ''' the save succeeds.
    ''' </summary>
    Public Function AddSingleImage(ByVal ImagePath As String, ByVal FileName As String) As String
        Dim retVal As String = String.Empty

        Try
            Dim PDFImage As New O2S.Components.PDF4NET.Graphics.Shapes.PDFImage(ImagePath)
            Dim NewPage As O2S.Components.PDF4NET.PDFPage = pdfDoc.AddPage
            ' Orientation is set before drawing, so the draw uses the page width and height read
            ' after the change; both branches draw the same way.
            If PDFImage.Width > PDFImage.Height Then
                'set to landscape
                NewPage.Orientation = O2S.Components.PDF4NET.PDFPageOrientation.Landscape
                NewPage.Canvas.DrawImage(PDFImage, 0, 0, NewPage.Width, NewPage.Height, 0, O2S.Components.PDF4NET.Graphics.Shapes.PDFKeepAspectRatio.Default)
            Else
                NewPage.Canvas.DrawImage(PDFImage, 0, 0, NewPage.Width, NewPage.Height, 0, O2S.Components.PDF4NET.Graphics.Shapes.PDFKeepAspectRatio.Default)
            End If


            retVal = FileHandling.GetTempLocation(0)
            pdfDoc.Save(retVal & FileName & ".pdf")
            retVal = retVal & FileName & ".pdf"
            propDocPath = retVal

        Catch ex As System.Exception
            MsgBox("Image cannot be saved to PDF.", MsgBoxStyle.Critical, "PCJIMS Imaging - Error")
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Turns each frame of a multi-frame image into its own page, in landscape for frames wider
    ''' than tall. It then sets DocPath to the temp location plus FileName and saves through
    ''' SavePDF. It returns that path, or an empty string on failure after showing a message.
    ''' </summary>
    Public Function AddMultipleImages(ByVal ImagePath As String, ByVal FileName As String) As String
        Dim tmpTempPath As String
        Dim SourceBitmap As System.Drawing.Bitmap = Nothing

        Try
            SourceBitmap = New System.Drawing.Bitmap(ImagePath)
            Dim PDFImage As O2S.Components.PDF4NET.Graphics.Shapes.PDFImage
            tmpTempPath = FileHandling.GetTempLocation(0)
            'Take the first dimension found in the document, this is usually the best guess
            Dim fd As New System.Drawing.Imaging.FrameDimension(SourceBitmap.FrameDimensionsList(0))

            ' Frames are counted along the first frame dimension the bitmap reports; each frame
            ' index is then handed to the PDFImage constructor.
            For pageno As Integer = 0 To SourceBitmap.GetFrameCount(fd) - 1
                Dim newPage As O2S.Components.PDF4NET.PDFPage = Me.pdfDoc.AddPage()
                PDFImage = New O2S.Components.PDF4NET.Graphics.Shapes.PDFImage(SourceBitmap, pageno)

                If PDFImage.Width > PDFImage.Height Then
                    'set to landscape
                    newPage.Orientation = O2S.Components.PDF4NET.PDFPageOrientation.Landscape
                    newPage.Canvas.DrawImage(PDFImage, 0, 0, newPage.Width, newPage.Height, 0, O2S.Components.PDF4NET.Graphics.Shapes.PDFKeepAspectRatio.Default)
                Else
                    newPage.Canvas.DrawImage(PDFImage, 0, 0, newPage.Width, newPage.Height, 0, O2S.Components.PDF4NET.Graphics.Shapes.PDFKeepAspectRatio.Default)
                End If
                PDFImage = Nothing
            Next

            ' The caller's FileName is used exactly as given, with no .pdf extension added, unlike
            ' AddSingleImage.
            propDocPath = tmpTempPath & FileName
            SavePDF()
            Application.DoEvents()

            fd = Nothing
            SourceBitmap.Dispose()
            SourceBitmap = Nothing

        Catch ex As System.Exception
            If SourceBitmap IsNot Nothing Then SourceBitmap.Dispose()
            MsgBox("Image cannot be saved to the PDF.", MsgBoxStyle.Critical, "PCJIMS Imaging - Error")
            ' Both parts are cleared so the return value becomes an empty string.
            tmpTempPath = String.Empty
            FileName = String.Empty
        End Try

        Return tmpTempPath & FileName
    End Function

    ''' <summary>
    ''' Reloads the document from DocPath if it was disposed, copies every parameter into its field,
    ''' rebuilds the nine case fields and saves. Because BuildCaseInfo replaces Keywords, any
    ''' hyperlink fields are gone until UpdatePDFHLInformation or UpdatePDFInformation adds them
    ''' again.
    ''' </summary>
    Public Sub UpdatePDFCaseInformation(ByVal prmFileName As String,
                                        ByVal prmCaseYear As Int16,
                                        ByVal prmCaseType As String,
                                        ByVal prmCaseSequence As Integer,
                                        ByVal prmInvID As Integer,
                                        ByVal prmClientNo As Integer,
                                        ByVal prmMiscName As String,
                                        ByVal prmLitigantName As String,
                                        ByVal prmFolderName As String,
                                        ByVal prmLitType As String,
                                        ByVal prmLitNum As Int16)

        If pdfDoc Is Nothing Then
            pdfDoc = New PDFDocument(propDocPath)
            pdfDoc.SerialNumber = "YOUR-PDF4NET-SERIAL-NUMBER"
        End If

        propFileName = prmFileName
        propCaseYear = prmCaseYear
        propCaseType = prmCaseType
        propCaseSequence = prmCaseSequence
        propInvID = prmInvID
        propClientNo = prmClientNo
        propMiscName = prmMiscName
        propLitName = prmLitigantName
        propFolderName = prmFolderName
        propLitigantType = prmLitType
        propLitigantSequence = prmLitNum


        BuildCaseInfo()

        SavePDF()
    End Sub

    ''' <summary>
    ''' Stores the hyperlink fields and appends them to whatever Keywords already holds, then saves.
    ''' It is meant to follow a case update; two calls in a row leave two sets of six fields.
    ''' </summary>
    Public Sub UpdatePDFHLInformation(ByVal prmRSRow As Integer,
                                      ByVal prmRSDate As String,
                                      ByVal prmRSLine As String,
                                      ByVal prmRSWord As String,
                                      ByVal prmStartPos As Int16,
                                      ByVal prmHLLength As Int16)

        propRSRow = prmRSRow
        propRSDate = prmRSDate
        propRSLine = prmRSLine
        propRSWord = prmRSWord
        propStartPos = prmStartPos
        propHLLength = prmHLLength

        BuildHyperlinkInfo()
        SavePDF()
    End Sub

    ''' <summary>
    ''' Order matters: BuildCaseInfo replaces Keywords first, and the hyperlink fields can then be
    ''' appended to it exactly once.
    ''' </summary>
    Public Sub UpdatePDFInformation(ByVal SaveFile As Boolean)
        BuildCaseInfo()
        If propRSRow > 0 Then Me.BuildHyperlinkInfo()
        If SaveFile Then SavePDF()
    End Sub

    Public Sub RemovePDFHLInformation()
        'must be used with caution
        'in this version any and all hyperlinks will be blasted
        Try
            pdfDoc.SerialNumber = "YOUR-PDF4NET-SERIAL-NUMBER"

            ' Nothing is changed or saved when the document has no information object or no
            ' Keywords, and any error is swallowed.
            If Not pdfDoc.DocumentInformation Is Nothing Then

                If Not pdfDoc.DocumentInformation.Keywords Is Nothing Then
                    Dim tmpDocInfo As String = pdfDoc.DocumentInformation.Keywords
                    Dim tmpArray() As String = Split(tmpDocInfo, ",")

                    ' Keeps fields 0 through 8, the nine case fields, and drops the hyperlink
                    ' fields after them. For example, 15 fields become 9. The loop leaves a
                    ' trailing comma, which the Substring removes; fewer fields are kept as they are.
                    If tmpArray.GetUpperBound(0) > 7 Then
                        tmpDocInfo = String.Empty
                        For z As Integer = tmpArray.GetLowerBound(0) To 8
                            tmpDocInfo = tmpDocInfo & tmpArray(z) & ","
                        Next
                        tmpDocInfo = tmpDocInfo.Substring(0, tmpDocInfo.Length - 1)
                    End If
                    pdfDoc.DocumentInformation.Keywords = tmpDocInfo
                    ' The document is saved even when there were nine or fewer fields and nothing
                    ' was trimmed.
                    SavePDF()

                    Array.Clear(tmpArray, 0, tmpArray.GetUpperBound(0))
                End If
            End If
        Catch ex As System.Exception
            'failed to remove any hyperlink information
        End Try

    End Sub

    ''' <summary>
    ''' Returns True for bad data. Keywords with fewer than two comma-separated fields count as bad;
    ''' otherwise the result is True when the first field is not digits only, as judged by
    ''' NumericFunctions.IsDigitsOnly. For example, "123,0007,..." returns False and
    ''' "report,0007,..." returns True.
    ''' </summary>
    Public Function VerifyMetaData() As Boolean
        Dim bFoundBadData As Boolean = False
        Dim tmpArray() As String = Split(Me.pdfDoc.DocumentInformation.Keywords, ",")

        If tmpArray.GetUpperBound(0) > 0 Then
            'check for valid clerk number format
            For i As Integer = 0 To tmpArray.GetUpperBound(0)
                If Not NumericFunctions.IsDigitsOnly(tmpArray(0)) Then

                    bFoundBadData = True
                    Exit For
                End If
            Next
        Else
            bFoundBadData = True
        End If

        Array.Clear(tmpArray, 0, tmpArray.GetUpperBound(0))

        Return bFoundBadData
    End Function

    ''' <summary>
    ''' Appends a page with the exhibit label, the description and, when not blank, the delivery
    ''' method and location, then saves the whole document to the temp location. DocPath does not
    ''' change. For example, party PLAINTIFF and number 3 give "PLAINTIFF'S EXHIBIT #3".
    ''' </summary>
    Public Function WriteExhibitData(ByVal prmParty As String,
                             ByVal prmExhibitNum As String,
                             ByVal prmDescription As String,
                             ByVal Location As String,
                              ByVal prmDeliveryMethod As String) As String

        Dim iVerticalVal As Single
        Dim tmpEx, tmpLoc As String

        ' FreeFile only supplies a number for the output name here; no file is opened with it.
        Dim FreeFileNum As Integer = FreeFile()

        Dim oBrush As New PDF4NET.Graphics.PDFBrush(New PDF4NET.Graphics.PDFRgbColor(System.Drawing.Color.Black))
        Dim oFont As New PDF4NET.Graphics.Fonts.PDFFont(PDF4NET.Graphics.Fonts.PDFFontFace.Courier, 12)

        Dim OutputPage As PDF4NET.PDFPage = pdfDoc.AddPage
        ' Lines sit at 60, 75 and 90 in page units.
        iVerticalVal = 60
        tmpEx = prmParty & "'S EXHIBIT #" & prmExhibitNum


        tmpLoc = prmDeliveryMethod & " " & Location

        OutputPage.Canvas.DrawText(tmpEx, oFont, oBrush, LeftMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.TopLeft)
        iVerticalVal = iVerticalVal + LineSpace
        OutputPage.Canvas.DrawText(prmDescription, oFont, oBrush, LeftMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.TopLeft)

        ' The location line is blank only when both the delivery method and the location are blank
        ' after trimming.
        If Not String.IsNullOrEmpty(tmpLoc.Trim) Then
            iVerticalVal = iVerticalVal + LineSpace
            OutputPage.Canvas.DrawText(tmpLoc.Trim, oFont, oBrush, LeftMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.TopLeft)
        End If

        Dim tmpFilePath As String = FileHandling.GetTempLocation(0) & "\Exhibit" & FreeFileNum & ".pdf"
        pdfDoc.Save(tmpFilePath)

        Return tmpFilePath

    End Function

    ''' <summary>
    ''' Appends a page of Common Law Record page counts and a fixed note, then saves the whole
    ''' document to SaveLocation followed by CaseNum and a fixed file name. DocPath does not change,
    ''' and nothing is returned.
    ''' </summary>
    Public Sub WriteEAppealTotals(ByVal prmTotalCLR As Integer,
                                  ByVal prmTotalSecuredCLR As Integer,
                                  ByVal prmTotalSealedCLR As Integer,
                                  ByVal prmTotalConfidentialCLR As Integer,
                                  ByVal CaseNum As String,
                                   ByVal SaveLocation As String)

        Dim iVerticalVal As Single
        Dim tmpFilePath As String

        ' The total is the plain sum of the four counts; for example, 100, 5, 0 and 2 give 107.
        Dim TotalPages As Integer = prmTotalCLR + prmTotalSecuredCLR + prmTotalSealedCLR + prmTotalConfidentialCLR

        Dim oBrush As New PDF4NET.Graphics.PDFBrush(New PDF4NET.Graphics.PDFRgbColor(System.Drawing.Color.Black))
        Dim oFont As New PDF4NET.Graphics.Fonts.PDFFont(PDF4NET.Graphics.Fonts.PDFFontFace.Courier, 12)


        Dim OutputPage As PDF4NET.PDFPage = pdfDoc.AddPage
        iVerticalVal = 60


        Dim pLine1 As String
        Dim pLine2 As String
        Dim pLine3 As String
        Dim PLine4 As String
        Dim pLine5 As String
        Dim pLine6 As String
        Dim pLine7 As String
        Dim pLine8 As String


        pLine1 = "Common Law Record page counts for Appellate Court No.: " & CaseNum
        pLine2 = "Common Law Record page count:         " & prmTotalCLR.ToString
        pLine3 = "Impounded Common Law Record page count: " & prmTotalSecuredCLR.ToString
        PLine4 = "Sealed Common Law Record page count: " & prmTotalSealedCLR.ToString
        pLine5 = "Confidential Common Law Record page count: " & prmTotalConfidentialCLR.ToString
        pLine6 = "Total Common Law Record page count:   " & TotalPages.ToString
        pLine7 = "Note: The totals above do NOT include the Certificate of Record, index pages,the Impounded Table"
        pLine8 = "of Contents pages,the Sealed Table of Contents pages or the Confidential Table of Contents."

        ' Count lines are double-spaced at 60, 90, 120, 150, 180 and 210, and the italic note
        ' starts four steps lower, at 270 and 285.
        OutputPage.Canvas.DrawText(pLine1, oFont, oBrush, LeftMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.TopLeft)
        iVerticalVal = iVerticalVal + LineSpace
        iVerticalVal = iVerticalVal + LineSpace
        OutputPage.Canvas.DrawText(pLine2, oFont, oBrush, LeftMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.TopLeft)
        iVerticalVal = iVerticalVal + LineSpace
        iVerticalVal = iVerticalVal + LineSpace
        OutputPage.Canvas.DrawText(pLine3, oFont, oBrush, LeftMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.TopLeft)
        iVerticalVal = iVerticalVal + LineSpace
        iVerticalVal = iVerticalVal + LineSpace
        OutputPage.Canvas.DrawText(PLine4, oFont, oBrush, LeftMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.TopLeft)
        iVerticalVal = iVerticalVal + LineSpace
        iVerticalVal = iVerticalVal + LineSpace
        OutputPage.Canvas.DrawText(pLine5, oFont, oBrush, LeftMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.TopLeft)
        iVerticalVal = iVerticalVal + LineSpace
        iVerticalVal = iVerticalVal + LineSpace
        OutputPage.Canvas.DrawText(pLine6, oFont, oBrush, LeftMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.TopLeft)
        iVerticalVal = iVerticalVal + LineSpace
        iVerticalVal = iVerticalVal + LineSpace
        iVerticalVal = iVerticalVal + LineSpace
        iVerticalVal = iVerticalVal + LineSpace

        oFont.Italic = True
        OutputPage.Canvas.DrawText(pLine7, oFont, oBrush, LeftMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.TopLeft)
        iVerticalVal = iVerticalVal + LineSpace
        OutputPage.Canvas.DrawText(pLine8, oFont, oBrush, LeftMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.TopLeft)

        ' SaveLocation is concatenated as given, so it has to end with a separator for the file to
        ' land inside it.
        tmpFilePath = SaveLocation & CaseNum & " Common Law Record Page Count.pdf"
        pdfDoc.Save(tmpFilePath)

    End Sub

    ''' <summary>
    ''' Appends a placeholder page naming the secured file and saves the whole document into the
    ''' temp location for prmImgGrpID. The file name comes from FileHandling.CleanUpFileName of
    ''' SecuredFile plus .pdf. Returns the saved path; DocPath does not change.
    ''' </summary>
    Public Function WriteSecuredDoc(ByVal SecuredFile As String, Optional prmImgGrpID As Integer = 0) As String

        Dim SaveDoc As String = FileHandling.GetTempLocation(prmImgGrpID)
        Dim iVerticalVal As Single

        Dim oBrush As New PDF4NET.Graphics.PDFBrush(New PDF4NET.Graphics.PDFRgbColor(System.Drawing.Color.Black))
        Dim oFont As New PDF4NET.Graphics.Fonts.PDFFont(PDF4NET.Graphics.Fonts.PDFFontFace.Courier, 12)
        Dim OutputPage As PDF4NET.PDFPage = pdfDoc.AddPage
        iVerticalVal = 60

        OutputPage.Canvas.DrawText("Secured by the Circuit Court:", oFont, oBrush, LeftMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.TopLeft)
        iVerticalVal = iVerticalVal + LineSpace
        OutputPage.Canvas.DrawText(SecuredFile, oFont, oBrush, LeftMargin, iVerticalVal, 0.0, PDF4NET.Graphics.PDFTextAlign.TopLeft)

        ' A separator is added only when the temp location lacks one, so the name never runs into
        ' the folder name.
        If Not SaveDoc.EndsWith("\") Then SaveDoc = SaveDoc & "\"
        SaveDoc = SaveDoc & FileHandling.CleanUpFileName(SecuredFile) & ".pdf"
        pdfDoc.Save(SaveDoc)

        Return SaveDoc

    End Function

    ''' <summary>
    ''' Places the signature image on the line found by GetSignatureLocation, writes today's date
    ''' beside it and saves. It returns False and draws nothing when X or Y is zero, which includes
    ''' the not-found case. Because the search reads the saved file, edits not yet saved cannot move
    ''' the line.
    ''' </summary>
    Public Function ApplyJudgeSignature(ByVal prmSignature As System.IO.MemoryStream) As Boolean
        Dim bReturn As Boolean = False
        Dim FoundLocation As PDFSearchResults = GetSignatureLocation()

        If FoundLocation.X > 0 And FoundLocation.Y > 0 Then
            Dim MemoryStreamImage As New System.Drawing.Bitmap(prmSignature)
            ' Pixel size is converted to page units at 72 per inch; a 300 by 90 pixel image at 96
            ' dpi becomes 225 by 67.5.
            Dim buffX As Double = MemoryStreamImage.Width * (72.0F / MemoryStreamImage.HorizontalResolution)
            Dim buffY As Double = MemoryStreamImage.Height * (72.0F / MemoryStreamImage.VerticalResolution)


            ' The image top is set to Y less its height plus 5, so the image sits just above the
            ' line and overlaps it by 5; with Y 694 and height 67.5, the top is 631.5.
            pdfDoc.Pages(FoundLocation.PageNo).Canvas.DrawImage(MemoryStreamImage,
                                                                FoundLocation.X,
                                                                FoundLocation.Y - (buffY - 5),
                                                                buffX,
                                                                buffY)

            Dim oBrush As New PDF4NET.Graphics.PDFBrush(New PDF4NET.Graphics.PDFRgbColor(System.Drawing.Color.Black))
            Dim oFont As New PDF4NET.Graphics.Fonts.PDFFont(PDF4NET.Graphics.Fonts.PDFFontFace.Courier, 12)

            ' The date starts 10 units right of the image and 10 units before the line's Y.
            pdfDoc.Pages(FoundLocation.PageNo).Canvas.DrawText(DateTime.Today.ToShortDateString, oFont, oBrush, FoundLocation.X + buffX + 10, FoundLocation.Y - 10)

            SavePDF()
            bReturn = True
            MemoryStreamImage.Dispose()
        End If

        Return bReturn
    End Function


    ''' <summary>
    ''' Writes a copy with "_1" added before the extension, next to the original; for example,
    ''' filing.pdf becomes filing_1.pdf. On success it opens the copy and points DocPath at it; a
    ''' failed extraction returns False.
    ''' </summary>
    Private Function TryDebenu(ByVal prmDocPath As String) As Boolean
        Dim bReturn As Boolean = False
        Dim strFileName As String
        Dim strOutput As String
        Dim strExtension As String

        strExtension = System.IO.Path.GetExtension(prmDocPath)
        strFileName = System.IO.Path.GetFileNameWithoutExtension(prmDocPath) & "_1"
        strOutput = System.IO.Path.GetDirectoryName(prmDocPath) & "\" & strFileName & strExtension

        ' Debenu PDF Library
        Dim objLibrary As New OBVOTIX.Imaging.DebenuPDF()

        Try
            ' On failure pdfDoc and DocPath stay as they were, and the caller decides what to do
            ' with the False result.
            Call objLibrary.ExtractPagesToNewPDF(prmDocPath, strOutput)
            pdfDoc = New PDFDocument(strOutput)
            propDocPath = strOutput
            bReturn = True
        Catch ex As System.Exception
            'do nothing
        End Try

        ' The library object is disposed whether or not the extraction worked.
        objLibrary.Dispose()

        Return bReturn
    End Function
#End Region

#Region "Constructors"
    'Constructor
    Public Sub New()
        ' An empty document with no DocPath; PDFFileSize stays zero, and the first save needs a
        ' path set by an image-import method.
        pdfDoc = New PDFDocument
        pdfDoc.SerialNumber = "YOUR-PDF4NET-SERIAL-NUMBER"
        Call SetSecurity()
        propPrintToPDFReader = False
    End Sub

    'Constructor - open file
    Public Sub New(ByVal prmDocPath As String, Optional ByVal prmExternalFile As Boolean = False)
        ' DocPath is set before loading so that TryDebenu can replace it with the rewritten copy.
        propDocPath = prmDocPath

        'change attribute
        If System.IO.File.GetAttributes(prmDocPath) <> IO.FileAttributes.Normal Then
            System.IO.File.SetAttributes(prmDocPath, System.IO.FileAttributes.Normal)
        End If

        Try
            pdfDoc = New PDFDocument(prmDocPath)
        Catch ex As System.Exception
            'Here we fix issue on CaseID 3143135
            If ex.Message.ToLower = "cannot load pdf file." And prmExternalFile Then
                ' The rewrite is tried only for external files whose load error message is "cannot
                ' load pdf file."; every other failure shows the message and rethrows, so no
                ' object is returned with pdfDoc unset.
                If Not TryDebenu(prmDocPath) Then MsgBox(ex.Message, MsgBoxStyle.OkOnly) : Throw
            Else
                MsgBox(ex.Message, MsgBoxStyle.OkOnly)
                Throw
            End If
        End Try

        pdfDoc.SerialNumber = "YOUR-PDF4NET-SERIAL-NUMBER"

        Call SetSecurity()

        ' The size is read from DocPath after any TryDebenu, so it is the size of the _1 copy in
        ' that case.
        PDFFileInfo = New System.IO.FileInfo(propDocPath)
        PDFFileSize = PDFFileInfo.Length
        propPrintToPDFReader = False

        ' Captures the information object as loaded, before any case or hyperlink data is written.
        propPDFDocInfo = pdfDoc.DocumentInformation
    End Sub
#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Set by the first Dispose call, so later calls do nothing.
    ''' </summary>
    Private DisposedValue As Boolean = False        ' To detect redundant calls
    Private PDFFileInfo As System.IO.FileInfo
    ''' <summary>
    ''' File length in bytes, read only by AnalyzePDFForPrinting.
    ''' </summary>
    Private PDFFileSize As Long

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Managed cleanup runs only on the first call with disposing True; after it, pdfDoc is
        ' Nothing and most members fail until UpdatePDFCaseInformation reloads it.
        If Not Me.DisposedValue Then
            If disposing Then
                pdfDoc.Dispose()
                pdfDoc = Nothing
            End If
        End If
        Me.DisposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Layout constants in page units: 65 in from each side edge, and 15 between text lines in the
    ''' stamp and the generated pages.
    ''' </summary>
    Private Const LeftMargin As Integer = 65
    Private Const RightMargin As Integer = 65
    Private Const LineSpace As Integer = 15
End Class
