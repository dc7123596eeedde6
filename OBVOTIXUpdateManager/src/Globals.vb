Imports System.IO

''' <summary>
''' Holds the process-wide state the updater runs on, plus its file name and message constants.
''' ParseCommandLineArguments must run first, because it sets AppEXEPath from the first argument and
''' every other value is derived from that path. LoadGlobalVariables then reads the executable's
''' product name, fetches the installed version and update URL through Registry.GetGALSetting, and
''' builds the list file names and update URLs. Both subs report bad input by throwing
''' ParseException.
''' </summary>
Module Globals

    ''' <summary>
    ''' Set only by ParseCommandLineArguments and read by LoadGlobalVariables, so the two must be
    ''' called in that order.
    ''' </summary>
    Public AppEXEPath As String
    Public ShouldRestartParentProgram As Boolean

    Public CheckFirst As Boolean

    Public SuppressUI As Boolean

    Public AppProductName As String
    Public AppName As String

    ''' <summary>
    ''' Read from the registry setting "VersionString.NET". When that setting is empty, only Major
    ''' is set to 1, so the list file names still carry a number.
    ''' </summary>
    Public AppVersion As PatchVersion
    Public NewVersion As PatchVersion

    Public FGIFile As String

    'The path to the temp folder.  Set in LoadGlobalVariables.
    Public TempPath As String

    ''' <summary>
    ''' Name of the per-major-version list file, for example "MyApp3_Latest.txt" for product "My
    ''' App" at major version 3.
    ''' </summary>
    Public LatestFile As String

    ''' <summary>
    ''' Always ends with "/" and always contains a scheme once LoadGlobalVariables has run.
    ''' </summary>
    Public MainUpdateURL As String  'Main URL
    ''' <summary>
    ''' MainUpdateURL plus the product name with "/" removed and spaces kept, plus a trailing "/".
    ''' </summary>
    Public AppUpdateURL As String   'The subfolder for the given application

    ''' <summary>
    ''' Has no scheme and no trailing slash; LoadGlobalVariables adds both, just as it does for a
    ''' registry value.
    ''' </summary>
    Private Const DefaultURL As String = "www.updates.example/jims_update/dotNET4"
    Private Const JIMSUpdateProtocol As String = "https://"

    Public Const UpdateDownFile As String = "no.html"
    Public Const WhitelistFile As String = "wlist.txt"
    Public Const BlacklistFile As String = "blist.txt"
    Public Const LFNBatch As String = "LFNBatch.bat"

    Public Const UpdateHeader As String = "JIMS Version List"
    Public Const UpdateControlList As String = "masterlist.txt"

    Public Const FGIExtension As String = "_FGI.txt"
    Public Const LatestExtension As String = "_Latest.txt"

    Public Sub ParseCommandLineArguments()
        Dim Args = My.Application.CommandLineArgs.ToArray
        ' Only Args(0) is checked and used, and any further arguments are ignored. The checks run
        ' in order: count, then existence, then extension, so the first failure decides the
        ' message.
        If Args.Count < 1 Then Throw New ParseException("Invalid number of command line arguments.")
        If Not File.Exists(Args(0)) Then Throw New ParseException("The given file path does not exist.")
        ' The extension is lower-cased first, so "APP.EXE" passes.
        If Path.GetExtension(Args(0)).ToLower <> ".exe" Then Throw New ParseException("The given file path is not an executable file.")

        AppEXEPath = Args(0)
    End Sub

    Public Sub LoadGlobalVariables()

        'Temp folder
        TempPath = Path.Combine(Path.GetDirectoryName(AppEXEPath), "Temp")

        'Strip off all spaces for strings containing names => "server" names
        AppProductName = FileVersionInfo.GetVersionInfo(AppEXEPath).ProductName
        ' Thrown as ParseException so that Main shows the message and aborts, rather than
        ' reporting it as an unhandled error.
        If String.IsNullOrEmpty(AppProductName) Then Throw New ParseException("The given file has no product name.")
        ' AppName is the space-free form used in file names, while AppProductName keeps its spaces
        ' for registry lookups and the URL.
        AppName = AppProductName.Replace(" ", String.Empty)

        AppVersion = New PatchVersion(Registry.GetGALSetting(AppProductName, String.Empty, "VersionString.NET", ""))
        If AppVersion.IsEmpty Then
            AppVersion.Major = 1
        End If

        ' Example: AppName "MyApp" with Major 2 gives "MyApp2_Latest.txt", and FGIFile below
        ' becomes "MyApp2_FGI.txt".
        LatestFile = AppName & AppVersion.Major & LatestExtension

        FGIFile = AppName & AppVersion.Major & FGIExtension

        'Determine update path
        MainUpdateURL = Registry.GetGALSetting(Path.GetFileNameWithoutExtension(AppEXEPath), "", "OBVOTIXUpdateURL.NET", DefaultURL)
        If MainUpdateURL.Contains("\") Then MainUpdateURL = Replace(MainUpdateURL, "\", "/")
        If Not MainUpdateURL.EndsWith("/") Then MainUpdateURL += "/"
        If Not MainUpdateURL.Contains("://") Then MainUpdateURL = JIMSUpdateProtocol + MainUpdateURL

        AppUpdateURL = MainUpdateURL + AppProductName.Replace("/", "") + "/"

        ' Both flags are reset to False on every load, whatever they held before.
        CheckFirst = False

        SuppressUI = False

    End Sub

#Region "Error Messages"

    Public Const ERR_JIMS_UPDATE_DOWN As String = "Sorry, but the JIMS Update site is temporarily unavailable.  Please try again later."
    Public Const ERR_FILEGET As String = "Error retrieving file:  "  'Add Filename at end
    Public Const ERR_UNKNOWN As String = "An unknown error occurred."
    Public Const ERR_COULD_NOT_CONNECT As String = "Could not connect to JIMS Update site.  Please check your internet connection and try again."
    Public Const ERR_COULD_NOT_GET_AVAIL_UPDATES As String = "Could not download the list of available updates from the JIMS Update site.  Please check your internet connection and try again."
    Public Const ERR_LATEST_FILE_CORRUPT As String = "An error has been detected in the list of available updates.  Please try again."
    Public Const ERR_SERVER_FILE_NOT_FOUND As String = "One or more requested updates cannot be found on the JIMS Update site.  Please contact Contoso Tech Support."
    Public Const ERR_FILE_RETRIEVAL As String = "There was an error retrieving one or more files.  Please try running JIMS Update again."
    Public Const ERR_OPEN_LATEST_FILE As String = "There was a problem accessing the downloaded list of updates.  Please run JIMS Update again."
    Public Const ERR_PARSE_LATEST_FILE As String = "There was a problem reading the list of updates - the file is probably corrupt.  Please run JIMS Update again.  Problem line:  "   'Append line at end
    Public Const ERR_VERSION_STRING As String = "There was in error in comparing file versions.  Please contact Contoso tech support."
    Public Const ERR_COLLECTION_ADD As String = "There was an error adding a file to a file group."
    Public Const ERR_LOCATING_UPDATE As String = "There was an error copying an updated file:  "
    Public Const ERR_UNKNOWN_OS_TYPE As String = "Unknown operating system."
    Public Const ERR_TIMEOUT As String = "A communications timeout has occurred.  Please try running the updater again later."

    Public Const MSG_FILEGET As String = "Could not retrieve file: "

#End Region

End Module
