Imports System.IO

''' <summary>
''' Resolves InstallShield-style directory tokens to real folders and reads "IS:"-tagged values from
''' plain text files. GetInstallShieldStringFromFile scans a file for "IS:" plus the tag that
''' GetVariableLiteral gives for a VariablesOption. It returns the value from the first matching
''' line, cut out in a way that depends on the option. GetInstallShieldBooleanFromFile parses that
''' string, and the &lt;TARGETDIR&gt; token uses it to read the AppName from the given file.
''' </summary>
Module InstallShieldVariables

    Public Const DLLExt As String = ".dll", OCXExt As String = ".ocx", EXEExt As String = ".exe", TLBExt As String = ".tlb", OLBExt As String = ".olb", INIExt As String = ".ini"
    Public Const HelpEXT As String = ".chm"

    'Table/Reports
    Public Const FirstFileGroup As Integer = 0, LastFileGroup As Integer = 5

#Region "Variables - Working Directory"

    ''' <summary>
    ''' Tokens must match exactly, angle brackets and case included. &lt;CAEINSTALLDIR&gt; and any
    ''' unknown token yield String.Empty. Filename is only consulted for &lt;TARGETDIR&gt;.
    ''' </summary>
    Public Function GetInstallShieldDirectoryVariable(ByVal DirectoryVariable As String, ByVal Filename As String) As String
        Select Case DirectoryVariable
            Case "<PROGRAMFILES>"
                Return My.Computer.FileSystem.SpecialDirectories.ProgramFiles
            Case "<TARGETDIR>"
                ' If the file has no AppName line, the lookup gives Nothing, which formats as
                ' empty, so the result is the program files path followed by a bare backslash.
                Return String.Format("{0}\{1}", FolderFunctions.GALProgramFilesPath(), GetInstallShieldStringFromFile(Filename, VariablesOption.AppName))
            Case "<WINSYSDIR>"
                Return FolderFunctions.GetSystemFolder()
            Case "<GALCOMMONDIR>"
                Return FolderFunctions.GALCommonFilesPath()
            Case "<CAEINSTALLDIR>"
                Return String.Empty
            Case "<CAEPROFILEDIR>"
                Return Connection.AS400.Information.CAEProfilePath
            Case Else
                Return String.Empty
        End Select
    End Function

#End Region

#Region "Variables - Header File Info"

    'Update File header
    Private Const ISPrefix As String = "IS:"
    Private Const InstallShieldInfoHeader As String = "' IS:"

    ''' <summary>
    ''' PatchNumber and Version both map to "VersionString", so they find the same line and differ
    ''' only in how GetInstallShieldStringFromFile cuts the value. An unlisted option gives an empty
    ''' tag, so the search is just "IS:".
    ''' </summary>
    Private Function GetVariableLiteral(ByVal Variable As VariablesOption) As String
        Select Case Variable
            Case VariablesOption.PatchNumber
                Return "VersionString"
            Case VariablesOption.AppGUID
                Return "AppGUID"
            Case VariablesOption.BaseComponentGUID
                Return "BaseComponentGUID"
            Case VariablesOption.ProjectPath
                Return "ProjectPath"
            Case VariablesOption.AppName
                Return "AppName"
            Case VariablesOption.AppEXEName
                Return "AppEXEName"
            Case VariablesOption.Version
                Return "VersionString"
            Case VariablesOption.Available
                Return "UpdateAvailable"
            Case VariablesOption.MinVerRequired
                Return "MinVer"
            Case VariablesOption.CustomMessage
                Return "CustomMessage"
            Case VariablesOption.PostDate
                Return "PostDate"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' The last four members are chained, which gives Available = 7, MinVerRequired = 8,
    ''' CustomMessage = 9 and PostDate = 10.
    ''' </summary>
    Public Enum VariablesOption
        PatchNumber = 0
        AppGUID = 1
        BaseComponentGUID = 2
        ProjectPath = 3
        AppName = 4
        AppEXEName = 5
        Version = 6
        Available = VariablesOption.Version + 1
        MinVerRequired = VariablesOption.Available + 1
        CustomMessage = VariablesOption.MinVerRequired + 1
        PostDate = VariablesOption.CustomMessage + 1
    End Enum

    ''' <summary>
    ''' Parses an InstallShield variable from a file.
    ''' </summary>
    ''' <param name="Variable">An InstallShieldVariables.VariablesOption value to be parsed from the file.</param>
    Public Function GetInstallShieldStringFromFile(ByVal Filename As String, ByVal Variable As VariablesOption) As String

        Debug.WriteLine("ObveTec.InstallShieldVariables.GetInstallShieldStringFromFile()")
        Debug.WriteLine("-Filename = '" & Filename & "'")
        Debug.WriteLine("-VariablesOption = '" & Variable.ToString & "'")

        ' A missing file gives String.Empty, while a file with no matching line gives Nothing at
        ' the end. Callers that test with String.IsNullOrEmpty treat both cases alike.
        If Not File.Exists(Filename) Then Return String.Empty

        Dim CurrentLine As String, SearchString As String
        ' Example: VariablesOption.AppName gives the search string "IS:AppName".
        SearchString = ISPrefix & GetVariableLiteral(Variable)

        Using r As New StreamReader(New FileStream(Filename, FileMode.Open, FileAccess.Read))
            Do While Not r.EndOfStream
                CurrentLine = r.ReadLine

                ' Contains is used, so the tag may appear anywhere in the line, and the first
                ' matching line in the file wins.
                If CurrentLine.Contains(SearchString) Then
                    Select Case Variable
                        Case VariablesOption.AppGUID, VariablesOption.BaseComponentGUID, VariablesOption.Version, VariablesOption.Available, VariablesOption.MinVerRequired
                            ' Takes the third space-separated token. For example, "' IS:AppGUID
                            ' {X}" splits into "'", "IS:AppGUID" and "{X}", giving "{X}". Runs of
                            ' spaces create empty tokens and shift the value, and a line with
                            ' fewer than three tokens throws.
                            Return Split(CurrentLine, " ")(2)
                        Case VariablesOption.ProjectPath, VariablesOption.AppName, VariablesOption.CustomMessage, VariablesOption.PostDate
                            ' Takes everything after the tag plus one separator character, so the
                            ' value may contain spaces. For example, "' IS:AppName My App" gives
                            ' "My App".
                            Return CurrentLine.Substring(CurrentLine.IndexOf(SearchString) + SearchString.Length + 1)
                        Case VariablesOption.AppEXEName
                            ' Same cut as above, but only the file name of the path is kept, so
                            ' "C:\Dir\App.exe" gives "App.exe".
                            Return Path.GetFileName(CurrentLine.Substring(CurrentLine.IndexOf(SearchString) + SearchString.Length + 1))
                        Case VariablesOption.PatchNumber
                            ' Takes the third dot-separated part of the version token. For
                            ' example, "' IS:VersionString 1.2.345" gives "345", and a version
                            ' with fewer than three parts throws.
                            Return Split(Split(CurrentLine, " ")(2), ".")(2)
                    End Select
                End If
            Loop
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Boolean.TryParse accepts only "True" or "False", ignoring case. A missing file, a missing
    ''' tag or any other text returns DefaultValue.
    ''' </summary>
    Public Function GetInstallShieldBooleanFromFile(ByVal Filename As String, ByVal Variable As VariablesOption, ByVal DefaultValue As Boolean) As Boolean
        Dim ReturnVal As Boolean
        If Boolean.TryParse(GetInstallShieldStringFromFile(Filename, Variable), ReturnVal) Then
            Return ReturnVal
        End If

        Return DefaultValue
    End Function

#End Region

End Module
