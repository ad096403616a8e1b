' Builds the per-day leave and unavailability data that the main calendar control displays, and
' formats the grid columns that show it. LoadCalendar fills DayCounts and StaffNamesByDay, one
' slot per day counted from the calendar's _StartDate. Booked leave goes in first and
' unavailability entries second, into the same lists, and both arrays are then handed to the
' calendar. The two filter functions decide which staff codes count. ReqGridAutoSizeRowsAndCols is
' a separate formatting helper for any C1FlexGrid.
Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form

    Dim LeaveDates As clsLeaveDates

    ''' <summary>
    ''' Rows are auto-sized last, so row heights take account of the word wrap and width caps set
    ''' here. Only the redraw state is restored; it is switched back on only if it was on at entry.
    ''' </summary>
    Public Sub ReqGridAutoSizeRowsAndCols(ByVal whichgrid As C1.Win.C1FlexGrid.C1FlexGrid)
        ' While a capture is in progress, the grid only gets plain auto-sizing, with no fixed
        ' widths, wrap or margins.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            whichgrid.AutoSizeCols()
            whichgrid.AutoSizeRows()
            Exit Sub
        End If

        Dim redraw As Boolean = GetGridRedraw(whichgrid)
        whichgrid.AutoSizeCols()
        ' The two columns looked up by these message ids get a fixed width of 250 with word wrap,
        ' after AutoSizeCols has set their natural widths.
        SetColumnWidth(GetColumnByName(GetGridColumns(whichgrid), LookupString(682444)), 250)
        SetWordWrap(CType(GetGridColumns(whichgrid), C1.Win.C1FlexGrid.ColumnCollection)(StringTable.StringTable.GetMessageText(682444)).StyleNew, True)
        SetColumnWidth(CType(GetGridColumns(whichgrid), C1.Win.C1FlexGrid.ColumnCollection)(CStr(LookupString(682478))), 250)
        SetWordWrap(CType(GetColumnByName(whichgrid.Cols, LookupString(682478)), C1.Win.C1FlexGrid.RowCol).StyleNew, True)
        CType(GetColumnByName(GetGridColumns(whichgrid), LookupString(495742)), C1.Win.C1FlexGrid.RowCol).StyleNew.Margins.Top = 3
        CType(GetGridColumns(whichgrid), C1.Win.C1FlexGrid.ColumnCollection)(StringTable.StringTable.GetMessageText(495742)).StyleNew.Margins.Bottom = 3
        ' This third column keeps its auto-sized width unless that is over 200; then it is capped
        ' at 200 and wrapped.
        If GetColumnWidth(GetColumnByName(whichgrid.Cols, StringTable.StringTable.GetMessageText(495742))) > 200 Then
            SetColumnWidth(GetColumnByName(GetGridColumns(whichgrid), StringTable.StringTable.GetMessageText(495742)), 200)
            CType(GetGridColumns(whichgrid), C1.Win.C1FlexGrid.ColumnCollection)(CStr(LookupString(495742))).StyleNew.WordWrap = True
        End If
        whichgrid.AutoSizeRows()
        If redraw Then SetGridRedraw(whichgrid, True)
    End Sub

    Protected Sub LoadCalendar()
        Dim i As Integer
        Dim avail_idx As Integer
        Dim hold_place As Integer
        Dim staffIndex As Integer
        Dim StaffName As String
        Dim startday As Date
        Dim endday As Date
        Dim span As TimeSpan
        Dim pdid As String
        Dim pdDOW As Integer
        Dim staff_name_list As List(Of String)
        Dim dateStaffRange As SortedList(Of DateTime, List(Of String))
        Dim n_days As Integer
        Dim add_name As Boolean
        Dim pd As clPeriod
        Dim lrstaff As String
        Dim [cdate] As Date
        Dim d As Integer
        Dim dateStaffLogic As Boolean

        If frmNewLookImportDepartmentsAndRoles.IsInDesignMode(Me) Then Exit Sub

        ' Each array is resized to 140 slots (indexes 0 to 139), one per day offset from
        ' _StartDate. ReDim without Preserve drops any data from an earlier load.
        ReDim DayCounts(1)
        ReDim DayCounts(139) 'hold how many per day columns
        ReDim StaffNamesByDay(1)
        ReDim StaffNamesByDay(139)

        StaffName = ""
        staffIndex = 0
        hold_place = 0

        Try
            For i = 0 To DayCounts.Length - 1
                DayCounts(i) = 0
            Next

            If Not IsChecked(chkExcludeLeaveBooking) AndAlso LeaveDates IsNot Nothing Then
                For Each leave As clsLeaveDates.clsLeaveDate In LeaveDates
                    ' Only leave dates after _StartDate minus one day and before _StartDate plus
                    ' 139 days are kept, so offsets 0 to 138 fill.
                    If CompareDates(leave.getDateOfLeave, CType(GetCalMain(Me), uctCalendar)._StartDate.AddDays(139)) >= 0 Then Continue For
                    If CompareDates(leave.getDateOfLeave, CType(GetCalMain(Me), uctCalendar)._StartDate.AddDays(-1)) <= 0 Then Continue For

                    span = GetLeaveDate(leave).Subtract(CType(GetCalMain(Me), uctCalendar)._StartDate)
                    ' Offset in days from _StartDate; a leave date three days after the start
                    ' gives slot 3.
                    hold_place = CInt(Math.Ceiling(span.TotalDays))
                    ' Leave for a staff code missing from CurrentStaff, or filtered out, is
                    ' skipped.
                    staffIndex = FindStaffIndex(App.RosterHelpers.CurrentStaff, leave.getStaffCode, False)
                    add_name = staffIndex >= 0
                    If FiltersPresent() Then add_name = add_name AndAlso StaffInFilter(leave.getStaffCode)
                    If Not add_name Then Continue For

                    DayCounts(hold_place) += 1
                    StaffName = App.RosterHelpers.CurrentStaff(staffIndex).FirstName & CStr(LookupString(4832)) & App.RosterHelpers.CurrentStaff(staffIndex).Surname
                    staff_name_list = StaffNamesByDay(hold_place)
                    If staff_name_list Is Nothing Then staff_name_list = New List(Of String)
                    If Not staff_name_list.Contains(StaffName) Then staff_name_list.Add(StaffName)
                    ' The count is reset to the number of distinct names, so two leave records for
                    ' one person on one day still count once.
                    DayCounts(hold_place) = GetStringListCount(staff_name_list)
                    StaffNamesByDay(hold_place) = staff_name_list
                Next
            End If

            If Not IsChecked(GetChkExcludeUnavailability(Me)) AndAlso _comodFiles.Avail IsNot Nothing Then
                ' Keyed by date, this holds the staff codes already handled for that date across
                ' all entries, so overlapping unavailability entries for one person count once per
                ' day.
                dateStaffRange = New SortedList(Of DateTime, List(Of String))
                For avail_idx = 0 To GetEntryCount(_comodFiles.Avail) - 1
                    With _comodFiles.Avail(avail_idx)
                        dateStaffLogic = True
                        startday = .StartDate.Date
                        endday = .EndDate.Date
                        ' An entry is dropped if it ends before the day before _StartDate or
                        ' starts after _StartDate plus 139 days. Kept entries are then clamped to
                        ' that window.
                        If CompareDates(endday, CType(GetCalMain(Me), uctCalendar)._StartDate.AddDays(-1)) < 0 Then dateStaffLogic = False
                        If CompareDates(startday, CType(GetCalMain(Me), uctCalendar)._StartDate.AddDays(139)) > 0 Then dateStaffLogic = False
                        If FiltersPresent() Then dateStaffLogic = dateStaffLogic AndAlso StaffInFilter(.StaffCode)

                        If dateStaffLogic Then
                            If startday < CType(GetCalMain(Me), uctCalendar)._StartDate.AddDays(-1) Then startday = CType(GetCalMain(Me), uctCalendar)._StartDate.AddDays(-1)
                            If endday > _calMain._StartDate.AddDays(139) Then endday = _calMain._StartDate.AddDays(139)

                            ' The loop runs over every day from startday to endday, both ends
                            ' included.
                            d = CInt(DateDiff(DateInterval.Day, startday, endday))
                            For n_days = 0 To d
                                [cdate] = startday.AddDays(n_days).Date
                                If Not dateStaffRange.ContainsKey([cdate]) Then dateStaffRange.Add([cdate], New List(Of String))

                                ' This value is replaced below by GetDayIndex before it is used.
                                pdDOW = CInt([cdate].DayOfWeek)
                                lrstaff = .StaffCode
                                staffIndex = FindStaffIndex(App.RosterHelpers.CurrentStaff, lrstaff, False)
                                If dateStaffRange([cdate]).Contains(lrstaff) Then staffIndex = -1
                                If staffIndex < 0 Then Continue For

                                dateStaffRange([cdate]).Add(lrstaff)
                                StaffName = App.RosterHelpers.CurrentStaff(staffIndex).FirstName & CStr(LookupString(4832)) & App.RosterHelpers.CurrentStaff(staffIndex).Surname
                                pdid = ""
                                pdDOW = _comodMain.GetDayIndex([cdate])
                                ' In roster week 2 the day index is shifted by 7, giving a single
                                ' index across a two-week cycle.
                                If GetRosterWeekForDate(.StartDate, [cdate]) = 2 Then pdDOW += 7
                                ' The check covers the period from clTime(0) to clTime(1440).
                                ' Available returns an id string for the day, and an empty result
                                ' means nothing is recorded.
                                pd = New clPeriod(New clTime(0), New clTime(1440))
                                pdid = _comodFiles.Avail.Available([cdate], pdDOW, pd, lrstaff, StaffName)
                                If pdid = "" Then Continue For

                                span = [cdate].Subtract(CType(GetCalMain(Me), uctCalendar)._StartDate)
                                ' Only offsets 0 to 138 are stored. The clamped day before
                                ' _StartDate gives -1 and is dropped here.
                                hold_place = CInt(Math.Ceiling(span.TotalDays))
                                If hold_place >= 0 And hold_place < 139 Then
                                    Try
                                        Dim day_list As List(Of String) = StaffNamesByDay(hold_place)
                                        If day_list Is Nothing Then day_list = New List(Of String)
                                        ' Ids are added to the same per-day list as leave names.
                                        ' The count goes up only when the id is new to that day,
                                        ' so it stays in step with the list.
                                        If Not day_list.Contains(pdid) Then
                                            day_list.Add(pdid)
                                            DayCounts(hold_place) += 1
                                        End If
                                        StaffNamesByDay(hold_place) = day_list
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                        End If
                    End With
                Next
            End If
        Catch ex As Exception
            ' Any other error shows a message box. The arrays filled so far are still passed to
            ' the calendar below.
            ShowMessage(Me, ex.Message, StringTable.StringTable.GetMessageText(5122), MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try

        CType(GetCalMain(Me), uctCalendar)._SetCountOfOnLeave(DayCounts)
        CType(GetCalMain(Me), uctCalendar)._setStaffNamesOnLeave(StaffNamesByDay)
    End Sub

    ''' <summary>
    ''' With no filter active every code passes. Otherwise the code must be in SelectedStaff.
    ''' </summary>
    Public Function StaffInFilter(ByVal StaffCode As String) As Boolean
        StaffInFilter = True
        If FiltersPresent() Then StaffInFilter = SelectedStaff.Contains(StaffCode)
    End Function

    ''' <summary>
    ''' A filter counts as present when the staff combo is past its first entry. It also counts when
    ''' the department combo is visible and its selected count differs from its total item count;
    ''' with all departments ticked, it does not count.
    ''' </summary>
    Public Overridable Function FiltersPresent() As Boolean
        FiltersPresent = False

        If Me.cmbstaff.SelectedIndex > 0 Then Return True
        If CType(GetCmbDeptFilter(Me), Control).Visible Then Return Not (GetObjectListCount(CType(GetCmbDeptFilter(Me), ucChkcombo).SelectedItems) = GetListItemCount(CType(GetCmbDeptFilter(Me), ucChkcombo)._Items))
    End Function

End Class
End Namespace
