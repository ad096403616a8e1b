Imports ObsaTo.Core
Imports WelroDex
Imports WelroDex.RosterUtilsv2_0

Namespace RosterForms2
Partial Friend Class RosterEditor
    Inherits uctRosterAPIv2_0

    ''' <summary>
    ''' copyPrevious takes precedence over autoGenerate, which takes precedence over a non-blank
    ''' templateName, which takes precedence over useRotating. keepStaff decides whether staff codes
    ''' survive the later pass. The two early returns in the auto-generate branch skip every
    ''' clean-up step and the final refresh.
    ''' </summary>
    Private Sub LoadRosterForPeriod(rosterStart As Date, copyPrevious As Boolean, previousStart As Date, templateName As String, useRotating As Boolean, keepStaff As Boolean, autoGenerate As Boolean)
        Dim restrictedDepts As List(Of String)
        Dim previousRoster, previousTemplate As Roster
        Dim generated As Roster
        Dim generateFailed As Boolean
        Dim template As Roster
        Dim rotatingRoster As Roster
        Dim rotating As clSiteSettings.clRotating
        Dim sinceStart As TimeSpan
        Dim weekNumber As Integer
        Dim endDate As Date
        Dim dayDate As Date
        Dim sourceDay As Roster.Day
        Dim targetShift As Roster.Shift
        Dim sourceSplit, newSplit As Roster.Split
        Dim department As String
        Dim deptKey, notes As String
        Dim phParts As List(Of Timesheet.PHPart)
        Dim staffIndex As Integer
        Dim firstDay, lastDay As Roster.Day
        Dim shift, prevShift, nextShift As Roster.Shift

        GeneratedRoster = Nothing
        If copyPrevious Then
            previousRoster = Nothing
            previousTemplate = Nothing
            ' ReadRoster fills previousRoster and previousTemplate for the period starting at
            ' previousStart. Both are reset to Nothing first, so only what this call returns is
            ' used below.
            _comodSerialise.ReadRoster(Me.ParentForm, previousStart, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, previousRoster, previousTemplate, Nothing, False, False, False, True, True, False)
            GeneratedRoster = Nothing
            ' A period is 14 days when rosters are fortnightly and 7 otherwise. The end date is
            ' inclusive, which is why 13 or 6 days are added to the start.
            CurrentRoster = New Roster(rosterStart, rosterStart.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)))
            CurrentRoster.StaffCodeOrder = _comodMain.Clone(previousRoster.StaffCodeOrder)
            ' The day count comes from previousRoster, but each day's contents come from
            ' previousTemplate. CopyDayToDate moves a day to the same offset in the new period, so
            ' offset 2 maps previousStart+2 to rosterStart+2, and each copied day is marked
            ' unpublished.
            For dayIndex As Integer = 0 To previousRoster.Days.Count - 1
                CurrentRoster.Days(rosterStart.AddDays(dayIndex)) = CopyDayToDate(previousTemplate.Days(previousStart.AddDays(dayIndex)), previousStart.AddDays(dayIndex), rosterStart.AddDays(dayIndex))
                CurrentRoster.Days(rosterStart.AddDays(dayIndex)).Published = False
            Next
        ElseIf autoGenerate Then
            ' Auto-generation needs the SimpleSalon integration. Without it a dialog is shown and
            ' the method returns.
            If Not _comodFiles.GarviDex.Custom.UsingSimpleSalon Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
                Return
            End If
            endDate = rosterStart.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
            generated = New Roster(rosterStart, endDate)
            generateFailed = False
            ' The import fills generated and reports failure through generateFailed. On failure
            ' the auto-roster state is marked ready again, a dialog is shown, and CurrentRoster is
            ' not replaced.
            RosterSync2.RosterSyncHelpers.ImportRosterFromSimpleSalon(WelroDex.Cloud.Session.modSession.Username, generated, generateFailed, -1, -1)
            If generateFailed Then
                RosterStates.AutoRosterState.IsReady = True
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
                Return
            End If
            CurrentRoster = generated
        ElseIf templateName <> "" Then
            template = Nothing
            _comodSerialise.ReadTemplate(Me.ParentForm, rosterStart, templateName, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, template, Nothing, Nothing, False, False, False, True, True)
            GeneratedRoster = Nothing
            CurrentRoster = New Roster(rosterStart, rosterStart.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)))
            CurrentRoster.StaffCodeOrder = _comodMain.Clone(template.StaffCodeOrder)
            ' Template days are cloned whole. Each department's notes are then written onto the
            ' clone explicitly, and the day is marked unpublished.
            For dayIndex As Integer = 0 To template.Days.Count - 1
                CurrentRoster.Days(rosterStart.AddDays(dayIndex)) = _comodMain.Clone(template.Days(rosterStart.AddDays(dayIndex)))
                For deptIndex As Integer = 0 To template.Days(rosterStart.AddDays(dayIndex)).DepartmentInfo.Count - 1
                    deptKey = template.Days(rosterStart.AddDays(dayIndex)).DepartmentInfo.Keys(deptIndex)
                    notes = template.Days(rosterStart.AddDays(dayIndex)).DepartmentInfo(deptKey).Notes
                    CurrentRoster.Days(rosterStart.AddDays(dayIndex)).DepartmentInfo(deptKey).Notes = notes
                Next
                CurrentRoster.Days(rosterStart.AddDays(dayIndex)).Published = False
            Next
        Else
            GeneratedRoster = Nothing
            CurrentRoster = New Roster(rosterStart, rosterStart.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)))
            If useRotating Then
                rotating = _comodFiles.SiteSettings.RotatingRosters
                If rotating.Use Then
                    sinceStart = rosterStart - rotating.StartDate
                    ' This gives the week number of the rotation, starting at 1. For example, a
                    ' weekly roster with a two-week rotation starting 14 days after StartDate
                    ' gives 14/7 = 2, then 2 Mod 2 = 0, then plus 1 = week 1.
                    weekNumber = CInt(sinceStart.Days / IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7) Mod rotating.WeekCount + 1)
                    rotatingRoster = New Roster()
                    _comodSerialise.ReadRotatingRoster(Me.ParentForm, rosterStart, weekNumber, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, rotatingRoster, Nothing, Nothing, False, False, False, True, True)
                    CurrentRoster.StaffCodeOrder = _comodMain.Clone(rotatingRoster.StaffCodeOrder)
                    For dayIndex As Integer = 0 To 13
                        dayDate = rosterStart.AddDays(dayIndex)
                        sourceDay = rotatingRoster.Days(dayDate)
                        For shiftIndex As Integer = 0 To sourceDay.Shifts.Count - 1
                            ' FindOrAddShift returns the staff member's shift on that day. Its
                            ' splits are replaced outright, so only the rotating roster's splits
                            ' remain on it.
                            targetShift = Rostering.Calculations.RosterCalculations2.FindOrAddShift(CurrentRoster.Days(dayDate), sourceDay.Shifts(shiftIndex).StaffCode)
                            targetShift.Splits = New APIIDList(Of Roster.Split)
                            For splitIndex As Integer = 0 To sourceDay.Shifts(shiftIndex).Splits.Count - 1
                                sourceSplit = sourceDay.Shifts(shiftIndex).Splits(splitIndex)
                                ' A split keeps its department only when StaffInDepartment
                                ' confirms the staff member belongs to it. Otherwise the
                                ' department is left blank, while role, times and end-shift type
                                ' are still copied.
                                department = ""
                                If StaffInDepartment(rotatingRoster.Days(dayDate).Shifts(shiftIndex).StaffCode, sourceSplit.Department) Then
                                    department = sourceSplit.Department
                                End If
                                newSplit = New Roster.Split
                                newSplit.Role = sourceSplit.Role
                                newSplit.Department = department
                                newSplit.StartTime = sourceSplit.StartTime
                                newSplit.EndTime = sourceSplit.EndTime
                                newSplit.EndShiftType = sourceSplit.EndShiftType
                                targetShift.Splits.Add(newSplit)
                                sourceSplit = Nothing
                            Next
                        Next
                        ' Department notes from the rotating day are copied onto the matching
                        ' department entries of the new day.
                        For deptIndex As Integer = 0 To sourceDay.DepartmentInfo.Count - 1
                            deptKey = sourceDay.DepartmentInfo.Keys(deptIndex)
                            notes = sourceDay.DepartmentInfo(deptKey).Notes
                            CurrentRoster.Days(dayDate).DepartmentInfo(deptKey).Notes = notes
                        Next
                        sourceDay.Published = False
                        sourceDay = Nothing
                    Next
                End If
                rotating = Nothing
            End If
        End If

        _comodMain.FixRosterRestrictedDepartmentsAndRoles(Me.ParentForm, App.RosterHelpers.CurrentStaff, Nothing, Nothing, CurrentRoster, App.RosterHelpers.RosterDate)

        ' restrictedDepts stays empty unless departments exist and access restricts them. An empty
        ' list makes the department pass below keep every key.
        restrictedDepts = New List(Of String)
        If _comodFiles.Depts.Items.Count > 0 Then
            If _comodFiles.Access.RestrictDepartments Then
                restrictedDepts = _comodMain.GetRestrictedDepartmentsList()
            End If
        End If

        For dayIndex As Integer = 0 To 13
            dayDate = App.RosterHelpers.RosterDate.AddDays(dayIndex)
            phParts = _comodFiles.PubHols.GetPHPartsForDay(dayDate)
            ' Shifts are walked from last to first because RemoveAt can drop the current shift;
            ' going backwards keeps the indexes of shifts not yet visited valid.
            For shiftIndex As Integer = CurrentRoster.Days(dayDate).Shifts.Count - 1 To 0 Step -1
                If CurrentRoster.Days(dayDate).Shifts(shiftIndex).StaffCode <> "" Then
                    ' Without keepStaff, every assigned shift is turned into an unassigned one.
                    ' With keepStaff and an empty current staff list, codes are left untouched.
                    If Not keepStaff Then
                        CurrentRoster.Days(dayDate).Shifts(shiftIndex).StaffCode = ""
                    ElseIf App.RosterHelpers.CurrentStaff.Count > 0 Then
                        staffIndex = FindStaffIndex(App.RosterHelpers.CurrentStaff, CurrentRoster.Days(App.RosterHelpers.RosterDate.AddDays(dayIndex)).Shifts(shiftIndex).StaffCode, False)
                        ' A staff code not found in the current staff list is blanked when the
                        ' shift still has splits, so the hours remain as an open shift. When the
                        ' shift has no splits, it is removed.
                        If staffIndex = -1 Then
                            If CurrentRoster.Days(dayDate).Shifts(shiftIndex).Splits.Count <> 0 Then
                                CurrentRoster.Days(dayDate).Shifts(shiftIndex).StaffCode = ""
                            Else
                                CurrentRoster.Days(dayDate).Shifts.RemoveAt(shiftIndex)
                            End If
                        ElseIf IsDebuggerAttached() AndAlso (copyPrevious OrElse templateName <> "" OrElse useRotating) Then
                            ApplyDefaultPublicHolidayRole(CurrentRoster.Days(dayDate).Shifts(shiftIndex).Splits, phParts, App.RosterHelpers.CurrentStaff(staffIndex).PayGroup, dayDate)
                        End If
                    End If
                End If
            Next
            ' This loop also walks backwards because entries can be removed. Override actual sales
            ' is reset to zero on every entry, including ones about to be removed.
            For deptIndex As Integer = CurrentRoster.Days(dayDate).DepartmentInfo.Count - 1 To 0 Step -1
                deptKey = CurrentRoster.Days(dayDate).DepartmentInfo.Keys(deptIndex)
                CurrentRoster.Days(dayDate).DepartmentInfo(deptKey).OverrideActualSales = 0.0F
                ' A non-blank key is removed only when a restriction applies and the key is not in
                ' the restricted list. The blank key is always kept.
                If deptKey <> "" AndAlso (restrictedDepts.Count > 0 AndAlso Not restrictedDepts.Contains(deptKey)) Then
                    CurrentRoster.Days(dayDate).DepartmentInfo.Remove(deptKey)
                End If
            Next
        Next

        ' An empty PublishedDepts list means no department of the new roster counts as published.
        CurrentRoster.PublishedDepts = New APIUnorderedUniqueList(Of String)
        modAPIRosterv2_0.ValidateRoles(CurrentRoster, _comodFiles.StaffAPI, rosterStart, False)
        ' Role validation runs before splits of zero or negative length are removed, so anything
        ' it leaves empty is cleared in the same pass.
        modAPIRosterv2_0.KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudget(CurrentRoster)

        ' This applies only to normal rosters with full-day business hours. It loads the days just
        ' outside the period and refreshes the editor's view of them before adjusting the first
        ' day.
        If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER AndAlso HasFullDayBusinessHours(_comodFiles.GarviDex) Then
            firstDay = New Roster.Day
            lastDay = New Roster.Day
            RosterSerialisation.RosterBridge.GetAdjacentRosterDays(Me.ParentForm, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, App.RosterHelpers.RosterDate, App.RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), Nothing, Nothing, Nothing, Nothing, firstDay, lastDay, True)
            RefreshLastAndFirstDays(firstDay, lastDay)
            ' For each assigned shift on the first day, the splits of that staff member's shift
            ' from the previous-day info and from the next-day info at the last-day offset are
            ' subtracted from its splits.
            For shiftIndex As Integer = 0 To CurrentRoster.Days(CurrentRoster.StartDate).Shifts.Count - 1
                shift = CurrentRoster.Days(CurrentRoster.StartDate).Shifts(shiftIndex)
                If shift.StaffCode <> "" AndAlso App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER AndAlso HasFullDayBusinessHours(_comodFiles.GarviDex) Then
                    prevShift = GetPrevDayInfo(shift.StaffCode, 0)
                    App.RosterHelpers.SubtractListSplits(shift.Splits, prevShift.Splits)
                    nextShift = GetNextDayInfo(shift.StaffCode, If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                    App.RosterHelpers.SubtractListSplits(shift.Splits, nextShift.Splits)
                End If
                shift = Nothing
            Next
        End If

        ' The display is redrawn from CurrentRoster only after every adjustment above has been
        ' made.
        RefreshRosterDays(True)
    End Sub

End Class
End Namespace
