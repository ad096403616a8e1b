' Loads data for one site of a multi-site account and keeps it on the clsSiteFiles instance: sales
' grid lines, colours, site settings, the customised award and a state code. Several methods first
' call EnsureSiteSettings and then TryLoadAccount(SiteCode) before reading anything for the site.
' The shared _comodFiles globals (GarviDex, Groups, Batches, Colours) are saved, pointed at the
' site's values for the read, and then put back. Results are held in instance members such as
' SiteSettings2, ColourCache, CustomisedAwardData and SiteDisplayName.
Imports ObsaTo.Core
Imports WelroDex.DepartmentUtils
Imports WelroDex.DepartmentExpiredUtils
Imports WelroDex.ManualInputEntriesUtils
Imports WelroDex.WageCodesUtils
Imports WelroDex.GroupsUtils
Imports WelroDex.TimesheetUtilsv1_0
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.UsersUtils
Imports WelroDex.RosterUtilsv2_0
Imports WelroDex.UserSettingsUtilsv2_0
Imports WelroDex.CustomisedAwardsUtilsv2_0

Namespace WelroDex
Partial Public Class clsSiteFiles

#Region "Get Sales GridData"
    ''' <summary>
    ''' Returns one clRosterSales per department followed by a totals line, or a single unnamed line
    ''' for the whole site. The GarviDex and Groups globals are switched to this site's values for
    ''' the duration and put back afterwards. Any exception is passed on to the caller.
    ''' </summary>
    Public Function _GetSalesGridData_ForSite(ByVal Form As Form, ByVal RosterStartDate As Date, ByVal AccessibleDepartments As List(Of String)) As List(Of clRosterSales)
        ' Filled only inside the Try, so an exception leaves the caller with no list at all.
        Dim SalesList As New List(Of clRosterSales)

        ' The same UnlockForm call on ParentForm with ProgressCaption is repeated between each
        ' slow read below.
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        'We need to do these things to ensure we have the correct location. The GarviDex file only has the main site information to begin with.
        EnsureSiteSettings()

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        'clear out the members Roster, Submitted, and GD objects
        Dim Roster As New clRoster
        Dim Submitted As New clSubmitted
        Dim dvGD As New DataGridView
        ' Set to True when the site records sales by department. Otherwise it is True only when
        ' UseCostCentres and ForceSalesByCostCentre are both set, and it stays False by default.
        Dim bUseCostCentresOnSales As Boolean

        If Not SiteSettings2.SiteLevelSalesByDepartment Then
            If GarviDexSettings.UseCostCentres Then bUseCostCentresOnSales = GarviDexSettings.ForceSalesByCostCentre
        Else
            bUseCostCentresOnSales = True
        End If

        'Set up globals.
        Dim OldGarviDex = GetCurrentGlobalsValue(eGlobalFiles.GarviDex)
        ' Both old values are kept so the Finally block can restore them after the build, whether
        ' or not it succeeds.
        Dim OldGroups = GetCurrentGlobalsValue(eGlobalFiles.Groups)

        SetGlobalsToValue(eGlobalFiles.GarviDex, GarviDexSettings)
        ' Group data is taken from the Form passed in, not from ParentForm.
        SetGlobalsToValue(eGlobalFiles.Groups, Site_Groups_V1(Form))

        Try
            Dim TimeSheetData As ObsaTo.Core.Timesheet = Nothing
            Dim gatheredNonSubmittedData = False
            ' TimeSheetData starts as Nothing and gatheredNonSubmittedData as False. Both are
            ' passed into this read and used afterwards, and the later allocation depends on the
            ' flag.
            _comodSerialise.ReadSubmittedOrTimesheet(Nothing, Cloud.Session.modSession.Username, RosterStartDate, TimeSheetData, Submitted, False, True, gatheredNonSubmittedData, False)

            Dim costCentre As ObsaTo.Core.CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(TimeSheetData, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
            ' Submitted is rebuilt from TimeSheetData here, replacing whatever the read above put
            ' in it.
            Submitted = ConvertToclSubmittedForPrinting(RosterStartDate, TimeSheetData, False, Nothing)

            ' Must run before DefaultStaff and AllStaff are used below.
            LoadStaffForSite()

            'if there is no submitted data, just use the default staffing details, to ensure the correct total number of rows in gd and sales
            Dim EndStaff As clStaff
            ' With no submitted staff, the default staff list gives the roster and the lunch
            ' history the full set of rows.
            If Submitted.Staff Is Nothing OrElse Submitted.Staff.Count = 0 Then
                EndStaff = Me.DefaultStaff
            Else
                EndStaff = Submitted.Staff
            End If

            Dim OldRoster As New SolriNia.Core.Roster
            Dim APIRoster As New ObsaTo.Core.Roster
            _comodSerialise.ReadRoster(Form, RosterStartDate, EndStaff, Me.AllStaff, OldRoster, Nothing, APIRoster, Nothing, Roster, False, True, False, True, True, False)
            ' Roster is replaced by a conversion of APIRoster, the one filled by the read on the
            ' line before.
            Roster = ConvertToclRosterForPrinting(RosterStartDate, APIRoster)
            Dim WageCodes As EightFourTwoWeekBaseTS = _comodMain.GetEightWeekOrFourWeekOr2WeekBaseTS(Nothing, True, "", _comodFiles.GarviDex.FortnightlyRoster = False, RosterStartDate, Nothing, False, False)
            Dim ManualInputEntries As clSubmitted = App.RosterHelpers.GetSubmittedForPrinting(Nothing, RosterStartDate, False)
            ' Allocation of paid shifts into pay minutes happens only when every figure came from
            ' submitted data. The pay groups are those in force on RosterStartDate.
            If gatheredNonSubmittedData = False Then 'dont do the allocate thing if there is unsubmitted data
                Submitted.PayGroups = Site_Groups_V1(Form).At(RosterStartDate)
                Submitted.AllocateAllPaidShiftsToPayMinutes(Form, SiteCode, EndStaff, RosterStartDate, True, ManualInputEntries, Roster, WageCodes, True, Not GarviDexSettings.FortnightlyTimesheet, costCentre, True)
            End If
            Dim NewSubmittedForLunchHistory As New clSubmitted
            ' A separate submitted object is built from the roster alone so lunch-break history
            ' does not alter Submitted.
            NewSubmittedForLunchHistory.InitialiseColumns(Submitted.PayGroups)
            'NewSubmittedForLunchHistory is used for Lunch break History
            For numDay As Integer = 0 To IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                ' Public and local holidays decide how each day is split before that day's roster
                ' is copied in.
                NewSubmittedForLunchHistory.DayPHParts(numDay) = _comodMain.GetDaysParts(RosterStartDate.AddDays(numDay), _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
                NewSubmittedForLunchHistory.UpdateDay(EndStaff, New List(Of String), RosterStartDate, numDay, Roster, Nothing, Nothing, True, _comodFiles.LocOpts.ShowSurnameLast, True, Nothing)
            Next

            NewSubmittedForLunchHistory.Staff = EndStaff
            NewSubmittedForLunchHistory.PayGroups = Submitted.PayGroups
            ' Staff and pay groups must be set before this allocation, because it reads them.
            NewSubmittedForLunchHistory.AllocateAllPaidShiftsToPayMinutes(Form, SiteCode, EndStaff, RosterStartDate, True, ManualInputEntries, Roster, WageCodes, True, Not GarviDexSettings.FortnightlyTimesheet, costCentre, True)
            Dim bIsAnySubmittedDataManuallyEntered As Boolean = False
            ' The scan stops at the first manual column, since one is enough to need the refill
            ' below.
            For i = 0 To NewSubmittedForLunchHistory.Columns.Count - 1
                If NewSubmittedForLunchHistory.Columns(i).IsManual Then
                    bIsAnySubmittedDataManuallyEntered = True
                    Exit For
                End If
            Next
            ' Manual columns trigger a row fill and then a second allocation, so the allocated
            ' minutes include the filled rows.
            If bIsAnySubmittedDataManuallyEntered = True Then
                App.RosterHelpers.FillSubmittedRows(NewSubmittedForLunchHistory)
                NewSubmittedForLunchHistory.AllocateAllPaidShiftsToPayMinutes(Form, SiteCode, EndStaff, RosterStartDate, True, ManualInputEntries, Roster, WageCodes, True, Not GarviDexSettings.FortnightlyTimesheet, costCentre, True)

            End If
            Dim departmentnames As New List(Of String)
            ' Forced cost centres win over departments. An empty AccessibleDepartments list means
            ' all departments, otherwise only the accessible ones are used. Each list is cloned so
            ' the settings' own lists are never shared with the sales lines.
            If GarviDexSettings.UseCostCentres AndAlso GarviDexSettings.ForceSalesByCostCentre Then
                departmentnames = _comodMain.Clone(Of List(Of String))(GarviDexSettings.CostCentres)
            ElseIf AccessibleDepartments.Count = 0 Then
                departmentnames = _comodMain.Clone(Of List(Of String))(GarviDexSettings.GetAllDepartmentNames())
            Else
                departmentnames = _comodMain.Clone(Of List(Of String))(AccessibleDepartments)
            End If
            Dim lstRolesUsed = _comodMain.GetRolesCountedInWorkedHours(Submitted.PayGroups, False, True)
            ' The per-name lines are only built when departments exist and the site records sales
            ' by department. Otherwise one unnamed line covers the site.
            If (GarviDexSettings.Departments.Count > 0 AndAlso SiteSettings2.SiteLevelSalesByDepartment = True) Then 'Get a separate line for sales broken up by department
                For Each prroName As String In departmentnames
                    SalesList.Add(New clRosterSales(prroName, RosterStartDate, Roster, OldRoster, APIRoster, NewSubmittedForLunchHistory, Submitted, lstRolesUsed, True))
                Next

                'Add up all of the separate lines, and put total in the one, so that the totals line is correct for site level salesbydepartment sites

                Dim oTotalRoster As New clRosterSales(StringTable.StringTable.GetMessageText(248014))
                ' Each series is summed day by day across lines, and a line longer than the
                ' running total appends its extra days. Example: projected sales [100, 200] and
                ' [50, 60, 70] total [150, 260, 70].
                For i As Integer = 0 To SalesList.Count - 1
                    For nDays As Integer = 0 To SalesList(i).ProjectedSales.Count - 1
                        If nDays > oTotalRoster.ProjectedSales.Count - 1 Then
                            oTotalRoster.ProjectedSales.Add(SalesList(i).ProjectedSales(nDays))
                        Else
                            oTotalRoster.ProjectedSales(nDays) = oTotalRoster.ProjectedSales(nDays) + SalesList(i).ProjectedSales(nDays)
                        End If
                    Next
                    For nDays As Integer = 0 To SalesList(i).ActualSales.Count - 1
                        If nDays > oTotalRoster.ActualSales.Count - 1 Then
                            oTotalRoster.ActualSales.Add(SalesList(i).ActualSales(nDays))
                        Else
                            oTotalRoster.ActualSales(nDays) = oTotalRoster.ActualSales(nDays) + SalesList(i).ActualSales(nDays)
                        End If
                    Next
                    For nDays As Integer = 0 To SalesList(i).SalesVariance.Count - 1
                        If nDays > oTotalRoster.SalesVariance.Count - 1 Then
                            oTotalRoster.SalesVariance.Add(SalesList(i).SalesVariance(nDays))
                        Else
                            oTotalRoster.SalesVariance(nDays) = oTotalRoster.SalesVariance(nDays) + SalesList(i).SalesVariance(nDays)
                        End If
                    Next

                    For nDays As Integer = 0 To SalesList(i).ProjectedWages.Count - 1
                        If nDays > oTotalRoster.ProjectedWages.Count - 1 Then
                            oTotalRoster.ProjectedWages.Add(SalesList(i).ProjectedWages(nDays))
                        Else
                            oTotalRoster.ProjectedWages(nDays) = oTotalRoster.ProjectedWages(nDays) + SalesList(i).ProjectedWages(nDays)
                        End If
                    Next

                    For nDays As Integer = 0 To SalesList(i).ActualWages.Count - 1
                        If nDays > oTotalRoster.ActualWages.Count - 1 Then
                            oTotalRoster.ActualWages.Add(SalesList(i).ActualWages(nDays))
                        Else
                            oTotalRoster.ActualWages(nDays) = oTotalRoster.ActualWages(nDays) + SalesList(i).ActualWages(nDays)
                        End If
                    Next

                    For nDays As Integer = 0 To SalesList(i).WagesVariance.Count - 1
                        If nDays > oTotalRoster.WagesVariance.Count - 1 Then
                            oTotalRoster.WagesVariance.Add(SalesList(i).WagesVariance(nDays))
                        Else
                            oTotalRoster.WagesVariance(nDays) = oTotalRoster.WagesVariance(nDays) + SalesList(i).WagesVariance(nDays)
                        End If
                    Next


                    For nDays As Integer = 0 To SalesList(i).RosteredHours.Count - 1
                        If nDays > oTotalRoster.RosteredHours.Count - 1 Then
                            oTotalRoster.RosteredHours.Add(SalesList(i).RosteredHours(nDays))
                        Else
                            oTotalRoster.RosteredHours(nDays) = oTotalRoster.RosteredHours(nDays) + SalesList(i).RosteredHours(nDays)
                        End If
                    Next

                    For nDays As Integer = 0 To SalesList(i).ActualHours.Count - 1
                        If nDays > oTotalRoster.ActualHours.Count - 1 Then
                            oTotalRoster.ActualHours.Add(SalesList(i).ActualHours(nDays))
                        Else
                            oTotalRoster.ActualHours(nDays) = oTotalRoster.ActualHours(nDays) + SalesList(i).ActualHours(nDays)
                        End If
                    Next

                    For nDays As Integer = 0 To SalesList(i).HoursVariance.Count - 1
                        If nDays > oTotalRoster.HoursVariance.Count - 1 Then
                            oTotalRoster.HoursVariance.Add(SalesList(i).HoursVariance(nDays))
                        Else
                            oTotalRoster.HoursVariance(nDays) = oTotalRoster.HoursVariance(nDays) + SalesList(i).HoursVariance(nDays)
                        End If
                    Next
                Next
                ' The ratios are worked out again from the summed totals rather than added across
                ' lines. Example: wages 300 on sales 1200 gives 25.
                With oTotalRoster
                    For i As Integer = 0 To .ProjectedWages.Count - 1
                        Dim dWages As Single = .ProjectedWages(i)
                        ' This assumes ProjectedSales has at least as many days as ProjectedWages.
                        ' A shorter list throws, the exception is passed to the caller, and the
                        ' totals line is never added.
                        Dim dSales As Single = .ProjectedSales(i)
                        ' Zero sales records 0 instead of dividing. If the division raises, 100 is
                        ' recorded.
                        If dSales = 0.0 Then
                            .ProjectedWagePercent.Add(0.0)
                        Else
                            Try
                                .ProjectedWagePercent.Add(dWages / dSales * 100)
                            Catch ex As Exception
                                .ProjectedWagePercent.Add(100.0)
                            End Try
                        End If

                    Next
                    For i As Integer = 0 To .ActualWages.Count - 1
                        Dim dWages As Single = .ActualWages(i)
                        ' Like ProjectedSales above, ActualSales must be at least as long as
                        ' ActualWages or the exception reaches the caller.
                        Dim dSales As Single = .ActualSales(i)
                        If dSales = 0.0 Then
                            .ActualWagePercent.Add(0.0)
                        Else
                            Try
                                .ActualWagePercent.Add(dWages / dSales * 100)
                            Catch ex As Exception
                                .ActualWagePercent.Add(100.0)
                            End Try
                        End If

                    Next

                    For i As Integer = 0 To .ActualWagePercent.Count - 1
                        ' Actual minus projected, so actual 30 against projected 25 gives 5.
                        ' ProjectedWagePercent must have at least as many days as
                        ' ActualWagePercent.
                        .WagePercentVariance.Add(.ActualWagePercent(i) - .ProjectedWagePercent(i))
                    Next

                    ' Sales per labour hour is sales divided by hours, and zero hours gives 0.
                    ' Example: 1200 sales over 40 rostered hours gives 30.
                    For i As Integer = 0 To .ProjectedSales.Count - 1
                        Dim dSales As Single = .ProjectedSales(i)
                        Dim dHours As Single = .RosteredHours(i)
                        If dHours = 0.0 Then
                            .ProjectedSalesPerLabourHour.Add(0.0)
                        Else
                            .ProjectedSalesPerLabourHour.Add(dSales / dHours)
                        End If
                    Next

                    For i As Integer = 0 To .ActualSales.Count - 1
                        Dim dSales As Single = .ActualSales(i)
                        Dim dHours As Single = .ActualHours(i)
                        If dHours = 0.0 Then
                            .ActualSalesPerLabourHour.Add(0.0)
                        Else
                            .ActualSalesPerLabourHour.Add(dSales / dHours)
                        End If
                    Next

                    For i As Integer = 0 To .ProjectedSalesPerLabourHour.Count - 1
                        ' This variance is projected minus actual, the reverse of the wage percent
                        ' variance. Projected 30 against actual 25 gives 5.
                        .SalesPerLabourHourVariance.Add(.ProjectedSalesPerLabourHour(i) - .ActualSalesPerLabourHour(i))
                    Next
                End With
                ' The totals line always comes after every department line.
                SalesList.Add(oTotalRoster)
            Else
                ' An empty name gives a single line for the whole site.
                SalesList.Add(New clRosterSales("", RosterStartDate, Roster, OldRoster, APIRoster, NewSubmittedForLunchHistory, Submitted, lstRolesUsed, True))
            End If
        Finally
            CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
            ' The globals are restored here whether or not the build succeeded.
            SetGlobalsToValue(eGlobalFiles.GarviDex, OldGarviDex)
            SetGlobalsToValue(eGlobalFiles.Groups, OldGroups)
        End Try
        ' Only reached when no exception was raised, since the Finally block does not catch.
        Return SalesList
    End Function


#End Region

#Region " Colours + Lungs "
    ''' <summary>
    ''' The site's colours are read into the shared Colours global, copied into ColourCache, and
    ''' then the global is set back to its earlier value. If the account cannot be loaded,
    ''' ColourCache is left as it was.
    ''' </summary>
    Public Sub _GetSiteColors()

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        If CompilerShims.RosterHelpers.TryLoadAccount(SiteCode) Then
            'copy global, but use global by ref, it is assumed will be amended by read/write routines
            Dim tempColour As clColours = _comodMain.Clone(Of clColours)(_comodFiles.Colours)
            _comodSerialise.ReadColours(Me.ParentForm, False, True, True, False)
            ' Cloned so that restoring the global below does not change ColourCache.
            ColourCache = _comodMain.Clone(Of clColours)(_comodFiles.Colours)

            _comodFiles.Colours = tempColour
        End If

        CompilerShims.RosterHelpers.UnlockForm(Me.ParentForm, ProgressCaption, True, False)
    End Sub

