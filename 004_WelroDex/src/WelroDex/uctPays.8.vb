' Builds a filtered copy of the pay data and redraws the control from it. In by-employee mode the
' copy holds one staff member across every day of the roster period; otherwise it holds the
' current day's rows, trimmed to the department filter. RefreshFiltersFromPays writes mFiltered
' from mPays. RefreshMe either prints a summary into lvwSummary when the hours tab is selected, or
' refreshes the shift selectors; it then raises DateSelected and updates the notes box.
' ExtSetRosterByEmployee switches mode, sorts staff and rebuilds the strips before calling
' RefreshMe.
Imports App
Imports AppSettings
Imports RosterRules2
Imports RosterPrinting2

Namespace WelroDex
Partial Friend Class uctPays
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' mFiltered is replaced with a new clPays before any early exit. So when there are no pays,
    ''' the hours tab is showing, the staff member is not found or the day is out of range, the
    ''' filter ends up empty rather than holding old rows.
    ''' </summary>
    Protected Sub RefreshFiltersFromPays()
        Dim DayToCopy As clPays.clRow
        Dim NewRow As clPays.clRow
        Dim SplitToCopy As clPays.clSplit
        Dim DayWageToCopy As clPays.clDeptDayWage
        Dim iOpStaff As Integer

        Dim DayCount As Integer

        Dim RowCount As Integer
        Dim Day As Integer
        Dim iRow As Integer
        Dim iDayWage As Integer
        Dim iSplit As Integer

        mFiltered = New clPays
        If mPays Is Nothing Then Exit Sub

        If mbRosterByEmployee = True Then
            If ControlHelpers.CaptureInProgress = False AndAlso tbcPays.SelectedTab.Name = CType(GetHoursTabPage(Me), Control).Name Then Exit Sub
            iOpStaff = GetStaffIndexForRosterByEmployee()
            If iOpStaff = -1 Then Exit Sub
            If mTSStaff Is Nothing Then mTSStaff = RosterHelpers.CurrentStaff
            ' DayCount is the last day index, not a count: 13 gives days 0 to 13 (fourteen days)
            ' for a fortnight, and 6 gives seven days.
            DayCount = If(GarviDex.FortnightlyRoster, 13, 6)

            For Day = 0 To DayCount
                iRow = FindPayRowIndex(mPays.Days(Day).Rows, mTSStaff.Item(iOpStaff).Code)
                ' A day with no pay row for this staff member gets a new empty row carrying their
                ' code, so each day in mFiltered holds exactly one row for them.
                If iRow <> -1 Then
                    mFiltered.Days(Day).Rows.Add(_comodMain.Clone(mPays.Days(Day).Rows(iRow)))
                Else
                    mFiltered.Days(Day).Rows.Add(New clPays.clRow(mTSStaff.Item(iOpStaff).Code))
                End If
            Next
        Else
            ' Guards against a current day index past the period, such as index 7 in a weekly
            ' roster, which has no entry in mPays.Days.
            If GetCurrentDayIndex() > If(GarviDex.FortnightlyRoster, 13, 6) Then Exit Sub
            Day = GetCurrentDayIndex()
            RowCount = mPays.Days(Day).Rows.Count - 1
            For iRow = 0 To RowCount
                DayToCopy = mPays.Days(Day).Rows(iRow)
                ' This calls the List overload. An empty filter keeps every row; otherwise a row
                ' is kept when a paid or rostered split is in a chosen department, or when the
                ' staff member has clock times and belongs to one.
                If RosteredOrPaidShiftIsInDepartment(mPays.Days(Day).Rows(iRow), GetDepartmentFilter) = True Then
                    ' The row is rebuilt rather than copied whole, so only splits and day wages in
                    ' the chosen departments survive. A staff member rostered in two departments
                    ' shows just the matching splits.
                    NewRow = New clPays.clRow(DayToCopy.StaffCode)

                    NewRow.ClockTimes = _comodMain.Clone(DayToCopy.ClockTimes)

                    For iSplit = 0 To DayToCopy.RosteredSplits.Count - 1
                        SplitToCopy = DayToCopy.RosteredSplits(iSplit)
                        If GetDepartmentFilter.Count = 0 OrElse GetDepartmentFilter.Contains(SplitToCopy.Department) Then
                            NewRow.RosteredSplits.Add(New clPays.clSplit(SplitToCopy.Span, SplitToCopy.OptAllow, SplitToCopy.RoleType, SplitToCopy.Department))
                        End If
                    Next

                    For iSplit = 0 To DayToCopy.PaidSplits.Count - 1
                        SplitToCopy = DayToCopy.PaidSplits(iSplit)
                        ' A paid split with a blank department is given the staff member's first
                        ' department before the filter test. Without this it would fail Contains
                        ' and drop out whenever any filter is active.
                        If SplitToCopy.Department = "" AndAlso GetDepartmentFilter.Count > 0 Then
                            SplitToCopy.Department = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, mPays.Days(Day).Rows(iRow).StaffCode)
                        End If
                        If GetDepartmentFilter.Count = 0 OrElse GetDepartmentFilter.Contains(SplitToCopy.Department) Then
                            NewRow.PaidSplits.Add(New clPays.clSplit(SplitToCopy.Span, SplitToCopy.OptAllow, SplitToCopy.RoleType, SplitToCopy.Department))
                        End If
                    Next

                    ' Day wages are kept per department under the same rule as the splits.
                    For iDayWage = 0 To DayToCopy.TotalDayWage.Count - 1
                        DayWageToCopy = DayToCopy.TotalDayWage(iDayWage)
                        If GetDepartmentFilter.Count = 0 OrElse GetDepartmentFilter.Contains(DayWageToCopy.Department) Then
                            NewRow.TotalDayWage.Add(New clPays.clDeptDayWage(DayWageToCopy.Department, DayWageToCopy.TotalDayWage))
                        End If
                    Next

                    mFiltered.Days(Day).Rows.Add(NewRow)

                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' An empty Department means department display is off, so every row matches. Unlike the List
    ''' overload, clock times are not considered here.
    ''' </summary>
    Private Function RosteredOrPaidShiftIsInDepartment(ByVal rowUse As clPays.clRow, ByVal Department As String) As Boolean
        Dim i As Integer
        If Department <> "" Then
            For i = 0 To rowUse.PaidSplits.Count - 1
                If rowUse.PaidSplits(i).Department = Department Then
                    Return True
                End If
            Next
            For i = 0 To rowUse.RosteredSplits.Count - 1
                If rowUse.RosteredSplits(i).Department = Department Then
                    Return True
                End If
            Next
            Return False
        Else ' The option to show Departments is off.
            Return True
        End If

    End Function

    Private Function RosteredOrPaidShiftIsInDepartment(ByVal rowUse As clPays.clRow, ByVal Departments As List(Of String)) As Boolean
        Dim i As Integer
        If Departments.Count = 0 Then Return True
        For i = 0 To rowUse.PaidSplits.Count - 1
            If Departments.Contains(rowUse.PaidSplits(i).Department) = True Then
                Return True
            End If
        Next
        For i = 0 To rowUse.RosteredSplits.Count - 1
            If Departments.Contains(rowUse.RosteredSplits(i).Department) = True Then
                Return True
            End If
        Next
        ' Reached only when no split matches. A row with clock times but no matching shift still
        ' appears under any department the staff member is assigned to.
        If rowUse.ClockTimes.Count > 0 Then
            For Each deptUse In StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, rowUse.StaffCode)
                If Departments.Contains(deptUse) = True Then
                    Return True
                End If
            Next
        End If
        Return False

    End Function

    Public Sub ExtSetRosterByEmployee(ByVal ByEmployee As Boolean)
        ' A normal roster looks up the pay group at the roster date; other roster types use the
        ' current group.
        mpayUse = If(RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER, GetGroupAt(Groups, RosterHelpers.RosterDate), Groups.Current)
        tbcPays.AllowDrag = ByEmployee
        mbRosterByEmployee = ByEmployee
        If mTSStaff Is Nothing Then mTSStaff = RosterHelpers.CurrentStaff
        mTSStaff.Sort(Not LocOpts.ShowSurnameLast, False)
        ExtSetupTabAndRosterStrips()
        Me.RefreshMe()
    End Sub

    ''' <summary>
    ''' StartIndex lets a caller refresh only the shift selectors from that index onward, for
    ''' example after a date strip selection changes.
    ''' </summary>
    Public Sub RefreshMe(Optional ByVal StartIndex As Integer = 0)
        'a RefreshMe may be called just for a datestrip selection being refreshed.
        Dim iDay As Integer
        Dim lvwRet As ListView

        If ControlHelpers.CaptureInProgress = False AndAlso tbcPays.SelectedTab.Name = CType(GetHoursTabPage(Me), Control).Name Then
            If mTSStaff Is Nothing Then mTSStaff = RosterHelpers.CurrentStaff
            lvwRet = lvwSummary
            ' The list view is passed to PrintRoster through a local and then written back to
            ' lvwSummary.
            RosterPrintHelper.PrintRoster(RosterHelpers.CurrentUsername, mTSStaff, lvwRet, GetDepartmentFilter, RosterHelpers.RosterDate, chkIncludeWorkedHoursOnly.Checked, mRoster, mSubmitted, radHours.Checked)
            lvwSummary = lvwRet

            RefreshHourLabel()
        Else
            For iDay = StartIndex To SHIFT_SELECTOR_COUNT - 1
                RefreshShiftControlFromFilter(iDay)
            Next
            RecalcScrollMax()
        End If

        If RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
            ' A normal roster sends the selected date as both arguments, while other roster types
            ' send an empty second argument.
            RaiseEvent DateSelected(Format(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex), ""), Format(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex), ""))
        Else
            RaiseEvent DateSelected(Format(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex), ""), "")
        End If

        RefreshTimesheetNotes()
        ' The repaint is skipped while a capture is in progress.
        If ControlHelpers.CaptureInProgress = False Then
            GetShiftControlParent().Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Notes are tied to one day and one department: the key is the day index plus either the
    ''' single filtered department or "" when no filter is set. By-employee mode, a day index past
    ''' the period, or two or more departments hide the box, because there is no single note to
    ''' show. The test &gt;= 14 or 7 matches the &gt; 13 or 6 test used elsewhere.
    ''' </summary>
    Private Sub RefreshTimesheetNotes()
        Dim DeptUse As String
        If mbRosterByEmployee = True _
        OrElse GetCurrentDayIndex() >= IIf(GarviDex.FortnightlyRoster, 14, 7) Then
            txtNotes.Visible = False
            lblDoubleClickNote.Visible = False
            Exit Sub
        End If

        If GetDepartmentFilter Is Nothing = True OrElse GetDepartmentFilter.Count < 2 Then
            If GetDepartmentFilter Is Nothing = False AndAlso GetDepartmentFilter.Count = 1 Then
                DeptUse = GetDepartmentFilter(0)
            Else
                DeptUse = ""
            End If

            txtNotes.Visible = True
            txtNotes.Text = mSubmitted.Item(GetCurrentDayIndex, DeptUse)
            lblDoubleClickNote.Visible = True
        Else
            txtNotes.Visible = False
            lblDoubleClickNote.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' DayTotal needs 7 entries for a weekly roster and 14 for a fortnightly one. DayWageTotals is
    ''' kept in the row's Tag, not shown.
    ''' </summary>
    Private Sub RefreshHoursAddTotalRow(Title As String, DayTotal As Integer(), DayWageTotals As List(Of Single))
        Dim CurrentWeekAmount As Integer = 0
        Dim NextWeekAmount As Integer = 0

        Dim TotalRow As ListViewItem
        TotalRow = lvwSummary.Items.Add(Title)
        TotalRow.Tag = DayWageTotals
        TotalRow.BackColor = Color.DarkSeaGreen
        TotalRow.ForeColor = Color.White
        ' A weekly roster gets 7 day cells plus a period total. If each day holds 8, the total is
        ' 56; NextWeekAmount stays 0.
        For i = 0 To 6
            CurrentWeekAmount = CurrentWeekAmount + DayTotal(i)
            RefreshHoursAddTotal(TotalRow, DayTotal(i))
        Next
        ' A fortnightly roster produces 17 cells: days 0 to 6, the first week total, days 7 to 13,
        ' the second week total, then the period total.
        If GarviDex.FortnightlyRoster = True Then 'add a new column for the current week. Current week only mind you
            RefreshHoursAddTotal(TotalRow, CurrentWeekAmount)
            For i = 7 To 13
                NextWeekAmount = NextWeekAmount + DayTotal(i)
                RefreshHoursAddTotal(TotalRow, DayTotal(i))
            Next
            'and again for next week
            RefreshHoursAddTotal(TotalRow, NextWeekAmount)
        End If
        'then do the final one for the entire pay period
        RefreshHoursAddTotal(TotalRow, CurrentWeekAmount + NextWeekAmount)
    End Sub

End Class

End Namespace
