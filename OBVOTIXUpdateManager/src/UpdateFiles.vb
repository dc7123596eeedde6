''' <summary>
''' A file offered by the update site: its name, version and size from the _Latest file.
''' </summary>
Public Class UpdateFileInfo

    Public ReadOnly Property Name As String
    Public ReadOnly Property Version As FileVersion
    Public ReadOnly Property Size As Integer

    Public Sub New(prmName As String, prmVersion As FileVersion, prmSize As Integer)
        Name = prmName
        Version = prmVersion
        Size = prmSize
    End Sub

End Class

''' <summary>
''' UpdateFileInfo by file name (without path, any case).
''' </summary>
Public Class UpdateFileCollection
    Inherits Dictionary(Of String, UpdateFileInfo)

    Public Sub New()
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub

End Class
