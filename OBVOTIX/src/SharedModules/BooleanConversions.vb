Public Module BooleanConversions

    ''' <summary>
    ''' prmTrue or prmFalse, as stored for a flag (for example "Y"/"N").
    ''' </summary>
    Public Function ConvertFromBoolean(ByVal prmValue As Boolean, ByVal prmTrue As String, ByVal prmFalse As String) As String
        Return If(prmValue, prmTrue, prmFalse)
    End Function

End Module
