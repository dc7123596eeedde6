' Stands in for O2S PDFView4NET's PDFDocument and its SecurityManager: a PDF file loaded from disk
' and the permissions its encryption grants, read through PDFsharp.
Imports PdfSharp.Pdf.IO

Namespace O2S.Components.PDFView4NET

    Public Class PDFDocument

        Public ReadOnly Property FilePath As String
        Public ReadOnly Property SecurityManager As PDFSecurityManager

        Public Sub Load(ByVal prmFilePath As String)
            Using l_Document = PdfReader.Open(prmFilePath, PdfDocumentOpenMode.Import)
                _SecurityManager = New PDFSecurityManager(l_Document.SecuritySettings.PermitModifyDocument)
            End Using
            _FilePath = prmFilePath
        End Sub

        Public Sub Close()
            _FilePath = Nothing
        End Sub

    End Class

    Public Class PDFSecurityManager

        Public ReadOnly Property AllowModifyDocument As Boolean

        Friend Sub New(ByVal prmAllowModifyDocument As Boolean)
            AllowModifyDocument = prmAllowModifyDocument
        End Sub

    End Class

End Namespace
