''' <summary>
''' Manages record locks stored through IMGRECLOCK. Each lock is tagged with the user and this
''' computer's name. A lock check can clear locks that are stale or belong to the caller.
''' </summary>
Module RecordLock

    Public Sub AddRecordLock(ByVal prmLockKey As String, ByVal prmUserID As String, ByVal prmGrpID As String)

        Using DB As New IMGRECLOCK
            DB.Insert(prmLockKey, prmUserID, My.Computer.Name, prmGrpID)
        End Using

    End Sub

    Public Sub RemoveRecordLock(ByVal prmLockKey As String)

        Dim DB As New IMGRECLOCK
        Try
            ' Delete failures are ignored, so removing a lock that is already gone is harmless.
            DB.Delete(prmLockKey)
        Catch ex As Exception

        End Try
        DB.Dispose()

    End Sub

    Public Function IsRecordLocked(ByVal prmLockKey As String, ByVal prmUserID As String, Optional ByVal ShowMessage As Boolean = True) As Boolean

        Dim l_LockFound As Boolean
        Using DB As New IMGRECLOCK

            l_LockFound = DB.GetRecordLock(prmLockKey)

            If l_LockFound Then

                ' A lock held by the same user on this same computer is removed and treated as no
                ' lock.
                If DB.LockUserID = prmUserID And DB.LockComputer = My.Computer.Name Then

                    DB.Delete(prmLockKey)
                    l_LockFound = False

                Else

                    Dim l_LockingDate As Date = CDate(GetIntegerAsDate(CInt(DB.LockDate), "####/##/##", "MM/dd/yyyy", False))

                    ' A lock left by anyone else is dropped once more than two days have passed,
                    ' counted as calendar-day boundaries from LockDate to now.
                    If DateDiff(DateInterval.Day, l_LockingDate, Now) > 2 Then

                        DB.Delete(prmLockKey)
                        l_LockFound = False

                    End If

                End If

            End If

            If l_LockFound And ShowMessage Then
                MsgBox("This case is locked by user " & DB.LockUserID & " on computer " & DB.LockComputer, MsgBoxStyle.Information, "PCJIMS Imaging - Case Locked")
            End If

        End Using

        Return l_LockFound

    End Function

    Public Sub ClearUserRecordLocks(ByVal prmUserID As String)

        Dim DB As New IMGRECLOCK

        ' Only this user's locks from this computer are cleared.
        DB.ClearUserLocks(prmUserID, My.Computer.Name)

        DB.Dispose()

    End Sub

End Module
