''' <summary>
''' Keeps the PDF4NET activation code in one project-wide constant.
''' </summary>
Friend Module GlobalPDFConstants
    Public Const PDF4NetActivationCode As String = "PDF4NET-ACTIVATION-CODE-PLACEHOLDER"
End Module
