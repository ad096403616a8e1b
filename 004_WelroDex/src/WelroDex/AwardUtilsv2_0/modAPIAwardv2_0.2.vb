' Computes pay allocation for a timesheet: an Interpreter wraps one timesheet and looks up the
' award settings, pay groups, pay levels, qualifications and holidays it needs. Each of these
' comes from an object handed to the constructor or, when none was given, from the shared
' _comodFiles store. The first constructor leaves every injected source empty, so all lookups fall
' through to _comodFiles; the second converts the passed-in objects into the older class formats
' and stores them. Each public allocation entry point writes pay groups, optional allowances and
' staff into the timesheet, recalculates shift splits, then builds string-keyed collated rows,
' either with an empty staff code or with one staff member's code. The day type of the week base
' timesheet also gains a Shift field here.
Imports ObsaTo.Core
Imports WelroDex.OptionalAllowancesv2_0.modAPIOptionalAllowancesv2_0
Imports WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0
Imports WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0
Imports WelroDex.RosterUtilsv2_0.modAPIRosterv2_0
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0
Imports WelroDex.AccessUtilsv2_0.modAPIAccessv2_0

Namespace WelroDex.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0

    Partial Public Class EightFourTwoWeekBaseTS

        Partial Public Class Day
            ''' <summary>
            ''' Each Day gets its own new Shift instance when it is constructed, so the field starts
            ''' out set rather than Nothing.
            ''' </summary>
            Public Shift As New ObsaTo.Core.Timesheet.Shift

        End Class

    End Class

    Partial Public Class Interpreter
        Public Event ProgressChanged As ProgressChangedEventHandler

        ' When the Site Specifc API is using this dll then the Cloud Objects WILL NOT be used, as we
        ' use the Site Object equivalents - the Cloud objects are used in the asp.net GUI. 
        Private _garviDexSettings As clGarviDexSettings
        ''' <summary>
        ''' Returns the settings stored by the cloud constructor when present, otherwise the shared
        ''' _comodFiles copy; the other Get properties below follow the same injected-or-shared
        ''' fallback.
        ''' </summary>
        Private ReadOnly Property GetGarviDexSettings As clGarviDexSettings
            Get
                If _garviDexSettings IsNot Nothing Then
                    Return _garviDexSettings
                Else
                    Return _comodFiles.GarviDex
                End If
            End Get
        End Property

        Private _siteSettings As clSiteSettings
        Private ReadOnly Property GetSiteSettings As clSiteSettings
            Get
                If _siteSettings IsNot Nothing Then
                    Return _siteSettings
                Else
                    Return _comodFiles.SiteSettings
                End If
            End Get
        End Property

        Private _payGroups As ObsaTo.Core.PayGroups
        Private _payGroup As ObsaTo.Core.PayGroup
        ''' <summary>
        ''' Recomputed on every read for the given start date, and each read also overwrites the
        ''' _payGroup field with the result. With injected pay groups the active one for the date
        ''' comes from GetActivePayGroups; otherwise the old-format group that GetGroupAt returns
        ''' from _comodFiles.Groups for that date is converted to the new type.
        ''' </summary>
        Private ReadOnly Property SitePayGroup(StartDate As Date) As ObsaTo.Core.PayGroup
            Get
                If _payGroups IsNot Nothing Then
                    _payGroup = GetActivePayGroups(_payGroups, StartDate)
                Else
                    _payGroup = ConvertPayGroupFromOldFormat(GetGroupAt(_comodFiles.Groups, StartDate))
                End If
                Return _payGroup
            End Get
        End Property

        Private _customisedAward As ObsaTo.Core.CustomisedAward
        Private _payLevels As clPayLevels
        Private ReadOnly Property GetPayLevels As clPayLevels
            Get
                If _payLevels IsNot Nothing Then
                    Return _payLevels

                Else
                    Return _comodFiles.PayLevels

                End If
            End Get
        End Property

        Private _qualifications As clQualifications
        Private ReadOnly Property GetQualifications As clQualifications
            Get
                If _qualifications IsNot Nothing Then
                    Return _qualifications
                Else
                    ' The shared fallback for qualifications is the PayLevelAutoAdjust set of
                    ' _comodFiles.
                    Return _comodFiles.PayLevelAutoAdjust
                End If
            End Get
        End Property

        Private _pubHols As clPubHols
        Private ReadOnly Property GetPubHols As clPubHols
            Get
                If _pubHols IsNot Nothing Then
                    Return _pubHols
                Else
                    Return _comodFiles.PubHols
                End If
            End Get
        End Property

        Private _locHols As clPubHols
        Private ReadOnly Property GetLocHols As clPubHols
            Get
                If _locHols IsNot Nothing Then
                    Return _locHols
                Else
                    Return _comodFiles.LocHols
                End If
            End Get
        End Property

        Private _payDetails As ObsaTo.Core.PayDetails

        Private _isPayroll As Boolean
        ''' <summary>
        ''' Keyed by allowance key and rebuilt from _timesheet.OptAllow on each LoadOptAllowances
        ''' call, so it mirrors the timesheet's allowances as of the last load.
        ''' </summary>
        Private _optAllowances As New SortedList(Of Long, ObsaTo.Core.OptAllowance)

        ''' <summary>
        ''' With useSiteAllowances True, the timesheet's allowances are replaced by the site's. With
        ''' False, the site's are copied in only when the timesheet has none (Nothing or a count of
        ''' zero), so a timesheet's own allowances are kept. When the award settings do not use
        ''' optional allowances, the sorted list is left empty and the timesheet is untouched.
        ''' </summary>
        Private Sub LoadOptAllowances(useSiteAllowances As Boolean)
            ' Cleared first so allowances from an earlier load never linger, including when the
            ' setting below turns them off.
            ClearOptAllowances(_optAllowances)
            If GetGarviDexSettings.Custom.UsesOptAllow Then
                ' Any exception inside stops the copy and is swallowed, leaving _optAllowances
                ' with whatever entries were added before it.
                Try
                    If useSiteAllowances Then
                        _timesheet.OptAllow = AllowanceHelpers.AllowanceUtils.ToLibraryDictionary(GetSiteSettings.OptAllow)
                    Else
                        If _timesheet.OptAllow Is Nothing OrElse CountOptAllowances(_timesheet.OptAllow) = 0 Then
                            _timesheet.OptAllow = AllowanceHelpers.AllowanceUtils.ToLibraryDictionary(GetSiteSettings.OptAllow)
                        End If
                    End If

                    ' Walks keys and values by matching index; a key already in the sorted list
                    ' keeps its first value, so a repeated key is skipped instead of making Add
                    ' throw.
                    For c As Integer = 0 To CountOptAllowances(_timesheet.OptAllow) - 1
                        If Not _optAllowances.ContainsKey(_timesheet.OptAllow.Keys(c)) Then
                            _optAllowances.Add(_timesheet.OptAllow.Keys(c), _timesheet.OptAllow.Values(c))
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Site constructor: every injected source stays Nothing, so each Get property and
        ''' SitePayGroup read from _comodFiles, and _isPayroll is False. Allowances load last with
        ''' False, keeping any the timesheet already carries.
        ''' </summary>
        Public Sub New(ByRef Timesheet As ObsaTo.Core.Timesheet)
            ' This routine is for when the Site is using this dll.
            _timesheet = Timesheet
            _payDetails = Nothing

            _garviDexSettings = Nothing
            _payGroups = Nothing
            _payGroup = Nothing
            _customisedAward = Nothing
            _qualifications = Nothing
            _payLevels = Nothing
            _pubHols = Nothing
            _locHols = Nothing
            _payDetails = Nothing
            _isPayroll = False
            LoadOptAllowances(False)
        End Sub

        ''' <summary>
        ''' Cloud constructor: converts the passed-in objects into the older classes the Get
        ''' properties return and keeps the pay groups and pay details as given. siteUserSettings
        ''' must not be Nothing, because its Departments are read during the settings conversion.
        ''' </summary>
        Public Sub New(ByRef timesheet As ObsaTo.Core.Timesheet, siteGarviDex As ObsaTo.Core.GarviDexSettings,
                       siteUserSettings As ObsaTo.Core.UserSettings, sitePayGroups As ObsaTo.Core.PayGroups,
                       siteCustomisedAward As ObsaTo.Core.CustomisedAward, sitePayDetails As ObsaTo.Core.PayDetails,
                       sitePubHols As ObsaTo.Core.PubHols, siteLocHols As ObsaTo.Core.PubHols,
                       Optional isPayroll As Boolean = False)
            ' This routine is for when the Cloud Roster is using this dll.
            _timesheet = timesheet
            _garviDexSettings = Nothing
            _siteSettings = Nothing
            _payGroups = Nothing
            _payGroup = Nothing
            _customisedAward = Nothing
            _qualifications = Nothing
            _payLevels = Nothing
            _pubHols = Nothing
            _locHols = Nothing
            _payDetails = Nothing

            ' These settings must be set before LoadOptAllowances runs, because it reads
            ' GetGarviDexSettings and GetSiteSettings.
            _garviDexSettings = ConvertGarviDexSettingsToOld(siteGarviDex, siteUserSettings.Departments)

            _siteSettings = ConvertToclSiteSettingsForPrinting(siteUserSettings)
            _payGroups = sitePayGroups
            _customisedAward = siteCustomisedAward
            ' Pay levels and qualifications are both derived from the same sitePayDetails, which
            ' is also kept unconverted in _payDetails.
            _payLevels = ConvertPayLevelsForPrinting(sitePayDetails)
            _qualifications = ConvertQualificationsForPrinting(sitePayDetails)
            ' Public and local holidays go through the same conversion, each from its own source.
            _pubHols = ConvertPubHolsForPrinting(sitePubHols)
            _locHols = ConvertPubHolsForPrinting(siteLocHols)
            _payDetails = sitePayDetails
            LoadOptAllowances(False)
            _isPayroll = isPayroll
        End Sub

        ''' <summary>
        ''' Full-timesheet run for a StaffList; the overload below repeats these steps for a List(Of
        ''' StaffListItem). Pay groups, optional allowances and staff are written into _timesheet
        ''' before RecalculateShiftSplits and BuildCollatedRows run. Both of those calls receive an
        ''' empty staff code, whereas the per-row methods pass one staff member's code.
        ''' </summary>
        Public Function AllocateAllPaidShiftsToPayMinutes(form As System.Windows.Forms.Form,
                                                siteCode As String,
                                                stfUse As ObsaTo.Core.StaffList,
                                                startDate As Date,
                                                fillOutDollarValues As Boolean,
                                                lastTimesheet As ObsaTo.Core.Timesheet,
                                                rosterToUseForFixedHoursSpread As ObsaTo.Core.Roster,
                                                collatedFourWeekBaseTS As EightFourTwoWeekBaseTS,
                                                comingFromRoster As Boolean,
                                                isWeekly As Boolean, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward,
                                                Optional doNotMeldReallocatedSplits As Boolean = False,
                                                Optional bolUsePayGroupInTimesheet As Boolean = False,
                                                Optional bolUpdateOptionalAllowances As Boolean = True) As Dictionary(Of String, CollatedTimesheetRow)


            ' With bolUsePayGroupInTimesheet True, a pay group already in the timesheet is kept,
            ' and the site's group for startDate is used only when there is none; with False, the
            ' site's group always replaces it.
            If bolUsePayGroupInTimesheet Then

                If _timesheet.PayGroups.Groups.Count = 0 Then

                    _timesheet.PayGroups = SitePayGroup(startDate)

                End If

            Else

                _timesheet.PayGroups = SitePayGroup(startDate)

            End If


            ' When True, the site allowances replace the timesheet's here regardless of the
            ' UsesOptAllow setting, and LoadOptAllowances(True) repeats that replacement when the
            ' setting is on. When False, the timesheet keeps its own allowances and
            ' LoadOptAllowances fills them only if they are empty.
            If bolUpdateOptionalAllowances Then
                _timesheet.OptAllow = AllowanceHelpers.AllowanceUtils.ToLibraryDictionary(GetSiteSettings.OptAllow)
            End If

            LoadOptAllowances(bolUpdateOptionalAllowances)

            WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaff(_timesheet, stfUse)

            ' Splits are recalculated before rows are built, and doNotMeldReallocatedSplits is
            ' passed straight through.
            RecalculateShiftSplits(doNotMeldReallocatedSplits, "")
            Return BuildCollatedRows(form, siteCode, startDate, lastTimesheet, rosterToUseForFixedHoursSpread, fillOutDollarValues,
                                             collatedFourWeekBaseTS, comingFromRoster, isWeekly, siteCustomisedAward, "")

        End Function

        ''' <summary>
        ''' Same sequence as the StaffList overload; only the staff list type handed to StoreStaff
        ''' differs.
        ''' </summary>
        Public Function AllocateAllPaidShiftsToPayMinutes(form As System.Windows.Forms.Form,
                                                siteCode As String,
                                                stfUse As List(Of StaffListItem),
                                                startDate As Date,
                                                fillOutDollarValues As Boolean,
                                                lastTimesheet As ObsaTo.Core.Timesheet,
                                                rosterToUseForFixedHoursSpread As ObsaTo.Core.Roster,
                                                collatedTwoOrFourWeekBaseTS As EightFourTwoWeekBaseTS,
                                                comingFromRoster As Boolean,
                                                isWeekly As Boolean, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward,
                                                Optional doNotMeldReallocatedSplits As Boolean = False,
                                                Optional bolUsePayGroupInTimesheet As Boolean = False,
                                                Optional bolUpdateOptionalAllowances As Boolean = True) As Dictionary(Of String, CollatedTimesheetRow)

            ' Same keep-or-replace rule for pay groups as in the StaffList overload.
            If bolUsePayGroupInTimesheet Then

                If _timesheet.PayGroups.Groups.Count = 0 Then

                    _timesheet.PayGroups = SitePayGroup(startDate)

                End If

            Else

                _timesheet.PayGroups = SitePayGroup(startDate)

            End If


            ' Same two-stage allowance refresh as in the StaffList overload.
            If bolUpdateOptionalAllowances Then
                _timesheet.OptAllow = AllowanceHelpers.AllowanceUtils.ToLibraryDictionary(GetSiteSettings.OptAllow)
            End If

            LoadOptAllowances(bolUpdateOptionalAllowances)

            WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaff(_timesheet, stfUse)

            RecalculateShiftSplits(doNotMeldReallocatedSplits, "")

            Return BuildCollatedRows(form, siteCode, startDate, lastTimesheet, rosterToUseForFixedHoursSpread, fillOutDollarValues,
                                             collatedTwoOrFourWeekBaseTS, comingFromRoster, isWeekly, siteCustomisedAward, "")

        End Function

        ''' <summary>
        ''' Per-staff run that discards the collated rows BuildCollatedRows returns. row is taken
        ''' ByRef, but only its StaffCode is read here, and comingFromRoster is always passed as
        ''' False.
        ''' </summary>
        Public Sub AllocatePaidShiftsToPayMinutesForRow(form As System.Windows.Forms.Form,
                                                        siteCode As String,
                                                        stfUse As ObsaTo.Core.StaffList,
                                                        ByRef row As CollatedTimesheetRow,
                                                        startDate As Date,
                                                        fillOutDollarValues As Boolean,
                                                        lastTimesheet As ObsaTo.Core.Timesheet,
                                                        rosterToUseForFixedHoursSpread As ObsaTo.Core.Roster,
                                                        collatedTwoOrFourWeekBaseTS As EightFourTwoWeekBaseTS,
                                                        isWeekly As Boolean,
                                                        ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward,
                                                        Optional doNotMeldReallocatedSplits As Boolean = False,
                                                        Optional updatePayGroupsAndStaffIntoTimesheet As Boolean = False)
            ' Only when asked are pay groups overwritten, without the keep-existing check of the
            ' full run, and staff stored; otherwise the timesheet's current pay groups and staff
            ' are used as they stand.
            If updatePayGroupsAndStaffIntoTimesheet Then

                _timesheet.PayGroups = SitePayGroup(startDate)

                WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaff(_timesheet, stfUse)

            End If

            ' The same flag decides whether site allowances overwrite the timesheet's or only fill
            ' an empty set.
            LoadOptAllowances(updatePayGroupsAndStaffIntoTimesheet)

            RecalculateShiftSplits(doNotMeldReallocatedSplits, row.StaffCode)
            Call BuildCollatedRows(form, siteCode, startDate, lastTimesheet, rosterToUseForFixedHoursSpread, fillOutDollarValues,
                                             collatedTwoOrFourWeekBaseTS, False, isWeekly, siteCustomisedAward, row.StaffCode)

        End Sub

        ''' <summary>
        ''' Same steps as the Sub above, but driven by an explicit staffCode, and it returns the
        ''' dictionary from BuildCollatedRows.
        ''' </summary>
        Public Function AllocatePaidShiftsToPayMinutesForRow(form As System.Windows.Forms.Form,
                                                        siteCode As String,
                                                        stfUse As ObsaTo.Core.StaffList,
                                                        staffCode As String,
                                                        startDate As Date,
                                                        fillOutDollarValues As Boolean,
                                                        lastTimesheet As ObsaTo.Core.Timesheet,
                                                        rosterToUseForFixedHoursSpread As ObsaTo.Core.Roster,
                                                        collatedTwoOrFourWeekBaseTS As EightFourTwoWeekBaseTS,
                                                        isWeekly As Boolean,
                                                        ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward,
                                                        Optional doNotMeldReallocatedSplits As Boolean = False,
                                                        Optional updatePayGroupsAndStaffIntoTimesheet As Boolean = False) As Dictionary(Of String, CollatedTimesheetRow)
            If updatePayGroupsAndStaffIntoTimesheet Then

                _timesheet.PayGroups = SitePayGroup(startDate)

                WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaff(_timesheet, stfUse)

            End If

            LoadOptAllowances(updatePayGroupsAndStaffIntoTimesheet)

            ' staffCode goes to both the split recalculation and the row build, in place of the
            ' empty code the full run passes.
            RecalculateShiftSplits(doNotMeldReallocatedSplits, staffCode)
            Return BuildCollatedRows(form, siteCode, startDate, lastTimesheet, rosterToUseForFixedHoursSpread, fillOutDollarValues,
                                             collatedTwoOrFourWeekBaseTS, False, isWeekly, siteCustomisedAward, staffCode)
        End Function

    End Class

End Module
End Namespace
