' Lets a user edit user groups and the rules each group holds, with one checkbox column per rule
' in a grid. On load it records the last designer column in OrigCol, appends and reorders the rule
' columns, fills the group combo for some users, reads each group's stored rules into a row with a
' "Y" user-data marker per stored rule, and appends a blank entry row. Grid edits keep related
' rule checkboxes consistent and enable Save, and deleting only hides a row by setting its height
' to zero. Save validates, then walks every row except the trailing blank one: hidden rows are
' deleted, rows with no old ID are inserted, and other rows are updated by comparing the markers
' with the current checks. While Save is enabled, closing asks QuerySave, whose result can cancel
' the close.
#Region "Imports"

Imports OBVOTIX.Connection
Imports OBVOTIX.Imaging
Imports C1.Win.C1FlexGrid

#End Region

Friend Class frmUserGroups

#Region "Class Level Variables/Constants"

    ''' <summary>
    ''' Reader for the rule list, used by LoadUserRulesColumns; it is created in New and closed and
    ''' disposed in FormClosed.
    ''' </summary>
    Private adoIMGRUL As DataReader
    ''' <summary>
    ''' Reader for the joined group, rule and user-count rows, consumed once by LoadUserGroups.
    ''' </summary>
    Private adoIMGUSERGROUPS As DataReader
    ''' <summary>
    ''' Index of the last designer column, taken in Load before any rule column is added, so loops
    ''' starting here cover every appended rule column.
    ''' </summary>
    Private OrigCol As Integer
    ''' <summary>
    ''' User passed to New; its UserID and GroupID decide which groups are queried, which cells are
    ''' editable and which group ID a save writes.
    ''' </summary>
    Private CurrentUser As ImagingUser
    ''' <summary>
    ''' These column indexes only hold once LoadUserRulesColumns has put the rule columns in
    ''' RuleOrder. Rule columns start at 5, so column 5 holds rule ID 1, 6 holds 2, 7 holds 3, 8
    ''' holds 4, 13 holds 23, 14 holds 15 and 15 holds 16. Changing RuleOrder or the designer columns
    ''' shifts all of these.
    ''' </summary>
    Const jmAdminCol As Short = 5
    Const jmViewOnlyCol As Short = 6
    Const jmScanCol As Short = 7
    Const jmEditCol As Short = 8
    Const jmAccessAnnotCol As Short = 14
    Const jmDocQueueCol As Short = 15
    Const jmEFileCol As Short = 13

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Appends one checkbox column per IMGRUL row, then moves the columns into the fixed RuleOrder
    ''' so the column constants line up.
    ''' </summary>
    Private Sub LoadUserRulesColumns()

        Dim X As Integer
        Dim RuleID As Integer
        Dim RuleOrder As Short()
        Dim RidCol As Integer
        Dim SwapCol As Integer
        Dim FindCol As Integer

        ' Display order of rule IDs: entry X goes to column 5 + X, so index 7 (rule 14) lands in
        ' column 12 and index 8 (rule 23) in column 13.
        RuleOrder = New Short() {1, 2, 3, 4, 5, 6, 8, 14, 23, 15, 16, 17, 9, 10, 11, 12, 13, 19, 22, 24, 18, 20, 21}

        Try

            'Specifies whether or not the text is allowed to wrap at the boundary of the fixed cell.
            grd.Styles.Fixed.WordWrap = True

            ' Rows come back in RULID order, so the columns are appended in ID order before being
            ' rearranged.
            adoIMGRUL.Connect("Select RUL.RULID,RUL.RULDESC From GALIMG.IMGRUL as RUL Order By RUL.RULID")

            Do While adoIMGRUL.Read

                'append the new column
                grd.Cols.Add(1)
                ' The Boolean type makes each column show a checkbox; the name is the rule ID as
                ' text, parsed back to a number by the reorder loop and by Save.
                grd.Cols(grd.Cols.Count - 1).DataType = GetType(System.Boolean)
                grd.Cols(grd.Cols.Count - 1).Name = adoIMGRUL.GetString("RULID")
                grd.Cols(grd.Cols.Count - 1).Caption = adoIMGRUL.GetString("RULDESC")
                ' The header row is resized after each caption so wrapped rule descriptions stay
                ' readable.
                grd.AutoSizeRow(0)

            Loop

            'Check to see if the headers are in Rule ID order.  If they are not then
            'rearrange the columns to be in rule ID order.
            For X = 0 To RuleOrder.GetUpperBound(0) - 1
                RuleID = RuleOrder(X)
                ' For X = 0 this gives column 5, the first rule column. The loop stops one short
                ' of the last RuleOrder entry. With exactly 23 rule columns, that last one is left in
                ' the final slot once the others are placed.
                RidCol = 4 + (X + 1)
                ' If the slot already holds the wanted rule nothing moves; otherwise a linear
                ' search from column 5 finds the column whose name equals the rule ID.
                If CType(grd.Cols(RidCol).Name, Integer) <> RuleID Then
                    For FindCol = 5 To grd.Cols.Count - 1
                        If CType(grd.Cols(FindCol).Name, Integer) = RuleID Then
                            SwapCol = FindCol
                            Exit For
                        End If
                    Next
                    ' With distinct rule IDs the match always lies after RidCol, because earlier
                    ' slots already hold earlier entries, so the move shifts only columns from
                    ' RidCol onward and placed slots stay put.
                    grd.MoveColumn(SwapCol, RidCol)
                End If
            Next

        Catch ex As Exception
            ' The error is logged, not rethrown, so Load continues with whatever columns were
            ' added.
            Call ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")
        End Try

    End Sub

    ''' <summary>
    ''' Adds one grid row per user group from a query that repeats each group once per stored rule,
    ''' or once with a null RULID when it has none.
    ''' </summary>
    Private Sub LoadUserGroups()

        ' The "GAL" user and the CIRCUIT CLERK group see every group and the GRPID column; all
        ' others get only their own GRPID through the query parameter.
        If (CurrentUser.UserID = "GAL") Or (CurrentUser.GroupID = "CIRCUIT CLERK") Then
            grd.Cols(1).Visible = True
            ' Ordering by GRPID then USRGRPID keeps each group's rows contiguous, which the change
            ' test in the read loop depends on.
            adoIMGUSERGROUPS.Connect("Select UG.USRGRPID,UG.GRPID,UGR.RULID, " &
                    "IfNull(IU.USERCOUNT,0) As USERCOUNT From GALIMG.IMGUSRGRP As UG " &
                    "Left Join GALIMG.IMGUSRGRPRUL As UGR On UG.USRGRPID = UGR.USRGRPID  And UG.GRPID = UGR.GRPID " &
                    "Left Join(Select Count(*) As USERCOUNT,USRGRPID,GRPID From GALIMG.IMGUSR " &
                "Group By USRGRPID,GRPID) As IU On UG.USRGRPID = IU.USRGRPID And UG.GRPID = IU.GRPID Order By UG.GRPID, UG.USRGRPID, UGR.RULID")
        Else
            adoIMGUSERGROUPS.Connect("Select UG.USRGRPID,UG.GRPID,UGR.RULID, IfNull(IU.USERCOUNT,0) As USERCOUNT " &
                    "From GALIMG.IMGUSRGRP As UG Left Join GALIMG.IMGUSRGRPRUL As UGR On UG.USRGRPID = UGR.USRGRPID  And " &
                    "UG.GRPID = UGR.GRPID Left Join(Select Count(*) As USERCOUNT,USRGRPID,GRPID From GALIMG.IMGUSR " &
                    "GROUP BY USRGRPID,GRPID) As IU ON UG.USRGRPID = IU.USRGRPID And " &
                    "UG.GRPID = IU.GRPID Where UG.GRPID = ? Order By UG.USRGRPID, UGR.RULID", CurrentUser.GroupID)
        End If

        ' Rows for one group must arrive together. A change of USRGRPID or GRPID starts a new
        ' grid row.
        Dim PriorUserGrpID As String = String.Empty
        Dim PriorImgGrpID As String = String.Empty

        While adoIMGUSERGROUPS.Read

            ' Both keys are compared because the same USRGRPID can exist under different GRPID
            ' values.
            If PriorUserGrpID <> adoIMGUSERGROUPS.GetString("USRGRPID") OrElse PriorImgGrpID <> adoIMGUSERGROUPS.GetString("GRPID") Then

                PriorUserGrpID = adoIMGUSERGROUPS.GetString("USRGRPID")
                PriorImgGrpID = adoIMGUSERGROUPS.GetString("GRPID")

                grd.AddItem(adoIMGUSERGROUPS.GetString("USRGRPID"))

                ' As a baseline the admin column is dead and unchecked; a stored rule 1 row still
                ' checks it further down.
                grd.SetCellStyle(grd.Rows.Count - 1, jmAdminCol, grd.DeadStyle)

                grd.SetCellCheck(grd.Rows.Count - 1, jmAdminCol, CheckEnum.Unchecked)

                ' The OLD columns keep the keys as loaded: Save treats an empty OLDUSRGRPID as a
                ' new row and passes both old keys to Update, so a renamed row still finds its
                ' record.
                grd.ItemString(grd.Rows.Count - 1, "OLDUSRGRPID") = adoIMGUSERGROUPS.GetString("USRGRPID")

                grd.ItemString(grd.Rows.Count - 1, "GRPID") = adoIMGUSERGROUPS.GetString("GRPID")

                grd.ItemString(grd.Rows.Count - 1, "OLDIMAGINGGRPID") = adoIMGUSERGROUPS.GetString("GRPID")

                ' IfNull on the left join makes this 0 for a group with no users, and only rows
                ' with a count of 0 can be hidden by the delete menu.
                grd.ItemInteger(grd.Rows.Count - 1, "USERCOUNT") = adoIMGUSERGROUPS.GetInteger("USERCOUNT")

                'Added 09/30/2005
                'Protect the cells on the row of ADMINISTRATOR and VIEW ONLY.
                If PriorUserGrpID = "ADMINISTRATOR" Or PriorUserGrpID = "VIEW ONLY" Then
                    grd.ProtectCellRange(grd.Rows.Count - 1, grd.Cols("USRGRPID").Index, grd.Rows.Count - 1, grd.Cols("GRPID").Index) ' Protect the USRGRPID,GRPID Cells
                    grd.ProtectCellRange(grd.Rows.Count - 1, jmViewOnlyCol, grd.Rows.Count - 1, grd.Cols.Count - 1) ' Protect all the other cells after ViewOnly
                Else
                    grd.ProtectCell(grd.Rows.Count - 1, grd.Cols("USRGRPID").Index) ' Protect the USRGRPID Cell
                End If

                'If the current user's group is a circuit clerk make all the rules read only
                'except for Administrator and View Only
                If CurrentUser.GroupID = "CIRCUIT CLERK" Then
                    'Leave this col editable on blank row only, then protected once they start typing
                    grd.ProtectCol("GRPID")
                    'If the group id is circuit clerk disable the read/write options 
                    'because circuit clerks cannot set access to other circuit clerks
                    If grd.ItemString(grd.Rows.Count - 1, "GRPID") = "CIRCUIT CLERK" Then
                        ' These are the last three columns, which the menu code reads as
                        ' impounded, confidential and sealed; with 23 rule columns ending at
                        ' column 27, they hold rules 18, 20 and 21.
                        grd.SetCellStyle(grd.Rows.Count - 1, grd.Cols.Count - 3, grd.Rows.Count - 1, grd.Cols.Count - 1, grd.DeadStyle)
                        grd.SetCellCheck(grd.Rows.Count - 1, grd.Cols.Count - 3, grd.Rows.Count - 1, grd.Cols.Count - 1, CheckEnum.Unchecked)
                    Else
                        ' This covers every column from view-only up to Cols.Count - 4, so on
                        ' other groups' rows a circuit clerk keeps only the last three columns
                        ' unchanged.
                        grd.SetCellStyle(grd.Rows.Count - 1, jmViewOnlyCol, grd.Rows.Count - 1, grd.Cols.Count - 4, grd.DeadStyle)
                        grd.SetCellCheck(grd.Rows.Count - 1, jmViewOnlyCol, grd.Rows.Count - 1, grd.Cols.Count - 4, CheckEnum.Unchecked)
                        'Only Circuit Clerk and View Only and Judge can change Annoations and Doc queue
                        If PriorUserGrpID = "ADMINISTRATOR" Then
                            ' For ADMINISTRATOR, this releases the last three columns from the
                            ' range protected earlier, which ran to the final column.
                            grd.UnprotectCellRange(grd.Rows.Count - 1, grd.Cols.Count - 3, grd.Rows.Count - 1, grd.Cols.Count - 1)
                        End If
                    End If
                Else
                    'Disable all Annottaion and Doc Queue access.  It will be set according to filing types.
                    grd.SetCellStyle(grd.Rows.Count - 1, grd.Cols.Count - 3, grd.Rows.Count - 1, grd.Cols.Count - 1, grd.DeadStyle)
                    grd.SetCellCheck(grd.Rows.Count - 1, grd.Cols.Count - 3, grd.Rows.Count - 1, grd.Cols.Count - 1, CheckEnum.Unchecked)
                End If
            End If

            ' Each joined row with a RULID checks the column named by that ID and stores the "Y"
            ' marker; Save compares the marker with the current check to choose rule inserts and
            ' deletes.
            If Not adoIMGUSERGROUPS.IsDBNull("RULID") Then
                'RowNumber, ColumnNumber, CheckSetting
                grd.SetCellCheck(grd.Rows.Count - 1, grd.Cols(adoIMGUSERGROUPS.GetString("RULID")).Index, CheckEnum.Checked)
                'Save that this Rule was checked
                grd.SetUserData(grd.Rows.Count - 1, grd.Cols(adoIMGUSERGROUPS.GetString("RULID")).Index, "Y")
            End If
        End While

    End Sub

    ''' <summary>
    ''' Fills the GRPID drop-down; Load calls this only for the users whose query also makes the
    ''' GRPID column visible.
    ''' </summary>
    Private Sub LoadGroupCombo()

        Try
            Dim adoIMGGRP As New IMGGRP()
            grd.Cols("GRPID").ComboList = adoIMGGRP.LoadGridCombo
            adoIMGGRP.Dispose()
        Catch ex As Exception
            Call ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")
        End Try

    End Sub

    ''' <summary>
    ''' Appends the trailing entry row; every loop here stops at Rows.Count - 2, so this row is
    ''' neither validated nor saved until AfterEdit puts another blank row below it.
    ''' </summary>
    Private Sub AddBlankRow()
        Try
            grd.AddItem("")
            ' A new group defaults to the current user's own group ID.
            grd.ItemString(grd.Rows.Count - 1, "GRPID") = CurrentUser.GroupID
            'Initial Admin and view only Access
            grd.SetCellStyle(grd.Rows.Count - 1, jmAdminCol, grd.DeadStyle)
            grd.SetCellCheck(grd.Rows.Count - 1, jmAdminCol, CheckEnum.Unchecked)
            If CurrentUser.IsClerkGroup Then
                grd.SetCellStyle(grd.Rows.Count - 1, grd.Cols.Count - 3, grd.Rows.Count - 1, grd.Cols.Count - 1, grd.DeadStyle)
                grd.SetCellCheck(grd.Rows.Count - 1, grd.Cols.Count - 3, grd.Rows.Count - 1, grd.Cols.Count - 1, CheckEnum.Unchecked)
            Else
                grd.SetCellStyle(grd.Rows.Count - 1, grd.Cols.Count - 3, grd.Rows.Count - 1, grd.Cols.Count - 1, grd.DeadStyle)
                grd.SetCellCheck(grd.Rows.Count - 1, grd.Cols.Count - 3, grd.Rows.Count - 1, grd.Cols.Count - 1, CheckEnum.Unchecked)
            End If
            If CurrentUser.UserID <> "GAL" Then
                'Protect GrpID cell until they enter a name in the USRGRPID cell
                grd.ProtectCell(grd.Rows.Count - 1, "GRPID")
            End If
        Catch ex As Exception
            Call ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True at the first problem, after DisplayErrorMessage points at the cell, which stops
    ''' btnSave_Click; only rows above the trailing blank row are checked.
    ''' </summary>
    Private Function ErrorInFields() As Boolean

        Dim CurrentRow As Integer

        For CurrentRow = grd.Rows.Fixed To grd.Rows.Count - 2
            'If Record is visible(Not deleted) then Perform validation on the user group.
            If grd.Rows(CurrentRow).HeightDisplay > 0 Then
                If String.IsNullOrEmpty(grd.ItemString(CurrentRow, "USRGRPID")) Then
                    grd.DisplayErrorMessage(CurrentRow, grd.Cols("USRGRPID").Index, "The User group cannot be blank.", "Error", True)
                    Return True
                Else
                    If Not String.IsNullOrEmpty(grd.ItemString(CurrentRow, "USRGRPID")) AndAlso grd.ItemString(CurrentRow, "USRGRPID").Contains("'") Then
                        grd.DisplayErrorMessage(CurrentRow, 0, "The user group name cannot contain an apostrophe.", "Error", True)
                        Return True
                    End If
                End If

                'See if one of the rule check boxes is checked
                Dim WasAChecked As Boolean = False
                Dim Col As Integer
                For Col = OrigCol To grd.Cols.Count - 1
                    If grd.GetCellCheck(CurrentRow, Col) = CheckEnum.Checked Then
                        WasAChecked = True
                        Exit For
                    End If
                Next

                If Not WasAChecked Then
                    ' The message points at OrigCol + 1, the first appended rule column.
                    grd.DisplayErrorMessage(CurrentRow, OrigCol + 1, "At least one rule must be selected.", "Error", True)
                    Return True
                End If
            Else
                ' A hidden row with one of these names has its height reset to -1, the default,
                ' which makes it visible again before the error is shown.
                If grd.ItemString(CurrentRow, "USRGRPID") = "ADMIN" Or grd.ItemString(CurrentRow, "USRGRPID") = "VIEW ONLY" Or grd.ItemString(CurrentRow, "USRGRPID") = "JUDGE" Then
                    grd.Rows(CurrentRow).Height = -1
                    grd.DisplayErrorMessage(CurrentRow, grd.Cols("USRGRPID").Index, "User groups Administrator,View Only and Judge cannot be deleted.", "Error", True)
                    Return True
                End If
            End If

            'Test for duplicate user groups
            Dim chkUsrGrpID As String
            Dim chkGrpID As String
            ' The duplicate test also covers hidden rows; a match is reported on the other row, so
            ' with two rows named CLERKS under the same GRPID the error lands on the second.
            chkUsrGrpID = grd.ItemString(CurrentRow, "USRGRPID")
            chkGrpID = grd.ItemString(CurrentRow, "GRPID")
            Dim OtherRow As Integer
            For OtherRow = grd.Rows.Fixed To grd.Rows.Count - 2
                If CurrentRow <> OtherRow Then
                    If chkUsrGrpID = grd.ItemString(OtherRow, "USRGRPID") AndAlso chkGrpID = grd.ItemString(OtherRow, "GRPID") Then
                        grd.DisplayErrorMessage(OtherRow, grd.Cols("USRGRPID").Index, "Duplicate user group name", "Error", True)
                        Return True
                    End If
                End If
            Next
        Next

        Return False

    End Function

    ''' <summary>
    ''' Sets whether the filing type override menu is enabled for a row: it starts off and turns on
    ''' only for clerk-group users. Header rows leave the menu as it was.
    ''' </summary>
    Private Sub EnablePopUpMenuItems(ByVal Row As Integer)

        If Row >= grd.Rows.Fixed Then
            mnuPopUpFilingType.Enabled = False

            ' Each of the last three columns is read as a "Y"/"N" flag: the last is sealed, the
            ' third from last impounded and the one between confidential, the same mapping the
            ' override click passes on.
            Dim SealedCheck As String = grd.CellCheckedYN(Row, grd.Cols.Count - 1)
            Dim ImpoundedCheck As String = grd.CellCheckedYN(Row, grd.Cols.Count - 3)
            Dim ConfidentialCheck As String = grd.CellCheckedYN(Row, grd.Cols.Count - 2)
            'If the current user's group is a circuit clerk
            'you cannot allow overrides on the clerk groups.
            If CurrentUser.IsClerkGroup Then
                Select Case grd.ItemString(Row, "USRGRPID")
                    Case "ADMINISTRATOR", "VIEW ONLY", "JUDGE"
                        If grd.ItemString(Row, "GRPID") <> "CIRCUIT CLERK" Then
                            ' The menu is on if any flag is "N"; for example sealed "Y", impounded
                            ' "Y", confidential "N" enables it, and all three "Y" disables it.
                            mnuPopUpFilingType.Enabled =
                                (SealedCheck = "N") Or
                                (ImpoundedCheck = "N") Or
                                (ConfidentialCheck = "N")
                        Else
                            ' Protected group names under the CIRCUIT CLERK group never get
                            ' overrides.
                            mnuPopUpFilingType.Enabled = False
                        End If
                    Case Else
                        mnuPopUpFilingType.Enabled =
                            (SealedCheck = "N") Or
                            (ImpoundedCheck = "N") Or
                            (ConfidentialCheck = "N")
                End Select
            End If
        End If
    End Sub
#End Region

#Region "Person Grid Context Menu Items Click"

    ''' <summary>
    ''' Deleting only hides the row; Save later sees a display height of 0 and deletes the record,
    ''' so the delete can be undone by closing without saving.
    ''' </summary>
    Private Sub mnuPopUpDelete_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpDelete.Click

        Select Case grd.ItemString(grd.Row, "USRGRPID")

            Case "ADMINISTRATOR", "VIEW ONLY", "JUDGE"
                MsgBox("This group cannot be deleted.", MsgBoxStyle.Information, "GARROVAN Imaging - Cannot Delete Group")

            Case Else

                ' USERCOUNT was loaded at form start, so users added since then are not counted.
                If grd.ItemInteger(grd.Row, "USERCOUNT") = 0 Then
                    grd.Rows(grd.Row).Height = 0
                    ' Selection moves to the trailing blank row so the hidden row is not left
                    ' current.
                    grd.Row = grd.Rows.Count - 1
                    btnSave.Enabled = True
                Else
                    MsgBox("There are users in this group. They must be assigned to another group before this group can be deleted.", MsgBoxStyle.Information, "GARROVAN Imaging - Cannot Delete Group")
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Opens the override dialog modally for the current row, passing the owner group, the row's
    ''' keys and the Y/N flags of the last three rule columns; nothing is read back from it.
    ''' </summary>
    Private Sub mnuPopUpFilingType_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpFilingType.Click
        Dim frmFilingTypeOverRide As New OBVOTIX.frmFilingTypes()
        frmFilingTypeOverRide.OwnerGrpID = CurrentUser.GroupID
        frmFilingTypeOverRide.ImagingGroup = grd.ItemString(grd.Row, "GRPID")
        frmFilingTypeOverRide.UserGroup = grd.ItemString(grd.Row, "USRGRPID")
        frmFilingTypeOverRide.ShowSealed = grd.CellCheckedYN(grd.Row, grd.Cols.Count - 1)
        frmFilingTypeOverRide.ShowConfidential = grd.CellCheckedYN(grd.Row, grd.Cols.Count - 2)
        frmFilingTypeOverRide.ShowImpounded = grd.CellCheckedYN(grd.Row, grd.Cols.Count - 3)
        frmFilingTypeOverRide.ShowDialog()
    End Sub

#End Region

#Region "Form Button Clicks"


    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Validation fails before anything is written, so a bad row means no change reaches the
        ' database.
        If ErrorInFields() Then Exit Sub

        Cursor = Cursors.WaitCursor
        Dim row As Integer
        Dim Col As Integer
        Dim AdoIMGUSRGRP As New IMGUSRGRP
        Dim AdoIMGUSRGRPRUL As New IMGUSRGRPRUL
        Dim UserGrpID As String

        Try

            For row = grd.Rows.Fixed To grd.Rows.Count - 2
                UserGrpID = grd.ItemString(row, "USRGRPID")
                Dim ImgGrpID As String
                ' New rows and rule changes use the grid's GRPID only for "GAL" and circuit clerk
                ' users; everyone else writes under their own group.
                If CurrentUser.UserID = "GAL" Or CurrentUser.GroupID = "CIRCUIT CLERK" Then
                    ImgGrpID = grd.ItemString(row, "GRPID")
                Else
                    ImgGrpID = CurrentUser.GroupID
                End If

                If grd.Rows(row).HeightDisplay = 0 Then 'Deleted Row
                    ' Deleted rows are removed by their current name and GRPID cells and logged;
                    ' no rule rows are deleted here.
                    AdoIMGUSRGRP.Delete(UserGrpID, grd.ItemString(row, "GRPID"))
                    ImagingLogEvents.ReportLogEvent(CurrentUser.GroupID, CurrentUser.UserID,
                                                    ImagingLogEvents.LogEvents.User_Group_Deleted,
                                                    UserGrpID, 0, 0, "", 0, "", 0, 0)
                Else
                    ' New row: the group is inserted first, then one rule row for each checked
                    ' column.
                    If String.IsNullOrEmpty(grd.ItemString(row, "OLDUSRGRPID")) Then 'New Row
                        AdoIMGUSRGRP.Insert(UserGrpID, ImgGrpID)
                        ImagingLogEvents.ReportLogEvent(CurrentUser.GroupID, CurrentUser.UserID,
                                                        ImagingLogEvents.LogEvents.User_Group_Added,
                                                        UserGrpID, 0, 0, "", 0, "", 0, 0)

                        For Col = OrigCol To grd.Cols.Count - 1
                            If grd.GetCellCheck(row, Col) = CheckEnum.Checked Then
                                AdoIMGUSRGRPRUL.Insert(UserGrpID, CType(grd.Cols(Col).Name, Short), ImgGrpID)
                            End If
                        Next

                    Else
                        ' Update looks up the record by the old keys, so a changed name or group
                        ' is written over it; ADMINISTRATOR and VIEW ONLY rows are skipped
                        ' entirely.
                        If UserGrpID <> "ADMINISTRATOR" And UserGrpID <> "VIEW ONLY" Then 'Changed Row
                            AdoIMGUSRGRP.Update(UserGrpID, grd.ItemString(row, "GRPID"), grd.ItemString(row, "OLDUSRGRPID"), grd.ItemString(row, "OLDIMAGINGGRPID"))
                            ImagingLogEvents.ReportLogEvent(CurrentUser.GroupID, CurrentUser.UserID,
                                                ImagingLogEvents.LogEvents.User_Group_Modified,
                                                UserGrpID, 0, 0, "", 0, "", 0, 0)

                            For Col = OrigCol To grd.Cols.Count - 1
                                ' A "Y" marker now unchecked means delete the rule, and no marker
                                ' now checked means insert it; a marked rule still checked is left
                                ' alone. If rule 3 was stored and is now unchecked, only its rule
                                ' row is deleted.
                                If CType(grd.GetUserData(row, Col), String) = "Y" And grd.GetCellCheck(row, Col) = CheckEnum.Unchecked Then
                                    AdoIMGUSRGRPRUL.Delete(UserGrpID, CType(grd.Cols(Col).Name, Short), ImgGrpID)
                                End If

                                If grd.GetUserData(row, Col) Is Nothing And grd.GetCellCheck(row, Col) = CheckEnum.Checked Then
                                    AdoIMGUSRGRPRUL.Insert(UserGrpID, CType(grd.Cols(Col).Name, Short), ImgGrpID)
                                End If

                            Next
                        End If
                    End If
                End If
            Next

            ' Save is disabled before Close because FormClosing passes btnSave to QuerySave, whose
            ' result can cancel the close. When saving failed the form stays open with its edits.
            btnSave.Enabled = False
            Me.Close()
        Catch ex As Exception
            Call ErrorLog.ReportError(ex, CurrentUser.UserName, CurrentUser.UserID, "")
        Finally
            ' Both table objects are disposed whether or not saving succeeded.
            If AdoIMGUSRGRP IsNot Nothing Then
                AdoIMGUSRGRP.Dispose()
            End If
            If AdoIMGUSRGRPRUL IsNot Nothing Then
                AdoIMGUSRGRPRUL.Dispose()
            End If
        End Try
        ' On success the form has already closed; after a logged error the cursor is restored and
        ' the edits stay.
        Cursor = Cursors.Default

    End Sub
#End Region

#Region "Person Grid Events"

    Private Sub grd_ContextMenuOpening(ByVal sender As System.Object, ByVal e As Grid.ContextMenuEventArgs) Handles grd.ContextMenuOpening
        ' Refreshes the menu state for the clicked row before the menu appears.
        Call EnablePopUpMenuItems(e.Row)
    End Sub

    Private Sub grd_BeforeRowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles grd.BeforeRowColChange

        ' Selection changes also refresh the menu, so keyboard moves keep it in step with the
        ' current row.
        If e.NewRange.r1 >= grd.Rows.Fixed Then
            Call EnablePopUpMenuItems(e.NewRange.r1)
        End If

    End Sub

    Private Sub grd_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grd.AfterEdit

        'Issue 648 - 8/14/2014 - used grd.GetDataDisplay instead of grd.GetDate 
        'because it sometimes returns a DBNull object depending on the EditMask, DataType or Format used in the Column setup
        'Also added "name" to "usrgrpid" to stop hardcoding column numbers to have
        'more maintainable code
        If grd.GetDataDisplay(e.Row, grd.Cols("USRGRPID").Index) <> String.Empty AndAlso
               grd.GetDataDisplay(grd.Rows.Count - 1, grd.Cols("USRGRPID").Index) <> String.Empty Then
            ' When the edited row has a name and the last row also has one, the user has typed
            ' into the blank row, so a new blank row keeps one empty row at the bottom.
            AddBlankRow()
        End If

        Dim colCtr As Integer
        Select Case e.Col
            ' This runs after any edit of the column, checked or unchecked: admin clears every
            ' checkbox from view-only onward.
            Case jmAdminCol
                For colCtr = jmViewOnlyCol To grd.Cols.Count - 1
                    grd.SetCellCheck(e.Row, colCtr, CheckEnum.Unchecked)
                Next
            Case jmViewOnlyCol
                grd.SetCellCheck(e.Row, jmAdminCol, CheckEnum.Unchecked)
                For colCtr = jmScanCol To grd.Cols.Count - 1
                    grd.SetCellCheck(e.Row, colCtr, CheckEnum.Unchecked)
                Next
            ' Scan forces edit on and annotation off, while editing the edit column clears scan,
            ' so these two end up both checked only through a scan edit.
            Case jmScanCol
                grd.SetCellCheck(e.Row, jmEditCol, CheckEnum.Checked)
                grd.SetCellCheck(e.Row, jmAccessAnnotCol, CheckEnum.Unchecked)
            Case jmEditCol
                grd.SetCellCheck(e.Row, jmScanCol, CheckEnum.Unchecked)
                grd.SetCellCheck(e.Row, jmAccessAnnotCol, CheckEnum.Unchecked)
                grd.SetCellCheck(e.Row, jmEFileCol, CheckEnum.Unchecked)
            Case jmEFileCol
                grd.SetCellCheck(e.Row, jmEditCol, CheckEnum.Checked)
            Case jmAccessAnnotCol
                grd.SetCellCheck(e.Row, jmEditCol, CheckEnum.Unchecked)
                grd.SetCellCheck(e.Row, jmScanCol, CheckEnum.Unchecked)
                grd.SetCellCheck(e.Row, jmEFileCol, CheckEnum.Unchecked)
            Case jmDocQueueCol
                ' A JUDGE row can never keep the doc queue rule checked.
                If grd.ItemString(e.Row, "USRGRPID") = "JUDGE" Then
                    grd.SetCellCheck(e.Row, jmDocQueueCol, CheckEnum.Unchecked)
                End If

            Case Else
                ' Any other column, name and group edits included, clears admin and view-only on
                ' rows of the user's own group.
                If CurrentUser.GroupID = grd.ItemString(e.Row, "GRPID") Then
                    grd.SetCellCheck(e.Row, jmAdminCol, CheckEnum.Unchecked)
                    grd.SetCellCheck(e.Row, jmViewOnlyCol, CheckEnum.Unchecked)
                End If

        End Select

        ' Any edit enables Save, which also makes FormClosing ask before closing.
        btnSave.Enabled = True

    End Sub

    Private Sub grd_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grd.MouseDown
        'Allow User to Right Click on Cell for context pop Up menu to appear
        If grd.MouseRow >= grd.Rows.Fixed And e.Button = MouseButtons.Right Then
            ' Right-click selects the row under the mouse, so the menu handlers, which all read
            ' grd.Row, act on that row.
            grd.Row = grd.MouseRow
        End If
    End Sub

    Private Sub grd_SetupEditor(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grd.SetupEditor
        Dim ColName As String = grd.Cols(e.Col).Name
        If ColName = "USRGRPID" AndAlso TypeOf grd.Editor Is TextBox Then
            'Force the text to upper case, so we don't get mixed case in the database.
            Dim t As TextBox = CType(grd.Editor, TextBox)
            ' Names are upper-cased and limited to 20 characters as typed, so the exact-match
            ' checks on ADMINISTRATOR, VIEW ONLY and JUDGE compare like with like.
            t.CharacterCasing = CharacterCasing.Upper
            t.MaxLength = 20
        End If
    End Sub

#End Region

#Region "Form Events"

    Private Sub frmUserGroups_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ScreenPos.CheckScreenPos(Me, False, True, True, True)
    End Sub

    Private Sub frmUserGroups_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        grd.BeginUpdate()
        ' OrigCol must be taken before the rule columns exist, and those columns must exist before
        ' LoadUserGroups looks them up by rule ID.
        OrigCol = grd.Cols.Count - 1
        Call LoadUserRulesColumns()
        If CurrentUser.UserID = "GAL" Or CurrentUser.GroupID = "CIRCUIT CLERK" Then
            Call LoadGroupCombo()
        End If
        Call LoadUserGroups()
        grd.AutoSizeCols("USRGRPID", "GRPID")
        Call AddBlankRow()
        grd.EndUpdate()
        ' Save starts disabled so closing without an edit does not prompt.
        btnSave.Enabled = False 'disable save button

    End Sub

    Private Sub frmUserGroups_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' QuerySave receives the Save button, and its return value decides whether the close is
        ' cancelled.
        e.Cancel = FormFunctions.QuerySave(btnSave, False)
    End Sub


    Private Sub frmUserGroups_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ScreenPos.SaveScreenPos(Me)

        ' Both readers were created in New and are released only here.
        adoIMGRUL.Close()
        adoIMGRUL.Dispose()
        adoIMGRUL = Nothing
        adoIMGUSERGROUPS.Close()
        adoIMGUSERGROUPS.Dispose()
        adoIMGUSERGROUPS = Nothing
        CurrentUser = Nothing
    End Sub
#End Region

#Region "New"

    ''' <summary>
    ''' Takes the user whose ID and group govern the whole form; the readers are created here for
    ''' the load methods to use.
    ''' </summary>
    Public Sub New(ImgUser As ImagingUser)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        CurrentUser = ImgUser
        adoIMGRUL = New DataReader
        adoIMGUSERGROUPS = New DataReader
    End Sub

#End Region

End Class