#End Region

    ''' <summary>
    ''' Replaces SiteSettings2 with the user settings read for the current username once the site's
    ''' account is loaded. A failed account load or read leaves SiteSettings2 as it was.
    ''' </summary>
    Public Sub _GetSiteSettings_V1_ForSite()


        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        EnsureSiteSettings()

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        If CompilerShims.RosterHelpers.TryLoadAccount(SiteCode) Then
            ' Do we have the GarviDex from the new server apis?
            Dim OurData As ObsaTo.Core.UserSettings = Nothing
            If (modAPIUserSettingsv2_0.Read(Me.ParentForm, Cloud.Session.modSession.Username, Nothing, OurData, True, False) = True) Then

                ' Only a successful read replaces SiteSettings2.
                SiteSettings2 = ConvertToclSiteSettingsForPrinting(OurData)

            End If

        End If

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

    End Sub


    ''' <summary>
    ''' Serves CustomisedAwardData from AwardCache unless the cache reports it is dirty. A dirty
    ''' cache fetches the award from the server for the site that holds the payroll.
    ''' </summary>
    Public Sub _GetCustomisedAward_ForSite(ByVal Form As Form)

        Dim garvidex As clGarviDexSettings
        Dim batches As clBatches

        With AwardCache
            If .CacheDirty() Then

                CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

                EnsureSiteSettings()

                CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

                ' A fresh empty object is set before the read, so a failed read leaves
                ' CustomisedAwardData empty while FunctionResult keeps its earlier value.
                CustomisedAwardData = New ObsaTo.Core.CustomisedAwards

                Dim thisSiteCode = Me.SiteCode

                ' GarviDex and Batches are saved here and set back after the read below.
                garvidex = GetCurrentGlobalsValue(eGlobalFiles.GarviDex)
                batches = GetCurrentGlobalsValue(eGlobalFiles.Batches)

                'Find out which sites are on the customised award and which are not and then get it from the right one.
                CheckSiteCode(thisSiteCode)

                ' A site with a SeparatePayrollForMainSite value reads its award from that site. A
                ' code not found in Sites (IndexOf gives -1) uses the site's own code.
                Dim payrollSiteCode As String = thisSiteCode
                Dim IndexOfOurSite As Integer = _comodFiles.GarviDex.Sites.IndexOf(thisSiteCode)

                If IndexOfOurSite <> -1 Then
                    If _comodFiles.GarviDex.Sites(IndexOfOurSite).SeparatePayrollForMainSite <> "" Then
                        payrollSiteCode = _comodFiles.GarviDex.Sites(IndexOfOurSite).SeparatePayrollForMainSite
                    End If
                End If

                If modAPICustomisedAwardsv2_0.Read(CType(Nothing, Form), payrollSiteCode, CustomisedAwardData, True, True) = True Then
                    ' Only a successful read updates the cached result.
                    .FunctionResult = CustomisedAwardData
                End If

                CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

                'Restore them
                SetGlobalsToValue(eGlobalFiles.GarviDex, garvidex)
                SetGlobalsToValue(eGlobalFiles.Batches, batches)

                ' Runs after the globals are restored.
                StartupHelpers.StartupTasks.RunStartupTask()

            Else
                ' A clean cache returns the stored result without any server read.
                CustomisedAwardData = .FunctionResult
            End If

        End With

    End Sub

    ''' <summary>
    ''' Returns SiteDisplayName after setting it to the StateCode of the site's loaded info. Any
    ''' exception is swallowed, so the value already in SiteDisplayName is returned unchanged.
    ''' </summary>
    Public Function _GetState() As String

        Try
            ' LoadSiteInfo must run first, because StateCode is read from the SportalSiteRec it
            ' loads.
            modSportal.LoadSiteInfo(Me.SiteCode, Nothing)
            SiteDisplayName = modSportal.SportalSiteRec.StateCode
        Catch ex As Exception

        End Try

        _GetState = SiteDisplayName
    End Function

End Class

End Namespace
