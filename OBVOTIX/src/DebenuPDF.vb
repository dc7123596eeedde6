
''' <summary>
''' Wraps one PDF library object that the constructor creates and unlocks. If unlocking returns 0, a
''' message box is shown, but the object is still kept and used. ExtractPagesToNewPDF is the only
''' operation, and Dispose just drops the library reference.
''' </summary>
Public Class DebenuPDF
    Inherits System.Object
    Implements IDisposable

    Dim PDFDebenu As DebenuPDFLibraryAX1012.PDFLibrary


    Public Sub ExtractPagesToNewPDF(SourcePDF As String, TargetPDF As String)
        Dim strFileName As String
        Dim intPageCount As Integer
        Dim strPages As String
        strFileName = TargetPDF
        PDFDebenu.LoadFromFile(SourcePDF, "")
        intPageCount = PDFDebenu.PageCount()
        ' The range spans every page, so a 5-page source gives "1-5".
        strPages = "1-" & intPageCount.ToString
        PDFDebenu.ExtractPageRanges(strPages)

        PDFDebenu.SaveToFile(strFileName)


    End Sub
    Public Sub New()
        PDFDebenu = New DebenuPDFLibraryAX1012.PDFLibrary
        If PDFDebenu.UnlockKey("YOUR-DEBENU-LICENSE-KEY") = 0 Then
            MessageBox.Show("Failed to unlock Debenu library. Contact ELDENIA tech support.")
        End If
    End Sub

    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' Guarded by disposedValue, so a second Dispose does nothing.
            If disposing Then PDFDebenu = Nothing
            Me.disposedValue = True
        End If
    End Sub

    Private disposedValue As Boolean ' To detect redundant calls

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
