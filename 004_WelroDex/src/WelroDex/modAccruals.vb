' Turns timesheet hours and days into accrual adjustments, records them when a timesheet is
' locked, and projects balances to a given day to flag negative ones.
' ProcessAccrualsAndRecordOnLockedTimesheet fills one AccrualsList through
' CalculateAccrualsForTimesheet and AddTerminationAdjustments, writes it to the main site, then
' writes back a copy of the timesheet marked processed. Several other routines come in pairs, one
' reading clSubmitted and one reading a Timesheet through collated rows. In each, a role names an
' accrual and the accrual's basis picks minutes, a count of days worked or a weekly flag; balance
' checks append adjustments to a cloned list before calling GetHoursAtEndOfDay.
Imports ObsaTo.Core
Imports WelroDex.AccrualUtilsv2_0
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.AwardUtilsv2_0

Namespace WelroDex
''' <summary>
''' Keeps no fields of its own; the routines share state through global settings such as the
''' centralised bureau flags, the FortnightlyTimesheet flag, UserSettings and the pay groups
''' returned by Groups.
''' </summary>
Public Module modAccruals
    ''' <summary>
    ''' Returns True when there is nothing to do or when every write succeeded, and False when
    ''' reading staff, marking at the central site or writing the timesheet fails. The steps run in
    ''' a fixed order: calculate into Accruals, write the adjustments to MainSiteName, flag the
    ''' changed timesheet, save the end date in UserSettings, mark centrally when needed, then write
    ''' the timesheet copy. A failure after the adjustment write returns False with the adjustments
    ''' and the saved end date already in place.
    ''' </summary>
    Public Function ProcessAccrualsAndRecordOnLockedTimesheet(ByVal Form As System.Windows.Forms.Form,
                                                              ByRef subUse As clSubmitted,
                                                              ByRef OrigSubmittedv2_0 As Timesheet,
                                                              ByRef ChangedSubmittedv2_0 As Timesheet,
                                                              ByVal StartDate As Date,
                                                              ByVal IsWeekly As Boolean,
                                                              ByVal SiteName As String,
                                                              ByVal MainServer As String,
                                                              ByVal MainSiteName As String,
                                                              ByVal MainPassword As String,
                                                              ByVal PayGroupBatchName As String,
                                                              Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        'This procedure calculates accruals and writes the adjustments for that timsheet
        'at the time just before calculating wages.

        If GarviDex.CentralisedPayrollBureau Then
            ' In a centralised setup only the bureau location records accruals; other locations
            ' report success without touching subUse or any stored data, so the caller carries on
            ' as if the work were done.
            If GarviDex.ThisLocationIsPayrollBureau = False Then
                ProcessAccrualsAndRecordOnLockedTimesheet = True
                GoTo LeaveFunction
            End If
        End If

        ' Sites that do not use accruals also succeed at once; as with the branch above, the jump
        ' skips the startup task below even when ReEnableControlsOnSuccess is True.
        If GarviDex.SiteDoesNotUseAccruals Then
            ProcessAccrualsAndRecordOnLockedTimesheet = True
            GoTo LeaveFunction
        End If

        ' subUse is ByRef, so the caller gets back this printing form of the changed timesheet; it
        ' is replaced only after the two early exits above, which leave the caller's value as it
        ' was.
        subUse = modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(StartDate, ChangedSubmittedv2_0, False, Nothing)

        ' This flag makes the call repeatable: once a timesheet has been written back with
        ' AccrualsProcessed set, a later call skips all calculation and writing and returns True.
        If subUse.AccrualsProcessed = False Then
            ' The pay group in force on the first day of the timesheet decides which groups,
            ' accruals and roles apply for the whole period.
            Dim payUse As clGroups.clPayGroup = Groups.GetPayGroupAt(StartDate)

            ' A pay group with no accruals writes nothing and still ends in success, running the
            ' startup task when asked.
            If payUse.UsesAccruals() Then
                Dim stfAPI2_0 As New StaffListWithStates
                ' Staff are read before anything is written, so a failure here returns False with
                ' no adjustments stored and the timesheet unchanged.
                If _comodSerialise.ReadStaffWithStates(Form, SiteName, stfAPI2_0, True) = False Then
                    ProcessAccrualsAndRecordOnLockedTimesheet = False
                    GoTo LeaveFunction
                End If

                ' At a bureau that works in pay group batches, the batch named by
                ' PayGroupBatchName is read before any calculation.
                If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau AndAlso GarviDex.UsePayGroupBatches Then
                    _comodSerialise.CentralisedReadPayGroups(PayGroupBatchName)
                End If

                ' The period ends 6 days after the start for a weekly timesheet and 13 for a
                ' fortnightly one, counting the first day as day 0, so balances are taken on day 6
                ' or day 13.
                Dim tEndDate As Date = StartDate.AddDays(If(IsWeekly, 6, 13))
                ' Formatting to a short date string and parsing it back with CDate keeps only the
                ' calendar date, so a StartDate that carries a time of day still gives a balance
                ' date at midnight.
                Dim DateForAccrualBalances As Date = CDate(tEndDate.ToShortDateString)

                Dim acrUse As New clAccruals
                Dim Accruals As New AccrualsList

                ' First pass: for each staff member whose first site is SiteName, adds the credits
                ' that subUse reports for each accrual of their group; Accruals collects them for
                ' the write below.
                CalculateAccrualsForTimesheet(Form, SiteName, Accruals, subUse, payUse, stfAPI2_0, StartDate, DateForAccrualBalances, IsWeekly)

                ' Second pass walks the timesheet rows rather than the staff list and adds
                ' role-driven adjustments for each row whose staff code is in the staff list.
                For subRowI As Integer = 0 To subUse.Rows.Count - 1
                    ' A row whose staff code is not found gives -1 and is skipped, so timesheet
                    ' rows for unknown staff add nothing.
                    Dim stfI As Integer = modAPIStaffv2_0.IndexOf(stfAPI2_0, subUse.Rows(subRowI).StaffCode, True)
                    If stfI = -1 Then Continue For
                    Dim labAPI2_0 As StaffListItemWithState = stfAPI2_0.Items(stfI)
                    ' Same active-period test as CalculateAccrualsForTimesheet: staff terminated
                    ' before the first day or starting after the balance date contribute nothing.
                    If _StaffListItem.modAPIStaffListItem.WasTerminatedBefore(labAPI2_0, StartDate) Then Continue For
                    If _StaffListItem.modAPIStaffListItem.WillStartAfter(labAPI2_0, DateForAccrualBalances) Then Continue For

                    ' The adjustments come from the role minutes on this row, one per accruing
                    ' role of the staff member's group, dated on the balance date.
                    AddTerminationAdjustments(labAPI2_0, Accruals, subUse, payUse, subRowI, DateForAccrualBalances)
                Next

                'Store the date of the end of the last accrual at Main
                Dim EndDateOfLastTSProcessedForAccruals As Date
                ' Same day as tEndDate, kept apart because it is both passed with the write and
                ' saved to UserSettings below; unlike DateForAccrualBalances it keeps any time of
                ' day that StartDate carries.
                EndDateOfLastTSProcessedForAccruals = StartDate.AddDays(If(IsWeekly, 6, 13))
                ' Adjustments are written to MainSiteName, not SiteName, so a store's accruals are
                ' kept at the main site whichever location runs this.
                modAPIAccrualv2_0.WriteTimesheetAdjustments(Form, MainSiteName, Accruals, EndDateOfLastTSProcessedForAccruals, False, False)

                ' ChangedSubmittedv2_0 is ByRef, so the caller's edited copy is marked processed
                ' as well as the copy written below.
                ChangedSubmittedv2_0.AccrualsProcessed = True

                ' The optional setting is marked as holding a value before the new end date is
                ' stored in it.
                If UserSettings.EndDateOfLastTSProcessedForAccruals.Set = False Then
                    UserSettings.EndDateOfLastTSProcessedForAccruals.Set = True
                End If
                UserSettings.EndDateOfLastTSProcessedForAccruals.Value = EndDateOfLastTSProcessedForAccruals

                ' Stays False outside a centralised setup, so such a location is not treated as
                ' the bureau for either the central marking or the timesheet type below.
                Dim ThisLocIsPayBureau As Boolean
                If GarviDex.CentralisedPayrollBureau Then ThisLocIsPayBureau = GarviDex.ThisLocationIsPayrollBureau

                ' Central marking happens only when the bureau itself is processing the main
                ' site's own timesheet; a failure returns False after the adjustments have already
                ' been written.
                If MainSiteName = SiteName AndAlso ThisLocIsPayBureau Then
                    If modAPITimesheetv2_0.MarkAccrualsProcessedFromCentral(Form, MainSiteName, StartDate, True) = False Then
                        ProcessAccrualsAndRecordOnLockedTimesheet = False
                        GoTo LeaveFunction
                    End If
                End If

                ' Built from the original, not the changed timesheet, and the original is passed
                ' beside it to the write, so the flag set below is the change being saved; FASTER
                ' selects a direct clone over a JSON serialise and deserialise round trip.
                Dim SubmittedToWrite As Timesheet
                If ObsaTo.Core.FASTER Then
                    SubmittedToWrite = ObsaTo.Core.APIClone(Of Timesheet)(OrigSubmittedv2_0)
                Else
                    SubmittedToWrite = ObsaTo.Core.JSONDeserialise(Of Timesheet)(ObsaTo.Core.JSONSerialise(OrigSubmittedv2_0, New String() {}))
                End If
                ' Setting the flag on the written copy is what makes the check at the top skip
                ' this timesheet next time.
                SubmittedToWrite.AccrualsProcessed = True

                ' The timesheet type is 1 when this location is the bureau and 0 otherwise; a
                ' failed write returns False after the adjustments, the user setting and any
                ' central mark have been stored.
                If modAPITimesheetv2_0.Write(Form, SiteName, CType(If(ThisLocIsPayBureau, 1, 0), TimesheetType), StartDate, True, OrigSubmittedv2_0, SubmittedToWrite, False) = False Then
                    ProcessAccrualsAndRecordOnLockedTimesheet = False
                    GoTo LeaveFunction
                End If
            End If
        End If

        ' Runs only on this normal path; every GoTo LeaveFunction exit, including the early
        ' success exits, skips it.
        If ReEnableControlsOnSuccess Then StartupHelpers.StartupTasks.RunStartupTask()

        ' Success is reported both when the work was done and when AccrualsProcessed or
        ' UsesAccruals left nothing to do.
        ProcessAccrualsAndRecordOnLockedTimesheet = True
LeaveFunction:
    End Function
    ''' <summary>
    ''' Adds to acrAPI2_0 the credits that subUse.GetAPIAccrualInfo returns for each accrual of each
    ''' group, for each staff member whose first site is SiteName, who is active in the period and
    ''' whose pay group is that group. For the two per-day bases it first reads the stored balance
    ''' at EndDateForThisRoster so it can stop credits at the accrual's MaxMins; credits on other
    ''' bases are added as returned.
    ''' </summary>
    Private Sub CalculateAccrualsForTimesheet(ByVal Form As Form, ByVal SiteName As String, ByRef acrAPI2_0 As AccrualsList, ByVal subUse As clSubmitted, ByVal payUse As clGroups.clPayGroup, ByVal stfAPI2_0 As StaffListWithStates, ByVal StartDate As Date, ByVal EndDateForThisRoster As Date, ByVal IsWeekly As Boolean)
        'Add the accruals of each staff member of this site, per group and accrual,
        'to the list of accrual adjustments.
        Dim staffAccruals As AccrualsListItem
        ' Running balance for the current staff member and accrual, reset before each one and
        ' raised by every credit added.
        Dim balance As Double
        Dim isDaily As Boolean
        Dim isWeeklyBasis As Boolean

        ' Loops run group, then accrual, then staff, so each staff member is tested once per
        ' accrual of every group and passes the filters only for their own group.
        For Each grpUse As clGroups.clGroup In payUse.Groups
            For Each acr As clGroups.clAccrual In grpUse.Accruals
                For Each staffMember As StaffListItemWithState In stfAPI2_0.Items
                    ' Staff with no sites are skipped, and only the first listed site counts, so
                    ' someone whose first site is elsewhere gets nothing from this site's
                    ' timesheet.
                    If staffMember.Sites.Count <= 0 Then Continue For
                    If Not (staffMember.Sites(0) = SiteName) Then Continue For
                    If _StaffListItem.modAPIStaffListItem.WasTerminatedBefore(staffMember, StartDate) Then Continue For
                    If _StaffListItem.modAPIStaffListItem.WillStartAfter(staffMember, EndDateForThisRoster) Then Continue For
                    ' Group names are compared as exact strings.
                    If grpUse.Name <> staffMember.PayGroup Then Continue For

                    ' The staff start date, state and average weekly hours go in with the period,
                    ' and the returned list can hold several dated credits for one staff member
                    ' and accrual.
                    Dim returnedAccruals As List(Of clSubmitted.clAPIAccrual) = subUse.GetAPIAccrualInfo(staffMember.Code,
                                                staffMember.StartDate.Set, staffMember.StartDate.Value, staffMember.State, staffMember.AvgWeeklyHrs,
                                                payUse, grpUse.Name, acr,
                                                StartDate, EndDateForThisRoster, IsWeekly)

                    ' Both per-day bases count as daily and the weeks-per-year basis as weekly;
                    ' any other basis leaves both False, so no balance is read and no cap applies.
                    isDaily = False
                    isWeeklyBasis = False
                    Select Case acr.Basis
                        Case enmAccrualBasis.nz_accrue_fixed_hours_per_day_worked, enmAccrualBasis.nz_accrue_fixed_hours_per_day_not_worked
                            isDaily = True
                        Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                            isWeeklyBasis = True
                    End Select

                    ' A fresh AccrualsListItem per staff member and accrual keeps one person's
                    ' stored accruals out of the next read.
                    balance = 0
                    staffAccruals = New AccrualsListItem
                    If isDaily OrElse isWeeklyBasis Then
                        'Read the current balance of this accrual for the staff member
                        If _comodSerialise.ReadAccrualsForEmployeeAPI2_0(Form, Cloud.Session.modSession.Username, CLng(staffMember.Code), False, stfAPI2_0, payUse, Nothing, staffAccruals, True) Then
                            If staffAccruals.Items.ContainsKey(acr.Name) Then
                                balance = modAPIAccrualv2_0.GetHoursAtEndOfDay(payUse, EndDateForThisRoster, staffAccruals.Items(acr.Name))
                            End If
                        End If
                    End If

                    ' Each returned credit is tested against the running balance in turn.
                    For r As Integer = 0 To returnedAccruals.Count - 1
                        If isDaily Then
                            ' With a non-zero MaxMins, once the balance has reached or passed the
                            ' maximum every later credit is skipped outright; a MaxMins of 0 turns
                            ' the cap off.
                            If acr.MaxMins <> 0 Then
                                'Already at the maximum
                                If Not (balance < acr.MaxMins) Then Continue For
                            End If
                        End If

                        Dim accrualInfo As clSubmitted.clAPIAccrual = returnedAccruals(r)
                        ' The credit is added to the balance before the cap test, so the test
                        ' below sees the balance it would reach.
                        balance += accrualInfo.Minutes

                        If isDaily Then
                            ' Trims the credit to what fits under the cap: with MaxMins 480, a
                            ' balance of 450 and a credit of 60, the balance becomes 510 and the
                            ' credit is cut to 60 - (510 - 480) = 30. The balance itself stays at
                            ' 510, so the next credit fails the test above.
                            If acr.MaxMins > 0 Then
                                If balance > acr.MaxMins Then
                                    'Adjust amount
                                    accrualInfo.Minutes = CSng(accrualInfo.Minutes - (balance - acr.MaxMins))
                                End If
                            End If
                        End If

                        ' Each credit keeps its own effective date and comment; the roster end
                        ' date and the daily and weekly flags travel with it to the write.
                        modAPIAccrualv2_0.AddAdjustment(acrAPI2_0, CLng(staffMember.Code), acr.Name, False, accrualInfo.Minutes, accrualInfo.EffectiveDate, accrualInfo.Comment, True,
                                      EndDateForThisRoster.Date, isDaily, isWeeklyBasis)
                        accrualInfo = Nothing
                    Next
                Next
            Next
        Next

    End Sub
    ''' <summary>
    ''' For the staff member on one timesheet row, adds an adjustment for each role of the pay group
    ''' that applies to the staff member's group and names an accrual, using the first role-minutes
    ''' entry for that role. The amount is signed by AccrueAdd: minutes times AccrueMult for most
    ''' bases, or the number of days the role was worked for the per-day bases. Each adjustment is
    ''' dated on xEndDate with the clock time of the call.
    ''' </summary>
    Private Sub AddTerminationAdjustments(ByVal labAPI2_0 As StaffListItemWithState, ByRef acrAPI2_0 As AccrualsList, ByVal subUse As clSubmitted, ByVal payUse As clGroups.clPayGroup, ByVal subRowI As Integer, ByVal xEndDate As Date)
        'Add an adjustment for each role of the staff member's group that accrues.

        Dim grpUse As clGroups.clGroup
        ' A Nothing group ends the routine with no adjustments for this staff member.
        grpUse = GetPayGroup(labAPI2_0, payUse)
        If grpUse Is Nothing Then Exit Sub

        ' Role minutes for the whole row; -1 is passed where the balance checks pass a day index.
        Dim rmin As List(Of clSubmitted.clRoleMinutes) = subUse.Rows(subRowI).GetRoleMinutes(False, subUse.DayIsConfirmed, -1)

        For Each roleUse As clGroups.clRole In payUse.Roles
            If roleUse.ApplicGroups.Contains(grpUse.Name) = False Then Continue For
            ' A role that names no accrual adds nothing.
            If roleUse.Accrue = "" Then Continue For

            ' The Exit For at the end is reached only by an entry whose role name matches, so one
            ' entry per role is used.
            For dI As Integer = 0 To rmin.Count - 1
                If rmin(dI).RoleName <> roleUse.Name Then Continue For

                Dim minutes As Single = 0
                ' Roles flagged InOT accrue on overtime as well as ordinary minutes; others accrue
                ' on ordinary minutes only.
                If roleUse.InOT Then
                    minutes = rmin(dI).NonOTMinutes + rmin(dI).OTMinutes
                Else
                    minutes = rmin(dI).NonOTMinutes
                End If

                ' Zero minutes for the role add nothing.
                If minutes <> 0 Then
                    Dim accrI As Integer = grpUse.IndexOfAccrual(roleUse.Accrue)
                    Dim isDaily As Boolean = False
                    Dim isWeekly As Boolean = False
                    ' AccrueAdd picks the sign: 240 minutes at AccrueMult 0.5 gives 120 when
                    ' adding and -120 when not.
                    Dim accAmount As Double = If(roleUse.AccrueAdd, 1, -1) * minutes * roleUse.AccrueMult

                    ' An accrual name not in the group gives -1, and the role then adds nothing.
                    If accrI <> -1 Then
                        Select Case grpUse.Accruals(accrI).Basis
                            Case enmAccrualBasis.nz_accrue_fixed_hours_per_day_worked, enmAccrualBasis.nz_accrue_fixed_hours_per_day_not_worked
                                isDaily = True
                            Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                                isWeekly = True
                        End Select

                        ' For the per-day bases the minutes are dropped and the amount becomes the
                        ' signed count of days: a role worked on 3 days gives 3, or -3 when
                        ' AccrueAdd is False.
                        If isDaily Then
                            'Count the days on which this role was worked
                            Dim daysWorked As Integer = 0
                            For dayI As Integer = 0 To subUse.Rows(subRowI).Days.Count - 1
                                ' A day counts once if the role has any minutes on it, however
                                ' many.
                                If subUse.Rows(subRowI).Days(dayI).RoleMinutes(roleUse.Name, roleUse.InOT) > 0 Then
                                    daysWorked += 1
                                End If
                            Next
                            accAmount = If(roleUse.AccrueAdd, 1, -1) * daysWorked
                        End If

                        ' The date is xEndDate's calendar day with the current clock time; the
                        ' description joins the basis wording, a message-table string and the role
                        ' name.
                        modAPIAccrualv2_0.AddAdjustment(acrAPI2_0, CLng(labAPI2_0.Code), roleUse.Accrue, False, CSng(accAmount),
                                      New DateTime(xEndDate.Year, xEndDate.Month, xEndDate.Day, Now.Hour, Now.Minute, Now.Second),
                                      modAPIAccrualv2_0.GetDaysHoursWeeksText(grpUse.Accruals(accrI).Basis) & StringTable.StringTable.GetMessageText(5448) & roleUse.Name,
                                      True, xEndDate.Date, isDaily, isWeekly)
                    End If
                End If
                Exit For
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns each staff member's accrual balances as at the day before RosterStartDate. Every
    ''' early exit, including a failed read, returns the same empty clAccruals, so a caller cannot
    ''' tell a failure from having no accruals; control re-enabling and the startup task run only
    ''' after a successful conversion.
    ''' </summary>
    Public Function GetAccrualBalancesAtStartDateOfRoster(ByVal Form As Form, ByVal SiteCode As String, ByVal RosterStartDate As Date, ByVal stfUse As clStaff, ByVal stfAPI2_0 As StaffList, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As clAccruals
        'Get the accrual values at the day before the start date of the roster.
        Dim accUse As New clAccruals

        ' Unlike the locking path, where only the bureau proceeds, here the bureau location of a
        ' centralised setup gets empty balances.
        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            GetAccrualBalancesAtStartDateOfRoster = accUse
            Exit Function
        End If

        ' A site that does not use accruals gets empty balances unless ThisLocationIsPayrollBureau
        ' is True.
        If GarviDex.SiteDoesNotUseAccruals AndAlso GarviDex.ThisLocationIsPayrollBureau = False Then
            GetAccrualBalancesAtStartDateOfRoster = accUse
            Exit Function
        End If

        Dim grpUse As clGroups.clPayGroup
        ' The pay group in force on the roster's first day decides whether any balances are read.
        grpUse = Groups.GetPayGroupAt(RosterStartDate)

        If grpUse.UsesAccruals() = False Then
            GetAccrualBalancesAtStartDateOfRoster = accUse
            Exit Function
        End If

        Dim balances As SiteAccrualBalances = Nothing
        ' balances starts as Nothing and is handed to GetAccrualBalances; a False return leaves
        ' the result empty and skips the re-enabling below.
        If modAPIAccrualv2_0.GetAccrualBalances(Form, SiteCode, RosterStartDate, balances, False, False) = False Then
            GetAccrualBalancesAtStartDateOfRoster = accUse
            Exit Function
        End If

        ' Balances are converted as at the day before the roster starts: a roster starting on day
        ' 10 of a month gives balances at the end of day 9.
        accUse = modAPIAccrualv2_0.ConvertToclAccrualsForPrinting(balances, grpUse, stfAPI2_0, RosterStartDate.AddDays(-1))

        ' Control re-enabling and the startup task run only on this success path.
        If ReEnableControlsOnSuccess Then
            _comodLockForm.ForceReEnableControls(Nothing)
            StartupHelpers.StartupTasks.RunStartupTask()
        End If

        GetAccrualBalancesAtStartDateOfRoster = accUse
    End Function
    '----
    Private Sub AddAccrualToAPITimesheet(ByVal iAccrual As clGroups.clAccrual, ByVal iStf As clStaff, ByVal tStartDate As Date, ByVal tEndDateOfPrevTS As Date, ByVal iPayGroup As String, ByVal iSub As clSubmitted, ByVal payUse As clGroups.clPayGroup, ByRef iAccruals As clAccruals, Optional ByVal tEndDateOfCurTS As Date? = Nothing)
        'Add accruals to the timesheet
        Dim iCol As Integer = -1

        'Check if the accrual is set to accrue over columns
        If iAccrual.AddTSCol <> "" Then
            'Find the index of the specified column.
            iCol = payUse.IndexOfColumn(iAccrual.AddTSCol)
        End If

        ' Only the per-non-overtime-hour basis works without a timesheet column; any other basis
        ' needs AddTSCol to name a column that IndexOfColumn finds, or the whole routine is
        ' skipped for this accrual.
        If iAccrual.Basis <> enmAccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked AndAlso iCol = -1 Then GoTo Skip

        ' rowAccrue is the calendar day of tEndDateOfPrevTS with the current clock time; both
        ' callers in this module pass the last day of the current period there, 6 or 13 days after
        ' the start.
        Dim rowAccrue As New DateTime(tEndDateOfPrevTS.Year, tEndDateOfPrevTS.Month, tEndDateOfPrevTS.Day, Now.Hour, Now.Minute, Now.Second)
        ' When a checked day is passed in tEndDateOfCurTS, the adjustments take that day as their
        ' effective date instead of rowAccrue.
        Dim rowAccrue2 As Date = If(tEndDateOfCurTS Is Nothing, rowAccrue, tEndDateOfCurTS)

        ' Staff are filtered by the period window and by exact pay group name before any hours are
        ' read.
        For I As Integer = 0 To iStf.Count - 1
            If iStf(I).WasTerminatedBefore(tStartDate) Then GoTo Skip1
            If iStf(I).WillStartAfter(tEndDateOfPrevTS) Then GoTo Skip1
            If iPayGroup <> iStf(I).PayGroup Then GoTo Skip1

            Dim hoursToAccrue As Single = 0
            ' The returned figure drives the per-non-overtime-hour credit, and hoursToAccrue,
            ' handed to the same call, seeds the column-based amount below.
            Dim iHoursToAccrue As Single = iSub.HoursToAccrueOn(iStf(I).Code, payUse, iPayGroup, iCol, hoursToAccrue)

            ' The amount is hours times the accrual's Minutes, rounded to two decimals by
            ' formatting: 7.5 hours at 0.04 gives 0.30. Zero hours add nothing.
            If iAccrual.Basis = enmAccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked AndAlso iHoursToAccrue <> 0 Then
                iAccruals.AddAdjustment(iStf(I).Code, iAccrual.Name, modEnums.enmAdjustType.ADD_VALUE, CSng(Format(iHoursToAccrue * iAccrual.Minutes, "0.00")), rowAccrue2, "Employee Works NonOT Hours", True, rowAccrue, False, False)
            End If

            ' Starts as the column hours; the per-day bases overwrite it with a count of days.
            Dim hWorked As Double = hoursToAccrue
            Dim WholeOrParart As Boolean = False
            Dim ApplicDaysInLateWeek As Boolean = False

            Select Case iAccrual.Basis
                Case enmAccrualBasis.nz_accrue_fixed_hours_per_day_worked, enmAccrualBasis.nz_accrue_fixed_hours_per_day_not_worked
                    WholeOrParart = True
                    'Count the days on which a role that accrues this was worked
                    Dim daysWorked As Integer = 0
                    ' A staff member with no timesheet row keeps hWorked at 0 and gets no per-day
                    ' credit.
                    Dim subRowI As Integer = iSub.Rows.IndexOf(iStf(I).Code)
                    hWorked = 0
                    If subRowI <> -1 Then
                        For t As Integer = 0 To iSub.Rows(subRowI).Days.Count - 1
                            ' Only the first role in payUse.Roles whose Accrue matches is tested
                            ' on each day, because of the Exit For: if roles A and B both accrue
                            ' this and a day has only B worked, that day is not counted.
                            For A As Integer = 0 To payUse.Roles.Count - 1
                                If payUse.Roles(A).Accrue = iAccrual.Name Then
                                    If iSub.Rows(subRowI).Days(t).RoleMinutes(payUse.Roles(A).Name, payUse.Roles(A).InOT) > 0 Then
                                        daysWorked += 1
                                    End If
                                    Exit For
                                End If
                            Next
                        Next
                        hWorked = daysWorked
                    End If
                Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                    ' The weeks-per-year basis keeps the column hours and only sets the weekly
                    ' flag passed with the adjustment.
                    ApplicDaysInLateWeek = True
            End Select

            ' A zero amount, from no hours or no days, adds nothing.
            If hWorked <> 0 Then
                ' The description joins message-table strings, the basis wording and the column's
                ' name or alias, or another message-table string when no column is set.
                iAccruals.AddAdjustment(iStf(I).Code, iAccrual.Name, modEnums.enmAdjustType.ADD_VALUE, CSng(hWorked), rowAccrue2,
                                        StringTable.StringTable.GetMessageText(242066) & modAPIAccrualv2_0.GetDaysWeeksHoursText(iAccrual.Basis) & StringTable.StringTable.GetMessageText(242102) & If(iCol = -1, StringTable.StringTable.GetMessageText(5286), payUse.Columns(iCol).NameOrAlias()),
                                        True, rowAccrue, WholeOrParart, ApplicDaysInLateWeek)
            End If
Skip1:
        Next I
Skip:
    End Sub
    ''' <summary>
    ''' Same as AddAccrualToAPITimesheet but reads hours and days from collated timesheet rows keyed
    ''' by staff code. DayIndex is passed on to HoursToAccrueOn and bounds the days counted for the
    ''' per-day bases.
    ''' </summary>
    Private Sub AddAccrualToAPITimesheet2(ByVal sAcct As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow), ByVal iAccrual As clGroups.clAccrual, ByVal iStf As clStaff, ByVal tStartDate As Date, ByVal tEndDateOfPrevTS As Date, ByVal iPayGroup As String, ByVal payUse As clGroups.clPayGroup, ByRef iAccruals As clAccruals, Optional ByVal tEndDateOfCurTS As Date? = Nothing, Optional ByVal DayIndex As Integer = -1)

        'Add accruals to the timesheet
        Dim iCol As Integer = -1

        'Check if the accrual is set to accrue over columns
        If iAccrual.AddTSCol <> "" Then
            'Find the index of the specified column.
            iCol = payUse.IndexOfColumn(iAccrual.AddTSCol)
        End If

        ' Same gate as the clSubmitted version: without a found column only the
        ' per-non-overtime-hour basis proceeds.
        If iAccrual.Basis <> enmAccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked AndAlso iCol = -1 Then GoTo Skip

        ' Dates are built as in AddAccrualToAPITimesheet: period end with the current clock time,
        ' and tEndDateOfCurTS as the effective date when given.
        Dim rowAccrue As New DateTime(tEndDateOfPrevTS.Year, tEndDateOfPrevTS.Month, tEndDateOfPrevTS.Day, Now.Hour, Now.Minute, Now.Second)
        Dim rowAccrue2 As Date = If(tEndDateOfCurTS Is Nothing, rowAccrue, tEndDateOfCurTS)

        For I As Integer = 0 To iStf.Count - 1
            If iStf(I).WasTerminatedBefore(tStartDate) Then GoTo Skip1
            If iStf(I).WillStartAfter(tEndDateOfPrevTS) Then GoTo Skip1
            If iPayGroup <> iStf(I).PayGroup Then GoTo Skip1

            Dim sAcctRow As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = Nothing
            ' Staff with no collated row are skipped before any adjustment.
            If sAcct.TryGetValue(iStf(I).Code, sAcctRow) = False Then GoTo Skip1

            Dim hoursToAccrue As Single = 0
            ' DayIndex is passed through so the hours reflect the timesheet up to the checked day.
            Dim iHoursToAccrue As Single = sAcctRow.HoursToAccrueOn(payUse, iPayGroup, iCol, hoursToAccrue, DayIndex)

            'Add to the accrual timesheet
            If iAccrual.Basis = enmAccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked AndAlso iHoursToAccrue <> 0 Then
                iAccruals.AddAdjustment(iStf(I).Code, iAccrual.Name, modEnums.enmAdjustType.ADD_VALUE, CSng(Format(iHoursToAccrue * iAccrual.Minutes, "0.00")), rowAccrue2, "Employee Works NonOT Hours", True, rowAccrue, False, False)
            End If

            Dim hWorked As Double = hoursToAccrue
            Dim WholeOrParart As Boolean = False
            Dim ApplicDaysInLateWeek As Boolean = False

            Select Case iAccrual.Basis
                Case enmAccrualBasis.nz_accrue_fixed_hours_per_day_worked, enmAccrualBasis.nz_accrue_fixed_hours_per_day_not_worked
                    WholeOrParart = True
                    'Count the days up to the day index on which a role that accrues this was worked
                    Dim daysWorked As Integer = 0
                    hWorked = 0
                    ' Counts days 0 through DayIndex, or 0 through 13 when DayIndex is -1; a
                    ' DayIndex of 3 covers four days. The row's Days must hold at least that many
                    ' entries.
                    For t As Integer = 0 To If(DayIndex = -1, 13, DayIndex)
                        For A As Integer = 0 To payUse.Roles.Count - 1
                            If payUse.Roles(A).Accrue = iAccrual.Name Then
                                ' As in the clSubmitted version, only the first role whose Accrue
                                ' matches is checked on each day.
                                If sAcctRow.Days(t).RoleMinutes(payUse.Roles(A).Name, payUse.Roles(A).InOT) > 0 Then daysWorked += 1
                                Exit For
                            End If
                        Next
                    Next
                    hWorked = daysWorked
                Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                    ApplicDaysInLateWeek = True
            End Select

            ' Adjustments go into iAccruals, the caller's object, not a copy.
            If hWorked <> 0 Then
                iAccruals.AddAdjustment(iStf(I).Code, iAccrual.Name, modEnums.enmAdjustType.ADD_VALUE, CSng(hWorked), rowAccrue2,
                                        StringTable.StringTable.GetMessageText(242066) & modAPIAccrualv2_0.GetDaysWeeksHoursText(iAccrual.Basis) & StringTable.StringTable.GetMessageText(242102) & If(iCol = -1, StringTable.StringTable.GetMessageText(5286), payUse.Columns(iCol).NameOrAlias()),
                                        True, rowAccrue, WholeOrParart, ApplicDaysInLateWeek)
            End If
