Imports System.Collections.Specialized

''' <summary>
''' A group of files installed to one target; its properties (Target, SelfRegistering) come from the _FGI file.
''' </summary>
Public Class FileGroup

    Private ReadOnly FGI As FGIFileObject

    Public ReadOnly Property Name As String

    ''' <summary>File names by file name, in the order added; also indexed by position.</summary>
    Public ReadOnly Property Files As New OrderedDictionary(StringComparer.OrdinalIgnoreCase)

    Public Sub New(prmName As String, prmFGI As FGIFileObject)
        Name = prmName
        FGI = prmFGI
    End Sub

    Public ReadOnly Property Properties(prmName As String) As String
        Get
            Return FGI.PropertyValue(Name, prmName)
        End Get
    End Property

End Class

''' <summary>
''' File groups by name; asking for a group that isn't there adds it.
''' </summary>
Public Class FileGroupCollection

    Private ReadOnly Groups As New Dictionary(Of String, FileGroup)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly FGI As FGIFileObject

    Public Sub New(prmFGIFile As String)
        FGI = New FGIFileObject(prmFGIFile)
    End Sub

    Default Public ReadOnly Property Item(prmName As String) As FileGroup
        Get
            If Not Groups.ContainsKey(prmName) Then Groups.Add(prmName, New FileGroup(prmName, FGI))
            Return Groups(prmName)
        End Get
    End Property

    Public ReadOnly Property Items As ICollection(Of FileGroup)
        Get
            Return Groups.Values
        End Get
    End Property

End Class
