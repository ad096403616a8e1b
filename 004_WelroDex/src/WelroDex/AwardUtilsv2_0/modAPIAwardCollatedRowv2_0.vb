' Builds per-staff rows from a two-week timesheet and works out pay quantities on them.
' GetCollatedTimesheetRows gathers each staff code that appears on any shift, and
' GetCollatedTimesheetRow fills fourteen day slots, slot i holding that person's first shift on
' StartDate plus i days. A CollatedTimesheetRow then totals minutes by role, overtime, public
' holiday, department and timesheet column, sums wages, and repairs split departments. Its nested
' Day type holds the timesheet's own Shift object. Overtime marking and public-holiday splitting
' cut one split into two or three and insert the new pieces right after it, and the scans that cut
' walk from the last split back so indices not yet visited stay valid.
Imports ObsaTo.Core
Imports WelroDex.modEnums
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0._Split
Imports WelroDex.TimesheetUtilsv2_0._Shift
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.PayGroupUtilsv2_0

Namespace WelroDex.AwardUtilsv2_0
''' <summary>
''' Holds the free functions that build and search collated rows; all per-row logic lives in the
''' nested CollatedTimesheetRow class below.
''' </summary>
Public Module modAPIAwardCollatedRowv2_0

    ''' <summary>
    ''' Walks day offsets 0 to 13 from FromTimesheet.StartDate, but only as many as Days.Count, so a
    ''' shorter timesheet leaves the later slots empty. For each day it keeps the first shift in
    ''' list order whose StaffCode matches and ignores any later one for the same person that day. A
    ''' staff code with no shifts still gets a row whose fourteen Shift fields are Nothing. The slot
    ''' holds the same shift object as the timesheet, so changes made through the row reach the
    ''' timesheet.
    ''' </summary>
    Public Function GetCollatedTimesheetRow(ByRef FromTimesheet As Timesheet, StaffCode As String) As CollatedTimesheetRow
        Dim i As Integer
        Dim dt As Date
        Dim d As Timesheet.Day
        Dim csr As New CollatedTimesheetRow()
        csr.StaffCode = StaffCode
        ' The fourteen slots are fixed, so days in the timesheet past index 13 are never
        ' collected.
        For i = 0 To 13
            If i < FromTimesheet.Days.Count Then
                With FromTimesheet.Days
                    dt = FromTimesheet.StartDate
                    ' The day list is indexed by date, so offset i maps to StartDate plus i days,
                    ' and slot i of the row always means that calendar day.
                    d = .Item(dt.AddDays(i))
                End With
                For j As Integer = 0 To d.Shifts.Count - 1
                    If d.Shifts(j).StaffCode = StaffCode Then
                        csr.Days(i).Shift = d.Shifts(j)
                        Exit For
                    End If
                Next
                d = Nothing
            End If
        Next
        Return csr
    End Function

    ''' <summary>
    ''' Collects distinct staff codes in the order they are first met while walking
    ''' Days.Items.Values and each day's Shifts, then builds one row per code. Each row build
    ''' rescans all fourteen days, so the cost grows with the number of staff times the number of
    ''' shifts. The result is keyed by staff code.
    ''' </summary>
    Public Function GetCollatedTimesheetRows(ByRef FromTimesheet As Timesheet) As Dictionary(Of String, CollatedTimesheetRow)
        Dim StaffList As New List(Of String)
        For i As Integer = 0 To FromTimesheet.Days.Count - 1
            For j As Integer = 0 To FromTimesheet.Days.Items.Values(i).Shifts.Count - 1
                Dim s = FromTimesheet.Days.Items.Values(i).Shifts(j)
                ' List.Contains is a linear search; it keeps codes in first-seen order at the cost
                ' of rescanning the list for every shift.
                If Not StaffList.Contains(s.StaffCode) Then
                    StaffList.Add(s.StaffCode)
                End If
                s = Nothing
            Next
        Next
        Dim ct As New Dictionary(Of String, CollatedTimesheetRow)
        For i As Integer = 0 To StaffList.Count - 1
            ct(StaffList(i)) = GetCollatedTimesheetRow(FromTimesheet, StaffList(i))
        Next
        Return ct
    End Function

    ''' <summary>
    ''' Linear search returning the index of the first row with a matching StaffCode, or -1 when
    ''' none match or the list is empty.
    ''' </summary>
    Public Function IndexOfCollatedRow(CollatedRows As List(Of CollatedTimesheetRow), StaffCode As String) As Integer
        For i As Integer = 0 To CollatedRows.Count - 1
            If CollatedRows(i).StaffCode = StaffCode Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' One staff member's two weeks: StaffCode plus a fixed array of fourteen Day slots, index 0
    ''' being the timesheet's start date. Most methods loop over all fourteen slots; the ones taking
    ''' DayIndex either stop early at it or touch only it, as noted on each.
    ''' </summary>
    Public Class CollatedTimesheetRow
        Public StaffCode As String
        ''' <summary>
        ''' Always sized 0 to 13 by the constructor, so code indexes it directly without bound
        ''' checks; a slot with no work has a Day whose Shift is Nothing.
        ''' </summary>
        Public Days() As Day

        ''' <summary>
        ''' Counts filled slots, not splits. With no shifts only the staff code is returned;
        ''' otherwise the count is placed between two message-table texts fetched by id. For
        ''' example, shifts on 3 days give StaffCode, the first text, "3", then the second text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim ShiftCount As Integer = 0
            For i As Integer = 0 To 13
                If Days(i).Shift IsNot Nothing Then ShiftCount += 1
            Next
            Return StaffCode & If(ShiftCount > 0, StringResources2.StringTable.GetMessageText(5448) & CStr(ShiftCount) & StringResources2.StringTable.GetMessageText(1013368), "")
        End Function

        Public Sub New(Optional UserSettings As UserSettings = Nothing)
            ' Every slot gets its own Day object so later code can read Days(i).Shift without
            ' first checking Days(i).
            Days = New Day(13) {}
            For i As Integer = 0 To 13
                Days(i) = New Day()
            Next
        End Sub

        ''' <summary>
        ''' Matches on Code and returns the first match's IsNonPayroll; a staff code not in the list
        ''' counts as a payroll entry.
        ''' </summary>
        Public Function IsNonPayrollEntry(StaffList As StaffList) As Boolean
            For i As Integer = 0 To StaffList.Items.Count - 1
                If StaffList.Items(i).Code = StaffCode Then
                    Return StaffList.Items(i).IsNonPayroll
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Builds one RoleMinutes per distinct non-blank role, in first-seen order, adding each
        ''' split's minutes to OTMinutes or NonOTMinutes by its IsOT flag. DayIndex -1 covers all
        ''' fourteen days; any other value covers days 0 through DayIndex inclusive, not that day
        ''' alone. With ForConfirmedDaysOnly the parameter Days, a day list keyed by date, is
        ''' checked for IsConfirmed on StartDate plus i; that parameter hides the field, which is
        ''' why the row's own slots are read through Me.Days.
        ''' </summary>
        Public Function GetRoleMinutes(ForConfirmedDaysOnly As Boolean, StartDate As Date, Days As Timesheet.DayList, Optional DayIndex As Integer = -1) As List(Of RoleMinutes)
            Dim Roles As New List(Of RoleMinutes)
            For i As Integer = 0 To If(DayIndex = -1, 13, DayIndex)
                Dim dt As Date = StartDate.AddDays(i)
                If Not ForConfirmedDaysOnly OrElse Days(dt).IsConfirmed Then
                    If Me.Days(i).Shift IsNot Nothing Then
                        For j As Integer = 0 To Me.Days(i).Shift.Splits.Count - 1
                            Dim s As Timesheet.Split = Me.Days(i).Shift.Splits(j)
                            ' Splits with a blank role are left out here entirely, unlike the
                            ' TotalMinutes properties, which always count them.
                            If s.Role <> "" Then
                                Dim RoleIndex As Integer = -1
                                ' A linear search over the roles found so far; a new role is added
                                ' at the end, so RoleIndex then points at it.
                                For k As Integer = 0 To Roles.Count - 1
                                    If Roles(k).RoleName = s.Role Then
                                        RoleIndex = k
                                        Exit For
                                    End If
                                Next
                                If RoleIndex = -1 Then
                                    Roles.Add(New RoleMinutes(s.Role))
                                    RoleIndex = Roles.Count - 1
                                End If
                                If s.IsOT Then
                                    ' Minutes come from the span between StartTime and EndTime, so
                                    ' a 09:00 to 13:30 split adds 270.
                                    Roles(RoleIndex).OTMinutes += (s.EndTime - s.StartTime).TotalMinutes
                                Else
                                    Roles(RoleIndex).NonOTMinutes += (s.EndTime - s.StartTime).TotalMinutes
                                End If
                            End If
                            s = Nothing
                        Next
                    End If
                End If
            Next
            Return Roles
        End Function

        ''' <summary>
        ''' Totals one role across all fourteen days, split into overtime and non-overtime minutes.
        ''' Passing an empty RoleType matches splits that have no role, because the test is plain
        ''' equality.
        ''' </summary>
        Public Function GetRoleMinutes(RoleType As String) As RoleMinutes
            Dim Minutes As New RoleMinutes(RoleType)
            For i As Integer = 0 To 13
                If Days(i).Shift IsNot Nothing Then
                    For j As Integer = 0 To Days(i).Shift.Splits.Count - 1
                        Dim s As Timesheet.Split = Days(i).Shift.Splits(j)
                        If s.Role = RoleType Then
                            If s.IsOT Then
                                Minutes.OTMinutes += (s.EndTime - s.StartTime).TotalMinutes
                            Else
                                Minutes.NonOTMinutes += (s.EndTime - s.StartTime).TotalMinutes
                            End If
                        End If
                        s = Nothing
                    Next
                End If
            Next
            Return Minutes
        End Function

        ''' <summary>
        ''' Returns the hours that count toward accrual for days 0 through DayIndex, or all fourteen
        ''' when it is -1. Only non-overtime splits count; a blank-role split always counts, and a
        ''' role split counts unless the pay group lists that role with NoHourlyAccrual set, so a
        ''' role not found there still counts. Separately, when AccrualAddTSColIndex is not -1, that
        ''' column's minutes from every split are summed into outTSColMinutesToAdd, which is reset
        ''' to 0 first. For example, 450 qualifying minutes return 7.5.
        ''' </summary>
        Public Function HoursToAccrueOn(payUse As clGroups.clPayGroup, PayGroupName As String, AccrualAddTSColIndex As Integer, ByRef outTSColMinutesToAdd As Single, Optional DayIndex As Integer = -1) As Single
            outTSColMinutesToAdd = 0
            Dim Minutes As Single = 0
            For i As Integer = 0 To If(DayIndex = -1, 13, DayIndex)
                If Days(i).Shift IsNot Nothing Then
                    For j As Integer = 0 To Days(i).Shift.Splits.Count - 1
                        Dim s As Timesheet.Split = Days(i).Shift.Splits(j)
                        If AccrualAddTSColIndex <> -1 Then
                            ' This runs before the overtime test, so overtime splits still add
                            ' their column minutes here.
                            outTSColMinutesToAdd += Days(i).Shift.Splits(j).GetColMinutes(AccrualAddTSColIndex)
                        End If
                        If Not s.IsOT Then
                            If s.Role = "" Then
                                Minutes += (s.EndTime - s.StartTime).TotalMinutes
                            Else
                                Dim RoleIndex As Integer = payUse.IndexOfRole(s.Role, PayGroupName)
                                If RoleIndex = -1 OrElse Not payUse.Roles(RoleIndex).NoHourlyAccrual Then
                                    Minutes += (s.EndTime - s.StartTime).TotalMinutes
                                End If
                            End If
                        End If
                        s = Nothing
                    Next
                End If
            Next
            Return Minutes / 60
        End Function

        ''' <summary>
        ''' Same rules as the overload above, but the role lookup goes through
        ''' modAPIPayGroupv2_0.IndexOfRole on a PayGroup instead of a method on a clPayGroup; a
        ''' change to one overload's rules must be made to both to keep their results equal.
        ''' </summary>
        Public Function HoursToAccrueOn(payUse As PayGroup, PayGroupName As String, AccrualAddTSColIndex As Integer, ByRef outTSColMinutesToAdd As Single, Optional DayIndex As Integer = -1) As Single
            outTSColMinutesToAdd = 0
            Dim Minutes As Single = 0
            For i As Integer = 0 To If(DayIndex = -1, 13, DayIndex)
                If Days(i).Shift IsNot Nothing Then
                    For j As Integer = 0 To Days(i).Shift.Splits.Count - 1
                        Dim s As Timesheet.Split = Days(i).Shift.Splits(j)
                        If AccrualAddTSColIndex <> -1 Then
                            outTSColMinutesToAdd += Days(i).Shift.Splits(j).GetColMinutes(AccrualAddTSColIndex)
                        End If
                        If Not s.IsOT Then
                            If s.Role = "" Then
                                Minutes += (s.EndTime - s.StartTime).TotalMinutes
                            Else
                                Dim RoleIndex As Integer = modAPIPayGroupv2_0.IndexOfRole(payUse, s.Role, PayGroupName)
                                If RoleIndex = -1 OrElse Not payUse.Roles(RoleIndex).NoHourlyAccrual Then
                                    Minutes += (s.EndTime - s.StartTime).TotalMinutes
                                End If
                            End If
                        End If
                        s = Nothing
                    Next
                End If
            Next
            Return Minutes / 60
        End Function

        ''' <summary>
        ''' True as soon as any day has a shift with one or more splits; shifts with an empty split
        ''' list do not count.
        ''' </summary>
        Public Function HasAtLeastOnePaidSplit() As Boolean
            For i As Integer = 0 To 13
                If Days(i).Shift Is Nothing Then
                    Continue For
                ElseIf Days(i).Shift.Splits.Count > 0 Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Passes column index -1 to modAPISplit.ClearPayMinutes for every split on every day that
        ''' has a shift.
        ''' </summary>
        Public Sub ClearPayMinutes()
            For i As Integer = 0 To 13
                If Days(i).Shift Is Nothing Then
                    Continue For
                Else
                    With Days(i).Shift
                        For j As Integer = 0 To .Splits.Count - 1
                            modAPISplit.ClearPayMinutes(.Splits(j), -1)
                        Next
                    End With
                End If
            Next
        End Sub

        ''' <summary>
        ''' Clears one column's pay minutes, or with ClearSpansOnly resets spans and bonus on every
        ''' column of each split instead, in which case ColIndex is not used. DayIndex -1 covers all
        ''' days. AlsoUnmarkOT sets IsOT back to False on each split but leaves the pieces made by
        ''' earlier overtime marking as separate splits.
        ''' </summary>
        Public Sub ClearPayMinutes(ColIndex As Integer, Optional ByVal DayIndex As Integer = -1, Optional ByVal AlsoUnmarkOT As Boolean = False, Optional ByVal ClearSpansOnly As Boolean = False)
            For i As Integer = 0 To 13
                ' Overwriting the loop counter makes the loop handle only DayIndex; the Exit For
                ' at the end stops it before the counter moves on.
                If DayIndex <> -1 Then i = DayIndex
                If Days(i).Shift IsNot Nothing Then
                    With Days(i).Shift
                        For j As Integer = 0 To .Splits.Count - 1
                            If ClearSpansOnly = False Then
                                modAPISplit.ClearPayMinutes(.Splits(j), ColIndex)
                            Else
                                ' Keys are read by position k and then used to look the column up,
                                ' so this works whatever column keys the split holds.
                                For k As Integer = 0 To .Splits(j).TSColumns.Count - 1
                                    Dim thisColIndex As Integer = .Splits(j).TSColumns.Keys(k)
                                    .Splits(j).TSColumns(thisColIndex).Spans = New List(Of Timesheet.Column.Span)
                                    .Splits(j).TSColumns(thisColIndex).BonusCentsTimes1000 = 0
                                Next
                            End If
                            If AlsoUnmarkOT Then
                                .Splits(j).IsOT = False
                            End If
                        Next
                    End With
                End If
                If DayIndex <> -1 Then Exit For
            Next
        End Sub

        ''' <summary>
        ''' Rewrites any split department that the staff member does not hold at SiteCode to their
        ''' first department. Nothing happens when GarviDex reports a centralised payroll bureau and
        ''' this location is that bureau, when departments are switched off, or when StaffCode is
        ''' not found in stfUse. An empty department list on the staff record is first given the
        ''' default department, so that record is changed as well as the splits.
        ''' </summary>
        Public Sub FixInvalidDepartments(SiteCode As String, stfUse As StaffList)
            If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then

            Else
                If GarviDex.DepartmentOption <> enmDeptOptions.NO_DEPARTMENTS Then
                    Dim i As Integer = modAPIStaffv2_0.IndexOf(stfUse, StaffCode, True)
                    If i <> -1 Then
                        Dim staffDepts = stfUse.Items(i).SiteInfo(SiteCode).Departments
                        If staffDepts.Count = 0 Then
                            staffDepts.Add(GetDefaultDepartment(stfUse.Items(i), SiteCode, GarviDex))
                        End If
                        Dim dayIndex As Integer = 0
                        Do While dayIndex <= 13
                            If Days(dayIndex).Shift IsNot Nothing Then
                                For sI As Integer = 0 To Days(dayIndex).Shift.Splits.Count - 1
                                    With Days(dayIndex).Shift.Splits(sI)
                                        If Not staffDepts.Contains(.Department) Then
                                            ' The blank department is assigned only if the staff
                                            ' list is still empty after the add above.
                                            If staffDepts.Count > 0 Then .Department = staffDepts(0) Else .Department = ""
                                        End If
                                    End With
                                Next
                            End If
                            dayIndex += 1
                        Loop
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same steps as the overload above, taking a plain list of staff items with the site code
        ''' second; the staff record is looked up by StaffCode in that list.
        ''' </summary>
        Public Sub FixInvalidDepartments(stfUse As List(Of StaffListItem), SiteCode As String)
            If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then

            Else
                If GarviDex.DepartmentOption <> enmDeptOptions.NO_DEPARTMENTS Then
                    Dim i As Integer = modAPIStaffv2_0.IndexOf(stfUse, StaffCode, True)
                    If i <> -1 Then
                        Dim staffDepts = stfUse(i).SiteInfo(SiteCode).Departments
                        If staffDepts.Count = 0 Then
                            staffDepts.Add(GetDefaultDepartment(stfUse(i), SiteCode, GarviDex))
                        End If
                        Dim dayIndex As Integer = 0
                        Do While dayIndex <= 13
                            If Days(dayIndex).Shift IsNot Nothing Then
                                For sI As Integer = 0 To Days(dayIndex).Shift.Splits.Count - 1
                                    With Days(dayIndex).Shift.Splits(sI)
                                        If Not staffDepts.Contains(.Department) Then
                                            If staffDepts.Count > 0 Then .Department = staffDepts(0) Else .Department = ""
                                        End If
                                    End With
                                Next
                            End If
                            dayIndex += 1
                        Loop
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Given the settings and the staff record directly, so no lookup by code is made.
        ''' IsPayroll True, or departments switched off, leaves every split unchanged; otherwise the
        ''' default-department and rewrite steps match the other overloads.
        ''' </summary>
        Public Sub FixInvalidDepartments(GarviDex As clGarviDexSettings, StaffItem As StaffListItem, SiteCode As String, IsPayroll As Boolean)
            'Get Department Options of staff
            Dim staffDepts As APIUnorderedUniqueList(Of String)
            If Not IsPayroll Then
                If GarviDex.DepartmentOption <> enmDeptOptions.NO_DEPARTMENTS Then
                    staffDepts = StaffItem.SiteInfo(SiteCode).Departments
                    If staffDepts.Count = 0 Then
                        staffDepts.Add(GetDefaultDepartment(StaffItem, SiteCode, GarviDex))
                    End If
                    For i As Integer = 0 To 13
                        If Days(i).Shift IsNot Nothing Then
                            For sI As Integer = 0 To Days(i).Shift.Splits.Count - 1
                                With Days(i).Shift.Splits(sI)
                                    If Not staffDepts.Contains(.Department) Then
                                        If staffDepts.Count > 0 Then .Department = staffDepts(0) Else .Department = ""
                                    End If
                                End With
                            Next
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sums minutes from every column of every split across all fourteen days; an empty
        ''' Department means all departments, otherwise only splits whose Department matches
        ''' exactly. Passing a string selects this overload, passing an integer selects the column
        ''' ones below.
        ''' </summary>
        Public Function GetSplitColumnMinutes(ByVal Department As String) As Single
            Dim Minutes As Single = 0
            For i As Integer = 0 To 13
                Dim thisDay = Days(i)
                If thisDay.Shift Is Nothing Then
                    Continue For
                Else
                    With thisDay.Shift
                        For j As Integer = 0 To .Splits.Count - 1
                            If Department = "" OrElse .Splits(j).Department = Department Then
                                ' GetColMinutes takes a column key, so each position is first
                                ' turned into its key.
                                For ColIndex As Integer = 0 To .Splits(j).TSColumns.Count - 1
                                    Dim thisColIndex As Integer = .Splits(j).TSColumns.Keys(ColIndex)
                                    Minutes += .Splits(j).GetColMinutes(thisColIndex)
                                Next
                            End If
                        Next
                    End With
                End If
            Next
            Return Minutes
        End Function

        ''' <summary>
        ''' Total of one column over all fourteen days, built from the per-day overload.
        ''' </summary>
        Public Function GetSplitColumnMinutes(ColIndex As Integer) As Single
            Dim Minutes As Single = 0
            For i As Integer = 0 To 13
                Minutes += GetSplitColumnMinutes(ColIndex, i)
            Next
            Return Minutes
        End Function

        ''' <summary>
        ''' One column for one day; a day with no shift gives 0. DayIndex must be 0 to 13 or the
        ''' array access throws.
        ''' </summary>
        Public Function GetSplitColumnMinutes(ByVal ColIndex As Integer, ByVal DayIndex As Integer) As Single
            Dim Minutes As Single = 0
            If Days(DayIndex).Shift Is Nothing Then Return Minutes
            With Days(DayIndex).Shift
                For j As Integer = 0 To .Splits.Count - 1
                    Minutes += .Splits(j).GetColMinutes(ColIndex)
                Next
            End With
            Return Minutes
        End Function

        ''' <summary>
        ''' Column minutes from every split on every day, plus every adjustment the timesheet holds
        ''' for this StaffCode. Adjust values are added with their sign, so negative adjustments
        ''' reduce the total.
        ''' </summary>
        Public Function GetSplitColumnMinutesAndAdjustments(Timesheet As Timesheet) As Single
            Dim Minutes As Single = 0
            For i As Integer = 0 To 13
                With Days(i)
                    If .Shift Is Nothing Then
                        Continue For
                    Else
                        With .Shift
                            For j As Integer = 0 To .Splits.Count - 1
                                For ColIndex As Integer = 0 To .Splits(j).TSColumns.Count - 1
                                    Dim thisColIndex As Integer = .Splits(j).TSColumns.Keys(ColIndex)
                                    Minutes += .Splits(j).GetColMinutes(thisColIndex)
                                Next
                            Next
                        End With
                    End If
                End With
            Next
            Dim adjustments As List(Of Timesheet.Adjustment) = Timesheet.Adjustments(StaffCode)
            Dim adjustLast As Integer = adjustments.Count - 1
            For adjustIndex As Integer = 0 To adjustLast
                Minutes += adjustments(adjustIndex).Adjust
            Next
            adjustments = Nothing
            Return Minutes
        End Function

        ''' <summary>
        ''' DayIndex -1 sums all fourteen days, otherwise only that day, using the same
        ''' overwrite-then-exit loop as ClearPayMinutes. Each day's wage is rounded to two decimals
        ''' before it is added, so the total is a sum of rounded daily amounts: days of 10.004 and
        ''' 10.004 give 20.00, while rounding the raw sum 20.008 would give 20.01.
        ''' </summary>
        Public Function GetColumnWage(columnIndex As Integer, ByVal includeDespiteHideOnBudget As Boolean, ByVal columns As List(Of PayGroup.Column), ByVal siteCustomisedAward As CustomisedAward, Optional ByVal DayIndex As Integer = -1, Optional ByVal Department As String = "") As Single
            Dim Wage As Single = 0

            For i As Integer = 0 To 13
                If DayIndex <> -1 Then i = DayIndex
                ' Days(i).GetColumnWage applies the Department filter per split; an empty
                ' Department keeps every split.
                Wage += System.Math.Round(Days(i).GetColumnWage(columnIndex, includeDespiteHideOnBudget, columns, siteCustomisedAward, Department), 2)
                If DayIndex <> -1 Then Exit For
            Next

            Return Wage
        End Function

        ''' <summary>
        ''' Adds each day's department wage from modAPIShift.GetDepartmentWage, with no rounding
        ''' here, unlike GetColumnWage.
        ''' </summary>
        Public Function GetDepartmentWage(department As String, includeDespiteHideInBudget As Boolean, subColumns As List(Of PayGroup.Column), siteCustomisedAward As CustomisedAward) As Single
            Dim wage As Single = 0
            For i As Integer = 0 To 13
                With Days(i)
                    If .Shift IsNot Nothing Then
                        wage += modAPIShift.GetDepartmentWage(.Shift, department, includeDespiteHideInBudget, subColumns, siteCustomisedAward)
                    End If
                End With
            Next
            Return wage
        End Function

        ''' <summary>
        ''' Accumulator for one role; both minute totals start at zero and are added to by
        ''' GetRoleMinutes.
        ''' </summary>
        Public Class RoleMinutes
            Public RoleName As String
            Public NonOTMinutes As Single
            Public OTMinutes As Single

            Public Sub New(RoleName As String)
                Me.RoleName = RoleName
            End Sub
        End Class

        ''' <summary>
        ''' Wraps one day's shift for a single staff member; Shift is Nothing on days without work,
        ''' and the members below treat that as zero or as nothing to do.
        ''' </summary>
        Public Class Day
            Public Shift As Timesheet.Shift

            Public Sub New()
                Shift = Nothing
            End Sub

            ''' <summary>
            ''' Works on a new list filled with Clone of each split, joining neighbours that meet
            ''' end to start and share Department and Role. The scan runs from the last pair back to
            ''' the first, so when 09:00-12:00, 12:00-13:00 and 13:00-17:00 all match, the last
            ''' folds into the middle and the middle then into the first, giving one 09:00-17:00
            ''' split. IsOT and IsPH are not compared, so a joined piece keeps the flags of the
            ''' earlier one.
            ''' </summary>
            Public Function GetMergedSplits(Columns As List(Of PayGroup.Column)) As List(Of Timesheet.Split)
                Dim ShiftSplits As New List(Of Timesheet.Split)
                If Shift IsNot Nothing Then
                    For i As Integer = 0 To Shift.Splits.Count - 1
                        ShiftSplits.Add(Clone(Shift.Splits(i)))
                    Next
                    For i As Integer = ShiftSplits.Count - 1 To 1 Step -1
                        ' Only the earlier piece's EndTime is extended; its StartTime and other
                        ' fields stay as they were.
                        If ShiftSplits(i).StartTime = ShiftSplits(i - 1).EndTime AndAlso ShiftSplits(i).Department = ShiftSplits(i - 1).Department AndAlso ShiftSplits(i).Role = ShiftSplits(i - 1).Role Then
                            ' The earlier piece takes the later one's end time before the later
                            ' piece is removed, so no minutes are lost.
                            ShiftSplits(i - 1).EndTime = ShiftSplits(i).EndTime
                            For j As Integer = 0 To Columns.Count - 1
                                ' Manual-column minutes are added by position j in Columns. This
                                ' assumes the split's column keys line up with that list, and it
                                ' only happens when either split has columns.
                                If Columns(j).IsManual AndAlso (ShiftSplits(i - 1).TSColumns.Count > 0 OrElse ShiftSplits(i).TSColumns.Count > 0) Then ShiftSplits(i - 1).TSColumns(j).MinsNoSpanTimes1000 += ShiftSplits(i).TSColumns(j).MinsNoSpanTimes1000
                            Next
                            ShiftSplits.RemoveAt(i)
                        End If
                    Next
                End If
                Return ShiftSplits
            End Function

            ''' <summary>
            ''' Default property, so day(ColIndex) gives the sum of that column across the day's
            ''' splits, or 0 with no shift.
            ''' </summary>
            Default Public ReadOnly Property SplitColumnMinutes(ColIndex As Integer) As Single
                Get
                    Dim Minutes As Single = 0
                    If Shift IsNot Nothing Then
                        For j As Integer = 0 To Shift.Splits.Count - 1
                            Minutes += Shift.Splits(j).GetColMinutes(ColIndex)
                        Next
                    End If
                    Return Minutes
                End Get
            End Property

            ''' <summary>
            ''' Sums every split's length, all roles and overtime included. Each split's minutes are
            ''' a Double that becomes a whole number as it is added to the Integer total.
            ''' </summary>
            Public ReadOnly Property TotalMinutesInclRoles As Integer
                Get
                    Dim Minutes As Integer = 0
                    If Shift IsNot Nothing Then
                        For j As Integer = 0 To Shift.Splits.Count - 1
                            Dim s As Timesheet.Split = Shift.Splits(j)
                            Minutes += (s.EndTime - s.StartTime).TotalMinutes
                            s = Nothing
                        Next
                    End If
                    Return Minutes
                End Get
            End Property

            ''' <summary>
            ''' Counts splits with no role or with a role in RolesToInclude, and overtime splits
            ''' only when IncludeOverTime is set. Role-less splits never touch RolesToInclude, but
            ''' it must not be Nothing when any split has a role.
            ''' </summary>
            Public ReadOnly Property TotalMinutes(RolesToInclude As List(Of String), IncludeOverTime As Boolean) As Integer
                Get
                    Dim Total As Integer = 0
                    If Shift IsNot Nothing Then
                        For j As Integer = 0 To Shift.Splits.Count - 1
                            Dim s As Timesheet.Split = Shift.Splits(j)
                            If s.Role = "" OrElse RolesToInclude.Contains(s.Role) Then
                                If IncludeOverTime OrElse s.IsOT = False Then
                                    Total += (s.EndTime - s.StartTime).TotalMinutes
                                End If
                            End If
                            s = Nothing
                        Next
                    End If
                    Return Total
                End Get
            End Property

            ''' <summary>
            ''' Adds a department filter to the overload above; an empty Department means any
            ''' department.
            ''' </summary>
            Public ReadOnly Property TotalMinutes(RolesToInclude As List(Of String), Department As String, IncludeOverTime As Boolean) As Integer
                Get
                    Dim Total As Integer = 0
                    If Shift IsNot Nothing Then
                        For j As Integer = 0 To Shift.Splits.Count - 1
                            Dim s As Timesheet.Split = Shift.Splits(j)
                            If s.Role = "" OrElse RolesToInclude.Contains(s.Role) Then
                                If IncludeOverTime OrElse s.IsOT = False Then
                                    If Department = "" OrElse Department = Shift.Splits(j).Department Then
                                        Total += (s.EndTime - s.StartTime).TotalMinutes
                                    End If
                                End If
                            End If
                            s = Nothing
                        Next
                    End If
                    Return Total
                End Get
            End Property

            ''' <summary>
            ''' Department-list version: an empty list means any department, otherwise the split's
            ''' Department must be in it.
            ''' </summary>
            Public ReadOnly Property TotalMinutes(RolesToInclude As List(Of String), Departments As List(Of String), IncludeOverTime As Boolean) As Integer
                Get
                    Dim Total As Integer = 0
                    If Shift IsNot Nothing Then
                        For j As Integer = 0 To Shift.Splits.Count - 1
                            Dim s As Timesheet.Split = Shift.Splits(j)
                            If s.Role = "" OrElse RolesToInclude.Contains(s.Role) Then
                                If IncludeOverTime OrElse s.IsOT = False Then
                                    If Departments.Count = 0 OrElse Departments.Contains(Shift.Splits(j).Department) Then
                                        Total += (s.EndTime - s.StartTime).TotalMinutes
                                    End If
                                End If
                            End If
                            s = Nothing
                        Next
                    End If
                    Return Total
                End Get
            End Property

            ''' <summary>
            ''' Same role and overtime rules as TotalMinutes, counting only splits flagged IsPH.
            ''' </summary>
            Public ReadOnly Property TotalPHMinutes(RolesToInclude As List(Of String), IncludeOverTime As Boolean) As Integer
                Get
                    Dim Total As Integer = 0
                    If Shift IsNot Nothing Then
                        For j As Integer = 0 To Shift.Splits.Count - 1
                            Dim s As Timesheet.Split = Shift.Splits(j)
                            If s.IsPH = True Then
                                If s.Role = "" OrElse RolesToInclude.Contains(s.Role) Then
                                    If IncludeOverTime OrElse s.IsOT = False Then
                                        Total += (s.EndTime - s.StartTime).TotalMinutes
                                    End If
                                End If
                            End If
                            s = Nothing
                        Next
                    End If
                    Return Total
                End Get
            End Property

            ''' <summary>
            ''' Length of all overtime splits, regardless of role.
            ''' </summary>
            Public ReadOnly Property TotalOTMinutes As Integer
                Get
                    Dim Minutes As Integer = 0
                    If Shift IsNot Nothing Then
                        For j As Integer = 0 To Shift.Splits.Count - 1
                            Dim s As Timesheet.Split = Shift.Splits(j)
                            If s.IsOT Then
                                Minutes += (s.EndTime - s.StartTime).TotalMinutes
                            End If
                            s = Nothing
                        Next
                    End If
                    Return Minutes
                End Get
            End Property

            ''' <summary>
            ''' Length of all non-overtime splits, regardless of role.
            ''' </summary>
            Public ReadOnly Property TotalNonOTMinutesInclRoles As Integer
                Get
                    Dim Minutes As Integer = 0
                    If Shift IsNot Nothing Then
                        For j As Integer = 0 To Shift.Splits.Count - 1
                            Dim s As Timesheet.Split = Shift.Splits(j)
                            If s.IsOT = False Then
                                Minutes += (s.EndTime - s.StartTime).TotalMinutes
                            End If
                            s = Nothing
                        Next
                    End If
                    Return Minutes
                End Get
            End Property

            ''' <summary>
            ''' Minutes of splits whose Role equals RoleType exactly; overtime splits are skipped
            ''' unless IncludeRolesInOT is set. An empty RoleType counts the role-less splits.
            ''' </summary>
            Public ReadOnly Property RoleMinutes(RoleType As String, IncludeRolesInOT As Boolean) As Integer
                Get
                    Dim Minutes As Integer = 0
                    If Not Shift Is Nothing Then
                        For j As Integer = 0 To Shift.Splits.Count - 1
                            If Shift.Splits(j).IsOT AndAlso Not IncludeRolesInOT Then Continue For
                            If Shift.Splits(j).Role = RoleType Then
                                Minutes += (Shift.Splits(j).EndTime - Shift.Splits(j).StartTime).TotalMinutes
                            End If
                        Next
                    End If
                    Return Minutes
                End Get
            End Property

            ''' <summary>
            ''' Longest stretch of back-to-back included splits, where included means no role or a
            ''' role in RolesToInclude. A run continues only while a split starts exactly at the
            ''' previous included split's end; an excluded split is skipped without updating
            ''' LastEndTime, so the gap it leaves ends the run. For example 09:00-12:00, 12:00-13:00
            ''' of an excluded role, then 13:00-17:00 gives runs of 180 and 240 and returns 240. A
            ''' single split returns its length or 0.
            ''' </summary>
            Public ReadOnly Property MaxMinutesWithNoBreak(RolesToInclude As List(Of String)) As Long
                Get
                    If Shift IsNot Nothing Then
                        If Shift.Splits.Count = 1 Then
                            If Shift.Splits(0).Role = "" OrElse RolesToInclude.Contains(Shift.Splits(0).Role) Then
                                Return (Shift.Splits(0).EndTime - Shift.Splits(0).StartTime).TotalMinutes
                            Else
                                Return 0
                            End If
                        ElseIf Shift.Splits.Count > 1 Then
                            Dim MaxMinSoFar As Long = 0
                            Dim TotalThisPeriod As Long = 0
                            ' Starting LastEndTime at the first split's start lets the first
                            ' split, when included, extend the empty run.
                            Dim LastEndTime As Date = Shift.Splits(0).StartTime
                            For i As Integer = 0 To Shift.Splits.Count - 1
                                With Shift.Splits(i)
                                    If .Role = "" OrElse RolesToInclude.Contains(.Role) Then
                                        If .StartTime = LastEndTime Then
                                            TotalThisPeriod += (.EndTime - .StartTime).TotalMinutes
                                        Else
                                            ' A gap closes the current run, so its total is
                                            ' compared before the new run starts from this split's
                                            ' length.
                                            If TotalThisPeriod > MaxMinSoFar Then MaxMinSoFar = TotalThisPeriod
                                            TotalThisPeriod = (.EndTime - .StartTime).TotalMinutes
                                        End If
                                        ' Checking after every split records the final run too,
                                        ' which never reaches the gap branch.
                                        If TotalThisPeriod > MaxMinSoFar Then MaxMinSoFar = TotalThisPeriod
                                        LastEndTime = .EndTime
                                    End If
                                End With
                            Next
                            Return MaxMinSoFar
                        End If
                    End If
                    Return 0
                End Get
            End Property

            ''' <summary>
            ''' Adds modAPISplit.GetColumnWage for each split in the given Department, or for every
            ''' split when Department is empty.
            ''' </summary>
            Public Function GetColumnWage(ColIndex As Integer, IncludeDespiteHideOnBudget As Boolean, SubColumns As List(Of PayGroup.Column), siteCustomisedAward As CustomisedAward, Optional Department As String = "") As Single
                Dim Wage As Single = 0
                If Shift IsNot Nothing Then
                    For i As Integer = 0 To Shift.Splits.Count - 1
                        If Department = "" OrElse Shift.Splits(i).Department = Department Then
                            Wage += modAPISplit.GetColumnWage(Shift.Splits(i), ColIndex, IncludeDespiteHideOnBudget, SubColumns, siteCustomisedAward, False)
                        End If
                    Next
                End If
                Return Wage
            End Function

            ''' <summary>
            ''' Cuts split SplitIndex so that Minutes from StartTime are flagged IsPH. Zero minutes,
            ''' no shift, or a split already flagged IsPH do nothing. If Minutes covers the whole
            ''' split it is flagged in place; otherwise the holiday part is taken from the front,
            ''' the back or the middle, giving two or three pieces that keep the original's Role,
            ''' Department, Job, IsOT and ReallocatedFrom but not its Opt inputs. New pieces are
            ''' inserted right after the original, so callers walking the splits must allow for the
            ''' list growing.
            ''' </summary>
            Public Sub SplitShiftIntoPH(SplitIndex As Integer, StartTime As Date, Minutes As Integer)
                If Minutes = 0 Then Exit Sub
                If Shift Is Nothing Then Exit Sub
                Dim SplitWithinHoliday As Timesheet.Split = Shift.Splits(SplitIndex)
                If SplitWithinHoliday.IsPH = False Then
                    If Minutes = (SplitWithinHoliday.EndTime - SplitWithinHoliday.StartTime).TotalMinutes Then
                        SplitWithinHoliday.IsPH = True
                    ElseIf StartTime = SplitWithinHoliday.StartTime Then
                        Dim NonHolidaySplit As New Timesheet.Split
                        NonHolidaySplit.StartTime = StartTime.AddMinutes(Minutes)
                        NonHolidaySplit.EndTime = SplitWithinHoliday.EndTime
                        NonHolidaySplit.Role = SplitWithinHoliday.Role
                        NonHolidaySplit.Department = SplitWithinHoliday.Department
                        NonHolidaySplit.Job = SplitWithinHoliday.Job
                        NonHolidaySplit.IsOT = SplitWithinHoliday.IsOT
                        NonHolidaySplit.ReallocatedFrom = SplitWithinHoliday.ReallocatedFrom

                        SplitWithinHoliday.EndTime = StartTime.AddMinutes(Minutes)
                        SplitWithinHoliday.IsPH = True

                        Shift.Splits.Insert(SplitIndex + 1, NonHolidaySplit)
                    ElseIf StartTime.AddMinutes(Minutes) = SplitWithinHoliday.EndTime Then
                        Dim HolidaySplit As New Timesheet.Split
                        HolidaySplit.StartTime = StartTime
                        HolidaySplit.EndTime = SplitWithinHoliday.EndTime
                        HolidaySplit.Role = SplitWithinHoliday.Role
                        HolidaySplit.Department = SplitWithinHoliday.Department
                        HolidaySplit.Job = SplitWithinHoliday.Job
                        HolidaySplit.IsOT = SplitWithinHoliday.IsOT
                        HolidaySplit.IsPH = True
                        HolidaySplit.ReallocatedFrom = SplitWithinHoliday.ReallocatedFrom

                        SplitWithinHoliday.EndTime = StartTime

                        Shift.Splits.Insert(SplitIndex + 1, HolidaySplit)
                    Else
                        Dim HolidaySplit As New Timesheet.Split
                        HolidaySplit.StartTime = SplitWithinHoliday.StartTime
                        HolidaySplit.EndTime = SplitWithinHoliday.EndTime
                        HolidaySplit.Role = SplitWithinHoliday.Role
                        HolidaySplit.Department = SplitWithinHoliday.Department
                        HolidaySplit.Job = SplitWithinHoliday.Job
                        HolidaySplit.IsOT = SplitWithinHoliday.IsOT
                        HolidaySplit.IsPH = True
                        HolidaySplit.ReallocatedFrom = SplitWithinHoliday.ReallocatedFrom

                        Dim NonHolidaySplit2 As New Timesheet.Split
                        NonHolidaySplit2.StartTime = SplitWithinHoliday.StartTime
                        NonHolidaySplit2.EndTime = SplitWithinHoliday.EndTime
                        NonHolidaySplit2.Role = SplitWithinHoliday.Role
                        NonHolidaySplit2.Department = SplitWithinHoliday.Department
                        NonHolidaySplit2.Job = SplitWithinHoliday.Job
                        NonHolidaySplit2.IsOT = SplitWithinHoliday.IsOT
                        NonHolidaySplit2.ReallocatedFrom = SplitWithinHoliday.ReallocatedFrom

                        HolidaySplit.StartTime = StartTime
                        HolidaySplit.EndTime = StartTime.AddMinutes(Minutes)
                        NonHolidaySplit2.StartTime = StartTime.AddMinutes(Minutes)
                        SplitWithinHoliday.EndTime = StartTime

                        Shift.Splits.Insert(SplitIndex + 1, HolidaySplit)
                        Shift.Splits.Insert(SplitIndex + 2, NonHolidaySplit2)
                    End If
                End If
                SplitWithinHoliday = Nothing
            End Sub

            ''' <summary>
            ''' Works out, and with ActuallyDoMarking applies, the overtime minutes for this day's
            ''' shift under one rule set, returning the count. Steps run in order: span rules, the
            ''' short-gap rule, the starts-after rule, the maximum-minutes rule, then the no-break
            ''' rule. Most steps skip splits already flagged IsOT, so earlier steps limit later
            ''' ones. With ActuallyDoMarking False no split changes and only the count is returned.
            ''' A DayIndex or ShiftIndex of -1 leaves ThisShift Nothing, which skips the short-gap,
            ''' starts-after and maximum-minutes steps.
            ''' </summary>
            Public Function MarkSplitsOT(ContinuedFromYesterday As Boolean, OnDate As Date, ActuallyDoMarking As Boolean, UseSpan As Boolean, TimeType As ApplicTimeType, Span As Period,
                                         MaxMins As Integer, dayShifts As modAPIAwardDailyShiftv2_0.DailyShiftList, DayIndex As Integer, ShiftIndex As Integer, RolesToCount As List(Of String), ByRef outMinutesBeforeTrim As Integer,
                                         AfterMinutesNoBreak As Integer,
                                         UseStartsAfter As Boolean, StartsAfter As Time, SplitsToProcess As enmBreakdownFlag, Split24HrWrapOntoNextDay As Boolean, ProcessNextDayPortionOnly As Boolean,
                                         OnlyCountMinutesFromPreviousDay As Boolean, OnlyUpToEndOfShift As Boolean,
                                         OptAllowLookup As SortedList(Of Long, OptAllowance), MinsBetweenShiftsLessThan As Integer,
                                         LastDay As APIIDList(Of Timesheet.Split)) As Integer
                Dim OTMinutes As Integer = 0
                Dim ThisShift As modAPIAwardDailyShiftv2_0.ShiftStruct = Nothing
                ' ThisShift is the entry from the day-shift list that carries the whole-shift span
                ' and the contained splits used by the later steps.
                If DayIndex <> -1 AndAlso ShiftIndex <> -1 Then
                    ThisShift = dayShifts.Days(DayIndex)(ShiftIndex)
                End If
                'Mark OverTime for times outside specified span
                If UseSpan Then
                    ' Span times are placed on OnDate through ConvertToDateTime. OUTSIDE marks
                    ' after the span end first and before the span start second; the second pass
                    ' skips the pieces the first pass has just flagged.
                    Select Case TimeType
                        Case ApplicTimeType.ALL_DAY
                            ' With OnlyUpToEndOfShift the whole-day rule is limited to the shift's
                            ' own span and does nothing when ThisShift is Nothing.
                            If OnlyUpToEndOfShift Then
                                If ThisShift IsNot Nothing Then OTMinutes = MarkSplitsOTBetween(OnDate, ActuallyDoMarking, ThisShift.EntireShift.StartTime, ThisShift.EntireShift.EndTime, SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly, OptAllowLookup)
                            Else
                                OTMinutes = MarkAllSplitsOT(OnDate, ActuallyDoMarking, SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
                            End If
                        Case ApplicTimeType.BEFORE
                            OTMinutes = MarkSplitsOTBefore(OnDate, ActuallyDoMarking, _Time.modAPITime.ConvertToDateTime(Span.StartTime, OnDate), SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly, OptAllowLookup)
                        Case ApplicTimeType.AFTER
                            OTMinutes = MarkSplitsOTAfter(OnDate, ActuallyDoMarking, _Time.modAPITime.ConvertToDateTime(Span.StartTime, OnDate), SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
                        Case ApplicTimeType.BETWEEN
                            OTMinutes = MarkSplitsOTBetween(OnDate, ActuallyDoMarking, _Time.modAPITime.ConvertToDateTime(Span.StartTime, OnDate), _Time.modAPITime.ConvertToDateTime(Span.EndTime, OnDate), SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly, OptAllowLookup)
                        Case ApplicTimeType.OUTSIDE
                            OTMinutes = MarkSplitsOTAfter(OnDate, ActuallyDoMarking, _Time.modAPITime.ConvertToDateTime(Span.EndTime, OnDate), SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
                            OTMinutes += MarkSplitsOTBefore(OnDate, ActuallyDoMarking, _Time.modAPITime.ConvertToDateTime(Span.StartTime, OnDate), SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly, OptAllowLookup)
                    End Select
                End If

                'Mark OverTime for all shifts less than x minutes between shifts
                If MinsBetweenShiftsLessThan > 0 AndAlso DayIndex <> -1 AndAlso ShiftIndex <> -1 AndAlso ShiftIndex = 0 Then
                    ' Applies only to the first shift of a day. For a later day the gap is
                    ' measured from the end of the previous day's last shift; on day 0 it is
                    ' measured from the end of the last split in LastDay. When both sides have
                    ' positive minutes and the gap is under the limit, every split of this day
                    ' allowed by SplitsToProcess is marked. For example, a previous end of 23:00,
                    ' a start of 07:00 and a limit of 600 give a 480 minute gap, so the day is
                    ' marked. The result is assigned to OTMinutes, replacing any count from the
                    ' span step.
                    If DayIndex > 0 Then
                        ' The previous day must have at least one shift, and both that last shift
                        ' and this one must have positive minutes, or the gap test is skipped.
                        If dayShifts.Days(DayIndex - 1).Count > 0 AndAlso dayShifts.Days(DayIndex - 1)(dayShifts.Days(DayIndex - 1).Count - 1).TotalMinutes > 0 AndAlso dayShifts.Days(DayIndex)(ShiftIndex).TotalMinutes > 0 Then
                            If CInt((dayShifts.Days(DayIndex)(ShiftIndex).EntireShift.StartTime - dayShifts.Days(DayIndex - 1)(dayShifts.Days(DayIndex - 1).Count - 1).EntireShift.EndTime).TotalMinutes) < MinsBetweenShiftsLessThan Then
                                OTMinutes = MarkAllSplitsOT(OnDate, ActuallyDoMarking, SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
                            End If
                        End If
                    Else
                        If LastDay IsNot Nothing AndAlso LastDay.Count > 0 Then
                            If CInt((LastDay(LastDay.Count - 1).EndTime - LastDay(LastDay.Count - 1).StartTime).TotalMinutes) > 0 AndAlso dayShifts.Days(DayIndex)(ShiftIndex).TotalMinutes > 0 Then
                                If CInt((dayShifts.Days(DayIndex)(ShiftIndex).EntireShift.StartTime - LastDay(LastDay.Count - 1).EndTime).TotalMinutes) < MinsBetweenShiftsLessThan Then
                                    OTMinutes = MarkAllSplitsOT(OnDate, ActuallyDoMarking, SplitsToProcess, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
                                End If
                            End If
                        End If
                    End If
                End If

                If ThisShift IsNot Nothing Then
                    ' With ContinuedFromYesterday the shift's start and end are moved back one
                    ' day; these times feed the same-day starts-after check and the search for the
                    ' shift's last split below.
                    Dim StartTime As Date = ThisShift.EntireShift.StartTime.AddDays(If(ContinuedFromYesterday, -1, 0))
                    Dim EndTime As Date = ThisShift.EntireShift.EndTime.AddDays(If(ContinuedFromYesterday, -1, 0))

                    'Split with 'Splits Shift if this shift starts after x time
                    If UseStartsAfter Then
                        ' When the shift starts after StartsAfter on OnDate, its splits inside the
                        ' shift's span are marked by the between rule without wrap handling. A
                        ' shift that began on an earlier date is compared by moving its start
                        ' forward a day and is marked using its original times; a same-day shift
                        ' uses the adjusted times. When ActuallyDoMarking is False the count so
                        ' far is dropped and only this step's minutes are kept; in a marking run
                        ' they are added.
                        Dim tempDate As Date = _Time.modAPITime.ConvertToDateTime(StartsAfter, OnDate)
                        If ThisShift.EntireShift.StartTime.Date < OnDate.Date Then
                            If ThisShift.EntireShift.StartTime.AddDays(1) > tempDate Then OTMinutes = If(ActuallyDoMarking, OTMinutes, 0) + MarkSplitsOTBetween(OnDate, ActuallyDoMarking, ThisShift.EntireShift.StartTime, ThisShift.EntireShift.EndTime, SplitsToProcess, False, False, OptAllowLookup)
                        ElseIf ThisShift.EntireShift.StartTime > tempDate Then
                            OTMinutes = If(ActuallyDoMarking, OTMinutes, 0) + MarkSplitsOTBetween(OnDate, ActuallyDoMarking, StartTime, EndTime, SplitsToProcess, False, False, OptAllowLookup)
                        End If
                    End If

                    ' MaxMins -1 switches this rule off. ShiftHours holds minutes: with
                    ' Split24HrWrapOntoNextDay it is summed from MinutesAfter or MinutesBefore of
                    ' each contained split against next midnight, otherwise it comes from the
                    ' day-shift entry for RolesToCount, only the previous-day part when
                    ' OnlyCountMinutesFromPreviousDay is set. The overtime already found is then
                    ' taken off. That value is also returned through outMinutesBeforeTrim, which
                    ' is set only when this step runs.
                    If MaxMins > -1 Then
                        Dim ShiftHours As Integer
                        If Split24HrWrapOntoNextDay Then
                            If ProcessNextDayPortionOnly Then
                                For i As Integer = 0 To ThisShift.ContainedSplits.Count - 1
                                    ShiftHours += MinutesAfter(ThisShift.ContainedSplits(i).StartTime, ThisShift.ContainedSplits(i).EndTime, OnDate.AddDays(1).Date)
                                Next
                                ShiftHours -= OTMinutes
                            Else
                                For i As Integer = 0 To ThisShift.ContainedSplits.Count - 1
                                    ShiftHours += MinutesBefore(ThisShift.ContainedSplits(i).StartTime, ThisShift.ContainedSplits(i).EndTime, OnDate.AddDays(1).Date)
                                Next
                                ShiftHours -= OTMinutes
                            End If
                        Else
                            ShiftHours = (If(OnlyCountMinutesFromPreviousDay, ThisShift.MinutesFromPreviousDay(RolesToCount), ThisShift(RolesToCount))) - OTMinutes
                        End If
                        outMinutesBeforeTrim = ShiftHours
                        ' The excess over MaxMins is added to the count and, when marking, taken
                        ' from the end of the shift backwards. For example, 600 counted minutes
                        ' against a limit of 480 add 120 and mark the last 120 eligible minutes.
                        If ShiftHours > MaxMins Then
                            OTMinutes += ShiftHours - MaxMins
                            If ActuallyDoMarking Then
                                Dim IndexOfLastSplitInShift As Integer = -9999
                                If Shift IsNot Nothing Then
                                    ' The scan runs from last to first and keeps overwriting, so
                                    ' the lowest index whose EndTime equals the shift end is used;
                                    ' if none matches, -9999 makes MarkLastMinutesOT start from
                                    ' the last split.
                                    For i As Integer = Shift.Splits.Count - 1 To 0 Step -1
                                        If Shift.Splits(i).EndTime = EndTime Then IndexOfLastSplitInShift = i
                                    Next
                                End If
                                MarkLastMinutesOT(ShiftHours - MaxMins, RolesToCount, SplitsToProcess, OptAllowLookup, IndexOfLastSplitInShift)
                            End If
                        End If
                    End If
                End If

                'mark as OverTime if no break has been taken after the x time
                If AfterMinutesNoBreak > 0 AndAlso Shift IsNot Nothing Then
                    ' Any non-overtime split longer than AfterMinutesNoBreak has its tail beyond
                    ' that length marked. A 09:00-15:00 split with a limit of 300 gives 60
                    ' minutes, cut off as a 14:00-15:00 overtime piece. The backward scan keeps
                    ' the piece inserted after split i from being visited again.
                    For i As Integer = Shift.Splits.Count - 1 To 0 Step -1
                        If Shift.Splits(i).IsOT = False Then
                            Dim MinsAfterNoBreak As Integer = (Shift.Splits(i).EndTime - Shift.Splits(i).StartTime).TotalMinutes - AfterMinutesNoBreak
                            If MinsAfterNoBreak > 0 Then
                                OTMinutes += MinsAfterNoBreak
                                If ActuallyDoMarking Then
                                    SplitShiftToMarkAsOT(i, MinsAfterNoBreak, True, OptAllowLookup)
                                End If
                            End If
                        End If
                    Next
                End If

                Return OTMinutes
            End Function

            ''' <summary>
            ''' Marks whole splits, or their part on one calendar day, as overtime and returns the
            ''' minutes, subject to SplitsToProcess. Splits already flagged IsOT are flagged and
            ''' counted like any other here. Without Split24HrWrapOntoNextDay every eligible split
            ''' counts in full. With it, next-day-only mode takes splits starting at or after next
            ''' midnight in full and the after-midnight part of a split crossing it; this-day mode
            ''' takes splits ending by next midnight in full and the before-midnight part of a
            ''' crossing split.
            ''' </summary>
            Public Function MarkAllSplitsOT(OnDate As Date, ActuallyDoMarking As Boolean, SplitsToProcess As enmBreakdownFlag, Split24HrWrapOntoNextDay As Boolean, ProcessNextDayPortionOnly As Boolean) As Integer
                Dim NextDayOTMinutes As Integer = 0
                If Shift Is Nothing Then Return 0
                For i As Integer = 0 To Shift.Splits.Count - 1
                    If IncludeInSplitsToProcess(Shift.Splits(i).IsPH, SplitsToProcess) Then
                        If Split24HrWrapOntoNextDay Then
                            If ProcessNextDayPortionOnly Then
                                If Shift.Splits(i).StartTime >= OnDate.AddDays(1).Date Then
                                    If ActuallyDoMarking Then
                                        Shift.Splits(i).IsOT = True
                                    End If
                                    NextDayOTMinutes += (Shift.Splits(i).EndTime - Shift.Splits(i).StartTime).TotalMinutes
                                ElseIf Shift.Splits(i).EndTime > OnDate.AddDays(1).Date Then
                                    ' The split is cut so its last NextDayOverlap minutes become
                                    ' overtime, starting that many minutes before its end.
                                    Dim NextDayOverlap As Integer = modAPITimesheetv2_0.OverlapMinutes(Shift.Splits(i).StartTime, Shift.Splits(i).EndTime, OnDate.AddDays(1).Date, OnDate.AddDays(2).Date)
                                    If NextDayOverlap > 0 Then
                                        NextDayOTMinutes += NextDayOverlap
                                        If ActuallyDoMarking Then
                                            SplitShiftToMarkAsOT(i, Shift.Splits(i).EndTime.AddMinutes(-NextDayOverlap), NextDayOverlap)
                                        End If
                                    End If
                                End If
                            Else
                                If Shift.Splits(i).StartTime < OnDate.AddDays(1).Date Then
                                    If Shift.Splits(i).EndTime > OnDate.AddDays(1).Date Then
                                        Dim NextDayOverlap As Integer = modAPITimesheetv2_0.OverlapMinutes(Shift.Splits(i).StartTime, Shift.Splits(i).EndTime, OnDate.AddDays(1).Date, OnDate.AddDays(2).Date)
                                        If NextDayOverlap > 0 Then
                                            ' For a 22:00-02:00 split with NextDayOverlap of 120,
                                            ' ThisDayMinutes is 240 less 120, so 120 minutes are
                                            ' marked from 22:00 and 00:00-02:00 stays ordinary.
                                            Dim ThisDayMinutes As Integer = (Shift.Splits(i).EndTime - Shift.Splits(i).StartTime).TotalMinutes - NextDayOverlap
                                            NextDayOTMinutes += ThisDayMinutes
                                            If ActuallyDoMarking Then
                                                SplitShiftToMarkAsOT(i, Shift.Splits(i).StartTime, ThisDayMinutes)
                                            End If
                                        End If
                                    Else
                                        If ActuallyDoMarking Then
                                            Shift.Splits(i).IsOT = True
                                        End If
                                        NextDayOTMinutes += (Shift.Splits(i).EndTime - Shift.Splits(i).StartTime).TotalMinutes
                                    End If
                                End If
                            End If
                        Else
                            If ActuallyDoMarking Then
                                Shift.Splits(i).IsOT = True
                            End If
                            NextDayOTMinutes += (Shift.Splits(i).EndTime - Shift.Splits(i).StartTime).TotalMinutes
                        End If
                    End If
                Next
                Return NextDayOTMinutes
            End Function

            ''' <summary>
            ''' PH_SPLITS_ONLY keeps public-holiday splits, NON_PH_SPLITS_ONLY keeps the rest, and
            ''' any other flag value keeps every split.
            ''' </summary>
            Private Function IncludeInSplitsToProcess(IsPH As Boolean, SplitsToProcess As enmBreakdownFlag) As Boolean
                Dim Include As Boolean
                Select Case SplitsToProcess
                    Case enmBreakdownFlag.PH_SPLITS_ONLY
                        Include = IsPH
                    Case enmBreakdownFlag.NON_PH_SPLITS_ONLY
                        Include = Not IsPH
                    Case Else
                        Include = True
                End Select
                Return Include
            End Function

            ''' <summary>
            ''' Marks the leading part of each eligible non-overtime split, its length given by
            ''' MinutesBefore against MaximumTime, using the left-hand cut so the overtime piece
            ''' stays at index i and the ordinary remainder follows it. In next-day-only wrap mode,
            ''' splits starting after next midnight are compared with MaximumTime one day later, and
            ''' a split crossing midnight has its overlap from midnight to that later time marked
            ''' starting at midnight. The backward scan keeps inserted pieces from being revisited.
            ''' </summary>
            Private Function MarkSplitsOTBefore(OnDate As Date, ActuallyDoMarking As Boolean, MaximumTime As Date, SplitsToProcess As enmBreakdownFlag, Split24HrWrapOntoNextDay As Boolean, ProcessNextDayPortionOnly As Boolean, OptAllowLookup As SortedList(Of Long, OptAllowance)) As Integer
                Dim InMaximumTimeOTMinutes As Integer = 0
                If Shift Is Nothing Then Return 0
                For i As Integer = Shift.Splits.Count - 1 To 0 Step -1
                    Dim s = Shift.Splits(i)
                    If Not s.IsOT AndAlso IncludeInSplitsToProcess(s.IsPH, SplitsToProcess) Then
                        If Split24HrWrapOntoNextDay AndAlso ProcessNextDayPortionOnly Then
                            If s.StartTime >= OnDate.AddDays(1).Date Then
                                Dim InMaximumTimeMinutes As Integer = MinutesBefore(s.StartTime, s.EndTime, MaximumTime.AddDays(1))
                                If InMaximumTimeMinutes > 0 Then
                                    InMaximumTimeOTMinutes += InMaximumTimeMinutes
                                    If ActuallyDoMarking Then
                                        SplitShiftToMarkAsOT(i, InMaximumTimeMinutes, False, OptAllowLookup)
                                    End If
                                End If
                            ElseIf s.EndTime > OnDate.AddDays(1).Date Then
                                Dim InMaximumTimeMinutes As Integer = modAPITimesheetv2_0.OverlapMinutes(s.StartTime, s.EndTime, OnDate.AddDays(1).Date, MaximumTime.AddDays(1))
                                If InMaximumTimeMinutes > 0 Then
                                    InMaximumTimeOTMinutes += InMaximumTimeMinutes
                                    If ActuallyDoMarking Then
                                        SplitShiftToMarkAsOT(i, OnDate.AddDays(1).Date, InMaximumTimeMinutes)
                                    End If
                                End If
                            End If
                        Else
                            Dim InMaximumTimeMinutes As Integer = MinutesBefore(s.StartTime, s.EndTime, MaximumTime)
                            If InMaximumTimeMinutes > 0 Then
                                InMaximumTimeOTMinutes += InMaximumTimeMinutes
                                If ActuallyDoMarking Then
                                    SplitShiftToMarkAsOT(i, InMaximumTimeMinutes, False, OptAllowLookup)
                                End If
                            End If
                        End If
                    End If
                    s = Nothing
                Next
                Return InMaximumTimeOTMinutes
            End Function

            ''' <summary>
            ''' Marks the trailing part of each eligible split from MinimumTime on. Outside wrap
            ''' mode the count is MinutesAfter against MinimumTime, marked from MinimumTime. In
            ''' next-day-only mode MinimumTime moves a day later. In this-day mode splits starting
            ''' at or after next midnight are left alone, and for a split crossing midnight the
            ''' next-day overlap is taken off: ThisDayMinutes of 180 less an overlap of 120 marks 60
            ''' minutes from the later of the split start and MinimumTime.
            ''' </summary>
            Private Function MarkSplitsOTAfter(OnDate As Date, ActuallyDoMarking As Boolean, MinimumTime As Date, SplitsToProcess As enmBreakdownFlag, Split24HrWrapOntoNextDay As Boolean, ProcessNextDayPortionOnly As Boolean) As Integer
                Dim InMinimumTimeOTMinutes As Integer = 0
                If Shift Is Nothing Then Return 0
                For i As Integer = Shift.Splits.Count - 1 To 0 Step -1
                    Dim s = Shift.Splits(i)
                    If Not s.IsOT AndAlso IncludeInSplitsToProcess(s.IsPH, SplitsToProcess) Then
                        If Split24HrWrapOntoNextDay Then
                            If ProcessNextDayPortionOnly Then
                                Dim NextDayMinutes As Integer = MinutesAfter(s.StartTime, s.EndTime, MinimumTime.AddDays(1))
                                If NextDayMinutes > 0 Then
                                    InMinimumTimeOTMinutes += NextDayMinutes
                                    If ActuallyDoMarking Then
                                        SplitShiftToMarkAsOT(i, MinimumTime.AddDays(1), NextDayMinutes)
                                    End If
                                End If
                            ElseIf s.StartTime < OnDate.AddDays(1).Date Then
                                If s.EndTime > OnDate.AddDays(1).Date Then
                                    Dim ThisDayMinutes As Integer = MinutesAfter(s.StartTime, s.EndTime, MinimumTime)
                                    Dim NextDayOverlap As Integer = modAPITimesheetv2_0.OverlapMinutes(s.StartTime, s.EndTime, OnDate.AddDays(1).Date, OnDate.AddDays(2).Date)
                                    If NextDayOverlap > 0 Then ThisDayMinutes -= NextDayOverlap
                                    If ThisDayMinutes > 0 Then
                                        InMinimumTimeOTMinutes += ThisDayMinutes
                                        If ActuallyDoMarking Then
                                            SplitShiftToMarkAsOT(i, If(s.StartTime > MinimumTime, s.StartTime, MinimumTime), ThisDayMinutes)
                                        End If
                                    End If
                                Else
                                    Dim InMinimumTimeMinutes As Integer = MinutesAfter(s.StartTime, s.EndTime, MinimumTime)
                                    If InMinimumTimeMinutes > 0 Then
                                        InMinimumTimeOTMinutes += InMinimumTimeMinutes
                                        If ActuallyDoMarking Then
                                            SplitShiftToMarkAsOT(i, MinimumTime, InMinimumTimeMinutes)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            Dim InMinimumTimeMinutes As Integer = MinutesAfter(s.StartTime, s.EndTime, MinimumTime)
                            If InMinimumTimeMinutes > 0 Then
                                InMinimumTimeOTMinutes += InMinimumTimeMinutes
                                If ActuallyDoMarking Then
                                    SplitShiftToMarkAsOT(i, MinimumTime, InMinimumTimeMinutes)
                                End If
                            End If
                        End If
                    End If
                    s = Nothing
                Next
                Return InMinimumTimeOTMinutes
            End Function

            ''' <summary>
            ''' Marks the part of each eligible split inside the window MinimumTime to MaximumTime,
            ''' starting at the later of the split start and MinimumTime. In next-day-only wrap mode
            ''' the window is ignored and the split's overlap with the next calendar day is marked
            ''' as its tail. In this-day mode, for a 20:00-04:00 split and a 22:00 to 06:00 window,
            ''' the window overlap of 360 less the 240 after midnight leaves 120, marked from 22:00.
            ''' </summary>
            Private Function MarkSplitsOTBetween(OnDate As Date, ActuallyDoMarking As Boolean, MinimumTime As Date, MaximumTime As Date, SplitsToProcess As enmBreakdownFlag, Split24HrWrapOntoNextDay As Boolean, ProcessNextDayPortionOnly As Boolean, OptAllowLookup As SortedList(Of Long, OptAllowance)) As Integer
                Dim InMinimumTimeOTMinutes As Integer = 0
                If Shift IsNot Nothing Then
                    For i As Integer = Shift.Splits.Count - 1 To 0 Step -1
                        Dim s = Shift.Splits(i)
                        If Not s.IsOT AndAlso IncludeInSplitsToProcess(s.IsPH, SplitsToProcess) Then
                            If Split24HrWrapOntoNextDay Then
                                Dim NextDayMinutes As Integer = modAPITimesheetv2_0.OverlapMinutes(s.StartTime, s.EndTime, OnDate.AddDays(1).Date, OnDate.AddDays(2).Date)
                                If ProcessNextDayPortionOnly Then
                                    If NextDayMinutes > 0 Then
                                        InMinimumTimeOTMinutes += NextDayMinutes
                                        If ActuallyDoMarking Then
                                            SplitShiftToMarkAsOT(i, NextDayMinutes, True, OptAllowLookup)
                                        End If
                                    End If
                                Else
                                    Dim InMinimumTimeMinutes As Integer = modAPITimesheetv2_0.OverlapMinutes(s.StartTime, s.EndTime, MinimumTime, MaximumTime)
                                    ' In this-day mode, the part of the window overlap past
                                    ' midnight is taken off.
                                    If NextDayMinutes > 0 AndAlso MaximumTime > OnDate.AddDays(1).Date Then InMinimumTimeMinutes -= modAPITimesheetv2_0.OverlapMinutes(s.StartTime, s.EndTime, OnDate.AddDays(1).Date, MaximumTime)
                                    If InMinimumTimeMinutes > 0 Then
                                        Dim InMinimumTimeMinutesStart As Date = MinimumTime
                                        If s.StartTime > InMinimumTimeMinutesStart Then InMinimumTimeMinutesStart = s.StartTime
                                        InMinimumTimeOTMinutes += InMinimumTimeMinutes
                                        If ActuallyDoMarking Then
                                            SplitShiftToMarkAsOT(i, InMinimumTimeMinutesStart, InMinimumTimeMinutes)
                                        End If
                                    End If
                                End If
                            Else
                                Dim InMinimumTimeMinutes As Integer = modAPITimesheetv2_0.OverlapMinutes(s.StartTime, s.EndTime, MinimumTime, MaximumTime)
                                If InMinimumTimeMinutes > 0 Then
                                    Dim InMinimumTimeMinutesStart As Date = MinimumTime
                                    If s.StartTime > InMinimumTimeMinutesStart Then InMinimumTimeMinutesStart = s.StartTime
                                    InMinimumTimeOTMinutes += InMinimumTimeMinutes
                                    If ActuallyDoMarking Then
                                        SplitShiftToMarkAsOT(i, InMinimumTimeMinutesStart, InMinimumTimeMinutes)
                                    End If
                                End If
                            End If
                        End If
                        s = Nothing
                    Next
                End If
                Return InMinimumTimeOTMinutes
            End Function

            ''' <summary>
            ''' Marks NumMinutes as overtime from the end of the shift backwards, starting at
            ''' WorkBackFromIndex, where -9999 means the last split. Splits already overtime, with a
            ''' role not in RolesToMark, or excluded by SplitsToProcess are skipped. Whole splits
            ''' are flagged while the remainder exceeds them; the split where it fits has its last
            ''' MinutesOT minutes cut off and the method ends. With 90 minutes and eligible splits
            ''' of 60 then 120 going back, the 60 is flagged whole and 30 are cut from the 120. If
            ''' eligible splits run out first, the rest stays unmarked.
            ''' </summary>
            Public Sub MarkLastMinutesOT(NumMinutes As Integer, RolesToMark As List(Of String), SplitsToProcess As enmBreakdownFlag, OptAllowLookup As SortedList(Of Long, OptAllowance), Optional ByVal WorkBackFromIndex As Integer = -9999)
                If NumMinutes > 0 AndAlso Shift IsNot Nothing Then
                    Dim MinutesSoFar As Integer = 0
                    If WorkBackFromIndex = -9999 Then WorkBackFromIndex = Shift.Splits.Count - 1
                    For i As Integer = WorkBackFromIndex To 0 Step -1
                        Dim s = Shift.Splits(i)
                        ' Skipped splits add nothing to MinutesSoFar, so they neither absorb nor
                        ' shift the remainder.
                        If s.IsOT Then Continue For
                        If Not s.Role = "" AndAlso Not RolesToMark.Contains(s.Role) Then Continue For
                        If Not IncludeInSplitsToProcess(s.IsPH, SplitsToProcess) Then Continue For
                        Dim SplitMinutes As Integer = (s.EndTime - s.StartTime).TotalMinutes
                        Dim MinutesOT As Integer = NumMinutes - MinutesSoFar
                        MinutesSoFar += SplitMinutes
                        If MinutesOT > SplitMinutes Then
                            s.IsOT = True
                        Else
                            SplitShiftToMarkAsOT(i, MinutesOT, True, OptAllowLookup)
                            Exit Sub
                        End If
                    Next
                End If
            End Sub

            ''' <summary>
            ''' Cuts split SplitIndex so Minutes of it become overtime. A length equal to the whole
            ''' split flags it in place, checked before the IsOT test. AfterOrBefore True cuts the
            ''' overtime from the end as a new split; False keeps the overtime at the front in the
            ''' original and moves the ordinary remainder to a new split. Opt inputs found in
            ''' OptAllowLookup get a counterpart on the new piece: duration-type values are divided
            ''' by minutes between the pieces, others start at 0. For 09:00-17:00, 60 minutes and
            ''' True, the pieces are 09:00-16:00 and overtime 16:00-17:00, with duration values 420
            ''' and 60.
            ''' </summary>
            Private Sub SplitShiftToMarkAsOT(SplitIndex As Integer, Minutes As Integer, AfterOrBefore As Boolean, OptAllowLookup As SortedList(Of Long, OptAllowance))
                'Mark all as OT (e.g. sunday shifts are all paid as ot)
                If Minutes = (Shift.Splits(SplitIndex).EndTime - Shift.Splits(SplitIndex).StartTime).TotalMinutes Then
                    Shift.Splits(SplitIndex).IsOT = True
                    Exit Sub
                End If

                ' Reached only for a partial cut; a split already overtime is left whole, since
                ' all its minutes are overtime.
                If Shift.Splits(SplitIndex).IsOT Then Exit Sub 'Already an OT split
                Dim SplitWithinOTHours As Timesheet.Split = Shift.Splits(SplitIndex)
                If AfterOrBefore Then
                    Dim OTSplit As New Timesheet.Split

                    'Right Rule method...
                    OTSplit.StartTime = SplitWithinOTHours.EndTime.AddMinutes(-Minutes)
                    OTSplit.EndTime = SplitWithinOTHours.EndTime
                    OTSplit.Role = SplitWithinOTHours.Role
                    OTSplit.Department = SplitWithinOTHours.Department
                    OTSplit.Job = SplitWithinOTHours.Job
                    OTSplit.IsOT = True
                    OTSplit.IsPH = SplitWithinOTHours.IsPH
                    OTSplit.ReallocatedFrom = SplitWithinOTHours.ReallocatedFrom

                    ' The original is shortened only after the overtime piece has taken its end
                    ' time, and before the duration values are worked out from both pieces.
                    SplitWithinOTHours.EndTime = SplitWithinOTHours.EndTime.AddMinutes(-Minutes)
                    OTSplit.Opt = New List(Of OptAllowance.Input)
                    ' Without an Opt list or lookup the new piece keeps an empty Opt list rather
                    ' than Nothing.
                    If SplitWithinOTHours.Opt IsNot Nothing AndAlso OptAllowLookup IsNot Nothing Then
                        For i As Integer = 0 To SplitWithinOTHours.Opt.Count - 1
                            ' An entry whose allowance from the lookup is Nothing gets no
                            ' counterpart on the new piece.
                            Dim OptAllowAugment As OptAllowance = OptAllowLookup.Item(SplitWithinOTHours.Opt(i).OptId)
                            If OptAllowAugment IsNot Nothing Then
                                Dim newOpt As New OptAllowance.Input
                                newOpt.OptId = SplitWithinOTHours.Opt(i).OptId
                                newOpt.Val = 0
                                If OptAllowAugment.Ptype = AllowancePromptType.Duration Then
                                    newOpt.Val = (OTSplit.EndTime - OTSplit.StartTime).TotalMinutes
                                    SplitWithinOTHours.Opt(i).Val = (SplitWithinOTHours.EndTime - SplitWithinOTHours.StartTime).TotalMinutes
                                End If
                                OTSplit.Opt.Add(newOpt)
                            End If
                        Next
                    End If

                    Shift.Splits.Insert(SplitIndex + 1, OTSplit)
                Else
                    Dim NonOTSplit As New Timesheet.Split

                    'Left rule method...
                    NonOTSplit.StartTime = SplitWithinOTHours.StartTime.AddMinutes(Minutes)
                    NonOTSplit.EndTime = SplitWithinOTHours.EndTime
                    NonOTSplit.Role = SplitWithinOTHours.Role
                    NonOTSplit.Department = SplitWithinOTHours.Department
                    NonOTSplit.Job = SplitWithinOTHours.Job
                    NonOTSplit.IsOT = False
                    NonOTSplit.IsPH = SplitWithinOTHours.IsPH

                    NonOTSplit.Opt = New List(Of OptAllowance.Input)
                    If SplitWithinOTHours.Opt IsNot Nothing AndAlso OptAllowLookup IsNot Nothing Then
                        For i As Integer = 0 To SplitWithinOTHours.Opt.Count - 1
                            Dim OptAllowAugment As OptAllowance = OptAllowLookup.Item(SplitWithinOTHours.Opt(i).OptId)
                            If OptAllowAugment IsNot Nothing Then
                                Dim newOpt As New OptAllowance.Input
                                newOpt.OptId = SplitWithinOTHours.Opt(i).OptId
                                newOpt.Val = 0
                                If OptAllowAugment.Ptype = AllowancePromptType.Duration Then
                                    newOpt.Val = (NonOTSplit.EndTime - NonOTSplit.StartTime).TotalMinutes
                                    SplitWithinOTHours.Opt(i).Val = (NonOTSplit.StartTime - SplitWithinOTHours.StartTime).TotalMinutes
                                End If
                                NonOTSplit.Opt.Add(newOpt)
                            End If
                        Next
                    End If

                    NonOTSplit.ReallocatedFrom = SplitWithinOTHours.ReallocatedFrom

                    ' Shortening happens after NonOTSplit copied the old end time, so the two
                    ' pieces meet exactly at StartTime plus Minutes.
                    SplitWithinOTHours.EndTime = SplitWithinOTHours.StartTime.AddMinutes(Minutes)
                    SplitWithinOTHours.IsOT = True
                    Shift.Splits.Insert(SplitIndex + 1, NonOTSplit)
                End If
                SplitWithinOTHours = Nothing
            End Sub

            ''' <summary>
            ''' Cuts split SplitIndex so the Minutes from StartTime are overtime, handling a whole
            ''' split, a front piece, a back piece or a middle piece in the same way as
            ''' SplitShiftIntoPH. A split already overtime, or zero minutes, does nothing. New
            ''' pieces copy Role, Department, Job, IsPH and ReallocatedFrom but get no Opt inputs,
            ''' unlike the other overload. A middle cut of 08:00-18:00 from 10:00 for 60 minutes
            ''' leaves 08:00-10:00, overtime 10:00-11:00, and 11:00-18:00.
            ''' </summary>
            Private Sub SplitShiftToMarkAsOT(SplitIndex As Integer, StartTime As Date, Minutes As Integer)
                If Shift.Splits(SplitIndex).IsOT Then Exit Sub
                If Minutes = 0 Then Exit Sub

                If Minutes = (Shift.Splits(SplitIndex).EndTime - Shift.Splits(SplitIndex).StartTime).TotalMinutes Then
                    Shift.Splits(SplitIndex).IsOT = True
                ElseIf StartTime = Shift.Splits(SplitIndex).StartTime Then
                    Dim SplitWithinOTHours As Timesheet.Split = Shift.Splits(SplitIndex)
                    Dim NonOTSplit1 As New Timesheet.Split
                    NonOTSplit1.StartTime = StartTime.AddMinutes(Minutes)
                    NonOTSplit1.EndTime = SplitWithinOTHours.EndTime
                    NonOTSplit1.Role = SplitWithinOTHours.Role
                    NonOTSplit1.Department = SplitWithinOTHours.Department
                    NonOTSplit1.Job = SplitWithinOTHours.Job
                    NonOTSplit1.IsPH = SplitWithinOTHours.IsPH
                    NonOTSplit1.ReallocatedFrom = SplitWithinOTHours.ReallocatedFrom

                    SplitWithinOTHours.EndTime = StartTime.AddMinutes(Minutes)
                    SplitWithinOTHours.IsOT = True

                    Shift.Splits.Insert(SplitIndex + 1, NonOTSplit1)
                    SplitWithinOTHours = Nothing
                ElseIf StartTime.AddMinutes(Minutes) = Shift.Splits(SplitIndex).EndTime Then
                    Dim SplitWithinOTHours As Timesheet.Split = Shift.Splits(SplitIndex)
                    Dim OTSplit As New Timesheet.Split
                    OTSplit.StartTime = StartTime
                    OTSplit.EndTime = SplitWithinOTHours.EndTime
                    OTSplit.Role = SplitWithinOTHours.Role
                    OTSplit.Department = SplitWithinOTHours.Department
                    OTSplit.Job = SplitWithinOTHours.Job
                    OTSplit.IsOT = True
                    OTSplit.IsPH = SplitWithinOTHours.IsPH
                    OTSplit.ReallocatedFrom = SplitWithinOTHours.ReallocatedFrom

                    SplitWithinOTHours.EndTime = StartTime

                    Shift.Splits.Insert(SplitIndex + 1, OTSplit)
                    SplitWithinOTHours = Nothing
                Else
                    Dim SplitWithinOTHours As Timesheet.Split = Shift.Splits(SplitIndex)
                    Dim OTSplit As New Timesheet.Split
                    OTSplit.StartTime = StartTime
                    OTSplit.EndTime = StartTime.AddMinutes(Minutes)
                    OTSplit.Role = SplitWithinOTHours.Role
                    OTSplit.Department = SplitWithinOTHours.Department
                    OTSplit.Job = SplitWithinOTHours.Job
                    OTSplit.IsOT = True
                    OTSplit.IsPH = SplitWithinOTHours.IsPH
                    OTSplit.ReallocatedFrom = SplitWithinOTHours.ReallocatedFrom

                    Dim NonOTSplit2 As New Timesheet.Split
                    NonOTSplit2.StartTime = StartTime.AddMinutes(Minutes)
                    NonOTSplit2.EndTime = SplitWithinOTHours.EndTime
                    NonOTSplit2.Role = SplitWithinOTHours.Role
                    NonOTSplit2.Department = SplitWithinOTHours.Department
                    NonOTSplit2.Job = SplitWithinOTHours.Job
                    NonOTSplit2.IsPH = SplitWithinOTHours.IsPH
                    NonOTSplit2.ReallocatedFrom = SplitWithinOTHours.ReallocatedFrom

                    SplitWithinOTHours.EndTime = StartTime

                    ' OTSplit goes in first at SplitIndex + 1 and NonOTSplit2 after it, keeping
                    ' the three pieces in time order.
                    Shift.Splits.Insert(SplitIndex + 1, OTSplit)
                    Shift.Splits.Insert(SplitIndex + 2, NonOTSplit2)
                    SplitWithinOTHours = Nothing
                End If
            End Sub

        End Class

    End Class

End Module
End Namespace
