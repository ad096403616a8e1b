' Refreshes one on-screen shift row of the roster user control from the roster data in memory. It
' supports two layouts. In the by-employee layout each row is one day for a single staff member.
' In the by-roles layout each row is one shift on the currently selected day. For each row the
' method decides visibility and any read-only reason, then prepares the shift control with
' public-holiday parts, previous and next day info, default department, leave dates and department
' lock, validates every qualification entry, limits the departments and roles offered, and shows
' rostered hours. Cost refresh runs last, for every row, and GetOpenShiftRoleNames supplies the
' role list used for shifts with no staff member.
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Math
Imports WelroDex.ObsaTo
Imports WelroDex.CallObsaTo
Imports WelroDex.RosterUtilsv2_0
Imports WelroDex.RosterUtilsv2_0._Shift
Imports WelroDex.RosterUtils
Imports WelroDex.RosterUtils._Shift
Imports WelroDex.RosterUtils._Compliance.RosterSubmission
Imports ObsaTo.Domain.Settings.Garvidex
Imports ObsaTo.Converters
Imports App
Imports AppSettings
Imports RosterRules2

Namespace WelroDex
Partial Class uctRosterAPIv2_0
    Inherits UserControl
    Implements frmStaffSelect_API.iParent

    ''' <summary>
    ''' Each control shows item miTopVisibleLine + ControlIndex, so with the top visible line at 3,
    ''' control 2 shows item 5 (the sixth day in by-employee mode). JustSelectedStaffCodes is passed
    ''' through to UpdateRosterControlReferences, and RefreshCostingSubmitted is passed only to
    ''' UpdateShiftCost at the end.
    ''' </summary>
    Private Sub RefreshShiftControlFromRoster(ControlIndex As Integer, RefreshCostingSubmitted As Boolean, JustSelectedStaffCodes As List(Of String))
        Dim lsStaffCode As String = ""
        Dim lbReadOnly As Boolean = False
        Dim lsReadOnlyReason As String = ""

        ' The row's selected qualifications are reset first, so a row that is hidden or now shows
        ' another shift keeps no stale selection. In by-roles mode the list is replaced later with
        ' the shift's actual qualifications.
        SelectedQualifications(ControlIndex) = New List(Of String)

        If mbRosterByEmployee = True Then
            Dim llblDate As Label = DirectCast(CType(GetShiftControlParent.Controls("lblDate" & CStr(ControlIndex)), Label), Label)
            Dim liItemNumber As Integer = miTopVisibleLine + ControlIndex
            Dim lsStaffCodeForDay As String

            ' In this mode the finalised reason is set first and a confirmed day overwrites it
            ' below. The by-roles branch checks in the opposite order, so when both apply the
            ' reason shown depends on the layout.
            If RosterIsFinalised() Then
                lbReadOnly = True
                lsReadOnlyReason = "This roster has been " & If(RosterHelpers.RosterType = enumRosterType.TEMPLATE, "locked", "confirmed") & "; click the " & If(RosterHelpers.RosterType = enumRosterType.TEMPLATE, "locked", "confirmed") & " to enable editing"
            End If

            If RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then

                '------------------------------------------------------------------------------
                'Staff and roster by employee will all be on one line, in the one roster day
                '------------------------------------------------------------------------------
                Dim lbIsPubHol As Boolean = IsPubHol(RosterHelpers.RosterDate.AddDays(miTopVisibleLine + ControlIndex), PubHols, LocHols, True)
                ' A holiday part that does not cover both 00:00 and 24:00 marks a part day. For
                ' example, a part running from 00:00 to 12:00 contains midnight but not 24:00, so
                ' lbPartDay becomes True and the date label stays black on white instead of white
                ' on maroon.
                Dim lbPartDay As Boolean = False
                Dim llstParts As List(Of clPeriod) = GetDaysParts(RosterHelpers.RosterDate.AddDays(miTopVisibleLine + ControlIndex), PubHols, LocHols, True, Nothing)

                For liPart As Integer = 0 To llstParts.Count - 1
                    If Not llstParts(liPart).Contains(New clTime(0, 0), True) OrElse Not llstParts(liPart).Contains(New clTime(24, 0), True) Then
                        lbPartDay = True
                    End If
                Next

                llblDate.Text = Format(RosterHelpers.RosterDate.AddDays(miTopVisibleLine + ControlIndex), "ddd dd-MMM")
                llblDate.ForeColor = If(lbIsPubHol AndAlso Not lbPartDay, Color.White, Color.Black)
                llblDate.BackColor = If(lbIsPubHol AndAlso Not lbPartDay, Color.Maroon, Color.White)

            Else

                ' Non-normal rosters are laid out by weekday rather than by calendar date, so the
                ' label is the weekday name counted from the site's starting weekday.
                llblDate.Text = GetWeekdayNameFromIndex(miTopVisibleLine + ControlIndex, GarviDex.StartingWeekDayIndex, False)

            End If

            lsStaffCodeForDay = GetStaffCodeForRosterByEmployee()
            lsStaffCode = lsStaffCodeForDay

            'ensure index is visible
            If lsStaffCodeForDay = "" OrElse liItemNumber > If(GarviDex.FortnightlyRoster, 13, 6) Then
                mroShift(ControlIndex).ShiftRef = Nothing
                mroShift(ControlIndex).Tag = -1
                mroShift(ControlIndex).Visible = False
                mlblShiftHours(ControlIndex).Visible = False
                mlblShiftCost(ControlIndex).Visible = False
                mlblDate(ControlIndex).Visible = False
            Else
                mlblDate(ControlIndex).Visible = True

                If mSubmitted.DayIsConfirmed(liItemNumber) = True Then
                    lbReadOnly = True
                    lsReadOnlyReason = "Data is confirmed until WeAuditors (previously Readycheck) has been run or costings have been redone"
                End If

                ' This call runs before ShiftRef is read on the following lines, so the shift
                ' taken below reflects whatever it sets.
                UpdateRosterControlReferences(ControlIndex, JustSelectedStaffCodes)

                mroShift(ControlIndex).Visible = True

                ' Declared as Object, so Qualifications, Start, Finish and Qualification are
                ' resolved by late binding at run time.
                Dim lShift As Object = mroShift(ControlIndex).ShiftRef
                Dim lBackColor As Color = Color.FromArgb(Colours.Standard.StandardShiftFillColour)
                Dim lForeColor As Color = Color.FromArgb(Colours.Standard.StandardShiftTextColour)

                ' The public-holiday parts come from the costing timesheet's entry for the actual
                ' date of this item. The previous and next day info for the same staff member lets
                ' the control take neighbouring shifts into account.
                mroShift(ControlIndex).PrepareForUpdate(mtshCost.Days(RosterHelpers.RosterDate.AddDays(liItemNumber)).PHParts, mroShift(ControlIndex).ShiftRef,
                                                        GetPrevDayInfo(lsStaffCode, liItemNumber), GetNextDayInfo(lsStaffCode, liItemNumber), Nothing)

                mroShift(ControlIndex).SetDefaultDepartment(GetDefaultDepartment(Cloud.Session.modSession.Username, lsStaffCode, msNewDepartmentFilter, UserSettings.Departments))

                mroShift(ControlIndex).SetReadOnlySplit(lbReadOnly, lsReadOnlyReason)

                mroShift(ControlIndex).SetLeaveDates(RosterHelpers.RosterDate.AddDays(liItemNumber), LeaveDatesForThisRoster, LockLeaveSplits)

                mroShift(ControlIndex).SetDeptLock()

                If RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then
                    Call IsPubHol(RosterHelpers.RosterDate.AddDays(miTopVisibleLine + ControlIndex), PubHols, LocHols, True)
                End If

                ' With no shift or no qualification entries, only the default colours are applied.
                ' Otherwise each entry gets a validity message stored by entry index in Invalid.
                If mroShift(ControlIndex).ShiftRef Is Nothing OrElse lShift.Qualifications.Count = 0 Then
                    mroShift(ControlIndex).RefreshColours(lForeColor, lBackColor)
                Else
                    For liIndex As Integer = 0 To lShift.Qualifications.Count - 1
                        Dim lentry As Object = lShift.Qualifications(liIndex)
                        Dim lPeriod As New clPeriod(RosterHelpers.RosterDate.AddDays(liItemNumber), CDate(lentry.Start), CDate(lentry.Finish))
                        Dim lsMessage As String = ""

                        ' If the staff member is not in CurrentStaff, CheckValidity is skipped and
                        ' the message stays an empty string for that entry.
                        Dim liTargetRoster As Integer = RosterHelpers.CurrentStaff.IndexOf(lsStaffCodeForDay, True)
                        If liTargetRoster <> -1 Then
                            lsMessage = CheckValidity(RosterHelpers.RosterDate.AddDays(liItemNumber), liItemNumber, lPeriod, CStr(lentry.Qualification), RosterHelpers.CurrentStaff(liTargetRoster), mroShift(ControlIndex).GetSpans(RosterHelpers.RosterDate), RosterHelpers.RosterDate, liIndex, ControlIndex, mroShift(ControlIndex).ShiftRef.Qualifications)
                        End If

                        If lentry.Qualification = "" Then
                            lBackColor = Color.FromArgb(Colours.Standard.StandardShiftFillColour)
                            lForeColor = Color.FromArgb(Colours.Standard.StandardShiftTextColour)
                        End If

                        mroShift(ControlIndex).Invalid(liIndex) = lsMessage
                        lentry = Nothing
                    Next
                End If

                'hide any depts that aren't available for this day
                If lsStaffCodeForDay = "" Then
                    Dim llstDepts As New List(Of String)
                    For liIndex As Integer = 0 To GarviDex.Departments.Count - 1
                        llstDepts.Add(GarviDex.Departments(liIndex).Name)
                    Next

                    mroShift(ControlIndex).HideUnavailableDepts(llstDepts)

                    mroShift(ControlIndex).HideUnavailableRoles(GetOpenShiftRoleNames(), mtshCost.Days(RosterHelpers.RosterDate.AddDays(liItemNumber)).PHParts)
                Else
                    'hide depts not available for this person
                    mroShift(ControlIndex).HideUnavailableDepts(StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, lsStaffCodeForDay))

                    'hide roles not available for this person-day
                    mroShift(ControlIndex).HideUnavailableRoles(modRolesDepts.GetRolesAPIv2_0(False, mpayUse, RosterHelpers.CurrentStaff, lsStaffCodeForDay, liItemNumber, False, False), mtshCost.Days(RosterHelpers.RosterDate.AddDays(liItemNumber)).PHParts)
                End If

                ' Rostered minutes are computed with the site's break rules and converted to
                ' hours, with a null shift counting as 0. For example, 450 minutes gives 7.5,
                ' which is shown as "7.50"; zero hours shows as blank text.
                Dim lsngHours As Single = CSng(If(mroShift(ControlIndex).ShiftRef Is Nothing, 0, RosterUtilsv2_0._Shift.modAPIShift.MinutesRostered(DirectCast(mroShift(ControlIndex).ShiftRef, Global.ObsaTo.Core.Roster.Shift), SiteSettings.Breaks.Use, SiteSettings.Breaks.InsertWhenLongerThan, SiteSettings.Breaks.InsertMinutes)) / 60.0)
                If lsngHours = 0 Then
                    mlblShiftHours(ControlIndex).Text = ""
                Else
                    mlblShiftHours(ControlIndex).Text = Format(lsngHours, "0.00")
                End If

                lShift = Nothing

                mlblShiftHours(ControlIndex).Visible = True
                mlblShiftCost(ControlIndex).Visible = mbCostsShowing
            End If
        Else
            'By roles option
            If mSubmitted.DayIsConfirmed(GetCurrentDayIndex()) = True Then
                lbReadOnly = True
                lsReadOnlyReason = "Data is confirmed until WeAuditors (previously Readycheck) has been run or costings have been redone"
            End If

            If RosterIsFinalised() Then
                lbReadOnly = True
                lsReadOnlyReason = "This roster has been " & If(RosterHelpers.RosterType = enumRosterType.TEMPLATE, "locked", "confirmed") & "; click the " + If(RosterHelpers.RosterType = enumRosterType.TEMPLATE, "locked", "confirmed") + " to enable editing"
            End If

            ' The employee and qualification buttons are found by name, with the control index as
            ' the suffix.
            Dim lbtnEmployee As Button = CType(GetShiftControlParent.Controls("btnEmployee" & CStr(ControlIndex)), Button)
            Dim lbtnQualification As Button = CType(GetShiftControlParent.Controls("btnQualifications" & CStr(ControlIndex)), Button)

            'ensure index is visible
            If ControlIndex + miTopVisibleLine > miFilteredRowCount - If(mbAlwaysShowAnExtraRow = True, 0, 1) Then
                mroShift(ControlIndex).ShiftRef = Nothing
                mroShift(ControlIndex).Tag = -1
                lbtnEmployee.Visible = False
                lbtnQualification.Visible = False
                mroShift(ControlIndex).Visible = False
                mlblShiftHours(ControlIndex).Visible = False
                mlblShiftCost(ControlIndex).Visible = False
            ElseIf mbAlwaysShowAnExtraRow = True AndAlso ControlIndex + miTopVisibleLine = miFilteredRowCount Then
                ' MAX_SHIFTS_FOR_DAY only ever grows here, recording the highest control index
                ' shown with a row.
                If ControlIndex > MAX_SHIFTS_FOR_DAY Then MAX_SHIFTS_FOR_DAY = ControlIndex
                mroShift(ControlIndex).ShiftRef = Nothing
                mroShift(ControlIndex).mbIsLastRow = False
                mroShift(ControlIndex).SetReadOnlySplit(lbReadOnly, lsReadOnlyReason)
                mroShift(ControlIndex).Tag = -1
                SetButtonToSelect(lbtnEmployee, False)
                lbtnEmployee.Visible = True
                lbtnEmployee.Enabled = Not lbReadOnly

                lbtnQualification.Visible = Qualification.Count > 0
                lbtnQualification.Enabled = Not lbReadOnly

                If Qualification.Count > 0 Then
                    ' The employee button is narrowed to 112 to make room for the qualification
                    ' button beside it.
                    lbtnEmployee.Width = 112
                End If

                mroShift(ControlIndex).Visible = True
                mroShift(ControlIndex).Clear(mtshCost.Days(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).PHParts, False, False)
                mlblShiftHours(ControlIndex).Text = ""
                mlblShiftHours(ControlIndex).Visible = True

                mlblShiftCost(ControlIndex).Text = ""
                mlblShiftCost(ControlIndex).Visible = mbCostsShowing
            Else

                ' A list holding exactly one empty string skips the reference update. Any other
                ' list, including an empty one, triggers it.
                If JustSelectedStaffCodes.Count <> 1 OrElse JustSelectedStaffCodes(0) <> "" Then
                    UpdateRosterControlReferences(ControlIndex, JustSelectedStaffCodes)
                End If

                ' Tag holds the shift's index within the day's Shifts list, with -1 meaning none.
                ' The index is checked against the list's count before its qualifications are
                ' read.
                Dim liCount As Integer = CInt(mroShift(ControlIndex).Tag)
                Dim lllstQualifications As New List(Of String)

                If liCount <> -1 AndAlso liCount < mRoster.Days(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts.Count AndAlso mRoster.Days(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts(liCount).Qualifications IsNot Nothing Then
                    For liIndex As Integer = 0 To mRoster.Days(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts(liCount).Qualifications.Count - 1
                        lllstQualifications.Add(CStr(mRoster.Days(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts(liCount).Qualifications(liIndex)))
                    Next
                End If
                SelectedQualifications(ControlIndex) = lllstQualifications

                Dim lcolbtnQualification As Button = lbtnQualification

                If mroShift(ControlIndex).ShiftRef IsNot Nothing Then

                    mroShift(ControlIndex).mbIsLastRow = False

                    Dim lShift As Object = mroShift(ControlIndex).ShiftRef

                    If ControlIndex > MAX_SHIFTS_FOR_DAY Then MAX_SHIFTS_FOR_DAY = ControlIndex

                    lsStaffCode = CStr(lShift.Staff)

                    Dim lbIsQual As Boolean = False

                    ' For an unassigned shift, the qualification button appears when any
                    ' qualifications exist at all. For a named staff member, it appears only if
                    ' that person has at least one.
                    If lsStaffCode = "" Then
                        lbIsQual = Qualification.Count > 0
                    Else
                        lbIsQual = StaffRosterHelpers.GetQualifications(Cloud.Session.modSession.Username, lsStaffCode).Count > 0
                    End If

                    SetButtonToStaffName(lbtnEmployee, lsStaffCode, lShift.Qualifications.Count > 0)

                    lbtnEmployee.Visible = True
                    lbtnQualification.Visible = lbIsQual
                    ' The qualification button turns yellow when this row's shift carries
                    ' qualifications. Otherwise its look depends on whether a capture is in
                    ' progress, falling back to the standard control colour.
                    If SelectedQualifications(ControlIndex).Count > 0 Then
                        lcolbtnQualification.BackColor = Color.Yellow

                    ElseIf ControlHelpers.CaptureInProgress Then
                        Dim lbIsEvenLine As Boolean = ControlIndex Mod 2 = 1

                        lbtnQualification.FlatAppearance.BorderColor = Color.FromArgb(255, 242, 242, 242)
                        If UseRebrandDarkMode() Then
                            lbtnQualification.ForeColor = Color.White
                        Else
                            lbtnQualification.ForeColor = Color.Black
                        End If

                        lbtnQualification.UseVisualStyleBackColor = False
                        If lbIsEvenLine Then
                            lcolbtnQualification.BackColor = Color.FromArgb(60, System.Drawing.SystemColors.Control)
                        Else
                            lcolbtnQualification.BackColor = Color.FromArgb(60, System.Drawing.SystemColors.Control)
                        End If
                    Else
                        lcolbtnQualification.BackColor = Color.FromKnownColor(KnownColor.Control)
                    End If

                    If lbIsQual = True Then
                        lbtnEmployee.Width = 112
                    Else
                        ' Without a qualification button, the employee button stretches across the
                        ' space up to the shift selectors, less the padding.
                        lbtnEmployee.Width = SHIFT_SELECTORS_LEFT - STAFF_BUTTON_LEFT - STAFF_BUTTON_PADDING
                    End If
                    mroShift(ControlIndex).Visible = True

                    Dim lBackColor As Color = Color.FromArgb(Colours.Standard.StandardShiftFillColour)
                    Dim lForeColor As Color = Color.FromArgb(Colours.Standard.StandardShiftTextColour)

                    mroShift(ControlIndex).PrepareForUpdate(mtshCost.Days(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).PHParts, mroShift(ControlIndex).ShiftRef,
                                                            GetPrevDayInfo(lsStaffCode, GetCurrentDayIndex()), GetNextDayInfo(lsStaffCode, GetCurrentDayIndex()), Nothing)

                    mroShift(ControlIndex).SetDefaultDepartment(GetDefaultDepartment(Cloud.Session.modSession.Username, lsStaffCode, msNewDepartmentFilter, UserSettings.Departments))

                    mroShift(ControlIndex).SetReadOnlySplit(lbReadOnly, lsReadOnlyReason)

                    mroShift(ControlIndex).SetLeaveDates(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), LeaveDatesForThisRoster, LockLeaveSplits)

                    mroShift(ControlIndex).SetDeptLock()

                    If RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then
                        Call IsPubHol(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), PubHols, LocHols, True)
                    End If

                    If lShift.Qualifications.Count = 0 Then
                        mroShift(ControlIndex).RefreshColours(lForeColor, lBackColor)
                    Else
                        ' The staff entry is cloned, so CheckValidity works on a copy. If the
                        ' staff member is not found, a new empty entry is used, which means
                        ' validation still runs here, unlike in by-employee mode.
                        Dim lentryQual As New clStaff.Entry
                        Dim liPos As Integer = RosterHelpers.CurrentStaff.IndexOf(CStr(lShift.Staff), True)
                        If liPos <> -1 Then lentryQual = Clone(Of clStaff.Entry)(RosterHelpers.CurrentStaff(liPos))

                        For liIndex As Integer = 0 To lShift.Qualifications.Count - 1
                            Dim lentry As Object = lShift.Qualifications(liIndex)
                            Dim lPeriod As New clPeriod(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), CDate(lentry.Start), CDate(lentry.Finish))
                            Dim lsMessage As String = CheckValidity(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), GetCurrentDayIndex(), lPeriod, CStr(lentry.Qualification), lentryQual, mroShift(ControlIndex).GetSpans(RosterHelpers.RosterDate), RosterHelpers.RosterDate, liIndex, ControlIndex, mroShift(ControlIndex).ShiftRef.Qualifications)

                            If lentry.Qualification = "" Then
                                lBackColor = Color.FromArgb(Colours.Standard.StandardShiftFillColour)
                                lForeColor = Color.FromArgb(Colours.Standard.StandardShiftTextColour)
                            ElseIf GarviDex.colourCodeButtons = True Then
                                Colours.GetDeptColours(CStr(lentry.Qualification), lForeColor, lBackColor)
                                lbtnEmployee.BackColor = lBackColor
                                lbtnEmployee.ForeColor = lForeColor
                            End If

                            mroShift(ControlIndex).Invalid(liIndex) = lsMessage
                            lentry = Nothing
                        Next
                    End If
                    'hide any depts that aren't available for this day
                    If lsStaffCode = "" Then
                        Dim llstDepts As New List(Of String)
                        For liIndex As Integer = 0 To GarviDex.Departments.Count - 1
                            llstDepts.Add(GarviDex.Departments(liIndex).Name)
                        Next

                        mroShift(ControlIndex).HideUnavailableDepts(llstDepts)
                        mroShift(ControlIndex).HideUnavailableRoles(GetOpenShiftRoleNames(), mtshCost.Days(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).PHParts)
                    Else
                        'hide depts not available for this person
                        mroShift(ControlIndex).HideUnavailableDepts(StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, lsStaffCode))

                        'hide roles not available for this person-day
                        mroShift(ControlIndex).HideUnavailableRoles(modRolesDepts.GetRolesAPIv2_0(False, mpayUse, RosterHelpers.CurrentStaff, lsStaffCode, GetCurrentDayIndex(), False, False), mtshCost.Days(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).PHParts)
                    End If

                    ' ShiftRef is known to be non-null inside this branch, so unlike the
                    ' by-employee path there is no zero fallback.
                    Dim lsngHours As Single = CSng(RosterUtilsv2_0._Shift.modAPIShift.MinutesRostered(DirectCast(mroShift(ControlIndex).ShiftRef, Global.ObsaTo.Core.Roster.Shift), SiteSettings.Breaks.Use, SiteSettings.Breaks.InsertWhenLongerThan, SiteSettings.Breaks.InsertMinutes) / 60.0)

                    If lsngHours = 0 Then
                        mlblShiftHours(ControlIndex).Text = ""
                    Else
                        mlblShiftHours(ControlIndex).Text = Format(lsngHours, "0.00")
                    End If

                    lShift = Nothing

                    mlblShiftHours(ControlIndex).Visible = True
                    mlblShiftCost(ControlIndex).Visible = mbCostsShowing

                End If
            End If
        End If
        ' Costs are refreshed for every row, including hidden ones, after the row's shift
        ' reference and visibility have been settled.
        UpdateShiftCost(ControlIndex, RefreshCostingSubmitted)

    End Sub

    ''' <summary>
    ''' The roles a shift with no staff member may take: the active allowances, then every role
    ''' of the pay group.
    ''' </summary>
    Private Function GetOpenShiftRoleNames() As List(Of String)
        Dim llstRoles As List(Of String) = modRolesDepts.GetAllAllowanceNames(False)
        ' Role names are appended without a duplicate check, so a role whose name matches an
        ' allowance appears twice in the list.
        For liIndex As Integer = 0 To mpayUse.Roles.Count - 1
            llstRoles.Add(mpayUse.Roles(liIndex).Name)
        Next
        Return llstRoles
    End Function

End Class
End Namespace
