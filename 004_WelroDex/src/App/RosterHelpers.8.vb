' These helpers store manual allowance values in the first split of a day's entry, clear the same
' column everywhere else, and subtract one set of time spans from another. FillTimesheetAllowances
' walks the shifts of the timesheet's start date, resolves each staff member, and calls
' WriteColumnMinutes once per manual pay-group column. WriteColumnMinutes writes split 0 of that
' shift, then zeroes the column on its later splits and on the same staff member's shifts on later
' days, so the value is held in one place. FillPaidSplitMinutes applies the same store-or-clear
' rule to a clSubmitted row. The three Subtract routines cut removed spans out of a split list by
' deleting, trimming or dividing each split they overlap.
Imports WelroDex
Imports WelroDex.clRoster

Namespace App
    Partial Module RosterHelpers
        ''' <summary>
        ''' Stores txt on column colM of the first paid split of day 0 of row i. A zero-length first
        ''' split is treated as a carrier for column values only, so it is dropped once its last
        ''' non-zero column is cleared.
        ''' </summary>
        Private Sub FillPaidSplitMinutes(ByRef submitted As clSubmitted, ByVal i As Integer, ByVal colM As Integer, ByVal txt As Single, ByVal splitCode As String)
            With submitted
                ' -1 means no row was found, so nothing is written.
                If i = -1 Then Exit Sub
                With .Rows(i).Days(0)
                    Dim rowStart As Boolean
                    Dim j As Integer
                    Dim colCount As Integer
                    If txt = 0 Then
                        ' The clearing path applies only when the first split spans zero minutes;
                        ' a first split with real time keeps its place and only has the column
                        ' zeroed below.
                        If .PaidSplits.Count > 0 AndAlso GetPeriodMinutes(.PaidSplits(0).Span) = 0 Then
                            rowStart = True
                            colCount = .PaidSplits(0).SplitColumnMinutesCount - 1
                            ' Looks for any other column on the carrier split that still holds
                            ' minutes; colM itself is ignored because it is the column being
                            ' cleared.
                            For j = 0 To colCount
                                If j <> colM AndAlso .PaidSplits(0).SplitColumnMinutes(j).rawMinsNoSpan <> 0 Then
                                    rowStart = False
                                    Exit For
                                End If
                            Next
                            If Not rowStart Then
                                .PaidSplits(0).SplitColumnMinutes(colM) = New clSubmitted.clTSCol()
                            Else
                                ' No other column had minutes, so removing the empty carrier
                                ' leaves no zero-length split in the list.
                                .PaidSplits.RemoveAt(0)
                            End If
                        Else
                            If .PaidSplits.Count = 0 Then
                                ' A zero-length placeholder is added so that index 0 exists before
                                ' the column is written.
                                .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), , splitCode))
                            End If
                            .PaidSplits(0).SplitColumnMinutes(colM).rawMinsNoSpan = 0
                        End If
                    Else
                        If .PaidSplits.Count = 0 Then
                            .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), , splitCode))
                        End If
                        ' txt is scaled by 60, so an input of 1.5 is stored as 90.
                        .PaidSplits(0).SplitColumnMinutes(colM).rawMinsNoSpan = txt * 60
                    End If
                End With
            End With
        End Sub

        ''' <summary>
        ''' For every shift on the start date whose staff code resolves, each manual pay-group
        ''' column is set to the staff member's default allowance, or to zero when it does not
        ''' apply.
        ''' </summary>
        Public Sub FillTimesheetAllowances(ByRef sMe As ObsaTo.Core.Timesheet, ByVal fullStaff As ObsaTo.Core.StaffList)
            Dim myPayGroup As ObsaTo.Core.PayGroup
            myPayGroup = sMe.PayGroups

            Dim staffList As New ObsaTo.Core.StaffList
            Dim idx As Integer
            Dim i As Integer
            Dim col As Integer
            Dim sCode As String
            Dim colDep As String
            Dim si As ObsaTo.Core.StaffListItem
            Dim val As Single
            Dim lngth As Integer
            Dim r As Integer
            Dim cnt As Integer
            Dim lastCol As Integer

            ' The timesheet's own staff are copied when present; otherwise the full list passed in
            ' is used directly as the lookup list.
            If sMe.Staff.Count > 0 Then
                lngth = sMe.Staff.Count - 1
                For i = 0 To lngth
                    staffList.Items.Add(sMe.Staff(i))
                Next
            Else
                staffList = fullStaff
            End If

            ' Only the start date is walked. r is a shift index on that day and is passed on as
            ' WriteColumnMinutes' dayIndex.
            cnt = sMe.Days(sMe.StartDate).Shifts.Count - 1
            For r = 0 To cnt
                sCode = sMe.Days(sMe.StartDate).Shifts(r).StaffCode
                si = New ObsaTo.Core.StaffListItem
                ' Staff codes that are not found return -1 and their shift is left untouched.
                idx = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(staffList, sCode, True)

                If idx <> -1 Then
                    si = staffList.Items(idx)
                    colDep = ""
                    ' The default department is used only if WriteColumnMinutes has to create a
                    ' new split.
                    colDep = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(si, Cloud.Session.modSession.Username, _comodFiles.GarviDex)

                    lastCol = sMe.PayGroups.Columns.Count - 1
                    For col = 0 To lastCol
                        If sMe.PayGroups.Columns(col).IsManual Then
                            ' val is reset for each column, so a staff member who fails the
                            ' main-site test gets the column cleared instead of keeping an earlier
                            ' value.
                            val = 0
                            If IsMainSiteForStaffListItem(si, Cloud.Session.modSession.Username, _comodFiles.GarviDex) Then
                                ' Defaults are keyed by column name. A name with no entry leaves
                                ' val at zero, which clears the column.
                                If si.DefaultAllows.ContainsKey(myPayGroup.Columns(col).Name) Then
                                    val = si.DefaultAllows(myPayGroup.Columns(col).Name)
                                End If
                            End If
                            WriteColumnMinutes(sMe, sCode, r, col, val, colDep)
                        End If
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' dayIndex selects a shift on the start date, not a day. dblaVal is scaled by 60000 before
        ''' it is stored in MinsNoSpanTimes1000.
        ''' </summary>
        Private Sub WriteColumnMinutes(ByRef at1 As ObsaTo.Core.Timesheet, ByVal staffCode As String, ByVal dayIndex As Integer, ByVal columnIndex As Integer, ByVal dblaVal As Double, ByVal depVal2 As String)
            Dim shift As ObsaTo.Core.Timesheet.Shift
            Dim s As TimeSpan
            Dim minVal As Boolean
            Dim maxKey As Integer
            Dim j0 As Integer
            Dim maxSplit As Integer
            Dim jc As Integer
            Dim maxDay As Integer
            Dim ii As Integer
            Dim d As Date
            Dim d2 As Date
            Dim shiftIdx As Integer
            Dim shiftRef As ObsaTo.Core.Timesheet.Shift
            Dim cnt As Integer
            Dim j As Integer
            Dim i As Integer

            shift = at1.Days(at1.StartDate).Shifts(dayIndex)

            If dblaVal = 0 Then
                ' s is only computed when a split exists; the next test repeats the count check,
                ' so an empty list never reaches s.
                If shift.Splits.Count > 0 Then s = shift.Splits(0).EndTime - shift.Splits(0).StartTime
                ' The delete-or-reset rule applies only to a zero-length first split, which
                ' matches what CreateSplit produces.
                If shift.Splits.Count > 0 AndAlso s.TotalMinutes = 0 Then
                    minVal = True
                    maxKey = shift.Splits(0).TSColumns.Count - 1
                    For i = 0 To maxKey
                        ' TSColumns is read through its Keys, so each j0 is a column key, not a
                        ' position.
                        j0 = shift.Splits(0).TSColumns.Keys(i)
                        If j0 <> columnIndex AndAlso shift.Splits(0).TSColumns(j0).MinsNoSpanTimes1000 <> 0 Then
                            minVal = False
                            Exit For
                        End If
                    Next

                    If minVal Then
                        shift.Splits.RemoveAt(0)
                    Else
                        ' A fresh Column replaces the old one to clear the value while other
                        ' columns keep their minutes.
                        shift.Splits(0).TSColumns(columnIndex) = New ObsaTo.Core.Timesheet.Column()
                    End If
                Else
                    If shift.Splits.Count = 0 Then
                        ' A zero-length split on the start date is added so there is a split 0 to
                        ' hold the value.
                        shift.Splits.Add(CreateSplit(at1.StartDate, depVal2))
                    End If
                    shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 = 0
                End If
            Else
                If shift.Splits.Count = 0 Then
                    shift.Splits.Add(CreateSplit(at1.StartDate, depVal2))
                End If
                ' For example, 2.5 becomes 150000, which is 150 minutes times 1000.
                shift.Splits(0).TSColumns(columnIndex).MinsNoSpanTimes1000 = CLng(dblaVal * 60000)
            End If

            ' Later splits of the same shift have the column zeroed so the value is not counted
            ' twice; only positive values are reset.
            maxSplit = shift.Splits.Count - 1
            For jc = 1 To maxSplit
                If shift.Splits(jc).TSColumns(columnIndex).MinsNoSpanTimes1000 > 0 Then
                    shift.Splits(jc).TSColumns(columnIndex).MinsNoSpanTimes1000 = 0
                End If
            Next
            shift = Nothing

            ' Later days are read by date, StartDate plus ii, for ii from 1 to Days.Count - 1. The
            ' shift is found by staff code because positions can differ between days.
            maxDay = at1.Days.Count - 1
            For ii = 1 To maxDay
                d = at1.StartDate
                d2 = d.AddDays(ii)
                shiftIdx = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(at1.Days(d2), staffCode)
                If shiftIdx <> -1 Then
                    shiftRef = at1.Days(d2).Shifts(shiftIdx)
                    cnt = shiftRef.Splits.Count - 1
                    For j = 0 To cnt
                        If shiftRef.Splits(j).TSColumns(columnIndex).MinsNoSpanTimes1000 > 0 Then
                            shiftRef.Splits(j).TSColumns(columnIndex).MinsNoSpanTimes1000 = 0
                        End If
                    Next
                    shiftRef = Nothing
                End If
            Next

            ' Records that allowances have been written to this timesheet.
            at1.AllowancesSavedAtLeastOnce = True
        End Sub

        ''' <summary>
        ''' Start and end are both midnight of sDate, giving the zero span that the delete-or-reset
        ''' tests look for.
        ''' </summary>
        Private Function CreateSplit(ByVal sDate As Date, ByVal dep As String) As ObsaTo.Core.Timesheet.Split
            Dim sp As New ObsaTo.Core.Timesheet.Split
            sp.StartTime = sDate.Date
            sp.EndTime = sDate.Date
            sp.Department = dep
            Return sp
        End Function

        ''' <summary>
        ''' Removes every span in roots from the splits in df. df is walked backwards so that
        ''' removing index j does not shift indexes still to be visited. A tail appended at the end
        ''' is not revisited for the same root but is checked against later roots.
        ''' </summary>
        Public Sub SubtractRosterSplits(ByRef df As clSplits, ByVal roots As clSplits)
            Dim i As Integer
            Dim j As Integer
            Dim m As clTime
            Dim newSplit As clSplit
            Dim g As Integer

            g = roots.Count - 1
            For i = 0 To g
                For j = df.Count - 1 To 0 Step -1
                    If GetOverlapMinutes(roots(i).Span, df(j).Span) > 0 Then
                        ' The split starts inside the root: it is dropped if it also ends inside,
                        ' otherwise its start is moved to the root's end.
                        If roots(i).Span.Contains(df(j).Span.StartTime, True) Then
                            If roots(i).Span.Contains(df(j).Span.EndTime, True) Then
                                df.RemoveAt(j)
                            Else
                                df(j).Span.StartTime = roots(i).Span.EndTime
                            End If
                        Else
                            ' The split starts before the root, so it is cut at the root's start.
                            ' If its original end lay beyond the root, a clone carries the
                            ' remainder; for example, 08:00 to 17:00 minus 12:00 to 13:00 gives
                            ' 08:00 to 12:00 and 13:00 to 17:00.
                            m = df(j).Span.EndTime
                            df(j).Span.EndTime = roots(i).Span.StartTime
                            If Not roots(i).Span.Contains(m, True) Then
                                newSplit = _comodMain.Clone(Of clSplit)(df(j))
                                newSplit.Span.StartTime = roots(i).Span.EndTime
                                newSplit.Span.EndTime = m
                                df.Add(newSplit)
                            End If
                        End If
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Same subtraction as SubtractRosterSplits, written with explicit time comparisons for
        ''' this list type.
        ''' </summary>
        Public Sub SubtractGroupSplits(ByRef splits As SolriNia.Core.APIIDGroupList(Of SolriNia.Core.Split), ByVal removed As SolriNia.Core.APIIDGroupList(Of SolriNia.Core.Split))
            Dim i As Integer
            Dim j As Integer

            For i = 0 To removed.Count - 1
                For j = splits.Count - 1 To 0 Step -1
                    ' Overlap holds when the removed span covers the split's end or ends inside
                    ' the split. The bounds are inclusive, so a removed span of 06:00 to 08:00
                    ' matches a split of 08:00 to 10:00, whose start is then set to 08:00, leaving
                    ' it unchanged.
                    If (removed(i).EndTime >= splits(j).EndTime AndAlso removed(i).StartTime <= splits(j).EndTime) OrElse (removed(i).EndTime <= splits(j).EndTime AndAlso removed(i).EndTime >= splits(j).StartTime) Then
                        If splits(j).StartTime >= removed(i).StartTime Then
                            If splits(j).EndTime <= removed(i).EndTime Then splits.RemoveAt(j) Else splits(j).StartTime = removed(i).EndTime
                        Else
                            Dim endOf As Date
                            endOf = splits(j).EndTime
                            splits(j).EndTime = removed(i).StartTime
                            If endOf > removed(i).EndTime Then
                                ' The tail piece copies only department and role from the original
                                ' split.
                                Dim newSplit As New SolriNia.Core.Split
                                newSplit.StartTime = removed(i).EndTime
                                newSplit.EndTime = endOf
                                newSplit.Department = splits(j).Department
                                newSplit.Role = splits(j).Role
                                splits.Add(newSplit)
                            End If
                        End If
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Same subtraction and overlap rule as SubtractGroupSplits, applied to the roster split
        ''' list type.
        ''' </summary>
        Public Sub SubtractListSplits(ByRef splits As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split), ByVal removed As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split))
            Dim i As Integer
            Dim j As Integer

            For i = 0 To removed.Count - 1
                For j = splits.Count - 1 To 0 Step -1
                    If (removed(i).EndTime >= splits(j).EndTime AndAlso removed(i).StartTime <= splits(j).EndTime) OrElse (removed(i).EndTime <= splits(j).EndTime AndAlso removed(i).EndTime >= splits(j).StartTime) Then
                        If splits(j).StartTime >= removed(i).StartTime Then
                            If splits(j).EndTime <= removed(i).EndTime Then splits.RemoveAt(j) Else splits(j).StartTime = removed(i).EndTime
                        Else
                            Dim endOf As Date
                            endOf = splits(j).EndTime
                            splits(j).EndTime = removed(i).StartTime
                            If endOf > removed(i).EndTime Then
                                Dim newSplit As New ObsaTo.Core.Roster.Split
                                newSplit.StartTime = removed(i).EndTime
                                newSplit.EndTime = endOf
                                newSplit.Department = splits(j).Department
                                newSplit.Role = splits(j).Role
                                splits.Add(newSplit)
                            End If
                        End If
                    End If
                Next
            Next
        End Sub
    End Module
End Namespace
