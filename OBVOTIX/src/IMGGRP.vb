' Reads group IDs from GALIMG.IMGGRP, either straight into a combo box or as one delimited string
' built through the class's own DataReader, which Dispose closes and releases.
Imports System.Windows.Forms
Imports OBVOTIX.Connection

Friend Class IMGGRP : Implements IDisposable

    Private DisposedValue As Boolean = False

    Dim adoIMGGRP As New DataReader

    Const jmSQLSelectIMGGRP As String = "Select GRPID From GALIMG.IMGGRP"

    Public Sub LoadGroupIDCombo(ByVal prmComboBox As OBVOTIXComboBox)

        prmComboBox.LoadFromRecordSource(jmSQLSelectIMGGRP, True)

    End Sub

    ''' <summary>
    ''' Each ID is preceded by "|", so groups A and B give "|A|B", and an empty table gives "".
    ''' </summary>
    Public Function LoadGridCombo() As String

        Dim lstString As String = ""

        With adoIMGGRP
            .Connect("Select GRPID From GALIMG.IMGGRP ORDER BY GRPID")
            Do While .Read
                lstString = lstString & "|" & .GetString("GRPID")
            Loop
        End With

        Return lstString

    End Function

    Protected Overridable Sub Dispose(prmDisposing As Boolean)
        If Not Me.DisposedValue Then
            If prmDisposing Then
                ' Dispose managed resources.
                With adoIMGGRP
                    .Close()
                    .Dispose()
                End With

            End If
        End If
        ' The flag is set even when prmDisposing is False, so a later Dispose(True) will not
        ' dispose the reader.
        Me.DisposedValue = True
    End Sub

#Region " IDisposable Support "

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
