' Fills the leave grid of frmLeaveSpecific for the selected staff member with one row per
' available role and, where a row name matches an accrual, the accrual balance at the chosen date.
' ShowAccruals reads the employee's accruals and finds the staff member's pay group in PayGroup.
' It then computes balances with GetHoursAtEndOfDay in two passes: first for accruals the employee
' already holds, with their adjustments, then for pay-group accruals not yet seen, with none. The
' shownAccruals list links the passes so no accrual is computed twice. With UpdateLeaveOnly set,
' the grid rows are kept and only two columns are zeroed before ShowLeaveTotals runs.
Imports WelroDex.AccrualUtilsv2_0
Imports StringTable.StringTable

Namespace WelroDex
Partial Public Class frmLeaveSpecific
    Inherits System.Windows.Forms.Form

    Public Sub ShowAccruals(Optional ByVal UpdateLeaveOnly As Boolean = False)
        Dim oAccruals As List(Of clAccruals.clAccrual)
        Dim existingUsername As String
        Dim staffMember As clStaff
        Dim staffIndex As Integer
        Dim accrualDate As DateTime
        Dim minimumDate As DateTime
        Dim siteName As String
        Dim staffPayGroupName As String
        Dim groupIndex As Integer
        Dim oRoles As List(Of String)
        Dim staffGroups As List(Of String)
        Dim staffStartDateSet As Boolean
        Dim staffStartDate As DateTime
        Dim shownAccruals As List(Of String)
        Dim roleEntry As String
        Dim roleIndex As Integer
        Dim rowIndex As Integer
        Dim messageText As String
        Dim accrualIndex As Integer
        Dim accrualName As String
        Dim gridRow As Integer
        Dim payGroupAccrualIndex As Integer
        Dim accrualAtEndOfDayUnits As Single
        Dim groupAccrualIndex As Integer
        Dim groupAccrualName As String
        Dim groupAccrualRow As Integer
        Dim groupAccrualUnits As Single

        oAccruals = New List(Of clAccruals.clAccrual)
        existingUsername = CStr(cboStaff.SelectedKey)
        staffMember = App.RosterHelpers.CurrentStaff
        siteName = _comodFiles.GarviDex.Sites(0).SiteName
        accrualDate = Now
        _lblwarning.Visible = False
        minimumDate = CDate(GetMessageText(188672))
        ' A negative index means the selected staff member was not found, so the method leaves
        ' before touching the grid.
        staffIndex = FindStaffIndex(staffMember, existingUsername, True)
        If staffIndex < 0 Then
            Exit Sub
        End If

        staffPayGroupName = staffMember(staffIndex).PayGroup
        groupIndex = 0
        _comodMain.GetDayIndex(StartDate)
        oRoles = AvailableRolesForStaff(existingUsername, False)
        staffGroups = New List(Of String)
        staffStartDateSet = staffMember(staffIndex).StartDateSet
        shownAccruals = New List(Of String)

        If UpdateLeaveOnly Then
            ' Starts at row 1 because row 0 holds the date headings written on a full rebuild.
            For rowIndex = 1 To grdLeaveInfo.Rows.Count - 1
                grdLeaveInfo(rowIndex, GetMessageText(774938)) = 0
                grdLeaveInfo(rowIndex, GetMessageText(774650)) = 0
            Next
        Else
            InitGrid()

            'order by role name
            oRoles.Sort()
            ' Each entry has the form name~value: the name becomes the row label, and an empty
            ' value puts the GetMessageText(84564) text in the balance column instead of 0.
            For Each roleEntry In oRoles
                grdLeaveInfo.AddItem(roleEntry.Split("~"c)(0))
                If String.IsNullOrEmpty(roleEntry.Split("~"c)(1)) Then
                    grdLeaveInfo.Rows(grdLeaveInfo.Rows.Count - 1)(GetMessageText(774904)) = GetMessageText(84564)
                Else
                    grdLeaveInfo.Rows(grdLeaveInfo.Rows.Count - 1)(GetMessageText(774904)) = 0
                End If
                grdLeaveInfo.Rows(grdLeaveInfo.Rows.Count - 1)(GetMessageText(774998)) = roleEntry.Split("~"c)(1)
            Next
            ' Once the rows exist, the list is cut down to bare role names.
            For roleIndex = 0 To oRoles.Count - 1
                oRoles(roleIndex) = oRoles(roleIndex).Split("~"c)(0)
            Next

            ' When the first site's name equals this message text, the session username is used as
            ' the site for reading accruals.
            If siteName = GetMessageText(25274) Then
                siteName = Cloud.Session.modSession.Username
            End If
            ' After this call, oAccruals is read as the employee's own accruals and PayGroup as
            ' the pay group set.
            _comodSerialise.ReadAccrualsForEmployee(Nothing, False, existingUsername, siteName, True, staffMember, PayGroup, oAccruals, True, True)
            accrualDate = StartDate.AddDays(-1)
            accrualDate = EndDate

            'find the pay group of the staff member
            For groupIndex = 0 To PayGroup.Groups.Count - 1
                If PayGroup.Groups(groupIndex).Name = staffPayGroupName Then
                    Exit For
                End If
            Next
            ' The search loop ends with groupIndex equal to Count when no name matched: with three
            ' groups and no match, 3 > 2. The message then names the staff member and pay group,
            ' and the method stops before Redraw is turned off.
            If groupIndex > PayGroup.Groups.Count - 1 Then
                messageText = GetMessageText(775016)
                messageText = messageText & staffMember(staffIndex).FullName(False, True, False, False)
                messageText = String.Concat(messageText, GetMessageText(775088), staffMember(staffIndex).PayGroup, GetMessageText(775130))
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, messageText, MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            ' Without a set start date, the current time is used instead.
            If staffMember(staffIndex).StartDateSet Then
                staffStartDate = staffMember(staffIndex).StartDate
            Else
                staffStartDate = Now
            End If

            grdLeaveInfo.Redraw = False
            ' Row 0 becomes a heading row, labelled with the balance date and the last pay date in
            ' the same date format.
            grdLeaveInfo(0, GetMessageText(774904)) = GetMessageText(775158) & accrualDate.ToString(GetMessageText(67538))
            grdLeaveInfo(0, GetMessageText(774938)) = GetMessageText(775210) & LastPayDate.ToString(GetMessageText(67538))
            grdLeaveInfo.Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop

            'accruals of the employee
            For accrualIndex = 0 To oAccruals.Count - 1
                ' First pass: the employee's existing accruals, using their own adjustments.
                accrualName = oAccruals(accrualIndex).Name
                gridRow = 0
                ' The search covers the name column from row 0, and a negative result means no row
                ' carries this accrual name, so no balance is shown.
                gridRow = grdLeaveInfo.FindRow(accrualName, 0, grdLeaveInfo.Cols(GetMessageText(774632)).Index, False, True, False)
                If gridRow >= 0 Then
                    Try
                        If accrualDate.ToString <> "" Then
                            ' A result of -1 means the pay group lacks this accrual, and the
                            ' balance is then written as 0.
                            payGroupAccrualIndex = FindAccrualIndex(PayGroup.Groups(groupIndex), oAccruals(accrualIndex).Name)
                            accrualAtEndOfDayUnits = 0
                            If payGroupAccrualIndex <> -1 Then
                                accrualAtEndOfDayUnits = modAPIAccrualv2_0.GetHoursAtEndOfDay(staffMember(staffIndex).StartDateSet, staffMember(staffIndex).StartDate, PayGroup.Groups(groupIndex).Accruals(payGroupAccrualIndex), PayGroup, accrualDate, oAccruals(accrualIndex).Adjustments)
                            End If
                            grdLeaveInfo(gridRow, GetMessageText(774904)) = Format(accrualAtEndOfDayUnits, GetMessageText(17134))
                            ' Storing the pay group on the row keeps it with the row for later use
                            ' of the grid data.
                            grdLeaveInfo.SetUserData(gridRow, GetMessageText(774632), PayGroup.Groups(groupIndex))
                            ' Accruals on the fixed-hours-per-non-overtime-hour basis get a
                            ' highlighted cell and turn on the warning label.
                            If payGroupAccrualIndex <> -1 AndAlso PayGroup.Groups(groupIndex).Accruals(payGroupAccrualIndex).Basis = modEnums.enmAccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked Then
                                grdLeaveInfo.SetCellStyle(gridRow, grdLeaveInfo.Cols(GetMessageText(774632)).Index, grdLeaveInfo.Styles(GetMessageText(774966)))
                                _lblwarning.Visible = True
                            End If
                        End If
                    Catch ex As Exception
                        ' A failure on one accrual is reported with its name, and the loop goes on
                        ' to the next accrual.
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, accrualName & ": " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                    End Try
                End If
                ' The name is recorded even when no grid row matched, so the second pass also
                ' skips it.
                If Not shownAccruals.Contains(accrualName) Then
                    shownAccruals.Add(accrualName)
                End If
            Next

            'accruals of the pay group that the employee has none of yet
            For groupAccrualIndex = 0 To PayGroup.Groups(groupIndex).Accruals.Count - 1
                groupAccrualRow = 0
                groupAccrualName = PayGroup.Groups(groupIndex).Accruals(groupAccrualIndex).Name
                ' Second pass: pay-group accruals the employee has no record of, computed with an
                ' empty adjustment list.
                If Not shownAccruals.Contains(groupAccrualName) Then
                    groupAccrualRow = grdLeaveInfo.FindRow(groupAccrualName, 0, grdLeaveInfo.Cols(GetMessageText(774632)).Index, False, True, False)
                    If groupAccrualRow >= 0 Then
                        grdLeaveInfo.SetUserData(groupAccrualRow, GetMessageText(774632), PayGroup.Groups(groupIndex))
                        ' This call has no Try block, so an exception here ends the method with
                        ' Redraw still off.
                        groupAccrualUnits = modAPIAccrualv2_0.GetHoursAtEndOfDay(staffMember(staffIndex).StartDateSet, staffMember(staffIndex).StartDate, PayGroup.Groups(groupIndex).Accruals(groupAccrualIndex), PayGroup, accrualDate, New List(Of clAccruals.clAdjust))
                        grdLeaveInfo(groupAccrualRow, GetMessageText(774904)) = Format(Val(groupAccrualUnits), GetMessageText(17134))
                        If PayGroup.Groups(groupIndex).Accruals(groupAccrualIndex).Basis = modEnums.enmAccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked Then
                            grdLeaveInfo.SetCellStyle(groupAccrualRow, grdLeaveInfo.Cols(GetMessageText(774632)).Index, grdLeaveInfo.Styles(GetMessageText(774966)))
                            _lblwarning.Visible = True
                        End If
                    End If
                End If
            Next
        End If

        ' Runs in both modes, and grid drawing resumes only afterwards.
        ShowLeaveTotals()
        grdLeaveInfo.Redraw = True
    End Sub

End Class
End Namespace
