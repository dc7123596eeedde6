' Holds project-wide constants: security group names, product codes, filing type codes, file-stamp
' flags and label prefixes. It also defines two enums, a small structure pairing a scanned file
' path with its page count, and two public fields that any code in the project can read and write.
Imports OBVOTIX.Imaging.GlobalFilingConstants

Module GlobalConstants

    'security groups
    Public Const jmClerkGroup = "CIRCUIT CLERK"
    Public Const jmProbationGrp = "PROBATION"
    Public Const jmSAGroup = "PROSECUTOR"
    Public Const jmDefenderGroup = "PUBLIC DEFENDER"
    Public Const jmSheriffGroup = "SHERIFF"
    Public Const jmAdminGroup = "ADMINISTRATOR"
    Public Const jmViewOnlyGroup = "VIEW ONLY"
    Public Const jmJudgeGroup = "JUDGE"

    'products
    Public Const jmPCJProgram = "PCJ"
    Public Const jmPCJPProgram = "PCJP"
    Public Const jmImagingProgram = "PCJI"
    Public Const jmProsProgram = "PCJPROS"
    Public Const jmDefenderProgram = "PCJPD"

    'filing type codes
    Public Const jmOtherFilingTypeCode As Short = 5224
    ''' <summary>
    ''' Filing type codes are typed Short, so any new code must fit in -32768 to 32767; the largest
    ''' here is 6103.
    ''' </summary>
    Public Const jmOtherConfidentialFilingTypeCode As Short = 5229
    Public Const jmExhibitFilingTypeCode As Short = 5184
    Public Const jmJudgeNotesFilingTypeCode As Short = 5500
    Public Const jmOtherNotCourtFilingTypeCode As Short = 5503
    Public Const jmROPFilingTypeCode As Short = 6103


    'file stamp flags
    Public Const jmFileStampFirstPage As String = "F"
    ''' <summary>
    ''' Each stamp flag is a single character, and the three must stay distinct so one value selects
    ''' exactly one stamping choice.
    ''' </summary>
    Public Const jmFileStampAllPages As String = "A"
    Public Const jmFileStampRangePages As String = "S"

    ''' <summary>
    ''' Labels end in a colon and a space so a value can be appended directly after them.
    ''' </summary>
    Public Const jmClientNoLbl = "Client No: "
    Public Const jmInvIDLbl = "Inv ID: "

    Public Const jmOrigFile = "O_"
    ''' <summary>
    ''' As a module field this is one value shared by the whole process, with no locking around
    ''' reads or writes.
    ''' </summary>
    Public CopyPasteData As String

    'arraylist struct (Dictionary objects (arrays) do not support sorting)
    Public Structure ScannedFileData
        ''' <summary>
        ''' ScannedFileData is a value type, so an item read back from an ArrayList is an unboxed
        ''' copy, and changing its fields does not change the stored item.
        ''' </summary>
        Public FilePath As String
        Public NumPages As Integer
        Public Sub New(prmFilePath As String, prmNumPages As Integer)
            FilePath = prmFilePath
            NumPages = prmNumPages
        End Sub
    End Structure
    'Imaging Document Type
    Public Enum ImagingDocType
        ''' <summary>
        ''' Numbering starts at 1, so an uninitialised ImagingDocType variable holds 0, which
        ''' matches no named member.
        ''' </summary>
        jmOther = 1
        jmReportOfProceedings = 2
        jmExhibit = 3
        jmExclude = 4
        jmLitPhoto = 5
        jmJuryQ = 6
        jmJudgeCopy = 7
        jmOrigCopy = 8
    End Enum
    Public CopyQueueData() As String
    'appeal document detail types
    Public Enum EAppealDocType
        ''' <summary>
        ''' With no explicit values these run 0 to 3, so an uninitialised EAppealDocType variable
        ''' equals AppealDetail.
        ''' </summary>
        AppealDetail
        HearingDetail
        PetitionDetail
        AgreementDetail
    End Enum
End Module
