' Builds the working roster for a new week, or a fortnight when the site is set to fortnightly
' rosters, starting at Date1, and stores it in _currentRoster2. The roster is seeded from one of
' three sources: an existing roster at another date, a named template, or the site's rotating
' roster. It is then passed through shared cleanup: restricted departments, staff assignment,
' sales overrides, role validation and zero-length splits. On sites whose business hours span 24
' hours, splits on the first day are adjusted against the adjacent days before the form's
' references are refreshed.
Imports App
Imports Rostering.Calculations
Imports RosterSerialisation
Imports WelroDex

Namespace RosterForms
Partial Friend Class RosterForm
    Inherits Form

    ''' <summary>
    ''' Reset to a new empty roster at the start of each BuildRoster call.
    ''' </summary>
    Private moTemplateWeekAPIv1_0 As SolriNia.Core.Roster

    ''' <summary>
    ''' Override takes priority over FromType. When neither applies, the roster starts empty and is
    ''' filled from the rotating roster only when Fortnightly is set. NoLoose decides whether staff
    ''' codes are checked against current staff or cleared outright.
    ''' </summary>
    Private Sub BuildRoster(ByVal Date1 As Date,
                            ByVal Override As Boolean,
                            ByVal FromDate As Date,
                            ByVal FromType As String,
                            ByVal Fortnightly As Boolean,
                            ByVal NoLoose As Boolean)

        Dim lo1RosterWk As SolriNia.Core.Roster
        Dim lo2RosterWk As ObsaTo.Core.Roster
        Dim lnRosterDay As Integer
        Dim lo1TemplateWk As SolriNia.Core.Roster
        Dim lo2TemplateWk As ObsaTo.Core.Roster
        Dim lnTemplateDay As Integer
        Dim lnRotWeek As Integer
        Dim lo2RotatingWk As ObsaTo.Core.Roster
        Dim ltsElapsed As TimeSpan
        Dim lnRotDay As Integer
        Dim ldRosterDate As Date
        Dim loDay As ObsaTo.Core.Roster.Day
        Dim lnShift As Integer
        Dim loNewShift As ObsaTo.Core.Roster.Shift
        Dim lnSplit As Integer
        Dim loSplit As ObsaTo.Core.Roster.Split
        Dim lsSplitDept As String
        Dim loNewSplit As ObsaTo.Core.Roster.Split
        Dim lnDept As Integer
        Dim lsDept As String
        Dim lsDeptGroupAs As String
        Dim lnDay As Integer
        Dim ldDate As Date
        Dim lnStaff As Integer
        Dim lnDeptInfo As Integer
        Dim loPrevDay As ObsaTo.Core.Roster.Day
        Dim loNextDay As ObsaTo.Core.Roster.Day
        Dim lnBoundaryShift As Integer
        Dim loShift As ObsaTo.Core.Roster.Shift
        Dim loPrevShift As ObsaTo.Core.Roster.Shift
        Dim loNextShift As ObsaTo.Core.Roster.Shift
        Dim lo1Rotating As clSiteSettings.clRotating

        _cloudRoster = New clRoster()
        moTemplateWeekAPIv1_0 = New SolriNia.Core.Roster()
        ' StaffRoster is cleared in every path so no earlier staff view survives the rebuild.
        StaffRoster = Nothing

        If Override Then
            lo1RosterWk = Nothing
            lo2RosterWk = Nothing
            ' lo2RosterWk is used straight after this call, so the read must supply it from the
            ' roster stored at FromDate.
            _comodSerialise.ReadRoster(Me, FromDate, RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, lo1RosterWk, Nothing, lo2RosterWk, Nothing, Nothing, False, False, False, True, True, False)
            StaffRoster = Nothing
            ' The end date is inclusive, so adding 13 days gives 14 days and adding 6 gives 7.
            _currentRoster2 = New ObsaTo.Core.Roster(Date1, Date1.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)))
            _currentRoster2.StaffCodeOrder = _comodMain.Clone(Of List(Of String))(lo2RosterWk.StaffCodeOrder)

            For lnRosterDay = 0 To lo2RosterWk.Days.Count - 1
                ' Each source day is mapped by offset. For example, day 2 reads FromDate+2 and is
                ' stored at Date1+2, with FilterDayRange given both dates.
                _currentRoster2.Days(Date1.AddDays(lnRosterDay)) = FilterDayRange(lo2RosterWk.Days(FromDate.AddDays(lnRosterDay)), FromDate.AddDays(lnRosterDay), Date1.AddDays(lnRosterDay))
                ' Copied days always start unpublished, whatever state the source day was in.
                _currentRoster2.Days(Date1.AddDays(lnRosterDay)).Published = False
            Next lnRosterDay

        ElseIf FromType <> "" Then
            'Read the template
            lo1TemplateWk = Nothing
            lo2TemplateWk = Nothing
            _comodSerialise.ReadTemplate(Me, Date1, FromType, RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, lo1TemplateWk, Nothing, lo2TemplateWk, Nothing, Nothing, False, False, False, True, True)
            StaffRoster = Nothing
            _currentRoster2 = New ObsaTo.Core.Roster(Date1, Date1.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)))
            _currentRoster2.StaffCodeOrder = _comodMain.Clone(Of List(Of String))(lo2TemplateWk.StaffCodeOrder)

            For lnTemplateDay = 0 To lo2TemplateWk.Days.Count - 1
                ' Template days are looked up by the target dates, because the template is read
                ' for Date1.
                _currentRoster2.Days(Date1.AddDays(lnTemplateDay)) = _comodMain.Clone(Of ObsaTo.Core.Roster.Day)(lo2TemplateWk.Days(Date1.AddDays(lnTemplateDay)))
                _currentRoster2.Days(Date1.AddDays(lnTemplateDay)).Published = False
            Next lnTemplateDay

            ' Role validation is run on _legacyRoster only in the template path.
            RosterUtilsv1_0.modAPIRosterv1_0.ValidateRoles(_legacyRoster, RosterHelpers.CurrentStaff, Date1, True)

        Else
            StaffRoster = Nothing
            _currentRoster2 = New ObsaTo.Core.Roster(Date1, Date1.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)))

            If Fortnightly Then
                lo1Rotating = _comodFiles.SiteSettings.RotatingRosters

                If lo1Rotating.Use Then
                    'Get the rotating week number for the start date
                    ltsElapsed = Date1 - lo1Rotating.StartDate
                    ' "\" gives a whole week count, Mod wraps it into the cycle and +1 makes
                    ' it one-based. For example, 21 days elapsed on a weekly roster with 4 weeks
                    ' gives 21\7 = 3, 3 Mod 4 = 3, then week 4.
                    lnRotWeek = CInt(ltsElapsed.Days \ If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7) Mod lo1Rotating.WeekCount + 1)
                    ' Pre-created so the read has an object to fill. Only the second roster
                    ' argument is requested.
                    lo2RotatingWk = New ObsaTo.Core.Roster()
                    _comodSerialise.ReadRotatingRoster(Me, Date1, lnRotWeek, RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, lo2RotatingWk, Nothing, Nothing, False, False, False, True, True)
                    _currentRoster2.StaffCodeOrder = _comodMain.Clone(Of List(Of String))(lo2RotatingWk.StaffCodeOrder)

                    'Process all of the rostered days
                    For lnRotDay = 0 To 13
                        ldRosterDate = Date1.AddDays(lnRotDay)
                        loDay = lo2RotatingWk.Days(ldRosterDate)

                        For lnShift = 0 To loDay.Shifts.Count - 1
                            ' Any existing shift for the staff member has its splits replaced by
                            ' an empty list, so the rotating roster's splits are not added on top
                            ' of old ones.
                            loNewShift = RosterCalculations2.FindOrAddShift(_currentRoster2.Days(ldRosterDate), loDay.Shifts(lnShift).StaffCode)
                            loNewShift.Splits = New ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split)()

                            For lnSplit = 0 To loDay.Shifts(lnShift).Splits.Count - 1
                                loSplit = loDay.Shifts(lnShift).Splits(lnSplit)
                                lsSplitDept = ""
                                ' The department is kept only when the staff member belongs to it.
                                ' Otherwise the split is copied with an empty department.
                                If IsInDepartment(lo2RotatingWk.Days(ldRosterDate).Shifts(lnShift).StaffCode, loSplit.Department) Then
                                    lsSplitDept = loSplit.Department
                                End If

                                loNewSplit = New ObsaTo.Core.Roster.Split()
                                loNewSplit.Role = loSplit.Role
                                loNewSplit.Department = lsSplitDept
                                loNewSplit.StartTime = loSplit.StartTime
                                loNewSplit.EndTime = loSplit.EndTime
                                loNewSplit.EndShiftType = loSplit.EndShiftType
                                loNewShift.Splits.Add(loNewSplit)
                                loSplit = Nothing
                            Next lnSplit

                        Next lnShift

                        'Get the Department and its Group As
                        For lnDept = 0 To loDay.DepartmentInfo.Count - 1
                            ' Department notes are copied by key, which carries each department's
                            ' grouping onto the new day.
                            lsDept = loDay.DepartmentInfo.Keys(lnDept)
                            lsDeptGroupAs = loDay.DepartmentInfo(lsDept).Notes
                            _currentRoster2.Days(ldRosterDate).DepartmentInfo(lsDept).Notes = lsDeptGroupAs
                        Next lnDept

                        ' This clears the flag on the rotating roster's day, not on the new
                        ' roster's day.
                        loDay.Published = False
                        loDay = Nothing
                    Next lnRotDay
                End If

                lo1Rotating = Nothing
            End If
        End If

        ' Runs after every seeding path, so restrictions apply to overrides, templates and
        ' rotating rosters alike.
        _comodMain.FixRosterRestrictedDepartmentsAndRoles(Me, RosterHelpers.CurrentStaff, Nothing, Nothing, _currentRoster2, RosterHelpers.RosterDate)

        For lnDay = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
            ldDate = RosterHelpers.RosterDate.AddDays(lnDay)

            ' Walks backwards so that RemoveAt does not shift the indices still to be visited.
            For lnStaff = _currentRoster2.Days(ldDate).Shifts.Count - 1 To 0 Step -1
                If _currentRoster2.Days(ldDate).Shifts(lnStaff).StaffCode <> "" Then
                    If NoLoose Then
                        ' An empty current-staff list turns off the check. A result of -1 means
                        ' the staff code was not found.
                        If RosterHelpers.CurrentStaff.Count > 0 AndAlso FindStaffIndex(RosterHelpers.CurrentStaff, _currentRoster2.Days(RosterHelpers.RosterDate.AddDays(lnDay)).Shifts(lnStaff).StaffCode, False) = -1 Then
                            ' A shift with no splits is dropped. One with splits is kept as
                            ' unassigned so its hours remain.
                            If _currentRoster2.Days(ldDate).Shifts(lnStaff).Splits.Count = 0 Then
                                _currentRoster2.Days(ldDate).Shifts.RemoveAt(lnStaff)
                            Else
                                _currentRoster2.Days(ldDate).Shifts(lnStaff).StaffCode = ""
                            End If
                        End If
                    Else
                        ' Without NoLoose, every assigned shift becomes unassigned.
                        _currentRoster2.Days(ldDate).Shifts(lnStaff).StaffCode = ""
                    End If
                End If
            Next lnStaff

            For lnDeptInfo = 0 To _currentRoster2.Days(ldDate).DepartmentInfo.Count - 1
                ' Sales overrides are reset so the new roster does not inherit figures from its
                ' source.
                _currentRoster2.Days(ldDate).DepartmentInfo(_currentRoster2.Days(ldDate).DepartmentInfo.Keys(lnDeptInfo)).OverrideActualSales = 0
            Next lnDeptInfo
        Next lnDay

        ' No department starts out published.
        _currentRoster2.PublishedDepts = New ObsaTo.Core.APIUnorderedUniqueList(Of String)()
        RosterUtilsv2_0.modAPIRosterv2_0.ValidateRoles(_currentRoster2, _comodFiles.StaffAPI, Date1, False)
        ' Runs after validation so splits emptied by the earlier steps are removed.
        RosterUtilsv2_0.modAPIRosterv2_0.KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudget(_currentRoster2)

        If RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER AndAlso _comodMain.BusinessHoursSpanAtLeast24Hours(_comodFiles.GarviDex) Then
            loPrevDay = New ObsaTo.Core.Roster.Day()
            loNextDay = New ObsaTo.Core.Roster.Day()
            ' Loads the days just before and just after the roster range, so shifts crossing
            ' midnight can be compared across the boundary.
            RosterBridge.GetAdjacentRosterDays(GetParentForm(Me), RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, RosterHelpers.RosterDate, RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), Nothing, Nothing, Nothing, Nothing, loPrevDay, loNextDay, True)
            RefreshBoundaryDays(GetRosterControl(Me), loPrevDay, loNextDay)

            ' Only the first day's shifts are adjusted against the neighbouring days.
            For lnBoundaryShift = 0 To _currentRoster2.Days(GetRosterStartDate(_currentRoster2)).Shifts.Count - 1
                loShift = _currentRoster2.Days(GetRosterStartDate(_currentRoster2)).Shifts(lnBoundaryShift)

                If loShift.StaffCode <> "" AndAlso RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER AndAlso _comodMain.BusinessHoursSpanAtLeast24Hours(_comodFiles.GarviDex) Then
                    loPrevShift = GetPreviousDayInfo(GetRosterControl(Me), loShift.StaffCode, 0)
                    ' Removes from this shift the splits already held by the same staff member on
                    ' the previous day's information.
                    RosterHelpers.SubtractListSplits(loShift.Splits, loPrevShift.Splits)
                    ' The offset of 13 or 6 points at the last day of the range, matching the
                    ' roster length.
                    loNextShift = ctlRosterAPIv2_0.GetNextDayInfo(loShift.StaffCode, If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                    RosterHelpers.SubtractListSplits(loShift.Splits, loNextShift.Splits)
                End If

                loShift = Nothing
            Next lnBoundaryShift
        End If

        ' Called last, so the form picks up the finished roster.
        RefreshRosterReferences(True)

    End Sub
End Class
End Namespace
