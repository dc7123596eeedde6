Public Module TypeOfCase

    Public Enum CourtCaseType
        Other
        Criminal
        JuvenileCase
        Appeal
    End Enum

    ''' <summary>
    ''' The kind of case a case type code names (CF felony, CM misdemeanor, J juvenile, ...).
    ''' </summary>
    Public Function GetTypeOfCase(ByVal prmCaseType As String) As CourtCaseType
        Select Case UCase(Trim(prmCaseType))
            Case "CF", "CM", "DT", "TR", "OV", "CV" : Return CourtCaseType.Criminal
            Case "J", "JA", "JD" : Return CourtCaseType.JuvenileCase
            Case "AP" : Return CourtCaseType.Appeal
        End Select
        Return CourtCaseType.Other
    End Function

End Module
