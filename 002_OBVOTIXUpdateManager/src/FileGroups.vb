Imports System.Collections.Specialized

''' <summary>
''' A group of files installed to one target; its properties (Target, SelfRegistering) come from the _FGI file.
''' </summary>
Public Class FileGroup

    Private ReadOnly l_FGI As FGIFileObject

    Public ReadOnly Property Name As String

    ''' <summary>File names by file name, in the order added; also indexed by position.</summary>
    Public ReadOnly Property Files As New OrderedDictionary(StringComparer.OrdinalIgnoreCase)

    Public Sub New(prmName As String, prmFGI As FGIFileObject)
        Name = prmName
        l_FGI = prmFGI
    End Sub

    Public ReadOnly Property Properties(prmName As String) As String
        Get
            Return l_FGI.PropertyValue(Name, prmName)
        End Get
    End Property

End Class

''' <summary>
''' File groups by name; asking for a group that isn't there adds it.
''' </summary>
Public Class FileGroupCollection

    Private ReadOnly l_Groups As New Dictionary(Of String, FileGroup)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly l_FGI As FGIFileObject

    Public Sub New(prmFGIFile As String)
        l_FGI = New FGIFileObject(prmFGIFile)
    End Sub

    Default Public ReadOnly Property Item(prmName As String) As FileGroup
        Get
            If Not l_Groups.ContainsKey(prmName) Then l_Groups.Add(prmName, New FileGroup(prmName, l_FGI))
            Return l_Groups(prmName)
        End Get
    End Property

    Public ReadOnly Property Items As ICollection(Of FileGroup)
        Get
            Return l_Groups.Values
        End Get
    End Property

End Class
