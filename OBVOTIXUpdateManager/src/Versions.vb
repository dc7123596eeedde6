''' <summary>
''' A dotted version number ("1.2.3" or "1,2,3"); missing or unreadable parts are 0.
''' </summary>
Public MustInherit Class DottedVersion

    ''' <summary>
    ''' Its length is fixed by the subclass: 3 for PatchVersion and 4 for FileVersion.
    ''' </summary>
    Protected ReadOnly Parts As Integer()

    Protected Sub New(prmVersion As String, prmCount As Integer)
        Parts = New Integer(prmCount - 1) {}
        If String.IsNullOrEmpty(prmVersion) Then Return
        ' Dots and commas both separate parts: "1, 2,3" splits into "1", " 2" and "3", which are
        ' trimmed below.
        Dim l_Given As String() = prmVersion.Trim.Split("."c, ","c)
        ' Extra parts are ignored and missing ones stay 0: "5.1" as a FileVersion is 5.1.0.0.
        For i As Integer = 0 To Math.Min(prmCount, l_Given.Length) - 1
            ' A part that fails to parse is left at 0, so "2a" counts as 0.
            Integer.TryParse(l_Given(i).Trim, Parts(i))
        Next
    End Sub

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return Parts.All(Function(p) p = 0)
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return String.Join(".", Parts)
    End Function

    Private Shared Function Compare(prmA As DottedVersion, prmB As DottedVersion) As Integer
        ' Only the shared length is compared, so PatchVersion 1.2.3 equals FileVersion 1.2.3.9.
        ' For 1.4.0 against 1.10.0, the parts 4 and 10 decide, and 1.4.0 is less.
        For i As Integer = 0 To Math.Min(prmA.Parts.Length, prmB.Parts.Length) - 1
            If prmA.Parts(i) <> prmB.Parts(i) Then Return prmA.Parts(i).CompareTo(prmB.Parts(i))
        Next
        Return 0
    End Function

    Public Shared Operator <(prmA As DottedVersion, prmB As DottedVersion) As Boolean
        Return Compare(prmA, prmB) < 0
    End Operator

    Public Shared Operator >(prmA As DottedVersion, prmB As DottedVersion) As Boolean
        Return Compare(prmA, prmB) > 0
    End Operator

    ''' <summary>
    ''' Equality is part by part, not by reference, under the same shared-length rule as Compare.
    ''' </summary>
    Public Shared Operator =(prmA As DottedVersion, prmB As DottedVersion) As Boolean
        Return Compare(prmA, prmB) = 0
    End Operator

    Public Shared Operator <>(prmA As DottedVersion, prmB As DottedVersion) As Boolean
        Return Compare(prmA, prmB) <> 0
    End Operator

End Class

''' <summary>
''' A product's version (major.minor.patch), as kept in the VersionString.NET setting and the _Latest file.
''' </summary>
Public Class PatchVersion
    Inherits DottedVersion

    Public Sub New(prmVersion As String)
        MyBase.New(prmVersion, 3)
    End Sub

    Public Property Major As Integer
        Get
            Return Parts(0)
        End Get
        Set(value As Integer)
            ' ReadOnly fixes only the array reference, so the setter can still change its first
            ' element.
            Parts(0) = value
        End Set
    End Property

End Class

''' <summary>
''' A file's four-part version; empty for a file without version information.
''' </summary>
Public Class FileVersion
    Inherits DottedVersion

    Public Sub New(prmVersion As String)
        MyBase.New(prmVersion, 4)
    End Sub

    Public Shared Function FromFile(prmFilename As String) As FileVersion
        Dim l_Info As FileVersionInfo = FileVersionInfo.GetVersionInfo(prmFilename)
        ' The four numeric parts are joined with dots and parsed again by the constructor.
        Return New FileVersion(String.Join(".", l_Info.FileMajorPart, l_Info.FileMinorPart, l_Info.FileBuildPart, l_Info.FilePrivatePart))
    End Function

End Class
