' Turns rostered work into accrual adjustments for a timesheet period and reports staff whose
' accrual balances would go below zero. The first AddAccrualsToTimesheet overload first calls
' AddAccrualAdjustmentsList for every accrual of every pay group. It then takes each eligible
' staff member's collated row, totals minutes per role, and records one adjustment per accruing
' role in acrUse. After that it reads acrUse back to project balances and appends messages to
' outErrors or outWarnings, so the adjustments have to be added before the balance check. The
' second overload works with a staff-keyed SortedList and joins per-staff "Error" and "Warning"
' texts into the same output strings. GetDaysWeeksHoursText supplies the unit suffix used in those
' messages.
Imports WelroDex.AwardUtilsv2_0
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem

Imports ObsaTo.Core

Namespace WelroDex.AccrualUtilsv2_0

Partial Public Module modAPIAccrualv2_0

    ''' <summary>
    ''' An empty Departments list means no department filter, because the split check below then
    ''' counts every split. A DayIndex of -1 covers the whole period. Any other DayIndex covers days
    ''' 0 to DayIndex inclusive and dates adjustments on that day.
    ''' </summary>
    Public Sub AddAccrualsToTimesheet(ByRef acrUse As ObsaTo.Core.AccrualsList, ByVal SiteCode As String, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SiteUserSettings As ObsaTo.Core.UserSettings, ByVal payUse As ObsaTo.Core.PayGroup, ByVal stfUse As ObsaTo.Core.StaffList, ByVal tStartDate As Date, ByVal tEndDate As Date, ByVal rows As Dictionary(Of String, WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow), Optional ByRef outErrors As String = "", Optional ByRef outWarnings As String = "", Optional ByVal Departments As List(Of String) = Nothing, Optional ByVal DayIndex As Integer = -1)
        If Departments Is Nothing Then Departments = New List(Of String)
        ' The adjustment date is the period end when DayIndex is -1. Otherwise it is the start
        ' date plus DayIndex days, so DayIndex 2 gives the start date plus two days.
        Dim dateUse As Date = If(DayIndex = -1, tEndDate.Date, tStartDate.AddDays(DayIndex).Date)
        For g As Integer = 0 To payUse.Groups.Count - 1
            For a As Integer = 0 To payUse.Groups(g).Accruals.Count - 1
                ' This is called once for each accrual of each group, before any role-based
                ' adjustments for individual staff are made.
                AddAccrualAdjustmentsList(rows, payUse.Groups(g).Accruals(a), stfUse, tStartDate, tEndDate, payUse.Groups(g).Name, payUse, acrUse, dateUse, DayIndex)
            Next
        Next
        For s As Integer = 0 To stfUse.Items.Count - 1
            Dim sid As String = stfUse.Items(s).Code
            Dim sName As String = stfUse.Items(s).FirstName & " " & stfUse.Items(s).Surname
            Dim sDeptDefault As String = GetDefaultDepartment(stfUse.Items(s), SiteCode, SiteUserSettings.Departments)
            ' Staff are skipped when this is not their main site, when they were terminated before
            ' the period started, or when they start after it ends. Staff whose pay group is not
            ' in payUse, or who have no collated row keyed by their code, are also skipped.
            If StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.ThisIsMainSiteForStaffMember(stfUse.Items(s), SiteCode, SiteGarviDex) AndAlso Not WasTerminatedBefore(stfUse.Items(s), tStartDate) AndAlso Not WillStartAfter(stfUse.Items(s), tEndDate) Then
                Dim g As Integer = IndexOfGroup(payUse, stfUse.Items(s).PayGroup)
                If g <> -1 Then
                    Dim row As CollatedTimesheetRow = Nothing
                    If rows.TryGetValue(stfUse.Items(s).Code, row) Then

                        ' roleMins maps each role name to two buckets, "OfdWork" and "OfdOT",
                        ' holding minutes from ordinary and overtime splits. roleAdjs maps an
                        ' accrual name to the amount taken by deducting roles.
                        Dim roleMins As SortedList(Of String, SortedList(Of String, Single)) = New SortedList(Of String, SortedList(Of String, Single))
                        Dim roleAdjs As SortedList(Of String, Single) = New SortedList(Of String, Single)

                        'Calculate the number of minutes worked in each qualifying role:
                        Dim deptMatchCount As Integer = 0
                        ' The upper bound is inclusive, so DayIndex has to be a valid index into
                        ' row.Days. For example, DayIndex 2 reads days 0, 1 and 2.
                        For x As Integer = 0 To If(DayIndex = -1, row.Days.Count - 1, DayIndex)
                            If row.Days(x).Shift IsNot Nothing Then
                                With row.Days(x).Shift
                                    For s1 As Integer = 0 To .Splits.Count - 1
                                        With .Splits(s1)
                                            ' Split length comes from the TimeSpan's TotalMinutes,
                                            ' narrowed to Single. A split from 9:00 to 12:30 adds
                                            ' 210 minutes.
                                            Dim minWorked As Single = (.EndTime - .StartTime).TotalMinutes

                                            'Add to appropriate role collection
                                            If .Role <> "" Then
                                                If Not roleMins.ContainsKey(.Role) Then
                                                    roleMins.Add(.Role, New SortedList(Of String, Single))
                                                    roleMins(.Role).Add("OfdWork", 0)
                                                    roleMins(.Role).Add("OfdOT", 0)
                                                End If
                                                If .IsOT Then
                                                    roleMins(.Role)("OfdOT") += minWorked
                                                Else
                                                    roleMins(.Role)("OfdWork") += minWorked
                                                End If
                                            End If

                                            'Also track the number of shifts worked for the given departments
                                            If .Department = "" OrElse Departments.Count = 0 OrElse Departments.Contains(.Department) Then
                                                ' This counts splits rather than shifts. A split
                                                ' with a blank department always counts. It is only
                                                ' tested as greater than zero when deciding whether
                                                ' to report a negative balance.
                                                deptMatchCount += 1
                                            End If

                                        End With
                                    Next
                                End With
                            End If
                        Next

                        With payUse.Groups(g)
                            For y As Integer = 0 To payUse.Roles.Count - 1
                                With payUse.Roles(y)
                                    'Check whether role applies to staff member first
                                    If .ApplicGroups.Contains(payUse.Groups(g).Name) AndAlso .Accrue <> "" Then
                                        'Get Roles OT/OFD minutes:
                                        Dim RoleOfdMins As Single = 0
                                        Dim RoleOTMins As Single = 0
                                        If roleMins.ContainsKey(.Name) Then
                                            RoleOfdMins = roleMins(.Name)("OfdWork")
                                            RoleOTMins = roleMins(.Name)("OfdOT")
                                        End If
                                        'Get Total minutes to add
                                        If .InOT Then RoleOfdMins += RoleOTMins
                                        ' Overtime minutes count only when the role's InOT is set.
                                        ' A role worked only in overtime without InOT therefore
                                        ' totals zero here, produces no adjustment and gets no
                                        ' roleAdjs entry.
                                        If RoleOfdMins <> 0 Then
                                            'Get Accrual Index
                                            Dim indA As Integer = IndexOfAccrual(payUse, g, .Accrue)
                                            Dim bTypeDay As Boolean = False
                                            Dim bTypeWeek As Boolean = False
                                            ' The sign follows AccrueAdd. A deducting role with
                                            ' 450 minutes and AccrueMult 1 gives -450, and an
                                            ' adding role with 480 minutes and AccrueMult 0.5
                                            ' gives 240.
                                            Dim accrueAmount As Single = If(.AccrueAdd, 1, -1) * RoleOfdMins * .AccrueMult
                                            If indA <> -1 Then
                                                'Only do Daily accrue calcs if accrual is type daily
                                                bTypeDay = payUse.Groups(g).Accruals(indA).Basis = AccrualBasis.au_accrue_four_weeks_rate OrElse payUse.Groups(g).Accruals(indA).Basis = AccrualBasis.au_accrue_four_weeks_rate_first_year

                                                'Only do Weekly accrue calcs if accrual is type weekly
                                                bTypeWeek = (payUse.Groups(g).Accruals(indA).Basis = AccrualBasis.nz_accrue_fixed_weeks_per_year_worked)

                                                ' The day and week bases only apply when the role's
                                                ' accrual is defined in the staff member's group
                                                ' (indA is not -1). Otherwise the minute-based
                                                ' amount is kept and both flags stay False.
                                                If bTypeDay OrElse bTypeWeek Then
                                                    'Find total number of days worked:
                                                    Dim dayCount As Integer = 0
                                                    ' Counts every counted day on which the role has
                                                    ' minutes, up to DayIndex as above.
                                                    For d As Integer = 0 To If(DayIndex = -1, row.Days.Count - 1, DayIndex)
                                                        ' Days are counted through the day's RoleMinutes for
                                                        ' the role, honouring InOT. The split buckets above
                                                        ' are not used for this count.
                                                        If row.Days(d).RoleMinutes(.Name, .InOT) > 0 Then
                                                            dayCount += 1
                                                        End If
                                                    Next

                                                    ' For these bases the minute amount is replaced by a
                                                    ' day count, and AccrueAdd does not negate it. For
                                                    ' example, 3 days gives 3 on a day basis and 3 / 5 =
                                                    ' 0.6 weeks on the week basis, since VB's / operator
                                                    ' returns a fraction.
                                                    If bTypeDay Then accrueAmount = dayCount
                                                    If bTypeWeek Then accrueAmount = dayCount / 5
                                                End If
                                            End If
                                            ' Every role with nonzero minutes reaches this call,
                                            ' including roles whose accrual is missing from the
                                            ' group. The flags tell AddAdjustment whether the
                                            ' amount is in days, weeks or minutes. The balance
                                            ' check below reads acrUse after these adjustments
                                            ' have been added.
                                            AddAdjustment(acrUse, sid, .Accrue, False, accrueAmount, dateUse, "sys_Publish, roster", False, tEndDate.Date, bTypeDay, bTypeWeek)
                                            ' Only deducting roles are recorded here, as unscaled
                                            ' minutes per accrual, or as the day or week amount for
                                            ' those bases. They feed the "taken" text in
                                            ' the messages below.
                                            If Not .AccrueAdd Then
                                                If roleAdjs.ContainsKey(.Accrue) Then
                                                    roleAdjs(.Accrue) += If(bTypeDay OrElse bTypeWeek, accrueAmount, RoleOfdMins)
                                                Else
                                                    roleAdjs.Add(.Accrue, If(bTypeDay OrElse bTypeWeek, accrueAmount, RoleOfdMins))
                                                End If
                                            End If
                                        End If
                                    End If
                                End With
                            Next
                            'Now check if any accruals will go into negative balance:
                            Dim aInd As Integer = IndexOf(acrUse, sid)
                            ' Staff without an entry in acrUse receive no balance messages.
                            If aInd <> -1 Then
                                For t As Integer = 0 To acrUse.Items(aInd).Items.Count - 1
                                    Dim accrual As String = acrUse.Items(aInd).Items.Keys(t)
                                    Dim gAccrInd As Integer = IndexOfAccrual(payUse.Groups(g), accrual)
                                    ' Accruals flagged NoPromptOnNegBal are skipped, as are
                                    ' accruals that are not defined in this staff member's pay
                                    ' group.
                                    If gAccrInd <> -1 AndAlso payUse.Groups(g).Accruals(gAccrInd).NoPromptOnNegBal = False Then

                                        'Check if any roles used are using that accrual selected (as theoretically the entry into the accruals list dboesn't get removed when the role is turned off)
                                        Dim usingAccrual As Boolean = False
                                        ' Only roles actually worked in the counted days, which
                                        ' are the keys of roleMins, are checked. A negative
                                        ' balance on an accrual whose roles were not worked this
                                        ' period is not reported.
                                        For r As Integer = 0 To roleMins.Count - 1
                                            Dim role As String = roleMins.Keys(r)
                                            Dim rInd As Integer = IndexOfRole(payUse, role, payUse.Groups(g).Name)
                                            If rInd <> -1 Then
                                                With payUse.Roles(rInd)
                                                    If .Accrue <> "" AndAlso .Accrue = accrual AndAlso .ApplicGroups.Contains(payUse.Groups(g).Name) Then
                                                        usingAccrual = True
                                                        'Exit our r loop as no more need of take a look if already true
                                                        Exit For
                                                    End If
                                                End With
                                            End If
                                        Next

                                        If usingAccrual Then
                                            ' The balance is projected to dateUse from the staff
                                            ' start date, the accrual definition and the pay
                                            ' group's rounding setting, together with the staff
                                            ' member's accrual item. Only a result below zero
                                            ' leads to a message.
                                            Dim heaed As Single = GetHoursAtEndOfDay(stfUse.Items(s).StartDate, payUse.Groups(g).Accruals(gAccrInd), payUse.RoundAccrualsToDP, dateUse, acrUse.Items(aInd).Items(accrual))
                                            If heaed < 0 Then
                                                'if heaed (Hours at end of day) < 0 then the accrual taken will take the balance into negative
                                                Dim takenInRoster As Single = 0
                                                If roleAdjs.ContainsKey(accrual) Then
                                                    Select Case payUse.Groups(g).Accruals(gAccrInd).Basis
                                                        Case AccrualBasis.au_accrue_four_weeks_rate, AccrualBasis.au_accrue_four_weeks_rate_first_year, AccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                                                            takenInRoster = roleAdjs(accrual)
                                                        Case Else
                                                            ' Roles on other bases recorded minutes, so the
                                                            ' total is shown in hours: 450 minutes shows as
                                                            ' 7.50. With no roleAdjs entry, takenInRoster stays
                                                            ' 0 and the bracketed text is left out.
                                                            takenInRoster = roleAdjs(accrual) / 60
                                                    End Select
                                                End If
                                                Dim daysWeeksHoursText As String = GetDaysWeeksHoursText(payUse.Groups(g).Accruals(gAccrInd).Basis)
                                                Dim takenTxt As String = If(takenInRoster > 0, " (Your report includes an accrual taken going into negative " & _
                                                                         Format(takenInRoster, "#0.00") & daysWeeksHoursText & ").", "")
                                                ' A message is raised only when the staff member had
                                                ' a split that passed the department filter, or when
                                                ' their default department is in Departments. With
                                                ' an empty Departments list, any split of the
                                                ' counted days is enough.
                                                If deptMatchCount > 0 OrElse Departments.Contains(sDeptDefault) Then
                                                    If payUse.Groups(g).Accruals(gAccrInd).AllowNegBal Then
                                                        ' A nonzero NegBalValue acts as a floor. With -16, a
                                                        ' balance of -20 is an error and -10 is a warning. A
                                                        ' NegBalValue of 0 makes every negative balance a
                                                        ' warning. When negative balances are not allowed at
                                                        ' all, any negative balance is an error. Each
                                                        ' message ends with vbCrLf.
                                                        If payUse.Groups(g).Accruals(gAccrInd).NegBalValue <> 0 AndAlso _
                                                            heaed < payUse.Groups(g).Accruals(gAccrInd).NegBalValue Then
                                                            outErrors &= sName & " does not have sufficient " & accrual & " accruals. Their balance will be " & Format(heaed, "#0.00") & daysWeeksHoursText & takenTxt & vbCrLf
                                                        Else
                                                            outWarnings &= sName & " does not have sufficient " & accrual & " accruals. Their balance will be " & Format(heaed, "#0.00") & daysWeeksHoursText & takenTxt & vbCrLf
                                                        End If
                                                    Else
                                                        outErrors &= sName & " does not have sufficient " & accrual & " accruals. Their balance will be " & Format(heaed, "#0.00") & daysWeeksHoursText & takenTxt & vbCrLf
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End With
                    End If
                End If
            End If
        Next s
    End Sub

    ''' <summary>
    ''' Returns the unit suffix, including its leading space. The two four-weeks-rate bases are in
    ''' days and the fixed-weeks basis is in weeks, matching how the amounts are counted above.
    ''' Every other basis is in hours.
    ''' </summary>
    Public Function GetDaysWeeksHoursText(ByVal accrualBasis As ObsaTo.Core.AccrualBasis) As String
        Select Case accrualBasis
            Case ObsaTo.Core.AccrualBasis.au_accrue_four_weeks_rate, ObsaTo.Core.AccrualBasis.au_accrue_four_weeks_rate_first_year : Return " day(s)"
            Case ObsaTo.Core.AccrualBasis.nz_accrue_fixed_weeks_per_year_worked : Return " week(s)"
            Case Else : Return " hour(s)"
        End Select
    End Function

    ''' <summary>
    ''' Delegates to the overload that returns a map from staff code to message entries keyed
    ''' "Error" or "Warning". Only those two keys are read. Staff codes are visited in the
    ''' SortedList's key order.
    ''' </summary>
    Public Sub AddAccrualsToTimesheet(ByRef acrUse As SortedList(Of String, ObsaTo.Core.AccrualsListItem), ByVal SiteCode As String, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SiteUserSettings As ObsaTo.Core.UserSettings, ByVal payUse As ObsaTo.Core.PayGroup, ByVal stfUse As ObsaTo.Core.StaffList, ByVal tStartDate As Date, ByVal tEndDate As Date, ByVal rows As Dictionary(Of String, WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow), Optional ByRef outErrors As String = "", Optional ByRef outWarnings As String = "", Optional ByVal Departments As List(Of String) = Nothing, Optional ByVal DayIndex As Integer = -1)
        Dim addOns As SortedList(Of String, SortedList(Of String, String)) = AddAccrualsToTimesheet(acrUse, SiteCode, SiteGarviDex, SiteUserSettings, payUse, stfUse, tStartDate, tEndDate, rows, Departments, DayIndex)
        For s As Integer = 0 To addOns.Count - 1
            Dim sid As String = addOns.Keys(s)
            If addOns(sid).ContainsKey("Error") Then
                ' A vbCrLf is added only before a message joined to existing text, so the output
                ' here has no trailing line break. The first overload ends every message with
                ' vbCrLf instead.
                If outErrors <> "" Then outErrors &= vbCrLf
                outErrors &= addOns(sid)("Error")
            End If
            If addOns(sid).ContainsKey("Warning") Then
                If outWarnings <> "" Then outWarnings &= vbCrLf
                outWarnings &= addOns(sid)("Warning")
            End If
        Next
    End Sub

End Module

End Namespace
