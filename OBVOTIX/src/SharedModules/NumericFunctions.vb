Imports System.Globalization

Public Module NumericFunctions

    ''' <summary>
    ''' True when Double.TryParse accepts the text as a float in invariant culture: "1.5e3" passes,
    ''' "1,500" fails.
    ''' </summary>
    Public Function IsNumber(ByVal prmValue As String) As Boolean
        Dim l_Number As Double
        Return Double.TryParse(prmValue, NumberStyles.Float, CultureInfo.InvariantCulture, l_Number)
    End Function

End Module
