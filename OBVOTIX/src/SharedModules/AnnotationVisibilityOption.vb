Namespace Global.JIMASPDFViewer

    ''' <summary>
    ''' Which annotations the document viewer shows (ImagingSharedSubs.GetAnnotationUse).
    ''' </summary>
    Public Enum AnnotationVisibilityOption
        ShowAll
        ShowSelected
        ShowNonRestricted
        ShowRedacted
        ShowEFiled
    End Enum

End Namespace