Skip1:
        Next I
Skip:

    End Sub

    ''' <summary>
    ''' For one staff member and one accrual, appends the same column and per-non-overtime-hour
    ''' credits as AddAccrualToAPITimesheet straight onto accRow's adjustment list, without the
    ''' staff filters or clAccruals.AddAdjustment. The flag after the comment is False here where
    ''' AddAdjustment callers pass True.
    ''' </summary>
    Private Sub AddCreditsForPeriodSubmittedForIndividual(ByVal iAccrual As clGroups.clAccrual, ByVal stfUse As clStaff.Entry, ByVal StartDate As Date,
                                         ByVal EndDateFortWeeklyDefault As Date, ByVal subUse As clSubmitted, ByVal payUse As clGroups.clPayGroup, ByRef accRow As clAccruals.clAccrual, Optional ByVal EndDateOfTS As Date? = Nothing)
        'Add accruals to the timesheet
        Dim iCol As Integer = -1

        'Check if the accrual is set to accrue over columns
        If iAccrual.AddTSCol <> "" Then
            'Find the index of the specified column.
            iCol = payUse.IndexOfColumn(iAccrual.AddTSCol)
        End If

        ' Skips unless the basis is per non-overtime hour or AddTSCol names a column that is
        ' found.
        If iAccrual.Basis <> enmAccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked AndAlso iCol = -1 Then GoTo Skip

        ' rowAccrue uses the period end day with the current clock time; EndDateOfTS, when given,
        ' becomes the effective date.
        Dim rowAccrue As New DateTime(EndDateFortWeeklyDefault.Year, EndDateFortWeeklyDefault.Month, EndDateFortWeeklyDefault.Day, Now.Hour, Now.Minute, Now.Second)
        Dim rowAccrue2 As Date = If(EndDateOfTS Is Nothing, rowAccrue, EndDateOfTS)

        Dim hoursToAccrue As Single = 0
        ' The staff member's own pay group name is passed, so no group filter is needed.
        Dim iHoursToAccrue As Single = subUse.HoursToAccrueOn(stfUse.Code, payUse, stfUse.PayGroup, iCol, hoursToAccrue)

        '----
        'Add to the accrual timesheet
        If iAccrual.Basis = enmAccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked AndAlso iHoursToAccrue <> 0 Then
            ' Two-decimal rounding of hours times Minutes, as in the list version.
            accRow.Adjustments.Add(New clAccruals.clAdjust(modEnums.enmAdjustType.ADD_VALUE, CSng(Format(iHoursToAccrue * iAccrual.Minutes, "0.00")), rowAccrue2, "Employee Works NonOT Hours", False, rowAccrue, False, False))
        End If

        Dim hWorked As Double = hoursToAccrue
        Dim WholeOrParart As Boolean = False
        Dim ApplicDaysInLateWeek As Boolean = False

        Select Case iAccrual.Basis
            Case enmAccrualBasis.nz_accrue_fixed_hours_per_day_worked, enmAccrualBasis.nz_accrue_fixed_hours_per_day_not_worked
                WholeOrParart = True
                'Count the days on which a role that accrues this was worked
                Dim daysWorked As Integer = 0
                ' Without a timesheet row the per-day amount is 0 and nothing is added.
                Dim subRowI As Integer = subUse.Rows.IndexOf(stfUse.Code)
                hWorked = 0
                If subRowI <> -1 Then
                    For t As Integer = 0 To subUse.Rows(subRowI).Days.Count - 1
                        ' The first role in payUse.Roles that accrues this accrual is the only one
                        ' checked per day.
                        For a As Integer = 0 To payUse.Roles.Count - 1
                            If payUse.Roles(a).Accrue = iAccrual.Name Then
                                If subUse.Rows(subRowI).Days(t).RoleMinutes(payUse.Roles(a).Name, payUse.Roles(a).InOT) > 0 Then
                                    daysWorked += 1
                                End If
                                Exit For
                            End If
                        Next
                    Next
                    hWorked = daysWorked
                End If
            Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                ApplicDaysInLateWeek = True
        End Select

        ' Non-zero hours, or days for the per-day bases, become one more ADD_VALUE adjustment on
        ' accRow.
        If hWorked <> 0 Then
            accRow.Adjustments.Add(New clAccruals.clAdjust(modEnums.enmAdjustType.ADD_VALUE, CSng(hWorked), rowAccrue2,
                                   StringTable.StringTable.GetMessageText(242066) & modAPIAccrualv2_0.GetDaysHoursWeeksText(iAccrual.Basis) & StringTable.StringTable.GetMessageText(242102) & If(iCol = -1, StringTable.StringTable.GetMessageText(5286), payUse.Columns(iCol).NameOrAlias()),
                                   False, rowAccrue, WholeOrParart, ApplicDaysInLateWeek))
        End If
        '----

