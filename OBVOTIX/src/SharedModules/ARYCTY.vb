''' <summary>
''' The counties of GALCRT.ARYCTY: NCIC code (CTYNCI) and name (CTYNAM).
''' </summary>
Public Class ARYCTY

    ''' <summary>
    ''' The county's name, or "" for an unknown code.
    ''' </summary>
    Public Function GetNCICDescFromCode(ByVal prmNCICCode As String) As String
        Using l_Reader As New Connection.DataReader
            l_Reader.Connect("Select CTYNAM From GALCRT.ARYCTY Where CTYNCI = ?", prmNCICCode)
            If l_Reader.Read() Then Return l_Reader.GetString("CTYNAM")
        End Using
        Return String.Empty
    End Function

    ''' <summary>
    ''' Fills the combo with the counties, keyed by NCIC code.
    ''' </summary>
    Public Sub LoadNCICCombo(ByVal prmComboBox As OBVOTIXComboBox)
        prmComboBox.LoadFromRecordSource("Select CTYNCI, CTYNAM From GALCRT.ARYCTY Order By CTYNAM", True)
    End Sub

End Class
