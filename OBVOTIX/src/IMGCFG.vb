''' <summary>
''' Loads the single-row GALIMG.IMGCFG settings from the database and writes them back to that table
''' and to the local XML configuration file. The constructor opens a Connection.DataReader, runs the
''' select and copies the row into private fields, passing ADDON through ConvertAddOn; the
''' properties let callers read or change those fields. Update and UpdateMicrofilmDate send changes
''' through the same reader. UpdateXML hands every field to ImgCfgXml to create the file or merge
''' this county's entry into it. RepositoryPath and Printing are never read from the table, so
''' callers must set them before UpdateXML. Dispose closes the reader, so it must come after the
''' last Update call.
''' </summary>
Friend Class IMGCFG
    Implements IDisposable

#Region "Members & Methods/Functions"

    ''' <summary>
    ''' Opened in New and reused by Update and UpdateMicrofilmDate. Dispose closes it and sets it to
    ''' Nothing, so both update methods fail after Dispose.
    ''' </summary>
    Private adoIMGCFG As Connection.DataReader

    Private propNCICCode As String '* Automatically set to the 
    ' proper XX999 number using the
    ' JIMSClientApp module.

    Private propConnectToJIMS As String '* Tells the system if the
    ' GAL Suite desktop application
    ' is connected to OBVOTIX.
    ' Boolean values stored as (F/f/N/n)
    ' for No and (T/t/Y/y) for Yes.

    Private propDBVersion As Short '* Database Version number,
    ' not the version of the application.
    ' It is used when a back-end
    ' change requires a database field
    ' change for all applications.

    Private propDefaultPath As String '* Path to the case file server.

    ''' <summary>
    ''' UpdateMicrofilmDate writes today's date to the table but leaves this field unchanged, so a
    ''' later UpdateXML still writes the value loaded in New.
    ''' </summary>
    Private propMicrofilmDate As Integer '* Auto update the date records
    ' were microfilmed to today's date
    ' by the user.

    Private propAddOn As Integer

    ''' <summary>
    ''' Neither this field nor Printing is loaded from the table. They stay Nothing until a caller
    ''' sets them, and only UpdateXML uses them.
    ''' </summary>
    Private propRepositoryPath As String
    Private propPrinting As String

    ''' <summary>
    ''' There is no Where clause, so the update applies to every row of the table. The placeholders
    ''' are bound by position.
    ''' </summary>
    Private Const jmSQLUpdateIMGCFG = "Update GALIMG.IMGCFG Set NCICOD = ?, " _
                               & "CONNECTJIMS = ?, " _
                               & "DBVER = ?, " _
                               & "DEFAULTPATH = ?, " _
                               & "ADDON = ?"

    Private Const jmSQLUpdateMicrofilmIMGCFG = "Update GALIMG.IMGCFG Set MICROFILMDATE = ?"
    Private Const jmSQLSelectIMGCFG = "Select * From GALIMG.IMGCFG"

#End Region

#Region "Properties"

    Public Property NCICCode() As String
        Get
            Return propNCICCode
        End Get
        Set(ByVal Value As String)
            propNCICCode = Value
        End Set
    End Property
    Public Property ConnectToJIMS() As String
        Get
            Return propConnectToJIMS
        End Get
        Set(ByVal Value As String)
            propConnectToJIMS = Value
        End Set
    End Property
    Public Property DBVersion() As Short
        Get
            Return propDBVersion
        End Get
        Set(ByVal Value As Short)
            propDBVersion = Value
        End Set
    End Property
    Public Property DefaultPath() As String
        Get
            Return propDefaultPath
        End Get
        Set(ByVal Value As String)
            propDefaultPath = Value
        End Set
    End Property
    Public Property MicrofilmDate() As Integer
        Get
            Return propMicrofilmDate
        End Get
        Set(ByVal Value As Integer)
            propMicrofilmDate = Value
        End Set
    End Property
    Public Property AddOn() As Integer
        Get
            Return propAddOn
        End Get
        Set(ByVal Value As Integer)
            propAddOn = Value
        End Set
    End Property
    Public Property RepositoryPath() As String
        Get
            Return propRepositoryPath
        End Get
        Set(ByVal value As String)
            propRepositoryPath = value
        End Set
    End Property

    Public Property Printing() As String
        Get
            Return propPrinting
        End Get
        Set(value As String)
            propPrinting = value
        End Set
    End Property
