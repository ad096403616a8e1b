' Prepares and reads the PAYROLL timesheet of one site in a centralised payroll setup, where a
' site may take its pay from a main site named in SeparatePayrollForMainSite. The site's row, its
' main site's row and the sites that name it as their main site are found first. Unless
' doNotCreatePayFiles is set, a site with no main site and no dependents may have its submitted
' PAYROLL reopened and, if its pay group changed, re-interpreted before it is written back. Any
' other site may have a PAY file built from the main site's submitted PAYROLL. The chosen PAYROLL
' is then read, and shifts of non-payroll staff are moved into outNonPayrollShifts.
Imports ObsaTo

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetv2_0

    '
    'Reads the site's timesheet for the centralised version.
    'Before reading, it regenerates the PAYROLL and the PAY files from the main site's timesheet where needed.
    'Returns the timesheet for that site's staff, with the non-payroll shifts moved out into outNonPayrollShifts.
    '
    Public Function CentralisedReadTimesheet(
        bridaToAPIObj As Core, _
        ByVal payrollGarviDex As Core.GarviDexSettings, _
        ByVal payrollUserSettings As Core.UserSettings, _
        ByVal sitePayGroups As Core.PayGroups, _
        ByVal siteCustomisedAward As Core.CustomisedAward, _
        ByVal sitePayDetails As Core.PayDetails, _
        ByVal sitePubHols As Core.PubHols, _
        ByVal siteLocHols As Core.PubHols, _
        ByVal forceRecreatePayFromTsh As Boolean,
        ByVal siteName As String,
        ByVal startDate As Date,
        ByRef outNonPayrollShifts As Core.Timesheet.DayList,
        ByRef outOrigSubmittedv2_0 As Core.Timesheet,
        ByRef outSubmittedToChangev2_0 As Core.Timesheet,
        ByRef outError As String,
        Optional ByVal doNotCreatePayFiles As Boolean = False) As Boolean

        Dim siteRow As Integer
        Dim mainSiteRow As Integer

        Dim dependentSites As List(Of String)

        Dim siteMainRow As Integer

        Dim si As Integer

        Dim regeneratePayroll As Boolean
        Dim mainPaySubmitted As Boolean
        Dim mainPay As Core.Timesheet
        Dim mainPayHasPaidSplits As Boolean
        Dim mainPayForPrinting As clSubmitted
        Dim mainPayRowIndex As Integer

        Dim payrollds As Core.Timesheet
        Dim ds As Core.Timesheet
        Dim dsPayGroup As String
        Dim payGroup As Core.PayGroup
        Dim origStartingWeekDayIndex As Integer
        Dim processWeekly As Boolean
        Dim id As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS
        Dim siteCustomisedAwardToUse As Core.CustomisedAward

        Dim createPayFromMainTsh As Boolean
        Dim paySubmitted As Boolean
        Dim payTimesheet As Core.Timesheet
        Dim payHasPaidSplits As Boolean
        Dim payForPrinting As clSubmitted
        Dim payRowIndex As Integer

        Dim mainPayroll As Core.Timesheet
        Dim mainStaff As Core.StaffList
        Dim mainDepartments As Core.Departments
        Dim payrollToUpload As Core.Timesheet

        Dim dayDate As Date
        Dim shiftIndex As Integer
        Dim shift As Core.Timesheet.Shift
        Dim staffIndex As Integer
        Dim dayIndex As Integer

        ' Allocated before any early return, so callers get an empty day list even when the
        ' function returns False.
        outNonPayrollShifts = New Core.Timesheet.DayList

        ' An unknown site name returns False without setting outError.
        siteRow = GarviDexSettingsUtilsv2_0._GarviDexSites.modAPIGarviDexSites.IndexOf(payrollGarviDex.Sites, siteName)
        If siteRow = -1 Then
            Return False
        End If

        '
        'The main site is the site whose payroll this site is separated from, otherwise the site itself
        '
        mainSiteRow = siteRow
        ' If the named main site cannot be found, mainSiteRow stays on this site, so the main-site
        ' reads below use the site's own PAYROLL.
        If payrollGarviDex.Sites(siteRow).SeparatePayrollForMainSite <> "" Then
            siteMainRow = GarviDexSettingsUtilsv2_0._GarviDexSites.modAPIGarviDexSites.IndexOf(payrollGarviDex.Sites, payrollGarviDex.Sites(siteRow).SeparatePayrollForMainSite)
            If siteMainRow <> -1 Then
                mainSiteRow = siteMainRow
            End If
        End If

        '
        'The sites that have this site as their main site
        '
        dependentSites = New List(Of String)
        ' Dependents are matched by this site's name. The list decides the branch below and is
        ' passed on to the PAY file upload.
        For si = 0 To payrollGarviDex.Sites.Count - 1
            If payrollGarviDex.Sites(si).SeparatePayrollForMainSite = payrollGarviDex.Sites(siteRow).SiteName Then
                dependentSites.Add(payrollGarviDex.Sites(si).SiteName)
            End If
        Next

        If Not doNotCreatePayFiles Then

            ' For example, site A with a blank SeparatePayrollForMainSite that no other site names
            ' takes the PAYROLL branch. Site B that names A takes the PAY branch. Once B exists, A
            ' also takes the PAY branch, with mainSiteRow equal to its own row.
            If payrollGarviDex.Sites(siteRow).SeparatePayrollForMainSite = "" AndAlso dependentSites.Count = 0 Then

                '####################################################################################################################
                'PAYROLL
                '####################################################################################################################

                regeneratePayroll = False
                ' Forcing skips the inspection of the existing PAYROLL.
                If forceRecreatePayFromTsh Then
                    regeneratePayroll = True
                Else
                    mainPaySubmitted = False
                    mainPay = Nothing
                    ' In this branch mainSiteRow always equals siteRow, so this reads the site's
                    ' own PAYROLL to decide whether to regenerate it.
                    If Not ReadExisting(bridaToAPIObj, payrollGarviDex.Sites(mainSiteRow).SiteName, Core.TimesheetType.PAYROLL, startDate, mainPay, Nothing, mainPaySubmitted, outError, False) Then
                        Return False
                    End If

                    ' Regeneration happens when the PAYROLL is not submitted. It also happens when
                    ' it is submitted, not wholly reallocated to another store, and has no printed
                    ' row with a paid split or non-zero split minutes or adjustments. A submitted
                    ' PAYROLL with any paid split, or one wholly reallocated, is left as it is.
                    regeneratePayroll = Not mainPaySubmitted
                    If mainPaySubmitted Then
                        If Not mainPay.AllReallocatedToAnotherStore Then
                            mainPayHasPaidSplits = False
                            mainPayForPrinting = ConvertToclSubmittedForPrinting(startDate, mainPay, True, Nothing)
                            ' Stops at the first row with a split, since one is enough to keep the
                            ' submitted PAYROLL.
                            For mainPayRowIndex = 0 To mainPayForPrinting.Rows.Count - 1
                                If HasPaidSplit(mainPayForPrinting.Rows(mainPayRowIndex)) OrElse mainPayForPrinting.Rows(mainPayRowIndex).GetSplitColumnMinutesAndAdjustments(mainPayForPrinting.Columns) <> 0 Then
                                    mainPayHasPaidSplits = True
                                    Exit For
                                End If
                            Next
                            If Not mainPayHasPaidSplits Then
                                regeneratePayroll = True
                            End If
                        End If
                    End If
                End If

                If regeneratePayroll Then
                    payrollds = Nothing
                    ' The PAYROLL is read again. Only a submitted one is rewritten, so a
                    ' regeneration triggered by an unsubmitted PAYROLL changes nothing here.
                    If Not ReadExisting(bridaToAPIObj, payrollGarviDex.Sites(siteRow).SiteName, Core.TimesheetType.PAYROLL, startDate, payrollds, Nothing, False, outError, False) Then
                        Return False
                    End If

                    If payrollds.IsSubmitted Then
                        If Core.FASTER Then
                            ' Core.FASTER only chooses how ds is produced from payrollds: by
                            ' APIClone or by a JSON round trip. All later steps work on ds.
                            ds = Core.APIClone(Of Core.Timesheet)(payrollds)
                        Else
                            ds = Core.JSONDeserialise(Of Core.Timesheet)(Core.JSONSerialise(payrollds))
                        End If

                        ' The stored pay group and the group active on the timesheet's start date
                        ' are compared as serialised JSON. Any difference in that text triggers
                        ' recalculation.
                        dsPayGroup = Core.JSONSerialise(ds.PayGroups)
                        payGroup = GetActivePayGroup(sitePayGroups, GetTimesheetStartDate(ds))

                        '
                        'If the pay group has changed, the PAYROLL is recalculated
                        '
                        If Core.JSONSerialise(payGroup) <> dsPayGroup Then
                            With payrollGarviDex.Sites(siteRow)
                                ' The week start on the shared settings object is overridden only
                                ' for this interpretation and restored at the end of the With
                                ' block. The override holds index plus one, so 0 means none; for
                                ' example, 3 sets index 2.
                                origStartingWeekDayIndex = payrollGarviDex.StartingWeekDayIndex
                                If .OverrideStartingWeekDayIndexPlusOne > 0 Then
                                    payrollGarviDex.StartingWeekDayIndex = .OverrideStartingWeekDayIndexPlusOne - 1
                                End If

                                ' Weekly processing applies when the settings are not fortnightly,
                                ' or when this site processes weekly even though they are.
                                processWeekly = Not payrollGarviDex.FortnightlyTimesheet OrElse .ProcessWeekly

                                ' Builds the base period for the interpretation from the
                                ' timesheet's own start and end dates and the active pay group.
                                id = GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(bridaToAPIObj, GetTimesheetStartDate(ds), GetTimesheetEndDate(ds), True, payrollGarviDex.ThisLocationIsPayrollBureau, .SiteName, processWeekly, payGroup, outError, "")

                                siteCustomisedAwardToUse = _comodMain.UseCustomisedAwardFromTimesheetOrServer(ds, siteCustomisedAward)

                                ' Re-allocates all paid shifts of ds to pay minutes under the
                                ' current pay group, using the possibly overridden week start.
                                Call New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(ds, payrollGarviDex, payrollUserSettings, sitePayGroups, siteCustomisedAwardToUse, sitePayDetails, sitePubHols, siteLocHols, True).AllocateAllPaidShiftsToPayMinutes(Nothing, .SiteName, ds.Staff, GetTimesheetStartDate(ds), True, Nothing, Nothing, id, False, processWeekly, siteCustomisedAwardToUse, False, False, False)

                                payrollGarviDex.StartingWeekDayIndex = origStartingWeekDayIndex
                            End With
                        End If

                        ' The rewritten PAYROLL is stored as unsubmitted with accruals not
                        ' processed, and the read at the end of the function then returns this
                        ' version.
                        ds.IsSubmitted = False
                        ds.AccrualsProcessed = False

                        If Not Replace(bridaToAPIObj, payrollGarviDex.Sites(siteRow).SiteName, Core.TimesheetType.PAYROLL, ds, outError) Then
                            Return False
                        End If
                    End If
                End If

            Else

                '####################################################################################################################
                'PAY
                '####################################################################################################################

                createPayFromMainTsh = False
                If forceRecreatePayFromTsh Then
                    createPayFromMainTsh = True
                Else
                    paySubmitted = False
                    payTimesheet = Nothing
                    ' The same split test as in the PAYROLL branch, applied to this site's
                    ' existing PAYROLL.
                    If Not ReadExisting(bridaToAPIObj, payrollGarviDex.Sites(siteRow).SiteName, Core.TimesheetType.PAYROLL, startDate, payTimesheet, Nothing, paySubmitted, outError, False) Then
                        Return False
                    End If

                    createPayFromMainTsh = Not paySubmitted
                    If paySubmitted Then
                        If Not payTimesheet.AllReallocatedToAnotherStore Then
                            payHasPaidSplits = False
                            payForPrinting = ConvertToclSubmittedForPrinting(startDate, payTimesheet, True, Nothing)
                            For payRowIndex = 0 To payForPrinting.Rows.Count - 1
                                If HasPaidSplit(payForPrinting.Rows(payRowIndex)) OrElse payForPrinting.Rows(payRowIndex).GetSplitColumnMinutesAndAdjustments(payForPrinting.Columns) <> 0 Then
                                    payHasPaidSplits = True
                                    Exit For
                                End If
                            Next
                            If Not payHasPaidSplits Then
                                createPayFromMainTsh = True
                            End If
                        End If
                    End If
                End If

                If createPayFromMainTsh Then
                    mainPayroll = Nothing
                    ' The main PAYROLL is received through the sixth argument, the slot the final
                    ' read uses for outSubmittedToChangev2_0, rather than the fifth used at the
                    ' other pre-reads.
                    If Not ReadExisting(bridaToAPIObj, payrollGarviDex.Sites(mainSiteRow).SiteName, Core.TimesheetType.PAYROLL, startDate, Nothing, mainPayroll, False, outError, False) Then
                        Return False
                    End If

                    ' Only a submitted main PAYROLL feeds a PAY file. Otherwise this site's
                    ' PAYROLL is left untouched.
                    If mainPayroll.IsSubmitted Then
                        mainStaff = Nothing
                        mainDepartments = Nothing
                        ' The main site's staff list is needed by the PAY file builder together
                        ' with the main payroll.
                        If Not StaffUtilsv2_0.modAPIStaffv2_0.Read(bridaToAPIObj, payrollGarviDex.Sites(mainSiteRow).SiteName, mainStaff, Nothing, mainDepartments, outError, payrollGarviDex, False, False, "", False, True) Then
                            Return False
                        End If

                        If Core.FASTER Then
                            payrollToUpload = Core.APIClone(Of Core.Timesheet)(mainPayroll)
                        Else
                            payrollToUpload = Core.JSONDeserialise(Of Core.Timesheet)(Core.JSONSerialise(mainPayroll))
                        End If

                        ' The copy of the main PAYROLL is marked unsubmitted with accruals not
                        ' processed before it is split out for this site and its dependents.
                        payrollToUpload.IsSubmitted = False
                        payrollToUpload.AccrualsProcessed = False

                        If Not CentralisedCreateAndUploadPayFileFromMainTsh_API(bridaToAPIObj, payrollGarviDex, dependentSites, mainStaff, payrollToUpload, mainSiteRow, siteRow, outError) Then
                            Return False
                        End If
                    End If
                End If

            End If

        End If

        '####################################################################################################################
        'READ THE TIMESHEET
        '####################################################################################################################

        If doNotCreatePayFiles Then
            ' With doNotCreatePayFiles the main site's PAYROLL is read instead of this site's, and
            ' no regeneration has taken place.
            If Not ReadExisting(bridaToAPIObj, payrollGarviDex.Sites(mainSiteRow).SiteName, Core.TimesheetType.PAYROLL, startDate, outOrigSubmittedv2_0, outSubmittedToChangev2_0, False, outError, True) Then
                Return False
            End If
        Else
            If Not ReadExisting(bridaToAPIObj, payrollGarviDex.Sites(siteRow).SiteName, Core.TimesheetType.PAYROLL, startDate, outOrigSubmittedv2_0, outSubmittedToChangev2_0, False, outError, True) Then
                Return False
            End If
        End If

        '
        'Move the shifts of non-payroll staff out of the timesheet into the non-payroll days
        '
        For dayIndex = 0 To (GetTimesheetEndDate(outSubmittedToChangev2_0) - outSubmittedToChangev2_0.StartDate).Days
            dayDate = startDate.AddDays(dayIndex)
            ' Iterates backwards so that RemoveAt does not shift shifts that have not yet been
            ' visited.
            For shiftIndex = outSubmittedToChangev2_0.Days(dayDate).Shifts.Count - 1 To 0 Step -1
                shift = outSubmittedToChangev2_0.Days(dayDate).Shifts(shiftIndex)
                ' Shifts whose staff code is not in the timesheet's staff list stay in the
                ' timesheet.
                staffIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(outSubmittedToChangev2_0.Staff, shift.StaffCode, True)
                If staffIndex <> -1 Then
                    If outSubmittedToChangev2_0.Staff(staffIndex).IsNonPayroll Then
                        If Core.FASTER Then
                            ' The shift is added to the same date in outNonPayrollShifts, built by
                            ' APIClone or a JSON round trip, before it is removed from the
                            ' timesheet.
                            outNonPayrollShifts(dayDate).Shifts.Add(Core.APIClone(Of Core.Timesheet.Shift)(outSubmittedToChangev2_0.Days(dayDate).Shifts(shiftIndex)))
                        Else
                            outNonPayrollShifts(dayDate).Shifts.Add(Core.JSONDeserialise(Of Core.Timesheet.Shift)(Core.JSONSerialise(outSubmittedToChangev2_0.Days(dayDate).Shifts(shiftIndex))))
                        End If
                        outSubmittedToChangev2_0.Days(dayDate).Shifts.RemoveAt(shiftIndex)
                    End If
                End If
                shift = Nothing
            Next
        Next

        ' Reached only when every read, replace and upload above has succeeded.
        CentralisedReadTimesheet = True

    End Function

End Module
End Namespace
