' Stands in for O2S PDFView4NET's PDFPageView: shows the pages of its Document one under the other,
' as pictures that poppler-utils' pdftoppm renders.
Imports System.Diagnostics
Imports System.IO

Namespace O2S.Components.PDFView4NET

    Public Class PDFPageView
        Inherits FlowLayoutPanel

        Private propDocument As PDFDocument

        Public Sub New()
            FlowDirection = FlowDirection.TopDown
            WrapContents = False
            AutoScroll = True
        End Sub

        Public Property Document As PDFDocument
            Get
                Return propDocument
            End Get
            Set(ByVal Value As PDFDocument)
                propDocument = Value
                ShowPages()
            End Set
        End Property

        Private Sub ShowPages()
            Controls.Clear()
            If propDocument Is Nothing OrElse propDocument.FilePath Is Nothing Then Exit Sub

            Dim l_Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
            Directory.CreateDirectory(l_Folder)
            ' The program's paths may hold backslashes, which only Mono's own file calls map.
            Dim l_File As String = propDocument.FilePath.Replace("\"c, Path.DirectorySeparatorChar)
            Dim l_Start As New ProcessStartInfo("pdftoppm", "-png -r 72 """ & l_File & """ """ & Path.Combine(l_Folder, "page") & """")
            l_Start.UseShellExecute = False
            Using l_Process As Process = Process.Start(l_Start)
                l_Process.WaitForExit()
            End Using
            ' pdftoppm pads the page numbers to one width, so the names sort in page order.
            For Each l_Page As String In Directory.GetFiles(l_Folder, "*.png").OrderBy(Function(f) f)
                Using l_Image As Image = Image.FromFile(l_Page)
                    Controls.Add(New PictureBox With {.Image = New Bitmap(l_Image), .SizeMode = PictureBoxSizeMode.AutoSize, .BorderStyle = BorderStyle.FixedSingle})
                End Using
            Next
            Directory.Delete(l_Folder, True)
        End Sub

    End Class

End Namespace
