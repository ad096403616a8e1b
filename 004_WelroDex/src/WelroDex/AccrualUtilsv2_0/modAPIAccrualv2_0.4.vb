' Turns collated timesheet rows into accrual adjustments for one pay group and reports staff whose
' balances would fall below zero. AddAccrualsToTimesheet first runs the column-based pass
' (AddAccrualAdjustmentsItems) for every accrual of every group. It then adds role-based
' adjustments for each staff member from their split minutes, and finally checks that member's
' balances at the encode date. Both passes write into the same acrUse collection passed by
' reference, so the balance check sees adjustments from both. The result maps staff code to at
' most one "Error" and one "Warning" line.
Imports ObsaTo.Core
Imports ObsaTo.Payslips
Imports ObsaTo.Core.Enums
Imports ObsaTo.Input
Imports WelroDex.PayAdjustmentsUtilsv2_0.modAPIPayAdjustmentsItemV2_0
Imports WelroDex.AccrualUtilsv2_0.modAPIAccrualBalance
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem
Imports WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0

Namespace WelroDex.AccrualUtilsv2_0
Partial Public Module modAPIAccrualv2_0

    ''' <summary>
    ''' Returns messages keyed by staff code, and each inner list has only the keys "Error" and
    ''' "Warning". acrUse is changed in place with the new adjustments. With DayIndex = -1 the whole
    ''' period is processed. Otherwise only days 0 to DayIndex are counted, which is a running total
    ''' up to that day and not that day alone.
    ''' </summary>
    Public Function AddAccrualsToTimesheet(ByRef acrUse As SortedList(Of String, AccrualsListItem), SiteCode As String, SiteGarviDex As GarviDexSettings, SiteUserSettings As UserSettings, payUse As PayGroup, stfUse As StaffList, tStartDate As Date, tEndDate As Date, rows As Dictionary(Of String, CollatedTimesheetRow), Optional Departments As List(Of String) = Nothing, Optional DayIndex As Integer = -1) As SortedList(Of String, SortedList(Of String, String))
        Dim rv As New SortedList(Of String, SortedList(Of String, String))
        If IsNothing(Departments) Then Departments = New List(Of String)
        ' Adjustments and balance checks are dated at the period end, or at the chosen day. For
        ' example, DayIndex = 2 with tStartDate = Monday gives Wednesday.
        Dim EncodeDate As Date = If(DayIndex = -1, tEndDate.Date, tStartDate.AddDays(DayIndex).Date)

        For Each g As Group In payUse.Groups
            For Each acr As Accrual In g.Accruals
                ' The column-based adjustments must be added before the role loop below so that
                ' the balance check near the end includes them.
                AddAccrualAdjustmentsItems(rows, acr, stfUse, tStartDate, tEndDate, g.Name, payUse, acrUse, EncodeDate, DayIndex)
            Next
        Next
        For Each stf As StaffListItem In stfUse.Items
            Dim sCode As String = stf.Code
            Dim sName As String = stf.FirstName & " " & stf.Surname
            Dim sDefDept As String = GetDefaultDepartment(stf, SiteCode, SiteUserSettings.Departments)
            ' Under multi-store assignment, staff are processed only at their main site, so one
            ' person's adjustments are not added once per store.
            If Not StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.ThisIsMainSiteForStaffMember(stf, SiteCode, SiteGarviDex) AndAlso SiteGarviDex.AllowAssigningStaffToMultipleStores Then Continue For
            If WasTerminatedBefore(stf, tStartDate) OrElse WillStartAfter(stf, tEndDate) Then Continue For
            Dim PayInd As Integer = IndexOfGroup(payUse, stf.PayGroup)
            ' Staff whose pay group name is not in payUse get no role adjustments and no balance
            ' messages.
            If PayInd = -1 Then Continue For
            Dim Row As CollatedTimesheetRow = Nothing
            If rows.TryGetValue(stf.Code, Row) Then
                ' Despite the "Hours" keys, the stored values are minutes, taken from
                ' TimeSpan.TotalMinutes.
                Dim tsPayGroups As New SortedList(Of String, SortedList(Of String, Single))  'Role -> ColumnName --> Minutes
                Dim tsDeptCols As New SortedList(Of String, Single)
                Dim countDept As Integer = 0

                Dim useGroup As Group = payUse.Groups(PayInd)
                'First gather up the pay info
                For d As Integer = 0 To If(DayIndex = -1, Row.Days.Count - 1, DayIndex)
                    If Row.Days(d).Shift Is Nothing Then Continue For
                    With Row.Days(d).Shift
                        For s As Integer = 0 To .Splits.Count - 1
                            With .Splits(s)
                                Dim tsSpan As TimeSpan = .EndTime - .StartTime
                                Dim tsHours As Single = tsSpan.TotalMinutes
                                If .Role <> "" Then
                                    If Not tsPayGroups.ContainsKey(.Role) Then
                                        tsPayGroups.Add(.Role, New SortedList(Of String, Single))
                                        tsPayGroups(.Role).Add("OrdHours", 0)
                                        tsPayGroups(.Role).Add("OTHours", 0)
                                    End If
                                    If .IsOT Then tsPayGroups(.Role)("OTHours") += tsHours Else tsPayGroups(.Role)("OrdHours") += tsHours
                                End If
                                ' countDept counts splits that fall in the department filter. A
                                ' blank split department or an empty filter counts as a match. It
                                ' only decides below whether a balance message is reported.
                                If .Department = "" OrElse Departments.Count = 0 OrElse Departments.Contains(.Department) Then countDept += 1
                            End With
                        Next
                    End With
                Next

                For r As Integer = 0 To payUse.Roles.Count - 1
                    With payUse.Roles(r)
                        ' Only roles that apply to this staff member's group and name an accrual
                        ' to feed are used.
                        If Not .ApplicGroups.Contains(useGroup.Name) OrElse .Accrue = "" Then Continue For
                        Dim dayOrdHours As Single = 0
                        Dim dayOTHours As Single = 0
                        If tsPayGroups.ContainsKey(.Name) Then
                            dayOrdHours = tsPayGroups(.Name)("OrdHours")
                            dayOTHours = tsPayGroups(.Name)("OTHours")
                        End If
                        ' When the role's InOT flag is set, overtime minutes count toward the
                        ' accrual as well. For example, 120 ordinary + 60 OT minutes gives 180.
                        If .InOT Then dayOrdHours += dayOTHours
                        If dayOrdHours = 0 Then Continue For
                        Dim accInd As Integer = IndexOfAccrual(payUse, PayInd, .Accrue)
                        Dim isWeeksBasis As Boolean = False, isFixedWeeksBasis As Boolean = False
                        ' Deducting roles get a negative sign. For example, 180 minutes with
                        ' AccrueMult 0.5 and AccrueAdd False gives -90.
                        Dim dayHours As Single = If(.AccrueAdd, 1, -1) * dayOrdHours * .AccrueMult
                        If accInd <> -1 Then
                            Select Case payUse.Groups(PayInd).Accruals(accInd).Basis
                                Case AccrualBasis.nz_accrue_weeks_per_week_up_to_limit, AccrualBasis.nz_accrue_weeks_per_year_worked
                                    isWeeksBasis = True
                                Case AccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                                    isFixedWeeksBasis = True
                            End Select
                            ' Weeks bases replace the minute amount with a count of days that have
                            ' minutes in this role. The count stops at DayIndex, like the minutes
                            ' above.
                            If isWeeksBasis OrElse isFixedWeeksBasis Then
                                ' Counts days from 0 through DayIndex, not only the encode day.
                                Dim useDays As Integer = 0
                                For tmp As Integer = 0 To If(DayIndex = -1, Row.Days.Count - 1, DayIndex)
                                    If Row.Days(tmp).RoleMinutes(.Name, CBool(.InOT)) > 0 Then useDays += 1
                                Next
                                If isWeeksBasis Then
                                    dayHours = useDays
                                ElseIf isFixedWeeksBasis Then
                                    ' The fixed-weeks basis turns a day count into weeks at five
                                    ' days per week. For example, 3 days gives 0.6. The sign from
                                    ' AccrueAdd is dropped on both weeks bases.
                                    dayHours = useDays / 5
                                End If
                            End If
                        End If
                        ' The staff code is converted with CLng, so a non-numeric code throws
                        ' here. The adjustment is dated at EncodeDate, and tEndDate is also
                        ' passed.
                        AddAdjustment(acrUse, CLng(sCode), .Accrue, False, dayHours, EncodeDate, "", False, tEndDate.Date, isWeeksBasis, isFixedWeeksBasis)
                        If Not .AccrueAdd Then
                            ' Only deducting roles are totalled here, in raw minutes per accrual
                            ' name, or as the day or week amount for those bases. The total feeds
                            ' the "Approx." text in the message.
                            If tsDeptCols.ContainsKey(.Accrue) Then tsDeptCols(.Accrue) += If(isWeeksBasis OrElse isFixedWeeksBasis, dayHours, dayOrdHours) Else tsDeptCols.Add(.Accrue, If(isWeeksBasis OrElse isFixedWeeksBasis, dayHours, dayOrdHours))
                        End If
                    End With
                Next

                ' Only staff who now have an entry in acrUse are checked. The check runs for each
                ' accrual in that entry, whether or not it was changed in this call.
                If acrUse.ContainsKey(sCode) Then
                    'Check for Insufficient balance -- limited to departments that were on the timesheetanyway
                    For j As Integer = 0 To acrUse(sCode).Items.Count - 1
                        Dim accName As String = acrUse(sCode).Items.Keys(j)
                        Dim accInd As Integer = IndexOfAccrual(useGroup, accName)
                        ' Accruals missing from this group, and those flagged not to prompt on a
                        ' negative balance, are skipped.
                        If accInd = -1 OrElse useGroup.Accruals(accInd).NoPromptOnNegBal Then Continue For
                        Dim addAdj As Boolean = False
                        ' The check goes ahead only if some role actually worked on the timesheet
                        ' feeds this accrual within this group.
                        For k As Integer = 0 To tsPayGroups.Count - 1
                            Dim adjRole As String = tsPayGroups.Keys(k)
                            Dim adjRoleInd As Integer = IndexOfRole(payUse, adjRole, useGroup.Name)
                            If adjRoleInd <> -1 AndAlso payUse.Roles(adjRoleInd).Accrue <> "" AndAlso payUse.Roles(adjRoleInd).Accrue = accName AndAlso payUse.Roles(adjRoleInd).ApplicGroups.Contains(useGroup.Name) Then
                                addAdj = True
                                Exit For
                            End If
                        Next
                        If addAdj Then
                            'This accrual involves roles for the pay group
                            Dim AtZero As Single = GetHoursAtEndOfDay(stf.StartDate, useGroup.Accruals(accInd), payUse.RoundAccrualsToDP, EncodeDate, acrUse(sCode).Items(accName))
                            If AtZero < 0 Then
                                Dim NegAdjustmentHours As Single = 0
                                If tsDeptCols.ContainsKey(accName) Then
                                    Select Case useGroup.Accruals(accInd).Basis
                                        ' Weeks bases already hold day or week counts. Other bases
                                        ' hold raw minutes, which are divided by 60, so 180
                                        ' minutes shows as "Approx. 3".
                                        Case AccrualBasis.nz_accrue_weeks_per_week_up_to_limit, AccrualBasis.nz_accrue_weeks_per_year_worked, AccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                                            NegAdjustmentHours = tsDeptCols(accName)
                                        Case Else
                                            NegAdjustmentHours = tsDeptCols(accName) / 60
                                    End Select
                                End If
                                Dim accRowText As String = GetDaysWeeksHoursText(useGroup.Accruals(accInd).Basis)
                                Dim accRow As String = If(NegAdjustmentHours > 0, " (Approx. " & Format(NegAdjustmentHours, BalFormat) & accRowText & " accrued in timesheet)", "")
                                ' The message is reported only if at least one split matched the
                                ' department filter or the staff member's default department is in
                                ' it.
                                If countDept > 0 OrElse Departments.Contains(sDefDept) Then
                                    Dim useLine As String = ""
                                    Dim onlyWarningLine As String = ""
                                    ' When negative balances are allowed, a set NegBalValue limit
                                    ' makes going below it an error. A zero limit, or a balance
                                    ' still at or above it, gives only a warning. When negative
                                    ' balances are not allowed, any negative balance is an error.
                                    If useGroup.Accruals(accInd).AllowNegBal Then
                                        If useGroup.Accruals(accInd).NegBalValue <> 0 AndAlso AtZero < useGroup.Accruals(accInd).NegBalValue Then
                                            useLine = sName & " has insufficient balance in " & accName & " (balance will be " & Format(AtZero, BalFormat) & accRowText & accRow
                                        Else
                                            onlyWarningLine = sName & " has insufficient balance in " & accName & " (balance will be " & Format(AtZero, BalFormat) & accRowText & accRow
                                        End If
                                    Else
                                        useLine = sName & " has insufficient balance in " & accName & " (balance will be " & Format(AtZero, BalFormat) & accRowText & accRow
                                    End If
                                    If useLine <> "" OrElse onlyWarningLine <> "" Then
                                        ' Only the first error and first warning per staff member
                                        ' are kept. Later accruals with the same problem add
                                        ' nothing.
                                        If Not rv.ContainsKey(sCode) Then rv.Add(sCode, New SortedList(Of String, String))
                                        If useLine <> "" AndAlso Not rv(sCode).ContainsKey("Error") Then rv(sCode).Add("Error", useLine)
                                        If onlyWarningLine <> "" AndAlso Not rv(sCode).ContainsKey("Warning") Then rv(sCode).Add("Warning", onlyWarningLine)
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next

        Return rv
    End Function

    ''' <summary>
    ''' Adds column-based adjustments for one accrual to each staff member in the named pay group
    ''' who has a row and is active in the period. It works only when the accrual uses the
    ''' fixed-hours-per-non-overtime-hour basis or its AddTSCol names a column found in payUse.
    ''' </summary>
    Private Sub AddAccrualAdjustmentsList(rows As Dictionary(Of String, CollatedTimesheetRow), acr As Accrual, stf As StaffList, tsStart As Date, tsEnd As Date, PayGroup As String, payUse As PayGroup, ByRef cAccrues As AccrualsList, Optional EncodeDate As Date? = Nothing, Optional DayIndex As Integer = -1)
        Dim tsColIndex As Integer = -1
        If acr.AddTSCol <> "" Then tsColIndex = IndexOfColumn(payUse, acr.AddTSCol)
        If acr.Basis = AccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked OrElse tsColIndex <> -1 Then
            ' Takes the date from the period end and the time of day from the current clock. This
            ' is both the default encode date and the value passed after the description.
            Dim Now As Date = New Date(tsEnd.Year, tsEnd.Month, tsEnd.Day, Microsoft.VisualBasic.Now.Hour, Microsoft.VisualBasic.Now.Minute, Microsoft.VisualBasic.Now.Second)
            Dim DateEncoded As Date = If(EncodeDate, Now)
            For i As Integer = 0 To stf.Items.Count - 1
                Dim stfItem As StaffListItem = stf.Items(i)
                If PayGroup <> stfItem.PayGroup Then Continue For
                If WasTerminatedBefore(stfItem, tsStart) OrElse WillStartAfter(stfItem, tsEnd) Then Continue For
                Dim Row As CollatedTimesheetRow = Nothing
                If rows.TryGetValue(stfItem.Code, Row) Then
                    Dim AccrueHours As Single = 0
                    ' HoursToAccrueOn returns the column amount and sets AccrueHours by reference.
                    ' The two values feed the two separate adjustments below.
                    Dim AccrueHoursColAmount As Single = Row.HoursToAccrueOn(payUse, PayGroup, tsColIndex, AccrueHours, DayIndex)
                    Dim isWeeksBasis As Boolean = False, isFixedWeeksBasis As Boolean = False
                    Select Case acr.Basis
                        Case AccrualBasis.nz_accrue_weeks_per_week_up_to_limit, AccrualBasis.nz_accrue_weeks_per_year_worked
                            isWeeksBasis = True
                        Case AccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                            isFixedWeeksBasis = True
                    End Select
                    If isWeeksBasis OrElse isFixedWeeksBasis Then
                        ' For weeks bases, the amount is scaled by 60 before use.
                        AccrueHoursColAmount = AccrueHoursColAmount * 60   'Weeks basis adds hours in MINUTES
                    End If
                    If acr.Basis = AccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked Then
                        If AccrueHoursColAmount <> 0 Then
                            ' The amount is the column amount times acr.Minutes, formatted with
                            ' BalFormat before it is passed. A zero amount adds nothing.
                            AddAdjustment(cAccrues, stfItem.Code, acr.Name, False, Format(AccrueHoursColAmount * acr.Minutes, BalFormat), DateEncoded, "Accrued based on " & PayTypeText & " column", True, Now, False, False)
                        End If
                    End If
                    If AccrueHours <> 0 Then
                        ' The description names the timesheet column by name or alias, or "main
                        ' pay" when no column index was found.
                        AddAdjustment(cAccrues, stfItem.Code, acr.Name, False, AccrueHours, DateEncoded, "Timesheet column adjustment based on work hours for " & If(tsColIndex = -1, "main pay", NameOrAlias(payUse.Columns(tsColIndex))), True, Now, isWeeksBasis, isFixedWeeksBasis)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Does the same as AddAccrualAdjustmentsList, but writes into a sorted list keyed by staff
    ''' code instead of an AccrualsList. AddAccrualsToTimesheet uses this form.
    ''' </summary>
    Private Sub AddAccrualAdjustmentsItems(rows As Dictionary(Of String, CollatedTimesheetRow), acr As Accrual, stf As StaffList, tsStart As Date, tsEnd As Date, PayGroup As String, payUse As PayGroup, ByRef cAccrues As SortedList(Of String, AccrualsListItem), Optional EncodeDate As Date? = Nothing, Optional DayIndex As Integer = -1)
        Dim tsColIndex As Integer = -1
        If acr.AddTSCol <> "" Then tsColIndex = IndexOfColumn(payUse, acr.AddTSCol)
        If acr.Basis = AccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked OrElse tsColIndex <> -1 Then
            Dim Now As Date = New Date(tsEnd.Year, tsEnd.Month, tsEnd.Day, Microsoft.VisualBasic.Now.Hour, Microsoft.VisualBasic.Now.Minute, Microsoft.VisualBasic.Now.Second)
            Dim DateEncoded As Date = If(EncodeDate, Now)
            For i As Integer = 0 To stf.Items.Count - 1
                Dim stfItem As StaffListItem = stf.Items(i)
                If PayGroup <> stfItem.PayGroup Then Continue For
                If WasTerminatedBefore(stfItem, tsStart) OrElse WillStartAfter(stfItem, tsEnd) Then Continue For
                Dim Row As CollatedTimesheetRow = Nothing
                If rows.TryGetValue(stfItem.Code, Row) Then
                    Dim AccrueHours As Single = 0
                    Dim AccrueHoursColAmount As Single = Row.HoursToAccrueOn(payUse, PayGroup, tsColIndex, AccrueHours, DayIndex)
                    Dim isWeeksBasis As Boolean = False, isFixedWeeksBasis As Boolean = False
                    Select Case acr.Basis
                        Case AccrualBasis.nz_accrue_weeks_per_week_up_to_limit, AccrualBasis.nz_accrue_weeks_per_year_worked
                            isWeeksBasis = True
                        Case AccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                            isFixedWeeksBasis = True
                    End Select
                    If isWeeksBasis OrElse isFixedWeeksBasis Then
                        AccrueHoursColAmount = AccrueHoursColAmount * 60   'Weeks basis adds hours in MINUTES
                    End If
                    If acr.Basis = AccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked Then
                        If AccrueHoursColAmount <> 0 Then
                            AddAdjustment(cAccrues, stfItem.Code, acr.Name, False, Format(AccrueHoursColAmount * acr.Minutes, BalFormat), DateEncoded, "Accrued based on " & PayTypeText & " column", True, Now, False, False)
                        End If
                    End If
                    If AccrueHours <> 0 Then
                        AddAdjustment(cAccrues, stfItem.Code, acr.Name, False, AccrueHours, DateEncoded, "Timesheet column adjustment based on work hours for " & If(tsColIndex = -1, "main pay", NameOrAlias(payUse.Columns(tsColIndex))), True, Now, isWeeksBasis, isFixedWeeksBasis)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sorts adjustments within each staff member's accruals. Each accrual entry is passed by key
    ''' to the single-accrual SortAdjustments in _Accrual.modAPIAccrual.
    ''' </summary>
    Public Sub SortAdjustments(ByRef Accruals As AccrualsList)
        For i As Integer = 0 To Accruals.Items.Count - 1
            For j As Integer = 0 To Accruals.Items(i).Items.Count - 1
                Dim useKey As String = Accruals.Items(i).Items.Keys(j)
                _Accrual.modAPIAccrual.SortAdjustments(Accruals.Items(i).Items(useKey))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rounds value to minSize decimal places through a format string. A negative minSize makes the
    ''' String constructor throw.
    ''' </summary>
    Private Function RoundToDecimals(minSize As Integer, value As Single) As Single
        ' CInt rounds to the nearest whole number, and halves go to the even number. For example,
        ' 2.5 gives 2 and 3.5 gives 4.
        If minSize = 0 Then Return CInt(value)
        ' For example, minSize 2 builds "0.00", so 1.236 formats to "1.24" and is parsed back to
        ' Single.
        Return CSng(Format(value, "0." & New String("0"c, minSize)))
    End Function

End Module
End Namespace