#End Region

    Public Sub Update()

        ' The argument order must match the ? placeholders in jmSQLUpdateIMGCFG. MICROFILMDATE is
        ' not part of this statement.
        adoIMGCFG.Connect(jmSQLUpdateIMGCFG, propNCICCode, propConnectToJIMS, propDBVersion, propDefaultPath, propAddOn)

    End Sub

    Public Sub UpdateMicrofilmDate()

        ' Today's date is formatted as yyyyMMdd and turned into an eight-digit integer. Only the
        ' table column changes, not propMicrofilmDate.
        adoIMGCFG.Connect(jmSQLUpdateMicrofilmIMGCFG, DateTimeFunctions.GetDateAsInteger(Now.ToShortDateString, Nothing, "yyyyMMdd"))

    End Sub

    ''' <summary>
    ''' When SkipNonDBFiles is True, the Printing value already in the file is kept, and for an
    ''' existing county RepositoryPath is left alone. The loop allows at most two attempts. Success
    ''' sets iCnt to 2, while an XML or IO error moves the file aside and tries once more. If both
    ''' attempts fail, the loop ends without raising an error to the caller.
    ''' </summary>
    Public Sub UpdateXML(ByVal SkipNonDBFiles As Boolean)
        Dim myCfgXml As ImgCfgXml

        Dim iCnt As Integer = 0
        Do While iCnt < 2
            Try
                myCfgXml = New ImgCfgXml

                If myCfgXml.XMLFileExists Then

                    '****To speed up updates, don't always update printer settings. then you don't have to wait for all users to have closed Imgadmin for this update. ******************
                    If Not SkipNonDBFiles Then
                        ' UpdateCounty passes this value to UpdatePrinting, which writes it to the
                        ' Config root. When the step is skipped, the value read from the file is
                        ' written back unchanged.
                        myCfgXml.Printing = propPrinting
                    End If
                    If myCfgXml.CountyExists(propNCICCode) Then
                        myCfgXml.UpdateCounty(propNCICCode, CStr(propDBVersion), propConnectToJIMS, propDefaultPath,
                                              propRepositoryPath, CStr(propMicrofilmDate), CStr(propAddOn), SkipNonDBFiles)
                        myCfgXml.SaveXML()
                    Else
                        ' AddCounty does not move LastNCIC, so UpdateLastNCIC follows to point the
                        ' root at the new county. UpdatePrinting then rewrites the Printing value
                        ' already held by myCfgXml.
                        myCfgXml.AddCounty(propNCICCode, CStr(propDBVersion), propConnectToJIMS, propDefaultPath,
                                           propRepositoryPath, CStr(propMicrofilmDate), CStr(propAddOn))
                        myCfgXml.UpdateLastNCIC(propNCICCode)
                        myCfgXml.UpdatePrinting(myCfgXml.Printing)
                        myCfgXml.SaveXML()
                    End If
                Else
                    ' This branch runs when there is no file, or when ImgCfgXml's constructor
                    ' could not load it and backed it up. A new file is built holding only this
                    ' county.
                    myCfgXml.NCICCode = propNCICCode
                    myCfgXml.DBVersion = propDBVersion
                    myCfgXml.DefaultPath = propDefaultPath
                    myCfgXml.ConnectToJIMS = propConnectToJIMS
                    myCfgXml.RepositoryPath = propRepositoryPath
                    myCfgXml.MicrofilmDate = propMicrofilmDate
                    myCfgXml.AddOn = propAddOn
                    myCfgXml.Printing = propPrinting
                    myCfgXml.CreateConfigXML()
                End If

                ' Dispose is reached only on the success path. A failed attempt leaves its
                ' instance for the next loop pass to replace.
                myCfgXml.Dispose()
                myCfgXml = Nothing
                iCnt = 2
            Catch exX As Xml.XmlException
                ' The file is renamed to ImgConfig.bak only when no such backup exists, so an
                ' earlier backup is kept. The next pass then opens whatever remains.
                If Not IO.File.Exists(FolderFunctions.GALClientFilesPath & "\ImgConfig.bak") Then
                    My.Computer.FileSystem.RenameFile(FileHandling.GetConfigFilePath(), "ImgConfig.bak")
                End If
                iCnt = iCnt + 1
            Catch ex As IO.IOException
                If Not IO.File.Exists(FolderFunctions.GALClientFilesPath & "\ImgConfig.bak") Then
                    My.Computer.FileSystem.RenameFile(FileHandling.GetConfigFilePath(), "ImgConfig.bak")
                End If
                iCnt = iCnt + 1
            Catch ex As Exception
                ' Any other exception is rethrown, which ends the retry loop at once.
                Throw ex
            End Try
        Loop

    End Sub

    ''' <summary>
    ''' Values 4 to 7 are lowered by 4, so 6 becomes 2 and 4 becomes 0. Every other value is
    ''' returned as is, including 3, 8 and negatives.
    ''' </summary>
    Private Function ConvertAddOn(prmAddOn As Integer) As Integer
        Dim retval As Integer
        Select Case prmAddOn
            Case 4, 5, 6, 7
                retval = prmAddOn - 4
            Case Else
                retval = prmAddOn
        End Select
        Return retval
    End Function

#Region "Sub/Functions Initialize & Terminate"

    ''' <summary>
    ''' The query runs at construction, so creating an IMGCFG needs a working database connection.
    ''' </summary>
    Public Sub New()

        adoIMGCFG = New Connection.DataReader()

        adoIMGCFG.Connect(jmSQLSelectIMGCFG)

        ' A row is read only when the select returned one. Otherwise every field keeps its
        ' default of Nothing or 0.
        If adoIMGCFG.HasRows Then
            adoIMGCFG.Read()
            propNCICCode = adoIMGCFG.GetString("NCICOD")
            propDBVersion = adoIMGCFG.GetShort("DBVER")
            propConnectToJIMS = adoIMGCFG.GetString("CONNECTJIMS")
            propDefaultPath = adoIMGCFG.GetString("DEFAULTPATH")
            propMicrofilmDate = adoIMGCFG.GetInteger("MICROFILMDATE")
            propAddOn = ConvertAddOn(adoIMGCFG.GetInteger("ADDON"))
        End If

    End Sub

    Private disposedValue As Boolean = False        ' To detect redundant calls 
    ''' <summary>
    ''' disposedValue is set even when prmDisposing is False, so a second call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal prmDisposing As Boolean)

        If Not disposedValue Then

            If prmDisposing Then

                adoIMGCFG.Close()
                adoIMGCFG.Dispose()
                adoIMGCFG = Nothing

            End If

        End If

        disposedValue = True

    End Sub

#Region " IDisposable code added by Visual Basic 2002 "

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


#End Region

End Class