Skip:
    End Sub
    ''' <summary>
    ''' Collated-row version of AddCreditsForPeriodSubmittedForIndividual for one staff member and
    ''' one accrual. It passes -1 as the day to HoursToAccrueOn and counts days 0 to 13 whatever day
    ''' is being checked, while dateToAccrueOn sets the effective date.
    ''' </summary>
    Private Sub AddCreditsForPeriodSubmittedForIndividual2(ByVal sAcctUse As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow, ByVal iAccrual As clGroups.clAccrual, ByVal stfUse As clStaff.Entry, ByVal StartDate As Date,
                                         ByVal EndDateForWeeklyDefault As Date, ByVal payUse As clGroups.clPayGroup,
                                         ByRef accRow As clAccruals.clAccrual, Optional ByVal dateToAccrueOn As Date? = Nothing)
        '-----
        'Add adjustments based on the hours needing to be accrued
        '-----
        Dim iCol As Integer = -1

        'Check if the accrual is set to accrue over columns
        If iAccrual.AddTSCol <> "" Then
            'Find the index of the specified column.
            iCol = payUse.IndexOfColumn(iAccrual.AddTSCol)
        End If

        ' Same gate: bases other than per non-overtime hour need a found timesheet column.
        If iAccrual.Basis <> enmAccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked AndAlso iCol = -1 Then GoTo Skip

        Dim rowAccrue As New DateTime(EndDateForWeeklyDefault.Year, EndDateForWeeklyDefault.Month, EndDateForWeeklyDefault.Day, Now.Hour, Now.Minute, Now.Second)
        Dim rowAccrue2 As Date = If(dateToAccrueOn Is Nothing, rowAccrue, dateToAccrueOn)

        Dim hoursToAccrue As Single = 0
        ' hoursToAccrue is handed to the call and then seeds hWorked, as in the other versions.
        Dim iHoursToAccrue As Single = sAcctUse.HoursToAccrueOn(payUse,
                                                                stfUse.PayGroup,
                                                                iCol,
                                                                hoursToAccrue, -1)

        '----
        'Add to the accrual timesheet
        If iAccrual.Basis = enmAccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked AndAlso iHoursToAccrue <> 0 Then
            accRow.Adjustments.Add(New clAccruals.clAdjust(modEnums.enmAdjustType.ADD_VALUE, CSng(Format(iHoursToAccrue * iAccrual.Minutes, "0.00")), rowAccrue2, "Employee Works NonOT Hours", False, rowAccrue, False, False))
        End If

        Dim hWorked As Double = hoursToAccrue
        Dim isWholeOrPart As Boolean = False
        Dim isWeeklySplit As Boolean = False

        Select Case iAccrual.Basis
            Case enmAccrualBasis.nz_accrue_fixed_hours_per_day_worked, enmAccrualBasis.nz_accrue_fixed_hours_per_day_not_worked
                isWholeOrPart = True
                'Count the days of the timesheet on which a role that accrues this was worked
                Dim daysWorked As Integer = 0
                hWorked = 0
                ' A fixed range of 14 days, so the row must hold at least 14 Days.
                For t As Integer = 0 To 13
                    For a As Integer = 0 To payUse.Roles.Count - 1
                        If payUse.Roles(a).Accrue = iAccrual.Name Then
                            If sAcctUse.Days(t).RoleMinutes(payUse.Roles(a).Name, payUse.Roles(a).InOT) > 0 Then
                                daysWorked += 1
                            End If
                            Exit For
                        End If
                    Next
                Next
                hWorked = daysWorked
            Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                isWeeklySplit = True
        End Select

        ' Adds nothing when the hours or days come to zero.
        If hWorked <> 0 Then
            accRow.Adjustments.Add(New clAccruals.clAdjust(modEnums.enmAdjustType.ADD_VALUE, CSng(hWorked), rowAccrue2,
                                   StringTable.StringTable.GetMessageText(242066) & modAPIAccrualv2_0.GetDaysHoursWeeksText(iAccrual.Basis) & StringTable.StringTable.GetMessageText(242102) & If(iCol = -1, StringTable.StringTable.GetMessageText(5286), payUse.Columns(iCol).NameOrAlias()),
                                   False, rowAccrue, isWholeOrPart, isWeeklySplit))
        End If

        '----
Skip:
    End Sub

    ''' <summary>
    ''' Two passes over the timesheet. First, each accrual of each group gets the column and
    ''' per-non-overtime-hour credits through AddAccrualToAPITimesheet. Then, for each active staff
    ''' member with a timesheet row, each role of their group that names an accrual adds one
    ''' adjustment dated tEndDate, worth minutes times AccrueMult or a count of days worked, with
    ''' AccrueAdd choosing between ADD_VALUE and SET_TO_VALUE.
    ''' </summary>
    Public Sub AddAccrualsToTimesheet(ByVal payUse As clGroups.clPayGroup, ByVal stfUse As clStaff, ByVal tStartDate As Date, ByVal tEndDate As Date,
                                      ByVal subUse As clSubmitted, ByRef acrUse As clAccruals)
        'Add accruals to the timesheet for the days worked in the timesheet.

        Dim x As Integer
        Dim y As Integer
        Dim grpUse As clGroups.clGroup
        Dim I As Integer
        Dim staffMemberIndex As Integer
        Dim subRowI As Integer
        Dim rolnow As clGroups.clRole
        Dim dI As Integer
        Dim rl As Integer
        Dim rmin As List(Of clSubmitted.clRoleMinutes)
        Dim rmin2 As Single
        Dim accAmount As Single
        Dim profileDesc As String
        Dim isDaily As Boolean
        Dim isWeekly As Boolean
        Dim payBasis As modEnums.enmAccrualBasis

        For x = 0 To payUse.Groups.Count - 1
            grpUse = payUse.Groups(x)

            For y = 0 To grpUse.Accruals.Count - 1
                ' The first pass takes its period end from the global FortnightlyTimesheet flag,
                ' 13 or 6 days after tStartDate, not from tEndDate.
                AddAccrualToAPITimesheet(grpUse.Accruals(y), stfUse, tStartDate, tStartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6)), grpUse.Name, subUse, payUse, acrUse)
            Next
            grpUse = Nothing
        Next

        For staffMemberIndex = 0 To stfUse.Count - 1
            ' Staff who left before the start or start after tEndDate are skipped.
            If stfUse(staffMemberIndex).WasTerminatedBefore(tStartDate) Then
                Continue For
            End If

            If stfUse(staffMemberIndex).WillStartAfter(tEndDate) Then
                Continue For
            End If

            ' No group or no timesheet row means nothing from the role pass for this person.
            grpUse = GetPayGroup(stfUse(staffMemberIndex), payUse)
            If grpUse Is Nothing Then Continue For

            subRowI = subUse.Rows.IndexOf(stfUse(staffMemberIndex).Code)
            If subRowI = -1 Then Continue For

            ' Role minutes for the whole row, with True as the first argument where the balance
            ' checks pass False.
            rmin = subUse.Rows(subRowI).GetRoleMinutes(True, subUse.DayIsConfirmed, -1)

            For I = 0 To payUse.Roles.Count - 1
                rolnow = payUse.Roles(I)

                'Identify each role that accrues in this group
                If rolnow.ApplicGroups.Contains(grpUse.Name) = False Then GoTo NextGroupRole

                ' Roles naming no accrual jump to the label that moves on to the next role.
                If rolnow.Accrue = "" Then GoTo NextGroupRole

                ' One entry per role is used: the Exit For below ends the scan after the first
                ' entry with this role's name.
                For dI = 0 To rmin.Count - 1
                    If rmin(dI).RoleName <> rolnow.Name Then Continue For

                    rmin2 = 0
                    If rolnow.InOT Then
                        rmin2 = rmin(dI).NonOTMinutes + rmin(dI).OTMinutes
                    Else
                        rmin2 = rmin(dI).NonOTMinutes
                    End If
                    ' Unlike AddTerminationAdjustments, the amount carries no sign; AccrueAdd
                    ' picks the adjustment type instead. 300 minutes at AccrueMult 0.5 gives 150.
                    accAmount = rmin2 * rolnow.AccrueMult

                    isDaily = False
                    isWeekly = False
                    rl = grpUse.IndexOfAccrual(rolnow.Accrue)
                    ' An accrual not in the group ends the scan for this role without adding
                    ' anything.
                    If rl = -1 Then Exit For

                    payBasis = grpUse.Accruals(rl).Basis
                    Select Case payBasis
                        Case enmAccrualBasis.nz_accrue_fixed_hours_per_day_worked, enmAccrualBasis.nz_accrue_fixed_hours_per_day_not_worked
                            isDaily = True
                        Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                            isWeekly = True
                    End Select

                    ' Per-day bases replace the amount with the number of days the role was
                    ' worked, counting a day once whatever its minutes.
                    If isDaily Then
                        'Count the days on which this role was worked
                        Dim daysWorked As Integer = 0
                        For dayI As Integer = 0 To subUse.Rows(subRowI).Days.Count - 1
                            If subUse.Rows(subRowI).Days(dayI).RoleMinutes(rolnow.Name, rolnow.InOT) > 0 Then
                                daysWorked += 1
                            End If
                        Next
                        accAmount = daysWorked
                    End If

                    ' The trimmed basis wording is the whole description here.
                    profileDesc = modAPIAccrualv2_0.GetDaysHoursWeeksText(grpUse.Accruals(rl).Basis).Trim

                    ' Dated tEndDate, with the current time as the second date.
                    acrUse.AddAdjustment(stfUse(staffMemberIndex).Code,
                                         rolnow.Accrue,
                                         If(rolnow.AccrueAdd, modEnums.enmAdjustType.ADD_VALUE, modEnums.enmAdjustType.SET_TO_VALUE),
                                         accAmount,
                                         tEndDate,
                                         profileDesc, False, Now, isDaily, isWeekly)
                    Exit For
                Next
