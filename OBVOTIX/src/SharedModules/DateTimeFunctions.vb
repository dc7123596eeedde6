Imports System.Globalization

''' <summary>
''' Dates are kept as yyyyMMdd integers and times as HHmm shorts on the 24-hour ("international")
''' clock.
''' </summary>
Public Module DateTimeFunctions

    Public Function AsInteger(ByVal prmDate As Date, ByVal prmFormat As String) As Integer
        Return CInt(prmDate.ToString(prmFormat, CultureInfo.InvariantCulture))
    End Function

    ''' <summary>
    ''' Reads prmDate with prmProvider (the current culture when Nothing).
    ''' </summary>
    Public Function GetDateAsInteger(ByVal prmDate As String, ByVal prmProvider As IFormatProvider, ByVal prmFormat As String) As Integer
        Return AsInteger(Date.Parse(prmDate, prmProvider), prmFormat)
    End Function

    ''' <summary>
    ''' Lays prmDate into prmMask (20240517 with "####/##/##" gives 2024/05/17) and gives that date
    ''' in prmFormat. A value that is no date, such as 0, gives "" or, with prmThrow, an error.
    ''' </summary>
    Public Function GetIntegerAsDate(ByVal prmDate As Integer, ByVal prmMask As String, ByVal prmFormat As String, ByVal prmThrow As Boolean) As String
        Dim l_Date As Date
        If Date.TryParse(prmDate.ToString(prmMask, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.None, l_Date) Then
            Return l_Date.ToString(prmFormat, CultureInfo.InvariantCulture)
        ElseIf prmThrow Then
            Throw New FormatException(prmDate & " is not a date.")
        End If
        Return String.Empty
    End Function

    Public Function GetTimeShortIntl(ByVal prmTime As Date) As Short
        Return CShort(prmTime.ToString("HHmm", CultureInfo.InvariantCulture))
    End Function

    ''' <summary>
    ''' The HHmm time on the 12-hour clock: 1435 gives 235, 0010 gives 1210.
    ''' </summary>
    Public Function GetIntlAsStandard(ByVal prmTime As Short) As Short
        Dim l_Hour As Integer = (prmTime \ 100) Mod 12
        Return CShort(If(l_Hour = 0, 12, l_Hour) * 100 + prmTime Mod 100)
    End Function

End Module
