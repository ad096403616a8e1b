' Converts legacy v0 clock-time and roster objects into their ObsaTo.Core counterparts and
' rewrites old staff codes as staff IDs with GetStaffIDFromOldCode. Both methods walk the v0 data
' day by day. Each day's items are tied to a real date, found by adding the day's offset to a
' start date, so the v0 day index and the v2 date key stay aligned. The clock-time conversion
' swallows exceptions and returns whatever it has built so far. The roster conversion has no
' handler, so any failure reaches the caller.
Imports ObsaTo.BridaToAPI
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.Staff
Imports WelroDex.ReportingGlobals
Namespace WelroDex
Partial Public Class clsSiteFiles

    Public Function _ConvertV0ClockTimesToV2(ByVal v0ClockTimes As clClockTimes) As ObsaTo.Core.ClockTimes
        Dim c As New clClockTimes

        ' The period covers Days.Count days inclusive from WeekStartDate; for example, 7 days
        ' starting on a Monday give an end date of the following Sunday.
        Dim res As New ObsaTo.Core.ClockTimes(v0ClockTimes.WeekStartDate, v0ClockTimes.WeekStartDate.AddDays(v0ClockTimes.Days.Count - 1))
        ' Any exception here leaves res partly filled, and it is still returned, so the caller
        ' gets no sign that the conversion failed.
        Try

            With res
                .Days = New ObsaTo.Core.ClockTimes.DayList()

                Dim week_start_date As Date = v0ClockTimes.WeekStartDate
                For i = 0 To v0ClockTimes.Days.Count - 1

                    ' Day i of the v0 list maps to WeekStartDate plus i days, and that date
                    ' becomes the key into the v2 DayList.
                    Dim current_day_date As Date = week_start_date.AddDays(i)
                    .Days(current_day_date).Entries = New ObsaTo.Core.APIIDList(Of ObsaTo.Core.ClockTimes.Entry)()
                    For ii = 0 To v0ClockTimes.Days(i).Entries.Count - 1

                        Dim e As New ObsaTo.Core.ClockTimes.Entry()
                        ' Only the staff identity is translated here; every other entry field
                        ' comes from the individual clock times below.
                        e.StaffId = GetStaffIDFromOldCode(v0ClockTimes.Days(i).Entries(ii).StaffCode)
                        e.Times = New ObsaTo.Core.APIIDList(Of ObsaTo.Core.ClockTimes.ClockTime)()
                        For iii = 0 To v0ClockTimes.Days(i).Entries(ii).ClockTimes.Count - 1
                            ' A failing clock time is dropped on its own, and the entry is still
                            ' added with the times that did convert.
                            Try
                                Dim T As New ObsaTo.Core.ClockTimes.ClockTime
                                With T
                                    .ClockedIntoRole = v0ClockTimes.Days(i).Entries(ii).ClockTimes(iii).ClockedIntoRole
                                    .Department = v0ClockTimes.Days(i).Entries(ii).ClockTimes(iii).Department

                                    'Round the GPS location (stored as single, resolving to 6+ decimal places) to five decimal places (11m at the equator)
                                    'Store GPS coordinates as integers in the form: Lat[2 integer places].[5 d.p.]  Long?
                                    'Range for Latitude is 90 to -90. Range of longitude is 180 to -180

                                    .GPSxTimes100000 = CLng(v0ClockTimes.Days(i).Entries(ii).ClockTimes(iii).GPSx * 100000)
                                    .GPSyTimes100000 = CLng(v0ClockTimes.Days(i).Entries(ii).ClockTimes(iii).GPSy * 100000)
                                    .IsAdded = v0ClockTimes.Days(i).Entries(ii).ClockTimes(iii).IsAdded
                                    .IsClockIn = v0ClockTimes.Days(i).Entries(ii).ClockTimes(iii).IsClockIn
                                    .IsMobile = v0ClockTimes.Days(i).Entries(ii).ClockTimes(iii).IsMobile
                                    .IsMobileManual = v0ClockTimes.Days(i).Entries(ii).ClockTimes(iii).IsMobileManual
                                    .LocID = v0ClockTimes.Days(i).Entries(ii).ClockTimes(iii).LocID
                                    .MobileManualLocation = v0ClockTimes.Days(i).Entries(ii).ClockTimes(iii).MobileManualLocation
                                    .MobileTimeDiffMins = v0ClockTimes.Days(i).Entries(ii).ClockTimes(iii).MobileTimeDiffMins

                                    Dim t_hour = MinsToTime(v0ClockTimes.Days(i).Entries(ii).ClockTimes(iii).Time)
                                    ' Time holds minutes from the day's midnight, and AddMinutes
                                    ' carries values of 1440 or more into the next calendar day;
                                    ' for example, 1500 on a Monday gives Tuesday 01:00.
                                    Dim t_full As Date = current_day_date.AddMinutes(v0ClockTimes.Days(i).Entries(ii).ClockTimes(iii).Time)
                                    If (t_hour >= 24) Then
                                        t_hour = t_hour - 24
                                    End If
                                    .Time = t_full
                                End With
                                e.Times.Add(T)
                            Catch ex As Exception
                            End Try
                        Next
                        ' An entry is added even when none of its clock times converted, leaving
                        ' it with an empty Times list.
                        .Days(current_day_date).Entries.Add(e)
                    Next
                    ' This is assigned once per day with the same value. If there are no days, it
                    ' is never set.
                    .SoftwareVersion = v0ClockTimes.SoftwareVersion
                Next
            End With

        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' Builds a roster for Startdate to EndDate inclusive and reads v0Roster.Days by offset from
    ''' Startdate, so the v0 roster must hold at least that many days.
    ''' </summary>
    Public Function _ConvertV0RostertoV2(ByVal v0Roster As clRoster, ByVal Startdate As Date, ByVal EndDate As Date) As ObsaTo.Core.Roster
        Dim res As New ObsaTo.Core.Roster(Startdate, EndDate)
        With res
            .BudgetWages = v0Roster.BudgetWages
            .SoftwareVersion = v0Roster.SoftwareVersion
            .StaffCodeOrder = v0Roster.StaffCodeOrder
            For i = 0 To .StaffCodeOrder.Count - 1
                ' Each old staff code in the order list is overwritten in place with its staff ID.
                .StaffCodeOrder(i) = GetStaffIDFromOldCode(.StaffCodeOrder(i))
            Next
            Dim span = EndDate - Startdate
            ' The day count is the whole-day span plus one, so the 1st to the 7th gives offsets 0
            ' to 6. Equal start and end dates convert a single day.
            For day_offset = 0 To CInt(span.TotalDays + 1) - 1
                Dim local_shift As Long = 1
                Dim v0_day As clRoster.clDay = v0Roster.Days(day_offset)
                Dim Day_Date = Startdate.AddDays(day_offset)
                With .Days(Day_Date)
                    .Published = v0_day.Published
                    ' Each of the four raw lists fills one field of the day's per-department info,
                    ' keyed by department. A later item for the same department overwrites an
                    ' earlier one.
                    For i = 0 To v0_day.rawDeptNotes.Count - 1
                        .DepartmentInfo(v0_day.rawDeptNotes(i).Dept).Notes = v0_day.rawDeptNotes(i).Notes
                    Next
                    For i = 0 To v0_day.rawOverrideActSales.Count - 1
                        .DepartmentInfo(v0_day.rawOverrideActSales(i).Department).OverrideActualSales = v0_day.rawOverrideActSales(i).Sales
                    Next
                    For i = 0 To v0_day.rawProjSales.Count - 1
                        .DepartmentInfo(v0_day.rawProjSales(i).Department).ProjectedSales = v0_day.rawProjSales(i).Sales
                    Next
                    For i = 0 To v0_day.rawChildCount.Count - 1
                        .DepartmentInfo(v0_day.rawChildCount(i).Dept).ChildCount = v0_day.rawChildCount(i).Children
                    Next
                    For row_index = 0 To v0_day.Rows.Count - 1
                        Dim row As clRoster.clRow = v0_day.Rows(row_index)

                        ' Each v0 row becomes one shift, and its splits keep the row's order.
                        Dim shift As New ObsaTo.Core.Roster.Shift()
                        shift.StaffCode = GetStaffIDFromOldCode(row.StaffCode)
                        ' A row with no qualification list produces a shift with no qualifications
                        ' added.
                        If (row.ShiftQualifications IsNot Nothing) Then
                            For q_index = 0 To row.ShiftQualifications.Count - 1
                                shift.Qualifications.Add(row.ShiftQualifications(q_index))
                            Next
                        End If
                        For split_index = 0 To row.Splits.Count - 1
                            Dim v0_split As clRoster.clSplit = row.Splits(split_index)
                            Dim split As New ObsaTo.Core.Roster.Split()
                            ' Span times become full dates on this roster day through ToDate.
                            split.StartTime = v0_split.Span.StartTime.ToDate(Day_Date)
                            split.EndTime = v0_split.Span.EndTime.ToDate(Day_Date)
                            split.Role = v0_split.RoleType
                            split.Department = v0_split.Department
                            ' CType between enum types converts by underlying numeric value, so
                            ' the two end-type enums are matched by number, not by name.
                            split.EndShiftType = CType(v0_split.EndShiftType, ObsaTo.Core.ShiftEndType)
                            ' A row end type other than NORMAL overrides only the last split; with
                            ' three splits, only split_index 2 takes the row's value.
                            If (row.EndOfShiftType <> modEnums.enmSplitEnds.NORMAL AndAlso split_index = row.Splits.Count - 1) Then
                                split.EndShiftType = CType(row.EndOfShiftType, ObsaTo.Core.ShiftEndType)
                            End If
                            shift.Splits.Add(split)
                        Next
                        local_shift += 1
                        .Shifts.Add(shift)
                    Next
                End With
            Next
        End With
        Return res
    End Function
End Class
End Namespace