NextGroupRole:
                rolnow = Nothing
            Next
        Next

    End Sub
    ''' <summary>
    ''' Projects each staff member's accrual balances to the end of day DayIndex and reports those
    ''' that go negative. Column and per-non-overtime-hour credits are added straight into
    ''' inoutAccruals and stay there after the call. Role adjustments go into a per-staff list that
    ''' starts as a clone and is never assigned back, and that list is used for the balance. Each
    ''' finding is appended to outErrors or outWarnings as one line ending in vbCrLf.
    ''' </summary>
    Public Sub AddAccruedAmountsInTimesheet(ByRef inoutAccruals As clAccruals,
                                            ByVal payUse As clGroups.clPayGroup, ByVal stfUse As clStaff,
                                            ByVal subUse As clSubmitted, ByVal StartDate As Date, ByVal DayIndex As Integer, ByRef outErrors As String, ByRef outWarnings As String,
                                            Optional ByVal Departments As List(Of String) = Nothing)
        'This procedure adds to the accruals the amounts accrued in the timesheet up to
        '  and including the day index, and reports the accruals that have a negative balance.

        If Departments Is Nothing Then Departments = New List(Of String)

        ' An omitted Departments list has become empty above, which turns the department filter on
        ' the reports off.
        Dim grpUse As clGroups.clGroup
        For x As Integer = 0 To payUse.Groups.Count - 1
            grpUse = payUse.Groups(x)

            For y As Integer = 0 To grpUse.Accruals.Count - 1
                ' The effective date is the checked day, StartDate plus DayIndex, so DayIndex 0
                ' dates these credits on the first day.
                AddAccrualToAPITimesheet(grpUse.Accruals(y), stfUse, StartDate, StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6)), grpUse.Name, subUse, payUse, inoutAccruals, StartDate.AddDays(DayIndex))
            Next
            grpUse = Nothing
        Next

        For staffMemberIndex As Integer = 0 To stfUse.Count - 1
            ' The row index is found before the filters; -1 skips the role and balance checks for
            ' this staff member further down.
            Dim iAcrRow As Integer = subUse.Rows.IndexOf(stfUse(staffMemberIndex).Code)
            ' Staff whose main site is not this one are never checked here.
            If ThisIsMainSiteForStaffMember(stfUse(staffMemberIndex)) = False Then
                Continue For
            End If

            If stfUse(staffMemberIndex).WasTerminatedBefore(StartDate) Then
                Continue For
            End If

            ' The active window runs to the last day of the period set by FortnightlyTimesheet.
            If stfUse(staffMemberIndex).WillStartAfter(StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6))) Then
                Continue For
            End If

            grpUse = GetPayGroup(stfUse(staffMemberIndex), payUse)
            If grpUse Is Nothing Then Continue For

            ' Role adjustments below are appended to accrsThisStaff, which starts as a clone of
            ' the stored list, or empty when the staff member has no entry.
            Dim accrsThisStaff As New List(Of clAccruals.clAccrual)
            Dim grpI As Integer = inoutAccruals.IndexOfEntry(stfUse(staffMemberIndex).Code)
            If grpI <> -1 Then
                accrsThisStaff = _comodMain.Clone(Of List(Of clAccruals.clAccrual))(inoutAccruals.Entries(grpI).Accruals)
            End If

            If iAcrRow <> -1 Then 'We need to know what amount to add
                ' Role minutes up to DayIndex, so hours worked later in the period are not used.
                Dim rmin As List(Of clSubmitted.clRoleMinutes) = subUse.Rows(iAcrRow).GetRoleMinutes(False, subUse.DayIsConfirmed, DayIndex)

                ' Minutes per accrual name from roles that do not add, used for the note on each
                ' negative balance.
                Dim HoursByAccrRow As New SortedList(Of String, Single) 'Index is the Accrual name - i.e. Taken

                For roleIndex As Integer = 0 To payUse.Roles.Count - 1
                    Dim roleUse As clGroups.clRole = payUse.Roles(roleIndex)

                    'We are now looping through each role to see which ones use accruals
                    If roleUse.ApplicGroups.Contains(grpUse.Name) AndAlso roleUse.Accrue <> "" Then

                        ' For each accruing role only the first role-minutes entry with its name
                        ' is used; every branch below ends with Exit For.
                        For dI As Integer = 0 To rmin.Count - 1

                            If rmin(dI).RoleName <> roleUse.Name Then
                                'If this row doesn't refer to this role, then we move on.
                                Continue For
                            End If

                            'It is of this role so now get the accrual of the staff member
                            Dim accrOfRoleIndex As Integer = -1
                            ' Finds the staff member's accrual by name, adding an empty one when
                            ' missing so the adjustment has somewhere to go.
                            For ax As Integer = 0 To accrsThisStaff.Count - 1
                                If accrsThisStaff(ax).Name = roleUse.Accrue Then
                                    accrOfRoleIndex = ax
                                    Exit For
                                End If
                            Next
                            If accrOfRoleIndex = -1 Then
                                Dim newAccrual As New clAccruals.clAccrual
                                newAccrual.Name = roleUse.Accrue
                                accrsThisStaff.Add(newAccrual)
                                accrOfRoleIndex = accrsThisStaff.Count - 1
                            End If

                            Dim minutes As Single = 0
                            If roleUse.InOT = False Then
                                minutes = rmin(dI).NonOTMinutes
                            Else
                                minutes = rmin(dI).NonOTMinutes + rmin(dI).OTMinutes
                            End If

                            ' Minutes times AccrueMult, so 90 minutes at 1 gives 90; AccrueAdd
                            ' later picks ADD_VALUE or SET_TO_VALUE rather than a sign.
                            Dim accAmount As Single = minutes * roleUse.AccrueMult

                            Dim isDaily As Boolean = False
                            Dim isWeekly As Boolean = False

                            Dim I As Integer = grpUse.IndexOfAccrual(roleUse.Accrue)
                            ' An accrual not in the group gets no adjustment, but the role's
                            ' minutes are still recorded below.
                            If I <> -1 Then
                                Dim payBasis As enmAccrualBasis = grpUse.Accruals(I).Basis
                                Select Case payBasis
                                    Case enmAccrualBasis.nz_accrue_fixed_hours_per_day_worked, enmAccrualBasis.nz_accrue_fixed_hours_per_day_not_worked
                                        isDaily = True
                                    Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                                        isWeekly = True
                                End Select

                                ' Per-day bases count days over the row's full Days list, not only
                                ' up to DayIndex.
                                If isDaily Then
                                    'Count the days on which this role was worked
                                    Dim daysWorked As Integer = 0
                                    For t As Integer = 0 To subUse.Rows(iAcrRow).Days.Count - 1
                                        If subUse.Rows(iAcrRow).Days(t).RoleMinutes(roleUse.Name, roleUse.InOT) > 0 Then
                                            daysWorked += 1
                                        End If
                                    Next
                                    accAmount = daysWorked
                                End If

                                Dim strIsProfInDays As String = modAPIAccrualv2_0.GetDaysHoursWeeksText(grpUse.Accruals(I).Basis).Trim

                                ' Dated on the checked day, with the period end as the second
                                ' date.
                                accrsThisStaff(accrOfRoleIndex).Adjustments.Add(New clAccruals.clAdjust(
                                                If(roleUse.AccrueAdd, modEnums.enmAdjustType.ADD_VALUE, modEnums.enmAdjustType.SET_TO_VALUE),
                                                accAmount,
                                                StartDate.AddDays(DayIndex),
                                                strIsProfInDays,
                                                False, StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6)),
                                                isDaily,
                                                isWeekly))
                            End If

                            ' Roles that add to the accrual stop here; only non-adding roles have
                            ' their minutes kept.
                            If roleUse.AccrueAdd Then Exit For

                            'Keep the minutes taken on this day for each accrual
                            If HoursByAccrRow.ContainsKey(accrsThisStaff(accrOfRoleIndex).Name) Then
                                HoursByAccrRow(accrsThisStaff(accrOfRoleIndex).Name) += minutes
                                Exit For
                            End If
                            ' The first minutes for an accrual start a new entry; later ones are
                            ' added to it above.
                            HoursByAccrRow.Add(accrsThisStaff(accrOfRoleIndex).Name, minutes)
                            Exit For
                        Next
                    End If
                    roleUse = Nothing
                Next

                ' Each accrual now held for the staff member is checked, including ones created
                ' above.
                For accRowI As Integer = 0 To accrsThisStaff.Count - 1
                    Dim I As Integer = grpUse.IndexOfAccrual(accrsThisStaff(accRowI).Name)
                    ' Accruals outside the group or with NoPromptOnNegativeBalance set are not
                    ' reported.
                    If I <> -1 AndAlso grpUse.Accruals(I).NoPromptOnNegativeBalance = False Then
                        ' Sorts the stored and newly appended adjustments together before the
                        ' balance is taken from them.
                        accrsThisStaff(accRowI).SortAdjustments()
                        Dim existRoleThatAccrue As Boolean = False
                        'Look to see if still any role exists that accrue in this accrue row.
                        For A As Integer = 0 To rmin.Count - 1
                            ' An accrual is checked only if some role worked up to DayIndex
                            ' accrues it in this group, so a negative balance on an accrual with
                            ' no such work in the period is not reported.
                            Dim rolIndx As Integer = payUse.IndexOfRole(rmin(A).RoleName, grpUse.Name)
                            If rolIndx <> -1 AndAlso payUse.Roles(rolIndx).Accrue <> "" _
                               AndAlso payUse.Roles(rolIndx).Accrue = accrsThisStaff(accRowI).Name _
                               AndAlso payUse.Roles(rolIndx).ApplicGroups.Contains(grpUse.Name) Then
                                existRoleThatAccrue = True
                                Exit For
                            End If
                        Next
                        If existRoleThatAccrue Then
                            ' R is the balance at the end of the checked day, worked out from the
                            ' staff start date, the accrual settings and the sorted adjustments.
                            Dim R As Single = modAPIAccrualv2_0.GetHoursAtEndOfDay(stfUse(staffMemberIndex).StartDateSet, stfUse(staffMemberIndex).StartDate,
                                                                 grpUse.Accruals(I), payUse,
                                                                 StartDate.AddDays(DayIndex), accrsThisStaff(accRowI).Adjustments)
                            If R < 0 Then

                                ' The recorded minutes become hours for the note: 90 minutes gives
                                ' 1.50.
                                Dim dr As Single = 0
                                If HoursByAccrRow.ContainsKey(accrsThisStaff(accRowI).Name) Then
                                    dr = HoursByAccrRow(accrsThisStaff(accRowI).Name) / 60.0F
                                End If

                                ' The note is added only when some minutes were recorded;
                                ' otherwise it is empty.
                                Dim confAc As String = If(dr > 0, StringTable.StringTable.GetMessageText(4922) & Format(dr, "0.00") _
                                                                      & " hour had been taken on this day so far.", "")

                                ' Allowed negatives are errors only below a non-zero
                                ' NegativeBalanceValue and warnings otherwise; disallowed
                                ' negatives are errors. With NegativeBalanceValue -10, R = -12 is
                                ' an error and R = -4 a warning; with 0, any allowed negative is a
                                ' warning.
                                If grpUse.Accruals(I).AllowNegativeBalance Then
                                    If grpUse.Accruals(I).NegativeBalanceValue <> 0 AndAlso R < grpUse.Accruals(I).NegativeBalanceValue Then
                                        ' A report is made when no departments are given, when the
                                        ' day has paid splits in one of them, or when the staff
                                        ' member's first department is in the list.
                                        If Departments.Count = 0 OrElse subUse.Rows(iAcrRow).Days(DayIndex).PaidSplitsForDepartments(Departments) > 0 OrElse Departments.Contains(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, stfUse(staffMemberIndex).Code)) Then
                                            ' Name order follows LocOpts.ShowSurnameLast, and the
                                            ' balance is shown to two decimals.
                                            outErrors &= stfUse(staffMemberIndex).FullName(Not LocOpts.ShowSurnameLast, True, True, False) & ": " & accrsThisStaff(accRowI).Name & " has negative balance: " & Format(R, "0.00") & " hours" & confAc & vbCrLf
                                        End If
                                    ElseIf Departments.Count = 0 OrElse subUse.Rows(iAcrRow).Days(DayIndex).PaidSplitsForDepartments(Departments) > 0 OrElse Departments.Contains(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, stfUse(staffMemberIndex).Code)) Then
                                        outWarnings &= stfUse(staffMemberIndex).FullName(Not LocOpts.ShowSurnameLast, True, True, False) & ": " & accrsThisStaff(accRowI).Name & " has negative balance: " & Format(R, "0.00") & " hours" & confAc & vbCrLf
                                    End If
                                ElseIf Departments.Count = 0 OrElse subUse.Rows(iAcrRow).Days(DayIndex).PaidSplitsForDepartments(Departments) > 0 OrElse Departments.Contains(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, stfUse(staffMemberIndex).Code)) Then
                                    outErrors &= stfUse(staffMemberIndex).FullName(Not LocOpts.ShowSurnameLast, True, True, False) & ": " & accrsThisStaff(accRowI).Name & " has negative balance: " & Format(R, "0.00") & " hours" & confAc & vbCrLf
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Adds up, across all days of a timesheet row, the role minutes for each paid split whose role
    ''' is found in grpUse, accrues AccrualName and, when Department is not empty, is in that
    ''' department. Splits with no role type are ignored. A day's role minutes are added once for
    ''' each qualifying split on that day.
    ''' </summary>
    Private Function AddAccrualForDaysWorkedPerRoleRowStartDate(ByVal subUse As clSubmitted, ByVal subRowI As Integer, ByVal Department As String, ByVal AccrualName As String, ByVal payUse As clGroups.clPayGroup, ByVal grpUse As clGroups.clGroup) As Single
        'Sum the minutes of the paid splits (of the department, if given) whose role accrues the accrual.
        Dim minutes As Single = 0

        For K As Integer = 0 To subUse.Rows(subRowI).Days.Count - 1
            For splitI As Integer = 0 To subUse.Rows(subRowI).Days(K).PaidSplits.Count - 1
                Dim split As clSubmitted.clPaidSplit = subUse.Rows(subRowI).Days(K).PaidSplits(splitI)
                If split.RoleType <> "" Then
                    If Department = "" OrElse split.Department = Department Then
                        ' Looks the role up within grpUse; roles not found there add nothing.
                        Dim roleI As Integer = payUse.IndexOfRole(split.RoleType, grpUse.Name)
                        If roleI <> -1 Then
                            If payUse.Roles(roleI).Accrue = AccrualName AndAlso payUse.Roles(roleI).ApplicGroups.Contains(grpUse.Name) Then
                                If payUse.Roles(roleI).Accrue <> "" Then
                                    minutes += subUse.Rows(subRowI).GetRoleMinutes(split.RoleType, K)
                                End If
                            End If
                        End If
                    End If
                End If
                split = Nothing
            Next
        Next

        ' Returns minutes, 0 when no split qualifies.
        AddAccrualForDaysWorkedPerRoleRowStartDate = minutes
    End Function

    ''' <summary>
    ''' Timesheet version of AddAccruedAmountsInTimesheet, reading collated rows. It differs in
    ''' three ways: the main-site filter applies only when staff may be assigned to several stores,
    ''' an accrual not in the group ends the role scan, and the department test uses the staff
    ''' member's shift on the checked day. Reports carry no note of hours taken.
    ''' </summary>
    Public Sub AddAccruedAmountsInTimesheet(ByRef inoutAccruals As clAccruals,
                                            ByVal payUse As clGroups.clPayGroup, ByVal stfUse As clStaff,
                                            ByVal tshUse2_0 As Timesheet, ByVal StartDate As Date, ByVal DayIndex As Integer, ByRef outErrors As String, ByRef outWarnings As String,
                                            Optional ByVal Departments As List(Of String) = Nothing)
        'This procedure adds to the accruals the amounts accrued in the timesheet up to
        '  and including the day index, and reports the accruals that have a negative balance.

        If Departments Is Nothing Then Departments = New List(Of String)
        ' Collated rows keyed by staff code, built once and used by both the credit pass and the
        ' role pass.
        Dim sAcct As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow) = modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(tshUse2_0)

        For grpI As Integer = 0 To payUse.Groups.Count - 1
            Dim grpUse As clGroups.clGroup = payUse.Groups(grpI)
            For acrI As Integer = 0 To grpUse.Accruals.Count - 1
                ' As in the clSubmitted version, these credits go straight into inoutAccruals,
                ' dated on the checked day.
                AddAccrualToAPITimesheet2(sAcct, grpUse.Accruals(acrI), stfUse, StartDate,
                                              StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6)),
                                              grpUse.Name, payUse, inoutAccruals, StartDate.AddDays(DayIndex), DayIndex)
            Next
            grpUse = Nothing
        Next
        ' Date of the checked day, used to find the staff member's shift below.
        Dim dayDateThisDayStartDate As Date = StartDate.AddDays(DayIndex)

        For staffMemberIndex As Integer = 0 To stfUse.Count - 1
            ' Non-main-site staff are skipped only when AllowAssigningStaffToMultipleStores is
            ' True.
            If ThisIsMainSiteForStaffMember(stfUse(staffMemberIndex)) = False AndAlso GarviDex.AllowAssigningStaffToMultipleStores = True Then
                Continue For
            End If

            If stfUse(staffMemberIndex).WasTerminatedBefore(StartDate) Then
                Continue For
            End If

            If stfUse(staffMemberIndex).WillStartAfter(StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6))) Then
                Continue For
            End If

            Dim grpUse As clGroups.clGroup = GetPayGroup(stfUse(staffMemberIndex), payUse)
            If grpUse Is Nothing Then Continue For

            Dim accrsThisStaff As New List(Of clAccruals.clAccrual)
            Dim grpI As Integer = inoutAccruals.IndexOfEntry(stfUse(staffMemberIndex).Code)
            If grpI <> -1 Then
                ' Same cloned starting list as the clSubmitted version; accrsThisStaff is never
                ' assigned back into inoutAccruals.
                accrsThisStaff = _comodMain.Clone(Of List(Of clAccruals.clAccrual))(inoutAccruals.Entries(grpI).Accruals)
            End If

            Dim sAcct2 As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = Nothing
            'Check whether this staff member has a row in the timesheet.
            If sAcct.TryGetValue(stfUse(staffMemberIndex).Code, sAcct2) Then

                ' Role minutes up to DayIndex, read from the collated row with the timesheet's
                ' days.
                Dim rmin As List(Of modAPIAwardCollatedRowv2_0.CollatedTimesheetRow.RoleMinutes) = sAcct2.GetRoleMinutes(False, StartDate, tshUse2_0.Days, DayIndex)

                For roleI As Integer = 0 To payUse.Roles.Count - 1
                    Dim roleUse As clGroups.clRole = payUse.Roles(roleI)

                    'We are now looping through each role to see which ones use accruals
                    If roleUse.ApplicGroups.Contains(grpUse.Name) AndAlso roleUse.Accrue <> "" Then

                        For dI As Integer = 0 To rmin.Count - 1

                            If rmin(dI).RoleName <> roleUse.Name Then
                                'If this row doesn't refer to this role, then we move on.
                                Continue For
                            End If

                            'It is of this role so now get the accrual of the staff member
                            Dim accrOfRoleIndex As Integer = -1
                            For ax As Integer = 0 To accrsThisStaff.Count - 1
                                If accrsThisStaff(ax).Name = roleUse.Accrue Then
                                    accrOfRoleIndex = ax
                                    Exit For
                                End If
                            Next
                            If accrOfRoleIndex = -1 Then
                                Dim newAccrual As New clAccruals.clAccrual
                                newAccrual.Name = roleUse.Accrue
                                accrsThisStaff.Add(newAccrual)
                                accrOfRoleIndex = accrsThisStaff.Count - 1
                            End If

                            Dim minutes As Single = 0
                            If roleUse.InOT = False Then
                                minutes = rmin(dI).NonOTMinutes
                            Else
                                minutes = rmin(dI).NonOTMinutes + rmin(dI).OTMinutes
                            End If

                            Dim accAmount As Single = minutes * roleUse.AccrueMult

                            Dim isDaily As Boolean = False
                            Dim isWeekly As Boolean = False

                            Dim I As Integer = grpUse.IndexOfAccrual(roleUse.Accrue)
                            ' Here an accrual not in the group ends the scan for this role with no
                            ' adjustment.
                            If I = -1 Then Exit For

                            Dim payBasis As enmAccrualBasis = grpUse.Accruals(I).Basis
                            Select Case payBasis
                                Case enmAccrualBasis.nz_accrue_fixed_hours_per_day_worked, enmAccrualBasis.nz_accrue_fixed_hours_per_day_not_worked
                                    isDaily = True
                                Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                                    isWeekly = True
                            End Select

                            If isDaily Then
                                'Count the days up to the day index on which this role was worked
                                Dim daysWorked As Integer = 0
                                ' Counts days 0 to DayIndex, or 0 to 13 when DayIndex is -1;
                                ' DayIndex 5 covers six days.
                                For t As Integer = 0 To If(DayIndex = -1, 13, DayIndex)
                                    If sAcct2.Days(t).RoleMinutes(payUse.Roles(roleI).Name, payUse.Roles(roleI).InOT) > 0 Then
                                        daysWorked += 1
                                    End If
                                Next
                                accAmount = daysWorked
                            End If

                            Dim strIsProfInDays As String = modAPIAccrualv2_0.GetDaysHoursWeeksText(grpUse.Accruals(I).Basis).Trim

                            accrsThisStaff(accrOfRoleIndex).Adjustments.Add(New clAccruals.clAdjust(
                                            If(roleUse.AccrueAdd, modEnums.enmAdjustType.ADD_VALUE, modEnums.enmAdjustType.SET_TO_VALUE),
                                            accAmount,
                                            StartDate.AddDays(DayIndex),
                                            strIsProfInDays,
                                            False, StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6)),
                                            isDaily,
                                            isWeekly))
                            ' One entry per role, as elsewhere.
                            Exit For
                        Next
                    End If
                    roleUse = Nothing
                Next

                ' -1 when the staff member has no shift on the checked day, which makes the
                ' paid-split department test False below.
                Dim rowIndexOfShift As Integer = _Day.modAPIDay.IndexOfShift(tshUse2_0.Days(dayDateThisDayStartDate), stfUse(staffMemberIndex).Code)

                For accRowI As Integer = 0 To accrsThisStaff.Count - 1
                    Dim I As Integer = grpUse.IndexOfAccrual(accrsThisStaff(accRowI).Name)
                    If I <> -1 AndAlso grpUse.Accruals(I).NoPromptOnNegativeBalance = False Then
                        accrsThisStaff(accRowI).SortAdjustments()
                        Dim existRoleThatAccrueInThisAccrue As Boolean = False
                        'Look to see if still any role exists that accrue in this accrue row.
                        For A As Integer = 0 To rmin.Count - 1
                            Dim rolIndx As Integer = payUse.IndexOfRole(rmin(A).RoleName, grpUse.Name)
                            If rolIndx <> -1 AndAlso payUse.Roles(rolIndx).Accrue <> "" _
                               AndAlso payUse.Roles(rolIndx).Accrue = accrsThisStaff(accRowI).Name _
                               AndAlso payUse.Roles(rolIndx).ApplicGroups.Contains(grpUse.Name) Then
                                existRoleThatAccrueInThisAccrue = True
                                Exit For
                            End If
                        Next
                        If existRoleThatAccrueInThisAccrue Then
                            Dim R As Single = modAPIAccrualv2_0.GetHoursAtEndOfDay(stfUse(staffMemberIndex).StartDateSet,
                                                                 stfUse(staffMemberIndex).StartDate,
                                                                 grpUse.Accruals(I), payUse,
                                                                 StartDate.AddDays(DayIndex), accrsThisStaff(accRowI).Adjustments)
                            'Check for a negative balance
                            If R < 0 Then
                                ' Same department rule as the other version, with paid splits read
                                ' from the shift on the checked day.
                                Dim paidInDepartment As Boolean = rowIndexOfShift <> -1 AndAlso _Shift.modAPIShift.PaidSplitsForDepartments(tshUse2_0.Days(dayDateThisDayStartDate).Shifts(rowIndexOfShift), Departments) > 0
                                If grpUse.Accruals(I).AllowNegativeBalance Then
                                    ' Error below a non-zero limit, warning otherwise, and error
                                    ' when negatives are not allowed.
                                    If grpUse.Accruals(I).NegativeBalanceValue <> 0 AndAlso R < grpUse.Accruals(I).NegativeBalanceValue Then
                                        If Departments.Count = 0 OrElse paidInDepartment OrElse Departments.Contains(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, stfUse(staffMemberIndex).Code)) Then
                                            outErrors &= stfUse(staffMemberIndex).FullName(Not LocOpts.ShowSurnameLast, True, True, False) & ": " & accrsThisStaff(accRowI).Name & " has negative balance: " & Format(R, "0.00") & " hours" & vbCrLf
                                        End If
                                    ElseIf Departments.Count = 0 OrElse paidInDepartment OrElse Departments.Contains(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, stfUse(staffMemberIndex).Code)) Then
                                        outWarnings &= stfUse(staffMemberIndex).FullName(Not LocOpts.ShowSurnameLast, True, True, False) & ": " & accrsThisStaff(accRowI).Name & " has negative balance: " & Format(R, "0.00") & " hours" & vbCrLf
                                    End If
                                ElseIf Departments.Count = 0 OrElse paidInDepartment OrElse Departments.Contains(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, stfUse(staffMemberIndex).Code)) Then
                                    outErrors &= stfUse(staffMemberIndex).FullName(Not LocOpts.ShowSurnameLast, True, True, False) & ": " & accrsThisStaff(accRowI).Name & " has negative balance: " & Format(R, "0.00") & " hours" & vbCrLf
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Result of one staff member's balance check, with names and values held in two lists at
    ''' matching positions.
    ''' </summary>
    Public Class EmployeeAccrual
        ''' <summary>
        ''' Set from FullName by the balance routines; stays empty when the staff member's group is
        ''' not found.
        ''' </summary>
        Public StaffName As String
        ''' <summary>
        ''' AccrualNames(i) pairs with AccrualValues(i); the balance routines store 0 unless the
        ''' balance is negative.
        ''' </summary>
        Public AccrualNames As List(Of String)
        Public AccrualValues As List(Of Single)

        ''' <summary>
        ''' Starts with an empty name and empty lists, so callers can read them without Nothing
        ''' checks.
        ''' </summary>
        Public Sub New()
            StaffName = ""
            AccrualNames = New List(Of String)
            AccrualValues = New List(Of Single)
        End Sub
    End Class
    ''' <summary>
    ''' Works out one staff member's balances at the end of day DayIndex and returns them in an
    ''' EmployeeAccrual, with non-negative balances reported as 0. It clones the staff member's
    ''' stored accruals, adds period credits for each accrual already held, adds role adjustments
    ''' from the timesheet row, then asks GetHoursAtEndOfDay for each balance.
    ''' </summary>
    Public Function GetAccrualsForIndividualEmployeeOnSpecificDate(ByVal accr As clAccruals,
                                                                   ByVal DayIndex As Integer, ByVal StaffMember As clStaff.Entry,
                                                                   ByVal subUse As clSubmitted, ByVal payUse As clGroups.clPayGroup, ByVal StartDate As Date) As EmployeeAccrual
        'Get the accrual balances of the staff member at the end of the day index,
        '  including the amounts accrued in the timesheet so far.
        Dim accEmp As New EmployeeAccrual
        Dim thisEntryAccruals As New List(Of clAccruals.clAccrual)

        ' A staff member with no stored entry starts from an empty list, so only accruals reached
        ' through roles below are reported.
        Dim thisEntryIndex As Integer = accr.IndexOfEntry(StaffMember.Code)
        If thisEntryIndex <> -1 Then
            thisEntryAccruals = _comodMain.Clone(Of List(Of clAccruals.clAccrual))(accr.Entries(thisEntryIndex).Accruals)
        End If

        ' Without a group the result comes back with an empty name and no accruals.
        Dim grpUse As clGroups.clGroup = GetPayGroup(StaffMember, payUse)
        If grpUse Is Nothing Then Return accEmp

        'Add the credits for the period submitted
        For accI As Integer = 0 To thisEntryAccruals.Count - 1
            ' Credits are added only for accruals the staff member already holds that also belong
            ' to the group; accruals created below get none.
            Dim grpAccrI As Integer = grpUse.IndexOfAccrual(thisEntryAccruals(accI).Name)
            If grpAccrI = -1 Then Continue For
            ' Credits are dated on the checked day, StartDate plus DayIndex.
            AddCreditsForPeriodSubmittedForIndividual(grpUse.Accruals(grpAccrI), StaffMember, StartDate, StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6)),
                                                      subUse, payUse, thisEntryAccruals(accI), StartDate.AddDays(DayIndex))
        Next

        Dim subRowI As Integer = subUse.Rows.IndexOf(StaffMember.Code)
        If subRowI <> -1 Then
            ' Role minutes up to DayIndex.
            Dim rmin As List(Of clSubmitted.clRoleMinutes) = subUse.Rows(subRowI).GetRoleMinutes(False, subUse.DayIsConfirmed, DayIndex)

            For roleIndex As Integer = 0 To payUse.Roles.Count - 1
                Dim roleUse As clGroups.clRole = payUse.Roles(roleIndex)

                If roleUse.ApplicGroups.Contains(grpUse.Name) AndAlso roleUse.Accrue <> "" Then
                    ' One entry per accruing role is used.
                    For dI As Integer = 0 To rmin.Count - 1
                        If rmin(dI).RoleName <> roleUse.Name Then Continue For

                        'Find the staff member's accrual that the role accrues
                        Dim accEmpIndex As Integer = -1
                        For ax As Integer = 0 To thisEntryAccruals.Count - 1
                            If thisEntryAccruals(ax).Name = roleUse.Accrue Then
                                accEmpIndex = ax
                                Exit For
                            End If
                        Next
                        ' Missing accruals are created empty so the role's adjustment can be held.
                        If accEmpIndex = -1 Then
                            'Create the accrual row as it does not exist
                            Dim accEmpRow As New clAccruals.clAccrual
                            accEmpRow.Name = roleUse.Accrue
                            thisEntryAccruals.Add(accEmpRow)
                            accEmpIndex = thisEntryAccruals.Count - 1
                        End If

                        Dim minutes As Single = 0
                        If roleUse.InOT = False Then
                            minutes = rmin(dI).NonOTMinutes
                        Else
                            minutes = rmin(dI).NonOTMinutes + rmin(dI).OTMinutes
                        End If

                        ' Minutes times AccrueMult unless the basis is per day.
                        Dim accAmount As Single = minutes * roleUse.AccrueMult
                        Dim isDaily As Boolean = False
                        Dim isWeekly As Boolean = False
                        Dim iA As Integer = grpUse.IndexOfAccrual(roleUse.Accrue)
                        If iA <> -1 Then
                            Dim payBasis As enmAccrualBasis = grpUse.Accruals(iA).Basis
                            Select Case payBasis
                                Case enmAccrualBasis.nz_accrue_fixed_hours_per_day_worked, enmAccrualBasis.nz_accrue_fixed_hours_per_day_not_worked
                                    isDaily = True
                                Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                                    isWeekly = True
                            End Select

                            If isDaily Then
                                'Get number of days on which this role was worked
                                Dim daysWorked As Integer = 0
                                ' Days are counted over the whole row rather than up to DayIndex.
                                For t As Integer = 0 To subUse.Rows(subRowI).Days.Count - 1
                                    If subUse.Rows(subRowI).Days(t).RoleMinutes(roleUse.Name, roleUse.InOT) > 0 Then
                                        daysWorked += 1
                                    End If
                                Next
                                accAmount = daysWorked
                            End If

                            Dim strIsProfInDays As String = modAPIAccrualv2_0.GetDaysHoursWeeksText(grpUse.Accruals(iA).Basis).Trim

                            ' The type follows AccrueAdd, and the adjustment is dated on the
                            ' checked day with the period end as the second date.
                            thisEntryAccruals(accEmpIndex).Adjustments.Add(New clAccruals.clAdjust(
                                            If(roleUse.AccrueAdd, modEnums.enmAdjustType.ADD_VALUE, modEnums.enmAdjustType.SET_TO_VALUE),
                                            accAmount,
                                            StartDate.AddDays(DayIndex),
                                            strIsProfInDays,
                                            False, StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6)),
                                            isDaily,
                                            isWeekly))
                        End If
                        Exit For
                    Next
                End If
                roleUse = Nothing
            Next
        End If

        ' The first FullName flag is False here, unlike the negative-balance reports, which follow
        ' LocOpts.ShowSurnameLast.
        accEmp.StaffName = StaffMember.FullName(False, True, False, False)

        For accRowI As Integer = 0 To thisEntryAccruals.Count - 1
            Dim iA As Integer = grpUse.IndexOfAccrual(thisEntryAccruals(accRowI).Name)
            If iA = -1 Then Continue For
            ' Accruals flagged NoPromptOnNegativeBalance, or outside the group, are left out of
            ' the result entirely.
            If grpUse.Accruals(iA).NoPromptOnNegativeBalance Then Continue For

            ' Sorts the combined adjustments before the balance is taken.
            thisEntryAccruals(accRowI).SortAdjustments()
            Dim actualCarryOverBalance As Single = modAPIAccrualv2_0.GetHoursAtEndOfDay(StaffMember.StartDateSet,
                                                    StaffMember.StartDate,
                                                    grpUse.Accruals(iA), payUse, StartDate.AddDays(DayIndex), thisEntryAccruals(accRowI).Adjustments)

            ' Non-negative balances are reported as 0: a balance of 3.5 gives 0 and -2.25 gives
            ' -2.25.
            If actualCarryOverBalance >= 0 Then
                accEmp.AccrualNames.Add(thisEntryAccruals(accRowI).Name)
                accEmp.AccrualValues.Add(0)
            Else
                accEmp.AccrualNames.Add(thisEntryAccruals(accRowI).Name)
                accEmp.AccrualValues.Add(actualCarryOverBalance)
            End If
        Next

        GetAccrualsForIndividualEmployeeOnSpecificDate = accEmp
    End Function
    ''' <summary>
    ''' Timesheet version: reads the staff member's collated row, uses
    ''' AddCreditsForPeriodSubmittedForIndividual2 for the credits, and counts worked days only up
    ''' to DayIndex. Results follow the same rules: one entry per held accrual in the group not
    ''' flagged NoPromptOnNegativeBalance, valued 0 unless negative.
    ''' </summary>
    Public Function GetAccrualsForIndividualEmployeeOnSpecificDate(ByVal accr As clAccruals,
                                                                   ByVal DayIndex As Integer, ByVal StaffMember As clStaff.Entry,
                                                                   ByVal tshUse As Timesheet, ByVal payUse As clGroups.clPayGroup, ByVal StartDate As Date) As EmployeeAccrual
        'Get the accrual balances of the staff member at the end of the day index,
        '  including the amounts accrued in the timesheet so far.
        Dim accEmp As New EmployeeAccrual
        Dim thisEntryAccruals As New List(Of clAccruals.clAccrual)

        Dim thisEntryIndex As Integer = accr.IndexOfEntry(StaffMember.Code)
        If thisEntryIndex <> -1 Then
            thisEntryAccruals = _comodMain.Clone(Of List(Of clAccruals.clAccrual))(accr.Entries(thisEntryIndex).Accruals)
        End If

        ' The staff member's collated row feeds both the credits and the role minutes.
        Dim sAcct As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRow(tshUse, StaffMember.Code)

        Dim grpUse As clGroups.clGroup = GetPayGroup(StaffMember, payUse)
        If grpUse Is Nothing Then Return accEmp

        'Add the credits for the period submitted
        For accI As Integer = 0 To thisEntryAccruals.Count - 1
            Dim grpAccrI As Integer = grpUse.IndexOfAccrual(thisEntryAccruals(accI).Name)
            If grpAccrI = -1 Then Continue For
            ' Credits are dated on the checked day; the collated-row credit routine counts all 14
            ' days for the per-day bases whatever DayIndex is.
            AddCreditsForPeriodSubmittedForIndividual2(sAcct, grpUse.Accruals(grpAccrI), StaffMember, StartDate, StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6)),
                                                       payUse, thisEntryAccruals(accI), StartDate.AddDays(DayIndex))
        Next

        ' Role minutes up to DayIndex from the collated row and the timesheet's days.
        Dim rmin As List(Of modAPIAwardCollatedRowv2_0.CollatedTimesheetRow.RoleMinutes) = sAcct.GetRoleMinutes(False, StartDate, tshUse.Days, DayIndex)

        For roleIndex As Integer = 0 To payUse.Roles.Count - 1
            Dim roleUse As clGroups.clRole = payUse.Roles(roleIndex)

            If roleUse.ApplicGroups.Contains(grpUse.Name) AndAlso roleUse.Accrue <> "" Then
                For dI As Integer = 0 To rmin.Count - 1
                    If rmin(dI).RoleName <> roleUse.Name Then Continue For

                    Dim minutes As Single = 0
                    If roleUse.InOT = False Then
                        minutes = rmin(dI).NonOTMinutes
                    Else
                        minutes = rmin(dI).NonOTMinutes + rmin(dI).OTMinutes
                    End If

                    'Find the staff member's accrual that the role accrues
                    Dim accEmpIndex As Integer = -1
                    For ax As Integer = 0 To thisEntryAccruals.Count - 1
                        If thisEntryAccruals(ax).Name = roleUse.Accrue Then
                            accEmpIndex = ax
                            Exit For
                        End If
                    Next
                    If accEmpIndex = -1 Then
                        'Create the accrual row as it does not exist
                        Dim accEmpRow As New clAccruals.clAccrual
                        accEmpRow.Name = roleUse.Accrue
                        thisEntryAccruals.Add(accEmpRow)
                        accEmpIndex = thisEntryAccruals.Count - 1
                    End If

                    ' The amount is minutes times AccrueMult, or for the per-day bases the days
                    ' counted below; an accrual not in the group adds nothing.
                    Dim accAmount As Single = minutes * roleUse.AccrueMult
                    Dim iA As Integer = grpUse.IndexOfAccrual(roleUse.Accrue)
                    Dim isDaily As Boolean = False
                    Dim isWeekly As Boolean = False
                    If iA <> -1 Then
                        Dim payBasis As enmAccrualBasis = grpUse.Accruals(iA).Basis
                        Select Case payBasis
                            Case enmAccrualBasis.nz_accrue_fixed_hours_per_day_worked, enmAccrualBasis.nz_accrue_fixed_hours_per_day_not_worked
                                isDaily = True
                            Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                                isWeekly = True
                        End Select

                        If isDaily Then
                            'Get number of days up to the day index on which this role was worked
                            Dim daysWorked As Integer = 0
                            ' Counts days 0 to DayIndex, or 0 to 13 when DayIndex is -1.
                            For t As Integer = 0 To If(DayIndex = -1, 13, DayIndex)
                                If sAcct.Days(t).RoleMinutes(payUse.Roles(roleIndex).Name, payUse.Roles(roleIndex).InOT) > 0 Then
                                    daysWorked += 1
                                End If
                            Next
                            accAmount = daysWorked
                        End If

                        Dim strIsProfInDays As String = modAPIAccrualv2_0.GetDaysHoursWeeksText(grpUse.Accruals(iA).Basis).Trim

                        thisEntryAccruals(accEmpIndex).Adjustments.Add(New clAccruals.clAdjust(
                                        If(roleUse.AccrueAdd, modEnums.enmAdjustType.ADD_VALUE, modEnums.enmAdjustType.SET_TO_VALUE),
                                        accAmount,
                                        StartDate.AddDays(DayIndex),
                                        strIsProfInDays,
                                        False, StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6)),
                                        isDaily,
                                        isWeekly))
                    End If
                    ' The first matching entry only.
                    Exit For
                Next
            End If
            roleUse = Nothing
        Next

        accEmp.StaffName = StaffMember.FullName(False, True, False, False)

        For accRowI As Integer = 0 To thisEntryAccruals.Count - 1
            Dim iA As Integer = grpUse.IndexOfAccrual(thisEntryAccruals(accRowI).Name)
            If iA = -1 Then Continue For
            If grpUse.Accruals(iA).NoPromptOnNegativeBalance Then Continue For

            thisEntryAccruals(accRowI).SortAdjustments()
            Dim actualCarryOverBalance As Single = modAPIAccrualv2_0.GetHoursAtEndOfDay(StaffMember.StartDateSet, StaffMember.StartDate,
                                                             grpUse.Accruals(iA), payUse, StartDate.AddDays(DayIndex), thisEntryAccruals(accRowI).Adjustments)

            ' Negative balances are kept as they are; anything else is reported as 0.
            If actualCarryOverBalance < 0 Then
                accEmp.AccrualNames.Add(thisEntryAccruals(accRowI).Name)
                accEmp.AccrualValues.Add(actualCarryOverBalance)
            Else
                accEmp.AccrualNames.Add(thisEntryAccruals(accRowI).Name)
                accEmp.AccrualValues.Add(0)
            End If
        Next

        GetAccrualsForIndividualEmployeeOnSpecificDate = accEmp
    End Function
End Module
End Namespace
