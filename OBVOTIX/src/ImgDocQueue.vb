''' <summary>
''' Reports whether the document queue holds items for an imaging group, narrowed to a case or a
''' misc name when one is given. IMGQUE is released by Using.
''' </summary>
Module ImgDocQueue

    Public Function CheckDocumentQueue(ByVal prmImgGroup As String, _
                                       Optional ByVal prmCaseYear As Int16 = 0, _
                                       Optional ByVal prmCaseType As String = "", _
                                       Optional ByVal prmCaseSequence As Integer = 0, _
                                       Optional ByVal prmMiscName As String = "") As Boolean

        Dim l_InQueue As Boolean
        Using DB As New IMGQUE

            ' A nonzero case year takes priority over the misc name. With neither, the whole group
            ' is checked.
            If prmCaseYear = 0 Then

                If String.IsNullOrEmpty(prmMiscName) Then
                    l_InQueue = DB.DocsInQueForGroup(prmImgGroup)
                Else
                    l_InQueue = DB.DocsInQueForMisc(prmImgGroup, prmMiscName)
                End If

            Else
                l_InQueue = DB.DocsInQueForCase(prmImgGroup, prmCaseYear, prmCaseType, prmCaseSequence)
            End If

        End Using

        Return l_InQueue

    End Function

End Module
