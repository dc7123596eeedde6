Imports System.IO

''' <summary>
''' Folders of the machine and of the maker's programs. The GAL folders may be set by the GAL
''' settings ProgramFilesPath, CommonFilesPath and ClientFilesPath.
''' </summary>
Public Module FolderFunctions

    Public Enum CSIDL_FOLDERS
        CSIDL_PROGRAMS = Environment.SpecialFolder.Programs
        CSIDL_COMMON_PROGRAMS = Environment.SpecialFolder.CommonPrograms
    End Enum

    Public Enum GALProgramOption
        IMGAccess
        eFileLocation
    End Enum

    ''' <summary>
    ''' prmFolder is a CSIDL_FOLDERS or Environment.SpecialFolder value (both are CSIDL numbers).
    ''' </summary>
    Public Function GetSpecialFolder(ByVal prmFolder As Integer) As String
        Return Environment.GetFolderPath(CType(prmFolder, Environment.SpecialFolder))
    End Function

    ''' <summary>
    ''' The user's temp folder, ending in a separator; prmCreate makes it when it is missing.
    ''' </summary>
    Public Function GetTempFolder(Optional ByVal prmCreate As Boolean = False) As String
        Dim l_Path As String = Path.GetTempPath()
        If prmCreate Then Directory.CreateDirectory(l_Path)
        Return l_Path
    End Function

    Public Function GetSystemFolder() As String
        Return Environment.SystemDirectory
    End Function

    Public Function GALProgramFilesPath() As String
        Return Registry.GetGALSetting("", "", "ProgramFilesPath", Path.Combine(MachineFolder(Environment.SpecialFolder.ProgramFiles), "Talrazo Associates, Ltd"))
    End Function

    Public Function GALCommonFilesPath() As String
        Return Registry.GetGALSetting("", "", "CommonFilesPath", Path.Combine(MachineFolder(Environment.SpecialFolder.CommonProgramFiles), "Talrazo Associates, Ltd"))
    End Function

    ''' <summary>
    ''' The folder of ImgConfig.xml and the lookup XML files, made when it is missing.
    ''' </summary>
    Public Function GALClientFilesPath() As String
        Dim l_Path As String = Registry.GetGALSetting("", "", "ClientFilesPath", Path.Combine(GALProgramFilesPath(), "Client Files"))
        Directory.CreateDirectory(l_Path)
        Return l_Path
    End Function

    ''' <summary>
    ''' Mono names no Program Files folders; the user's local data folder stands in for them.
    ''' </summary>
    Private Function MachineFolder(ByVal prmFolder As Environment.SpecialFolder) As String
        Dim l_Path As String = Environment.GetFolderPath(prmFolder)
        If String.IsNullOrEmpty(l_Path) Then l_Path = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Return l_Path
    End Function

    ''' <summary>
    ''' The folder the user picks, or "" when the user cancels.
    ''' </summary>
    Public Function BrowseForFolder(ByVal prmStartPath As String, ByVal prmOwner As IWin32Window, ByVal prmTitle As String) As String
        Using l_Dialog As New FolderBrowserDialog With {.SelectedPath = prmStartPath, .Description = prmTitle}
            If l_Dialog.ShowDialog(prmOwner) = DialogResult.OK Then Return l_Dialog.SelectedPath
        End Using
        Return String.Empty
    End Function

    ''' <summary>
    ''' The court's program options are GAL settings: key "Program Options" (\prmSubgroup), a value
    ''' named after the option, "Y" when the option is available.
    ''' </summary>
    Public Function IsProgramAvailable(ByVal prmOption As GALProgramOption, Optional ByVal prmSubgroup As String = "") As Boolean
        Return Registry.GetGALSetting("Program Options", prmSubgroup, prmOption.ToString, "N") = "Y"
    End Function

End Module
