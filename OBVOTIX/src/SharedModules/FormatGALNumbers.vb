Public Module FormatGALNumbers

    ''' <summary>
    ''' A case number as shown to users: 24, "CM", 15 gives 24-CM-15, or 24-CM-000015 with
    ''' prmPadSequence. A litigant, when given, follows: 24-CM-15-D001.
    ''' </summary>
    Public Function FormatCaseNumber(ByVal prmCaseYear As Short, ByVal prmCaseType As String, ByVal prmCaseSequence As Integer,
                                     Optional ByVal prmLitType As String = "", Optional ByVal prmLitNum As Integer = 0,
                                     Optional ByVal prmPadSequence As Boolean = False) As String
        Dim l_Number As String = prmCaseYear.ToString("00") & "-" & Trim(prmCaseType) & "-" & prmCaseSequence.ToString(If(prmPadSequence, "000000", "0"))
        If prmLitNum > 0 Then l_Number &= "-" & Trim(prmLitType) & prmLitNum.ToString("000")
        Return l_Number
    End Function

End Module
