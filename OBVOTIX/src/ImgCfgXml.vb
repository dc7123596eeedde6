' Reads, creates and edits a local XML configuration file. Its Config root carries LastNCIC and
' Printing attributes and holds one County element per NCIC code. The parameterless constructor
' loads the file and caches the Config node, LastNCIC and Printing. If loading fails, it backs the
' file up and sets XMLFileExists to False so the caller builds a new file with CreateConfigXML.
' The County helpers choose their target by matching each County's NCIC to LastNCIC, so
' UpdateLastNCIC must run before them, as UpdateCounty does. Changes stay in memory until SaveXML
' or CreateConfigXML writes them.
Imports System.Xml
Imports System.IO

Friend Class ImgCfgXml
    Implements IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

#Region "Members & Properties"

    Private XmlDoc As XmlDocument
    ''' <summary>
    ''' The field initializer runs before either constructor body, so New can already use
    ''' ConfigFilePath.
    ''' </summary>
    Private propConfigFilePath As String = FileHandling.GetConfigFilePath()
    Public ReadOnly Property ConfigFilePath() As String
        Get
            Return propConfigFilePath
        End Get
    End Property
    ''' <summary>
    ''' Set only by the parameterless constructor after a successful load. AddCounty, UpdateLastNCIC
    ''' and UpdatePrinting depend on it.
    ''' </summary>
    Private ConfigNode As XmlNode
    ''' <summary>
    ''' NCIC of the County that the attribute helpers act on. It is empty when the file has no
    ''' LastNCIC attribute, which makes UpdateLastNCIC add the attribute rather than set it.
    ''' </summary>
    Private LastNCIC As String

    Private propNCICCode As String '* Automatically set to the 
    ' proper XX999 number using the
    ' JIMSClientApp module.
    Public Property NCICCode() As String
        Get
            Return propNCICCode
        End Get
        Set(ByVal Value As String)
            propNCICCode = Value
        End Set
    End Property

    Private propConnectToJIMS As String '* Tells the system if the
    ' GAL Suite desktop application
    ' is connected to OBVOTIX.
    ' Boolean values stored as (F/f/N/n)
    ' for No and (T/t/Y/y) for Yes.
    Public Property ConnectToJIMS() As String
        Get
            Return propConnectToJIMS
        End Get
        Set(ByVal Value As String)
            propConnectToJIMS = Value
        End Set
    End Property

    Private propDBVersion As Short '* Database Version number,
    ' not the version of the application.
    ' It is used when a back-end
    ' change requires a database field
    ' change for all applications.
    Public Property DBVersion() As Short
        Get
            Return propDBVersion
        End Get
        Set(ByVal Value As Short)
            propDBVersion = Value
        End Set
    End Property

    Private propDefaultPath As String '* Path to the case file
    ' server.
    Public Property DefaultPath() As String
        Get
            Return propDefaultPath
        End Get
        Set(ByVal Value As String)
            propDefaultPath = Value
        End Set
    End Property

    Private propMicrofilmDate As Integer '* Auto update the date records
    ' were microfilmed to today's date
    ' by the user.
    Public Property MicrofilmDate() As Integer
        Get
            Return propMicrofilmDate
        End Get
        Set(ByVal Value As Integer)
            propMicrofilmDate = Value
        End Set
    End Property

    Private propAddOn As Integer
    Public Property AddOn() As Integer
        Get
            Return propAddOn
        End Get
        Set(ByVal Value As Integer)
            propAddOn = Value
        End Set
    End Property

    Private propRepositoryPath As String '* Path to jpg Repository server
    Public Property RepositoryPath() As String
        Get
            Return propRepositoryPath
        End Get
        Set(ByVal value As String)
            propRepositoryPath = value
        End Set
    End Property

    ''' <summary>
    ''' Only the parameterless constructor sets this, so after New(prmNCIC) it reads False.
    ''' </summary>
    Private propXMLFileExists As Boolean
    Public Property XMLFileExists() As Boolean
        Get
            Return propXMLFileExists
        End Get
        Set(ByVal value As Boolean)
            propXMLFileExists = value
        End Set
    End Property

    Private propPrinting As String
    Public Property Printing() As String
        Get
            Return propPrinting
        End Get
        Set(value As String)
            propPrinting = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Finds the first unused numbered backup name. If bak1 and bak2 exist, iCnt stops at 3. If
    ''' bak1 through bak5 all exist, iCnt reaches 6, all five are deleted and the count restarts at
    ''' 1, so the file becomes bak1.
    ''' </summary>
    Private Sub BackUpConfigFile()
        Dim iCnt As Integer = 1
        Dim ConfigFolder As String = IO.Path.GetDirectoryName(propConfigFilePath) & "\"
        Dim CfgFileName As String = IO.Path.GetFileNameWithoutExtension(propConfigFilePath)

        Do While File.Exists(ConfigFolder & CfgFileName & ".bak" & iCnt)
            iCnt = iCnt + 1
            If iCnt > 5 Then
                Dim ibCnt As Integer = 1
                Do While ibCnt <= 5
                    FileHandling.DeleteFile(ConfigFolder & CfgFileName & ".bak" & ibCnt)
                    ibCnt = ibCnt + 1
                Loop
                iCnt = 1
            End If
        Loop

        ' RenameFile takes only the new name, so the backup stays in the config file's folder. It
        ' drops the original extension, for example ImgConfig.bak3.
        My.Computer.FileSystem.RenameFile(propConfigFilePath, CfgFileName & ".bak" & iCnt)

    End Sub

    ''' <summary>
    ''' Builds a new document from the property values and saves it to ConfigFilePath. It then sets
    ''' XmlDoc to Nothing, so other methods that use XmlDoc cannot be called afterwards on this
    ''' instance.
    ''' </summary>
    Public Sub CreateConfigXML()
        Dim xmlRoot As XmlElement
        Dim xmlCounty As XmlElement

        ' The declaration is appended before the root so that it is written first.
        XmlDoc.AppendChild(XmlDoc.CreateProcessingInstruction("xml", "version=""1.0"" encoding=""UTF-8"""))

        xmlRoot = XmlDoc.CreateElement("Config")
        xmlRoot.SetAttribute("LastNCIC", propNCICCode)
        ' An empty Printing defaults to V, and the property itself keeps that value.
        If String.IsNullOrEmpty(propPrinting) Then
            propPrinting = "V"
        End If
        xmlRoot.SetAttribute("Printing", propPrinting)
        XmlDoc.AppendChild(xmlRoot)

        xmlCounty = XmlDoc.CreateElement("County")
        xmlCounty.SetAttribute("Name", ImagingSharedSubs.GetCourt(propNCICCode))
        xmlCounty.SetAttribute("NCIC", propNCICCode)
        xmlCounty.SetAttribute("DBVer", CStr(propDBVersion))
        xmlCounty.SetAttribute("ConnectJIMS", propConnectToJIMS)
        xmlCounty.SetAttribute("DefaultPath", propDefaultPath)
        xmlCounty.SetAttribute("RepositoryPath", propRepositoryPath)
        xmlCounty.SetAttribute("Microfilm", CStr(propMicrofilmDate))
        ' The AddOn value is stored under the attribute name Printer.
        xmlCounty.SetAttribute("Printer", CStr(propAddOn))
        xmlRoot.AppendChild(xmlCounty)

        XmlDoc.Save(propConfigFilePath)
        XmlDoc = Nothing

    End Sub

    ''' <summary>
    ''' Returns the attribute's value if it exists. If it is missing and prmCreate is True, the
    ''' attribute is appended with prmDefault and that default is returned; otherwise the result is
    ''' an empty string. Any exception, such as a Nothing node, is swallowed and returns the empty
    ''' string. A created attribute reaches disk only when the document is saved later.
    ''' </summary>
    Public Function GetXMLAttribute(ByVal prmXMLNode As XmlNode, _
                                    ByVal prmAttribName As String, _
                                    Optional ByVal prmCreate As Boolean = False, _
                                    Optional ByVal prmDefault As String = "") As String

        Dim tmpAttrib As XmlAttribute
        GetXMLAttribute = String.Empty

        Try
            If Not prmXMLNode.Attributes.GetNamedItem(prmAttribName) Is Nothing Then
                GetXMLAttribute = prmXMLNode.Attributes.GetNamedItem(prmAttribName).Value
            Else
                If prmCreate Then
                    tmpAttrib = XmlDoc.CreateAttribute(prmAttribName)
                    tmpAttrib.Value = prmDefault
                    prmXMLNode.Attributes.Append(tmpAttrib)
                    GetXMLAttribute = prmDefault
                End If
            End If
        Catch ex As Exception
            ' Ignore the Exception
        End Try
    End Function

    ''' <summary>
    ''' Appends the attribute to the first County whose NCIC equals LastNCIC. If no County matches,
    ''' nothing changes.
    ''' </summary>
    Public Sub AddCountyAttribute(ByVal prmAttribName As String, ByVal prmAttribValue As String)
        Dim xNodes As XmlNodeList
        Dim xNode As XmlNode
        Dim tmpAttrib As XmlAttribute
        xNodes = XmlDoc.SelectNodes("//County")

        For Each xNode In xNodes
            If (GetXMLAttribute(xNode, "NCIC") = LastNCIC) Then
                tmpAttrib = XmlDoc.CreateAttribute(prmAttribName)
                tmpAttrib.Value = prmAttribValue
                xNode.Attributes.Append(tmpAttrib)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns False both when no County matches LastNCIC and when the matching County lacks the
    ''' attribute.
    ''' </summary>
    Public Function CountyAttributeExists(ByVal prmAttribName As String) As Boolean
        Dim xNodes As XmlNodeList
        Dim xNode As XmlNode
        CountyAttributeExists = False

        xNodes = XmlDoc.SelectNodes("//County")

        For Each xNode In xNodes
            If (GetXMLAttribute(xNode, "NCIC") = LastNCIC) Then
                If Not xNode.Attributes.GetNamedItem(prmAttribName) Is Nothing Then
                    CountyAttributeExists = True
                End If
                Exit For
            End If
        Next

    End Function

    Public Sub UpdateCountyAttributeValue(ByVal prmAttribName As String, ByVal prmAttribNewValue As String)
        Dim xNodes As XmlNodeList
        Dim xNode As XmlNode
        xNodes = XmlDoc.SelectNodes("//County")

        For Each xNode In xNodes
            If (GetXMLAttribute(xNode, "NCIC") = LastNCIC) Then
                ' The attribute must already exist, or the indexer returns Nothing and this line
                ' throws. SetCountyAttribute checks for it first.
                xNode.Attributes(prmAttribName).Value = prmAttribNewValue
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns an empty string when no County matches or the attribute is missing.
    ''' </summary>
    Public Function GetCountyConfigValue(ByVal prmAttribName As String) As String
        Dim xNodes As XmlNodeList
        Dim xNode As XmlNode
        Dim rStr As String = ""

        xNodes = XmlDoc.SelectNodes("//County")

        For Each xNode In xNodes
            If (GetXMLAttribute(xNode, "NCIC") = LastNCIC) Then
                rStr = GetXMLAttribute(xNode, prmAttribName)
                Exit For
            End If
        Next
        Return rStr

    End Function

    ''' <summary>
    ''' Matches on prmNCIC rather than LastNCIC, so it works before UpdateLastNCIC has been called.
    ''' </summary>
    Public Function CountyExists(ByVal prmNCIC As String) As Boolean
        Dim xNodes As XmlNodeList
        Dim xNode As XmlNode
        CountyExists = False

        xNodes = XmlDoc.SelectNodes("//County")

        For Each xNode In xNodes
            If (GetXMLAttribute(xNode, "NCIC") = prmNCIC) Then
                CountyExists = True
                Exit For
            End If
        Next

        Return CountyExists

    End Function

    ''' <summary>
    ''' Existing attributes are written only when the value differs. If DBVer already holds 3 and 3
    ''' is passed, the document stays unchanged. Missing attributes are added.
    ''' </summary>
    Private Sub SetCountyAttribute(ByVal prmAttribute As String, ByVal prmAttributeValue As String)
        If CountyAttributeExists(prmAttribute) Then
            If prmAttributeValue <> GetCountyConfigValue(prmAttribute) Then
                UpdateCountyAttributeValue(prmAttribute, prmAttributeValue)
            End If
        Else
            AddCountyAttribute(prmAttribute, prmAttributeValue)
        End If
    End Sub

    ''' <summary>
    ''' Appends under ConfigNode without checking for an existing County with the same code, so the
    ''' caller checks CountyExists first. LastNCIC is not changed here.
    ''' </summary>
    Public Sub AddCounty(ByVal prmNCIC As String, ByVal prmDBVersion As String, ByVal prmConnectToJIMS As String, _
                         ByVal prmDefaultPath As String, ByVal prmRepoPath As String,
                         ByVal prmMicrofilmDate As String, ByVal prmAddOn As String)

        Dim xmlCounty As XmlElement

        xmlCounty = XmlDoc.CreateElement("County")

        xmlCounty.SetAttribute("Name", ImagingSharedSubs.GetCourt(prmNCIC))
        xmlCounty.SetAttribute("NCIC", prmNCIC)
        xmlCounty.SetAttribute("DBVer", prmDBVersion)
        xmlCounty.SetAttribute("ConnectJIMS", prmConnectToJIMS)
        xmlCounty.SetAttribute("DefaultPath", prmDefaultPath)
        xmlCounty.SetAttribute("RepositoryPath", prmRepoPath)
        xmlCounty.SetAttribute("Microfilm", prmMicrofilmDate)
        xmlCounty.SetAttribute("Printer", prmAddOn)
        ConfigNode.AppendChild(xmlCounty)

    End Sub

    Public Sub UpdateCounty(ByVal prmNCIC As String, ByVal prmDBVersion As String, ByVal prmConnectToJIMS As String, _
                         ByVal prmDefaultPath As String,
                         ByVal prmRepoPath As String, ByVal prmMicrofilmDate As String,
                         ByVal prmAddOn As String, ByVal prmSkipNonDBFiles As Boolean)
        ' LastNCIC must be set first, because every SetCountyAttribute call acts on the County
        ' whose NCIC equals it. If no County has prmNCIC, none of the calls change anything.
        UpdateLastNCIC(prmNCIC)
        ' Writes whatever propPrinting holds at this point, which the caller may have set just
        ' before.
        UpdatePrinting(propPrinting)
        ' Name is recomputed from ImagingSharedSubs.GetCourt on every update.
        SetCountyAttribute("Name", ImagingSharedSubs.GetCourt(prmNCIC))
        SetCountyAttribute("NCIC", prmNCIC)
        SetCountyAttribute("DBVer", prmDBVersion)
        SetCountyAttribute("ConnectJIMS", prmConnectToJIMS)
        SetCountyAttribute("DefaultPath", prmDefaultPath)
        SetCountyAttribute("Microfilm", prmMicrofilmDate)
        SetCountyAttribute("Printer", prmAddOn)
        ' RepositoryPath is touched only when non-database settings are not being skipped.
        If Not prmSkipNonDBFiles Then
            SetCountyAttribute("RepositoryPath", prmRepoPath)
        End If


    End Sub

    ''' <summary>
    ''' Chooses between adding and setting the attribute based on the cached LastNCIC, not on the
    ''' attribute itself. The cache is updated last, so the following County helpers target prmNCIC.
    ''' </summary>
    Public Sub UpdateLastNCIC(ByVal prmNCIC As String)

        Dim tmpAttribute As XmlAttribute
        If String.IsNullOrEmpty(LastNCIC) Then
            tmpAttribute = XmlDoc.CreateAttribute("LastNCIC")
            tmpAttribute.Value = prmNCIC
            ConfigNode.Attributes.Append(tmpAttribute)
        Else
            ConfigNode.Attributes("LastNCIC").Value = prmNCIC
        End If
        LastNCIC = prmNCIC

    End Sub

    ''' <summary>
    ''' Chooses add or set from the cached propPrinting. After a successful load this is at least V,
    ''' because New creates the attribute when it is missing, so the set branch runs.
    ''' </summary>
    Public Sub UpdatePrinting(ByVal prmPrinting As String)

        Dim tmpAttribute As XmlAttribute
        If String.IsNullOrEmpty(propPrinting) Then
            tmpAttribute = XmlDoc.CreateAttribute("Printing")
            tmpAttribute.Value = prmPrinting
            ConfigNode.Attributes.Append(tmpAttribute)
            tmpAttribute = Nothing
        Else
            ConfigNode.Attributes("Printing").Value = prmPrinting
        End If
        propPrinting = prmPrinting

    End Sub

    ''' <summary>
    ''' Writes to GALClientFilesPath\ImgConfig.xml. This path is built separately from
    ''' ConfigFilePath.
    ''' </summary>
    Public Sub SaveXML()

        XmlDoc.Save(FolderFunctions.GALClientFilesPath() & "\ImgConfig.xml")

    End Sub

#Region "Sub/Functions Initialize & Terminate"

    ''' <summary>
    ''' On a load or parse error, the file is backed up and replaced in memory by an empty document.
    ''' XMLFileExists then reads False, so the caller recreates the file.
    ''' </summary>
    Public Sub New()
        If File.Exists(ConfigFilePath) Then
            propXMLFileExists = True
            XmlDoc = New XmlDocument()
            ' With no resolver, references in the file to external resources are not fetched
            ' during Load.
            XmlDoc.XmlResolver = Nothing
            Try
                XmlDoc.Load(ConfigFilePath)
                ConfigNode = XmlDoc.SelectSingleNode("//Config")
                LastNCIC = GetXMLAttribute(ConfigNode, "LastNCIC")
                ' A missing Printing attribute is added with V in memory. It is written to disk
                ' only if the document is saved.
                propPrinting = GetXMLAttribute(ConfigNode, "Printing", True, "V")
            Catch ex As Exception
                BackUpConfigFile()
                XmlDoc = New XmlDocument()
                propXMLFileExists = False
            End Try
        Else
            XmlDoc = New XmlDocument()
            propXMLFileExists = False
        End If

    End Sub

    ''' <summary>
    ''' Read-only lookup that fills NCICCode and RepositoryPath from the first County matching
    ''' prmNCIC. Without a file, XmlDoc stays Nothing and the fields stay empty. Unlike the other
    ''' constructor, load errors are rethrown.
    ''' </summary>
    Public Sub New(ByVal prmNCIC As String)

        If File.Exists(ConfigFilePath) Then
            XmlDoc = New XmlDocument()
            XmlDoc.XmlResolver = Nothing
            Dim xNodes As XmlNodeList
            Dim xNode As XmlNode

            Try
                XmlDoc.Load(ConfigFilePath)
                xNodes = XmlDoc.SelectNodes("//County")

                For Each xNode In xNodes
                    If (GetXMLAttribute(xNode, "NCIC") = prmNCIC) Then
                        propNCICCode = GetXMLAttribute(xNode, "NCIC")
                        propRepositoryPath = GetXMLAttribute(xNode, "RepositoryPath")
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Throw ex
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Only releases the document reference. Nothing is saved, so unsaved edits are lost.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        If Not Me.disposedValue Then
            If disposing Then
                XmlDoc = Nothing
            End If
        End If
        Me.disposedValue = True

    End Sub

#Region " IDisposable code added by Visual Basic 2002 "

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region

End Class
