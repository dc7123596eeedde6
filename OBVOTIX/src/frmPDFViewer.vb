Imports O2S.Components.PDFView4NET

''' <summary>
''' Shows the pages of one PDF. It has no opening, saving, annotating, signing, printing or page
''' removal, so the Allow settings have nothing to turn on.
''' </summary>
Public Class frmPDFViewer

    Public Property DocumentName As String
    Public Property DocumentDisplayName As String
    Public Property IsImagingDoc As Boolean
    Public Property AllowOpen As Boolean
    Public Property AllowSave As Boolean
    Public Property AllowAnnotationsEdit As Boolean
    Public Property AllowAnnotationsAccesss As Boolean
    Public Property AllowSignature As Boolean
    Public Property AllowPrint As Boolean
    Public Property AllowPageRemoval As Boolean

    Private Sub frmPDFViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Text = DocumentDisplayName
            Dim l_Doc As New PDFDocument
            l_Doc.Load(DocumentName)
            pdfPageView.Document = l_Doc
        Catch ex As Exception
            Call ErrorLog.ReportError(ex, "", "", "")
            Me.Close()
        End Try
    End Sub

    Private Sub frmPDFViewer_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If pdfPageView.Document IsNot Nothing Then pdfPageView.Document.Close()
    End Sub

End Class
