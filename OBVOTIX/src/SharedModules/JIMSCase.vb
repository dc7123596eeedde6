''' <summary>
''' A court-system (JIMS) case as ImagingFunctions.GetWarrantAccess reads it.
''' </summary>
Public Class JIMSCase
    Public Property CaseType As String
    Public Property Litigants As New List(Of JIMSLitigants)
End Class

Public Class JIMSLitigants
    Public Property LitigantType As String
    Public Property LitigantNum As Short
    Public Property OutStandingWarrant As Boolean
    ''' <summary>
    ''' yyyyMMdd, as the documents' dates.
    ''' </summary>
    Public Property WarrantDate As Integer
End Class
