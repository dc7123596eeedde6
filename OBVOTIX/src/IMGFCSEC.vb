' Writes and removes rows in the GALIMG.IMGFCSEC table through one DataReader owned by the
' instance. Each call sends one SQL statement whose "?" placeholders are filled in order from the
' method's arguments. Dispose releases that reader, so no Insert or Delete should follow it.
Imports OBVOTIX.Connection


Friend Class IMGFCSEC : Implements IDisposable

    Private disposedValue As Boolean

    Dim adoIMGFCSEC As New DataReader

    ''' <summary>
    ''' The five arguments bind by position, so they must follow the column order IMGFCID, EVTCOD,
    ''' OWNERGRPID, GRPID, USRGRPID.
    ''' </summary>
    Const jmInsertIMGFCSEC As String = "Insert into GALIMG.IMGFCSEC " & _
             "(IMGFCID,EVTCOD,OWNERGRPID,GRPID,USRGRPID) " & _
             "VALUES(?,?,?,?,?)"

    ''' <summary>
    ''' EVTCOD is not part of the match, so one call removes the row for every event code with these
    ''' four values.
    ''' </summary>
    Const jmDeleteIMGFCSEC As String = "Delete from GALIMG.IMGFCSEC WHERE IMGFCID = ? AND OWNERGRPID = ? and GRPID = ? AND USRGRPID = ? "

    Public Sub Insert(ByVal prmIMGFCID As Integer,
                      ByVal prmEVTCOD As Integer,
                      ByVal prmOWNERGRPID As String,
                      ByVal prmGRPID As String,
                      ByVal prmUSRGRPID As String)

        With adoIMGFCSEC
            .Connect(jmInsertIMGFCSEC, prmIMGFCID, prmEVTCOD, prmOWNERGRPID, prmGRPID, prmUSRGRPID)
        End With

    End Sub

    Public Sub Delete(ByVal prmIMGFCID As Integer,
                      ByVal prmOWNERGRPID As String,
                      ByVal prmGRPID As String,
                      ByVal prmUSRGRPID As String)

        With adoIMGFCSEC
            .Connect(jmDeleteIMGFCSEC, prmIMGFCID, prmOWNERGRPID, prmGRPID, prmUSRGRPID)
        End With

    End Sub

    ''' <summary>
    ''' The disposedValue flag makes repeat calls do nothing, so the reader is disposed at most
    ''' once.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                adoIMGFCSEC.Dispose()
            End If
            disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


End Class
