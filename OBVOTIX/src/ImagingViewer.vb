Namespace Imaging

    ''' <summary>
    ''' Shows the image group of the record that another court module names (StartUp's arguments).
    ''' </summary>
    Public Class ImagingViewer
        Implements IDisposable

        Private adoIMGCASE As New Connection.DataReader

        ''' <summary>
        ''' The calling module's window; the viewer is owned by it when it is a window of this program.
        ''' </summary>
        Public Property ParentHandle As IntPtr

        ''' <summary>
        ''' The record is found by its inventory ID when that is a positive number, else by its client
        ''' number when that is; with neither, no record is named.
        ''' </summary>
        Public Sub DisplayImageViewer(ByVal prmInvID As String, ByVal prmImaged As Short, ByVal prmModule As String, ByVal prmVersion As Integer, ByVal prmClientNo As String, ByVal prmDocCode As Short, ByVal prmID1 As Integer, ByVal prmRouting As ExternalGlobalConstants.Routing, ByVal prmID2 As Integer, ByVal prmUser As Integer, ByVal prmParent As Integer)
            If NumericFunctions.IsNumber(prmInvID) AndAlso Val(prmInvID) > 0 Then
                adoIMGCASE.Connect("Select * From GALIMG.IMGCASE Where INVID = ?", CInt(prmInvID))
                ShowViewer(jmInvIDLbl & prmInvID)
            Else
                If Val(prmClientNo) > 0 Then adoIMGCASE.Connect("Select * From GALIMG.IMGCASE Where CLIENTNO = ?", CInt(Val(prmClientNo)))
                ShowViewer(jmClientNoLbl & prmClientNo)
            End If
        End Sub

        ''' <summary>
        ''' The archived group is named by prmInvID (its MISCNAME); prmPropagateXML "Y" first writes
        ''' the XML lookup files.
        ''' </summary>
        Public Sub DisplayImageViewerArchive(ByVal prmInvID As String, ByVal prmPropagateXML As String)
            If UCase(prmPropagateXML) = "Y" Then ImagingPropagateXML.PropagateIMGTables()
            adoIMGCASE.Connect("Select * From GALIMG.IMGCASE Where MISCNAME = ? And ARCHIVED = 'Y'", prmInvID)
            ShowViewer(prmInvID)
        End Sub

        Private Sub ShowViewer(ByVal prmRecord As String)
            If Not adoIMGCASE.Read Then
                MsgBox("No images exist for " & prmRecord & ".", MsgBoxStyle.Information, "PCJIMS Imaging")
            ElseIf Not IsImgCaseOpen(adoIMGCASE.GetShort("CASEYEAR"), adoIMGCASE.GetString("CASETYPE"), adoIMGCASE.GetInteger("CASESEQNUM"), adoIMGCASE.GetString("MISCNAME"), adoIMGCASE.GetInteger("CLIENTNO")) Then
                Using frm As New frmImageViewer(adoIMGCASE)
                    frm.ShowDialog(Control.FromHandle(ParentHandle))
                End Using
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            adoIMGCASE.Dispose()
        End Sub

    End Class

End Namespace
