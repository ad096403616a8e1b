' Reads a site's weekly or fortnightly timesheet for editing, first rebuilding its payroll copy
' from the submitted main timesheet when needed. The caller's payroll site is resolved to a main
' site when it is set up as a separate payroll for another site, and the sites that point at it
' are gathered as linked sites. Unless pay-file creation is suppressed, a locked payroll is
' rebuilt only when it holds no paid splits or split minutes. Separate-payroll set-ups rebuild
' through the central pay-file routine; single sites re-allocate pay and replace the payroll
' timesheet directly. The chosen timesheet is then loaded into the ByRef outputs, and shifts of
' non-payroll staff are moved into their own day list.
Imports ObsaTo.Core
Imports System.Net.Mail
Imports WelroDex.modCDLS
Imports WelroDex.AwardUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.Utils.CADL.AWardUtils

Namespace WelroDex
Partial Public Module _comodSerialise

    ''' <summary>
    ''' Returns False as soon as the site is not found or any read, upload or replace fails, and
    ''' outputs assigned by then keep their values. ForceRecreatePayFromTsh skips the lock and split
    ''' checks. DoNotCreatePayFiles skips the rebuild and returns the main site's timesheet instead
    ''' of the payroll one.
    ''' </summary>
    Public Function CentralisedReadTimesheet(Form As Form, ForceRecreatePayFromTsh As Boolean, SwitchBack As Boolean, SiteName As String, StartDate As Date, ByRef outNonPayrollRows As clSubmitted.clRows, ByRef outNonPayrollShifts As Timesheet.DayList, ByRef outSubmitted As clSubmitted, ByRef outOrigSubmittedv2_0 As Timesheet, ByRef outSubmittedToChangev2_0 As Timesheet, GetLock As Boolean, Optional ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True, Optional DoNotCreatePayFiles As Boolean = False) As Boolean

        Dim iSite, iPayrollSite As Integer
        Dim siteFound As Boolean
        Dim linkedSites As List(Of String)
        Dim SiteIndex As Integer
        Dim siteCounter As Integer
        Dim recreatePay, payrollHasLock As Boolean
        Dim payrollTs As Timesheet
        Dim hasPaidSplits As Boolean
        Dim SubmitBook As clSubmitted
        Dim row As Integer
        Dim mainTs, payTs As Timesheet
        Dim idxsite, separateIdx As Integer
        Dim P As clGarviDexSettings.clSite
        Dim siteSettings As clGarviDexSettings.clSite
        Dim payGroupsJson As String
        Dim createPayFile, databaseHasLock As Boolean
        Dim ptr As Timesheet
        Dim hasSplits As Boolean
        Dim payrollBook As clSubmitted
        Dim payRow As Integer
        Dim tsTimesheet As Timesheet
        Dim pwl As StaffList
        Dim payFromTs As Timesheet
        Dim lastDay, d, iShift As Integer
        Dim shift As Timesheet.Shift
        Dim iEmp As Integer
        Dim DateLoop As Date
        Dim isCloudAdmin As Boolean
        Dim str As String
        Dim interpreter As modAPIAwardv2_0.Interpreter
        Dim processWeekly As Boolean
        Dim lastTs As Timesheet
        Dim baseTs As modAPIAwardv2_0.EightFourTwoWeekBaseTS
        Dim award As CustomisedAward

        isCloudAdmin = (Cloud.Session.modSession.Username = CStr(GetStringResource(183306))) OrElse (Cloud.Session.modSession.Username = CStr(GetStringResource(134248))) OrElse (Cloud.Session.modSession.Username = CStr(GetStringResource(183326)))
        str = Cloud.Session.modSession.Username

        ' Both lists start empty on every call, so shifts moved by an earlier call are not carried
        ' over.
        outNonPayrollRows = New clSubmitted.clRows
        outNonPayrollShifts = New Timesheet.DayList

        iPayrollSite = SiteIndexOf(GarviDex.Sites, SiteName)
        ' A result of -1 means no site has this name, and nothing is read.
        If iPayrollSite = -1 Then
            Return False
        End If

        '-- Open Headers and timesheet
        iSite = iPayrollSite
        ' Example: if payroll site B is the separate payroll for main site A, iSite points to A
        ' while iPayrollSite stays on B. A main site name that cannot be resolved leaves both on
        ' B.
        If GarviDex.Sites(iPayrollSite).SeparatePayrollForMainSite <> "" Then
            SiteIndex = SiteIndexOf(GarviDex.Sites, GarviDex.Sites(iPayrollSite).SeparatePayrollForMainSite)
            If SiteIndex <> -1 Then
                iSite = SiteIndex
            End If
        End If

        siteFound = True
        ' Points the shared Paths at the main site's server and name before any timesheet is read.
        GetTimesheetPath(Paths, ConcatStrings(GarviDex.Sites(iSite).Server, GetStringResource(210402)), GarviDex.Sites(iSite).SiteName)

        linkedSites = New List(Of String)
        ' Collects each site whose separate-payroll setting names this payroll site. A non-empty
        ' list, or this site having its own main site, selects the separate-payroll branch.
        For siteCounter = 0 To GarviDex.Sites.Count - 1
            If CompareStrings(GarviDex.Sites(siteCounter).SeparatePayrollForMainSite, GarviDex.Sites(iPayrollSite).SiteName, False) = 0 Then
                linkedSites.Add(GarviDex.Sites(siteCounter).SiteName)
            End If
        Next

        If DoNotCreatePayFiles = False Then
            If GarviDex.Sites(iPayrollSite).SeparatePayrollForMainSite <> "" OrElse StringListCount(linkedSites) <> 0 Then
                createPayFile = False
                If ForceRecreatePayFromTsh = True Then
                    createPayFile = True
                Else
                    databaseHasLock = False
                    ptr = Nothing
                    ' Reads the payroll site's existing payroll timesheet to learn whether it is
                    ' locked. An unlocked payroll is always recreated.
                    If ReadExisting(Form, GarviDex.Sites(iPayrollSite).SiteName, TimesheetType.PAYROLL, StartDate, ptr, Nothing, databaseHasLock, False) = False Then
                        Return False
                    End If
                    createPayFile = Not databaseHasLock
                    ' A locked payroll is still recreated when no row has a paid split or
                    ' split-column minutes. When every shift is reallocated to another store, the
                    ' lock is kept and no pay file is made.
                    If databaseHasLock = True AndAlso ptr.AllReallocatedToAnotherStore = False Then
                        hasSplits = False
                        payrollBook = ConvertToclSubmittedForPrinting(StartDate, ptr, True, Nothing)
                        ' Stops at the first row with a split, so a single such row keeps the
                        ' locked payroll as it is.
                        For payRow = 0 To payrollBook.Rows.Count - 1
                            If HasPaidSplit(payrollBook.Rows(payRow)) OrElse payrollBook.Rows(payRow).GetSplitColumnMinutesAndAdjustments(payrollBook.Columns) <> 0 Then
                                hasSplits = True
                                Exit For
                            End If
                        Next
                        If hasSplits = False Then
                            createPayFile = True
                        End If
                    End If
                End If

                If createPayFile = True Then
                    siteSettings = GarviDex.Sites(iSite)
                    tsTimesheet = Nothing
                    If ReadExisting(Form, GarviDex.Sites(iSite).SiteName, TimesheetType.TIMESHEET, StartDate, Nothing, tsTimesheet, False, False) = False Then
                        Return False
                    End If
                    ' Only a submitted main timesheet produces a pay file. An unsubmitted one
                    ' leaves the payroll untouched.
                    If tsTimesheet.IsSubmitted = True Then
                        pwl = Nothing
                        If StaffUtilsv2_0.modAPIStaffv2_0.Read(Form, GarviDex.Sites(iSite).SiteName, False, False, False, pwl, Nothing, False, False, False, False) = False Then
                            Return False
                        End If
                        ' Works on a copy whose submitted and accruals flags are cleared, so the
                        ' resulting payroll starts as an unsubmitted, unprocessed period.
                        If FASTER Then
                            payFromTs = APIClone(Of Timesheet)(tsTimesheet)
                        Else
                            payFromTs = JSONDeserialise(Of Timesheet)(JSONSerialise(tsTimesheet, New String() {}))
                        End If
                        payFromTs.IsSubmitted = False
                        payFromTs.AccrualsProcessed = False
                        If CentralisedCreateAndUploadPayFileFromMainTsh_API(Form, linkedSites, pwl, payFromTs, iSite, iPayrollSite, False) = False Then
                            Return False
                        End If
                    End If
                End If
            Else
                ' Single-site case, where iSite equals iPayrollSite. The same lock and split rules
                ' decide whether the payroll is rebuilt from the site's own timesheet.
                recreatePay = False
                If ForceRecreatePayFromTsh = True Then
                    recreatePay = True
                Else
                    payrollHasLock = False
                    payrollTs = Nothing
                    If ReadExisting(Form, GarviDex.Sites(iSite).SiteName, TimesheetType.PAYROLL, StartDate, payrollTs, Nothing, payrollHasLock, False) = False Then
                        Return False
                    End If
                    recreatePay = Not payrollHasLock
                    If payrollHasLock = True AndAlso payrollTs.AllReallocatedToAnotherStore = False Then
                        hasPaidSplits = False
                        SubmitBook = ConvertToclSubmittedForPrinting(StartDate, payrollTs, True, Nothing)
                        For row = 0 To SubmittedRowCount(SubmitBook.Rows) - 1
                            If HasPaidSplit(SubmitBook.Rows(row)) OrElse SubmitBook.Rows(row).GetSplitColumnMinutesAndAdjustments(SubmitBook.Columns) <> 0 Then
                                hasPaidSplits = True
                                Exit For
                            End If
                        Next
                        If hasPaidSplits = False Then
                            recreatePay = True
                        End If
                    End If
                End If

                If recreatePay = True Then
                    mainTs = Nothing
                    If ReadExisting(Form, GarviDex.Sites(iPayrollSite).SiteName, TimesheetType.TIMESHEET, StartDate, mainTs, Nothing, False, False) = False Then
                        Return False
                    End If
                    If mainTs.IsSubmitted = True Then
                        If FASTER Then
                            payTs = APIClone(Of Timesheet)(mainTs)
                        Else
                            payTs = JSONDeserialise(Of Timesheet)(CStr(SerialiseToJson(mainTs, New String() {})))
                        End If

                        idxsite = iPayrollSite
                        If GarviDex.Sites(iPayrollSite).SeparatePayrollForMainSite <> "" Then
                            separateIdx = SiteIndexOf(GarviDex.Sites, GarviDex.Sites(iPayrollSite).SeparatePayrollForMainSite)
                            If separateIdx <> -1 Then
                                idxsite = separateIdx
                            End If
                        End If

                        P = GarviDex.Sites(idxsite)
                        ' Reads the pay groups of the site's batch, then swaps the copy's pay
                        ' groups for the group in force on its start date. The JSON snapshot taken
                        ' before the swap shows whether anything changed.
                        ReadPayGroups(P.PayGroupBatch)
                        payGroupsJson = JSONSerialise(payTs.PayGroups, New String() {})
                        payTs.PayGroups = CType(ConvertFromLegacyPayGroup(GetGroupForDate(Groups, payTs.StartDate)), PayGroup)

                        ' Pay is re-allocated only when the pay groups actually changed. Otherwise
                        ' the copy keeps whatever pay allocation it was copied with.
                        If CStr(SerialiseToJson(payTs.PayGroups, New String() {})) <> payGroupsJson Then
                            ' A plus-one value of 0 means no override. For example, 3 sets the
                            ' shared StartingWeekDayIndex to 2, and that change is left in place
                            ' after this method returns.
                            If GarviDex.Sites(iPayrollSite).OverrideStartingWeekDayIndexPlusOne > 0 Then
                                GarviDex.StartingWeekDayIndex = GarviDex.Sites(iPayrollSite).OverrideStartingWeekDayIndexPlusOne - 1
                            End If
                            interpreter = New modAPIAwardv2_0.Interpreter(payTs)
                            ' Weekly processing applies when timesheets are not fortnightly or the
                            ' site forces weekly. The same flag drives the previous-timesheet
                            ' lookup, the base period and the allocation.
                            processWeekly = Not GarviDex.FortnightlyTimesheet OrElse GarviDex.Sites(iPayrollSite).ProcessWeekly
                            lastTs = GetLastTimesheet(BridaToAPIv2_0, GarviDex.Sites(iPayrollSite).SiteName, StartDate, Not processWeekly, "")
                            baseTs = GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(BridaToAPIv2_0, GetTimesheetStartDate(payTs), payTs.EndDate, False, GarviDex.ThisLocationIsPayrollBureau, GarviDex.Sites(iPayrollSite).SiteName, processWeekly, payTs.PayGroups, "", "")
                            award = CType(UseCustomisedAward(payTs, CustomisedAwardBatches.Items(P.PayGroupBatch).CustomisedAward), CustomisedAward)
                            ' Re-allocates every paid shift of the copy to pay minutes under the
                            ' customised award of the site's batch, using the previous timesheet
                            ' and the base period fetched above.
                            interpreter.AllocateAllPaidShiftsToPayMinutes(Nothing, GarviDex.Sites(iPayrollSite).SiteName, payTs.Staff, payTs.StartDate, True, lastTs, Nothing, baseTs, False, processWeekly, award, False, False, False)
                        End If

                        P = Nothing
                        payTs.IsSubmitted = False
                        payTs.AccrualsProcessed = False
                        ' Overwrites the payroll site's stored payroll timesheet with the rebuilt,
                        ' unsubmitted copy.
                        If modAPITimesheetv2_0.Replace(Form, GarviDex.Sites(iPayrollSite).SiteName, TimesheetType.PAYROLL, payTs, False) = False Then
                            Return False
                        End If
                    End If
                End If
            End If
        End If

        ' With pay-file creation suppressed, the caller edits the main site's timesheet. Otherwise
        ' it edits the payroll site's payroll timesheet, which may have just been rebuilt.
        If DoNotCreatePayFiles = True Then
            If ReadExisting(Form, GarviDex.Sites(iSite).SiteName, TimesheetType.TIMESHEET, StartDate, outOrigSubmittedv2_0, outSubmittedToChangev2_0, False, False) = False Then
                Return False
            End If
        Else
            If ReadExisting(Form, GarviDex.Sites(iPayrollSite).SiteName, TimesheetType.PAYROLL, StartDate, outOrigSubmittedv2_0, outSubmittedToChangev2_0, False, False) = False Then
                Return False
            End If
        End If

        '-- Move shifts of non-payroll staff into their own list
        If GarviDex.FortnightlyTimesheet = True Then
            ' Day offsets 0 to 13 cover a fortnight and 0 to 6 cover a week, counted from
            ' StartDate.
            lastDay = 13
        Else
            lastDay = 6
        End If

        For d = 0 To lastDay
            DateLoop = StartDate.AddDays(d)
            ' Walks each day's shifts from last to first, so removing one does not move the
            ' indexes still to visit. For example, with three shifts, removing index 2 leaves
            ' indexes 1 and 0 in place.
            For iShift = ShiftListCount(CType(GetDayAt(outSubmittedToChangev2_0.Days, DateLoop), Timesheet.Day).Shifts) - 1 To 0 Step -1
                shift = outSubmittedToChangev2_0.Days(DateLoop).Shifts(iShift)
                iEmp = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(outSubmittedToChangev2_0.Staff, shift.StaffCode, True)
                ' A shift whose staff code is not in the staff list stays in the timesheet. Only
                ' known non-payroll staff are moved.
                If iEmp <> -1 AndAlso outSubmittedToChangev2_0.Staff(iEmp).IsNonPayroll = True Then
                    ' Adds the shift to the same date in the non-payroll list, then removes it
                    ' from the editable timesheet. outOrigSubmittedv2_0 is not changed here.
                    If FASTER Then
                        CType(GetDayAt(outNonPayrollShifts, DateLoop), Timesheet.Day).Shifts.Add(APIClone(Of Timesheet.Shift)(CType(GetDayAt(outSubmittedToChangev2_0.Days, DateLoop), Timesheet.Day).Shifts(iShift)))
                    Else
                        CType(GetDayAt(outNonPayrollShifts, DateLoop), Timesheet.Day).Shifts.Add(JSONDeserialise(Of Timesheet.Shift)(CStr(SerialiseToJson(outSubmittedToChangev2_0.Days(DateLoop).Shifts(iShift), New String() {}))))
                    End If
                    RemoveShiftAt(CType(GetDayAt(outSubmittedToChangev2_0.Days, DateLoop), Timesheet.Day).Shifts, iShift)
                End If
                shift = Nothing
            Next
        Next

        ' Reached only on success, because every failure path above returns first.
        If ReEnableControlsOnSuccess = True Then
            RunStartupReset()
        End If

        ' siteFound is set True before any later step, so reaching this line always returns True.
        Return siteFound
    End Function

End Module
End Namespace
