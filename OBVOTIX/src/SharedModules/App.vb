Namespace App

    ''' <summary>
    ''' The running program (this assembly): its folder and its installed version.
    ''' </summary>
    Public Module App

        Private ReadOnly Info As New ApplicationServices.AssemblyInfo(Reflection.Assembly.GetExecutingAssembly())

        Public ReadOnly Property Path As String
            Get
                Return Info.DirectoryPath
            End Get
        End Property

        ''' <summary>
        ''' The version the update manager keeps for the program (GAL setting VersionString.NET),
        ''' else the assembly's.
        ''' </summary>
        Public ReadOnly Property InstalledVersionString As String
            Get
                Return Registry.GetGALSetting(Info.ProductName, "", "VersionString.NET", Info.Version.ToString)
            End Get
        End Property

    End Module

End Namespace
