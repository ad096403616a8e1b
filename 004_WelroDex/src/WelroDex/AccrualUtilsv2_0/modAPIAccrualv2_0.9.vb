' Reads stored accrual balances and turns them into "set to" adjustments that are dated just
' before a roster or timesheet period, so later accrual calculations start from a known balance.
' One function seeds each staff member's starting balances for a roster and marks day-based or
' week-based accrual types using the pay group active at the roster start. Another seeds the same
' balances into a per-staff sorted list, then hands it with the timesheet's collated rows to
' AddAccrualsToTimesheet to add what the period accrues. The third applies group and role
' adjustments when a locked timesheet is processed, writes them, and records the processed flag so
' later passes skip that timesheet.
Imports System.Math
Imports System.Reflection
Imports ObsaTo.Core
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.PayRollTaxUtilsv2_0
Imports WelroDex.LeaveRequestUtilsv2_0
Imports WelroDex.AwardUtilsv2_0
Imports WelroDex.RosterUtilsv2_0
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.PayGroupUtilsv2_0
Imports ObsaTo
Imports WelroDex.TimeUtils

Namespace WelroDex.AccrualUtilsv2_0
    Partial Public Module modAPIAccrualv2_0

        ''' <summary>
        ''' Returns an AccrualsList with one entry per staff member in the stored balances. Each
        ''' accrual holds a single "set to" adjustment equal to its stored balance. On any early
        ''' exit the list comes back empty, and the caller cannot tell that apart from a site with
        ''' no balances.
        ''' </summary>
        Public Function GetAccrualBalancesAtStartDateOfRoster(ByVal WageLochAPIv2_0 As ObsaTo.Core,
                                                    ByVal SiteCode As String,
                                                    ByVal SiteGarviDex As Core.GarviDexSettings,
                                                    ByVal SiteUserSettings As Core.UserSettings,
                                                    ByVal SitePayGroups As Core.PayGroups,
                                                    ByVal SitePayDetails As Core.PayDetails,
                                                    ByVal SitePubHols As Core.PubHols,
                                                    ByVal SiteLocHols As Core.PubHols,
                                                    ByVal RosterStartDate As Date,
                                                    ByVal SiteStaffList As Core.StaffList,
                                                    ByRef outError As String) _
                                                    As Core.AccrualsList
            '
            ' This code gets the balances at end of day for the day before the first day
            ' of the roster so we have the correct staring Balance for all staff at site
            '
            Dim adjustments As New Core.AccrualsList
            Dim lPayGroups As Core.PayGroup
            Dim balances As Core.SiteAccrualBalances
            Dim dteBeforeFirstTS As Date

            ' A centralised payroll bureau location gets no starting balances from here.
            If SiteGarviDex.CentralisedPayrollBureau Then
                If SiteGarviDex.ThisLocationIsPayrollBureau Then
                    GetAccrualBalancesAtStartDateOfRoster = adjustments
                    Exit Function
                End If
            End If

            ' A site without accruals returns nothing unless it is the bureau location itself.
            If SiteGarviDex.SiteDoesNotUseAccruals Then
                If Not SiteGarviDex.ThisLocationIsPayrollBureau Then
                    GetAccrualBalancesAtStartDateOfRoster = adjustments
                    Exit Function
                End If
            End If

            Try
                ' Steps back one timesheet period from the first timesheet's start: 14 days when
                ' fortnightly, 7 when weekly. If the setting can't be read, the function quietly
                ' returns the empty list.
                dteBeforeFirstTS = SiteUserSettings.StartDateOfFirstTS.AddDays(-If(SiteGarviDex.FortnightlyTimesheet, 14, 7))
            Catch ex As Exception
                GetAccrualBalancesAtStartDateOfRoster = adjustments
                Exit Function
            End Try

            ' Only the pay group active on the roster start date is used to classify accruals, so
            ' later group changes don't affect the opening balances.
            lPayGroups = CType(GetPayGroupsActiveAt(SitePayGroups, RosterStartDate), Core.PayGroup)
            If Not CheckPayGroup(lPayGroups) Then
                GetAccrualBalancesAtStartDateOfRoster = adjustments
                Exit Function
            End If

            balances = Nothing
            ' Balances are read as at the roster start date. On failure outError may carry the
            ' reason and the empty list is returned.
            If Not GetAccrualBalances(WageLochAPIv2_0, SiteCode, RosterStartDate, balances, outError) Then
                GetAccrualBalancesAtStartDateOfRoster = adjustments
                Exit Function
            End If

            If SiteUserSettings.EndDateOfLastTSProcessedForAccruals.Set Then
                CompareDates(SiteUserSettings.EndDateOfLastTSProcessedForAccruals.Value, Nothing)
            End If

            ' One pass for each staff entry counted in the balances. Staff missing from
            ' SiteStaffList are still included, just without day or week flags.
            For idxStaff As Integer = 0 To CountAccrualBalanceLists(balances.Items) - 1
                Dim accrual As Core.AccrualsListItem
                Dim staffIdx As Integer
                Dim GroupsIndex As Integer
                Dim aIdx As Integer
                Dim bIsDay As Boolean
                Dim bIsWeek As Boolean
                Dim Balance As Single
                Dim adjustment As Core.AccrualAdjustment
                Dim Basis As Core.AccrualBasis

                accrual = New Core.AccrualsListItem
                With accrual
                    .StaffId = balances.Items(idxStaff).StaffId

                    ' The staff lookup uses the text form of the numeric StaffId. A result of -1
                    ' means the staff member isn't on the site list, and then GroupsIndex stays -1
                    ' as well.
                    staffIdx = IndexOfStaff(SiteStaffList, LongToText(.StaffId), True)
                    GroupsIndex = -1
                    If staffIdx <> -1 Then
                        GroupsIndex = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfGroup(lPayGroups, SiteStaffList.Items(staffIdx).PayGroup)
                    End If

                    For pIdx As Integer = 0 To balances.Items(idxStaff).Accruals.Count - 1
                        Dim aName As String = balances.Items(idxStaff).Accruals(pIdx).Name

                        bIsDay = False
                        bIsWeek = False
                        ' The flags are reset for every accrual, so a flag from a previous accrual
                        ' never carries over. Both indexes must be found, and the accrual must
                        ' exist in that group, before the basis is consulted.
                        If staffIdx <> -1 AndAlso GroupsIndex <> -1 Then
                            aIdx = IndexOfAccrualInPayGroup(lPayGroups, GroupsIndex, aName)
                            If aIdx <> -1 Then
                                Basis = lPayGroups.Groups(GroupsIndex).Accruals(aIdx).Basis
                                ' Fixed-days-per-year bases mark the balance as days,
                                ' fixed-weeks-per-year-worked marks it as weeks, and any other
                                ' basis leaves both flags False.
                                Select Case Basis
                                    Case Core.AccrualBasis.accrue_fixed_days_per_year, Core.AccrualBasis.nz_accrue_fixed_days_per_year_worked
                                        bIsDay = True
                                    Case Core.AccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                                        bIsWeek = True
                                End Select
                            End If
                        End If

                        Balance = balances.Items(idxStaff).Accruals(pIdx).Balance
                        adjustment = New Core.AccrualAdjustment
                        adjustment.Minutes = Balance
                        ' IsSetTo makes the balance replace, not add to, whatever came before,
                        ' effective the day before the roster starts. For example, a roster
                        ' starting on a Monday gets a balance dated the preceding Sunday.
                        adjustment.Effective = RosterStartDate.AddDays(-1)
                        adjustment.IsSetTo = True
                        adjustment.IsDay = bIsDay
                        adjustment.IsWeek = bIsWeek
                        ' Adjustments are grouped under the accrual's name inside the staff
                        ' member's entry.
                        .Items(aName).Add(adjustment)
                    Next
                End With

                adjustments.Items.Add(accrual)
            Next
            ' The adjustments are sorted before returning, so callers receive them in a stable
            ' order whatever order the balances came in.
            SortAdjustments(adjustments)
            GetAccrualBalancesAtStartDateOfRoster = adjustments
        End Function

        ''' <summary>
        ''' Builds per-staff accrual lists for one timesheet, keyed by StaffId. Each list starts
        ''' from the current balance, and then the timesheet's own accruals are added. Errors and
        ''' warnings are passed back through outErrors and outWarnings, not by the return value.
        ''' </summary>
        Public Function AddAccruedAmountsInTimesheet(ByRef AccrualBalances As Core.SiteAccrualBalances,
                                                     ByVal SiteCode As String,
                                                     ByVal SiteGarviDex As Core.GarviDexSettings,
                                                     ByVal SiteUserSettings As Core.UserSettings,
                                                     ByVal payUse As Core.PayGroup,
                                                     ByVal SiteStaffList As Core.StaffList,
                                                     ByVal tshUse As Core.Timesheet,
                                                     ByVal DayIndex As Integer,
                                                     ByRef outErrors As String,
                                                     ByRef outWarnings As String,
                                                     Optional Departments As List(Of String) = Nothing) As SortedList(Of String, Core.AccrualsListItem)
            ' A missing Departments list is treated as empty before it is passed on.
            If Departments Is Nothing Then Departments = New List(Of String)

            Dim RetVal As New SortedList(Of String, Core.AccrualsListItem)
            Dim tshStart As Date = tshUse.StartDate
            Dim tshEnd As Date = tshUse.EndDate
            ' The seeded balances take effect the day before the timesheet starts, so accruals
            ' inside the period build on them.
            Dim accrualDate As Date = tshStart.AddDays(-1)

            For idxStaff As Integer = 0 To AccrualBalances.Items.Count - 1
                Dim accrual As New Core.AccrualsListItem

                With accrual
                    .StaffId = AccrualBalances.Items(idxStaff).StaffId
                    ' Going through each staff member in Accrual Balance 

                    For pIdx As Integer = 0 To AccrualBalances.Items(idxStaff).Accruals.Count - 1
                        'Adding accrual balance to each staff member 
                        Dim aName As String = AccrualBalances.Items(idxStaff).Accruals(pIdx).Name
                        Dim Balance As Single = AccrualBalances.Items(idxStaff).Accruals(pIdx).Balance
                        Dim adjustment As New Core.AccrualAdjustment

                        adjustment.Minutes = Balance
                        adjustment.Effective = accrualDate
                        adjustment.IsSetTo = True

                        'this adds accrual balance in the collection list, groups accrual adjustments
                        .Items(aName).Add(adjustment)
                    Next
                End With

                'adds accrual balance adjustments to collection list
                If Not RetVal.ContainsKey(AccrualBalances.Items(idxStaff).StaffId) Then
                    ' If a StaffId appears twice in the balances, only the first entry is kept and
                    ' later ones are dropped.
                    RetVal.Add(AccrualBalances.Items(idxStaff).StaffId, accrual)
                End If
            Next

            ' The timesheet rows are collated once and shared with the accrual step below.
            Dim collatedRows As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow) =
                modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(tshUse)

            ' RetVal is filled further in place, using the timesheet's start and end dates and the
            ' given DayIndex.
            AddAccrualsToTimesheet(RetVal, SiteCode, SiteGarviDex, SiteUserSettings, payUse, SiteStaffList, tshStart, tshEnd, collatedRows, outErrors, outWarnings, Departments, DayIndex)

            AddAccruedAmountsInTimesheet = RetVal
        End Function

        ''' <summary>
        ''' Returns True both when the work is done and when there is nothing to do. False means a
        ''' read or write failed, with the reason in outError. ChangedSubmittedv2_0 is updated in
        ''' place.
        ''' </summary>
        Public Function ProcessAccrualsAndRecordOnLockedTimesheet(ByVal WageLochAPI As ObsaTo.Core,
                                                                  ByVal SiteGarviDex As Core.GarviDexSettings,
                                                                  ByVal SitePayGroup As Core.PayGroup,
                                                                  ByRef OrigSubmittedv2_0 As Core.Timesheet,
                                                                  ByRef ChangedSubmittedv2_0 As Core.Timesheet,
                                                                  ByVal StartDate As Date,
                                                                  ByVal IsWeekly As Boolean,
                                                                  ByVal SiteName As String,
                                                                  ByVal MainSiteName As String,
                                                                  ByVal PayGroupBatchName As String,
                                                                  ByRef outError As String) As Boolean
            Dim submitted As clSubmitted
            Dim lstaff As Core.StaffListWithStates
            Dim lGroups As clGroups.clPayGroup
            Dim adjEndDate As Date
            Dim adjustments As Core.AccrualsList
            Dim dteDayOfRoster As Date
            Dim isBureau As Boolean
            Dim accrualBalancesTimesheet As Core.Timesheet
            Dim rosterEnd As Date
            Dim staffIdx As Integer
            Dim staffMember As Core.StaffListItemWithState
            Dim submittedRows As clSubmitted.clRows

            ' In a centralised setup only the bureau location processes accruals. Other locations
            ' report success without doing anything.
            If SiteGarviDex.CentralisedPayrollBureau Then
                If Not SiteGarviDex.ThisLocationIsPayrollBureau Then
                    ProcessAccrualsAndRecordOnLockedTimesheet = True
                    Exit Function
                End If
            End If

            If SiteGarviDex.SiteDoesNotUseAccruals Then
                ProcessAccrualsAndRecordOnLockedTimesheet = True
                Exit Function
            End If

            ' Once the changed timesheet is flagged as processed, repeat calls do nothing, which
            ' stops the same adjustments being written twice.
            If ChangedSubmittedv2_0.AccrualsProcessed OrElse Not CheckPayGroup(SitePayGroup) Then
                ProcessAccrualsAndRecordOnLockedTimesheet = True
                Exit Function
            End If

            submittedRows = Nothing
            ' The changed timesheet is converted to the submitted-rows form that the adjustment
            ' routines work on.
            submitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(StartDate, ChangedSubmittedv2_0, False, submittedRows)

            lstaff = Nothing
            ' Staff are read with their states so that terminations and start dates can be checked
            ' per row.
            If Not StaffUtilsv2_0.modAPIStaffv2_0.ReadWithStates(WageLochAPI, SiteName, lstaff, outError) Then
                ProcessAccrualsAndRecordOnLockedTimesheet = False
                Exit Function
            End If

            lGroups = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupFormat(SitePayGroup)
            ' The roster end is the period's last day: start plus 6 days for weekly (7 days
            ' inclusive) or plus 13 for fortnightly (14 days inclusive).
            rosterEnd = StartDate.AddDays(If(IsWeekly, 6, 13))
            adjEndDate = rosterEnd.Date

            adjustments = New Core.AccrualsList
            ' Pay-group adjustments are collected first, and role adjustments are then added to
            ' the same list.
            ApplyGroupAccrualAdjustments(SiteName, adjustments, submitted, lGroups, lstaff, StartDate, adjEndDate, IsWeekly)

            ' Role adjustments apply only to rows whose staff member is found, wasn't terminated
            ' before the start date, and doesn't start after the period's end.
            For rowIdx As Integer = 0 To submitted.Rows.Count - 1
                staffIdx = IndexOfStaffWithStates(lstaff, submitted.Rows(rowIdx).StaffCode, True)
                If staffIdx <> -1 Then
                    staffMember = lstaff.Items(staffIdx)
                    If Not WasStaffTerminatedBefore(staffMember, StartDate) Then
                        If Not StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WillStartAfter(staffMember, adjEndDate) Then
                            ApplyRoleAccrualAdjustments(staffMember, adjustments, submitted, lGroups, rowIdx, adjEndDate)
                        End If
                    End If
                End If
            Next

            rosterEnd = StartDate.AddDays(If(IsWeekly, 6, 13))
            dteDayOfRoster = rosterEnd.Date
            ' All collected adjustments are written to the main site and dated on the last day of
            ' the roster.
            WriteTimesheetAdjustments(WageLochAPI, MainSiteName, adjustments, dteDayOfRoster, False)

            ' The flag is set right after the adjustments are written. If a later step fails, the
            ' changed timesheet is still marked as processed.
            ChangedSubmittedv2_0.AccrualsProcessed = True

            isBureau = SiteGarviDex.CentralisedPayrollBureau AndAlso SiteGarviDex.ThisLocationIsPayrollBureau

            ' Only when the current site is the main site and this location is the bureau is
            ' central processing also recorded.
            If CompareStrings(MainSiteName, SiteName, False) = 0 AndAlso isBureau Then
                If Not TimesheetUtilsv2_0.modAPITimesheetv2_0.MarkAccrualsProcessedFromCentral(WageLochAPI, MainSiteName, StartDate, outError) Then
                    ProcessAccrualsAndRecordOnLockedTimesheet = False
                    Exit Function
                End If
            End If

            ' This is original timesheet from first timesheet getting ready to be written
            If Core.FASTER Then
                ' A copy of the original timesheet is made, either by cloning or by a JSON round
                ' trip, so that setting the flag below doesn't alter OrigSubmittedv2_0.
                accrualBalancesTimesheet = Core.APIClone(Of Core.Timesheet)(OrigSubmittedv2_0)
            Else
                accrualBalancesTimesheet = Core.JSONDeserialise(Of Core.Timesheet)(DirectCast(SerialiseToJson(OrigSubmittedv2_0, New String() {}), String))
            End If

            accrualBalancesTimesheet.AccrualsProcessed = True

            ' The bureau writes the timesheet as the payroll type and other locations write it as
            ' the original. The untouched original and the flagged copy are both passed in, and
            ' the function's result follows the result of this write.
            If TimesheetUtilsv2_0.modAPITimesheetv2_0.Write(WageLochAPI, SiteGarviDex, SiteName, If(isBureau, Core.TimesheetType.PAYROLL, Core.TimesheetType.ORIGINAL),
                                StartDate, OrigSubmittedv2_0, accrualBalancesTimesheet, outError) Then
                ProcessAccrualsAndRecordOnLockedTimesheet = True
            Else
                ProcessAccrualsAndRecordOnLockedTimesheet = False
            End If
        End Function

    End Module
End Namespace
