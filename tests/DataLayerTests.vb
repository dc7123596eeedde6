''' <summary>
''' The data layer's rules that the screens and the viewer rest on, against the test database.
''' </summary>
Public Class DataLayerTests

    <Fact>
    Public Sub SequencesCountUpAndAnUnknownOneGivesZero()
        Using l_Sequence As New IMGSEQ
            ' Each call hands out the next number, so the second call is one above the first.
            Dim l_First As Integer = l_Sequence.GetNextSequence("FLDRID")
            Assert.Equal(l_First + 1, l_Sequence.GetNextSequence("FLDRID"))
            ' A sequence with no row gives 0 rather than failing.
            Assert.Equal(0, l_Sequence.GetNextSequence("NOSUCHSEQ"))
            ' A sequence with no number yet starts at 1 and goes on.
            TestDatabase.Query("Delete From GALIMG.IMGSEQ Where SEQID = 'NULLSEQ'")
            ' SEQNUM is left null here.
            TestDatabase.Query("Insert Into GALIMG.IMGSEQ(SEQID) Values('NULLSEQ')")
            Assert.Equal(1, l_Sequence.GetNextSequence("NULLSEQ"))
            Assert.Equal(2, l_Sequence.GetNextSequence("NULLSEQ"))
        End Using
    End Sub

    <Fact>
    Public Sub NewDocumentIdSkipsATakenIdAndDeletedDocumentsAreHidden()
        ' l_Taken is the ID the DOCID sequence would give next. Putting a document there makes
        ' GetNewDocID move past it.
        Dim l_Taken As Integer = CInt(TestDatabase.Scalar("Select SEQNUM + 1 As N From GALIMG.IMGSEQ Where SEQID = 'DOCID'"))
        TestDatabase.Query("Insert Into GALIMG.IMGDOC(DOCID, DOCDESC) Values(?, 'taken')", l_Taken)
        Dim l_DocID As Integer
        Using l_Doc As New IMGDOC With {.CreatedUserID = "CLERK"}
            l_DocID = l_Doc.GetNewDocID()
        End Using
        Assert.True(l_DocID > l_Taken)

        Using l_Doc As New IMGDOC
            l_Doc.MarkDeleted("CLERK", l_DocID)
        End Using
        ' The one-argument constructor finds no deleted document, so Deleted stays Nothing.
        ' Passing True includes deleted ones.
        Using l_Doc As New IMGDOC(l_DocID)
            Assert.Null(l_Doc.Deleted)
        End Using
        Using l_Doc As New IMGDOC(l_DocID, True)
            Assert.Equal("Y", l_Doc.Deleted)
            l_Doc.RestoreDeleted("CLERK", l_DocID)
        End Using
        Using l_Doc As New IMGDOC(l_DocID)
            ' Restoring sets the flag back to "N" and leaves the creator as it was.
            Assert.Equal("N", l_Doc.Deleted)
            Assert.Equal("CLERK", l_Doc.CreatedUserID)
        End Using

        ' A copy keeps the document's created date and time.
        TestDatabase.Query("Update GALIMG.IMGDOC Set CREATEDDATE = 20240517, CREATEDTIME = 1435 Where DOCID = ?", l_DocID)
        Using l_Doc As New IMGDOC(l_DocID)
            ' With True the new ID is for a copy. The query below expects the copy to carry
            ' 20240517 and 1435 over.
            l_DocID = l_Doc.GetNewDocID(True)
        End Using
        Assert.Equal("20240517 1435", TestDatabase.Scalar("Select CREATEDDATE||' '||CREATEDTIME As N From GALIMG.IMGDOC Where DOCID = ?", l_DocID))
    End Sub

    <Fact>
    Public Sub DeletedLitigantsAreFoundOnlyAsDeletedUntilRestored()
        Using l_Litigant As New IMGLIT
            ' The same first, second and third lookup values are used throughout, so each call
            ' addresses this one litigant.
            Dim l_LitID As Integer = l_Litigant.Insert(8801, "D", 1, "DOE, JOHN", "N", "CLERK", "N")
            Assert.Equal(l_LitID, l_Litigant.GetLitID("D", 1, 8801))
            l_Litigant.MarkDeleted(8801, l_LitID, "CLERK")
            ' Once marked deleted, the normal lookup gives 0 and only GetDeletedLitID finds it.
            Assert.Equal(0, l_Litigant.GetLitID("D", 1, 8801))
            Assert.Equal(l_LitID, l_Litigant.GetDeletedLitID("D", 1, 8801))
            l_Litigant.RestoreDeleted(8801, l_LitID, "CLERK")
            Assert.Equal(l_LitID, l_Litigant.GetLitID("D", 1, 8801))
        End Using
    End Sub

    <Fact>
    Public Sub ALockHoldsForOthersButNotForItsOwnerOrAfterTwoDays()
        RecordLock.AddRecordLock("CASE-1", "OTHER", "CIRCUIT CLERK")
        Using l_Answerer As New Answerer()
            ' CLERK is not the owner, so the lock holds. The check also shows a message naming the
            ' owner and this computer.
            Assert.True(RecordLock.IsRecordLocked("CASE-1", "CLERK"))
            Assert.Equal({"This case is locked by user OTHER on computer " & Environment.MachineName}, l_Answerer.Messages)
        End Using
        Assert.False(RecordLock.IsRecordLocked("CASE-1", "OTHER", False))
        ' Called with False, neither check shows a message. After the owner's check, CLERK no
        ' longer finds the lock either.
        Assert.False(RecordLock.IsRecordLocked("CASE-1", "CLERK", False))

        RecordLock.AddRecordLock("CASE-2", "OTHER", "CIRCUIT CLERK")
        ' This backdates the lock three days, past the two-day limit the test name gives.
        TestDatabase.Query("Update GALIMG.IMGRECLOCK Set LOCKDATE = ? Where LOCKKEY = 'CASE-2'", Now.AddDays(-3).ToString("yyyyMMdd"))
        Assert.False(RecordLock.IsRecordLocked("CASE-2", "CLERK", False))
        ' The stale lock is deleted as well as ignored. count(*) comes back as a Long, hence 0L.
        Assert.Equal(0L, TestDatabase.Scalar("Select count(*) As N From GALIMG.IMGRECLOCK Where LOCKKEY = 'CASE-2'"))
    End Sub

End Class
