''' <summary>
''' Values other court modules pass when they start the imaging viewer.
''' </summary>
Public Module ExternalGlobalConstants

    ''' <summary>
    ''' How the calling module routes a document; the imaging viewer's own calls pass 2.
    ''' </summary>
    Public Enum Routing As Short
        None = 0
        ImagingViewer = 2
    End Enum

End Module
