' Fills one visible row slot of a scrolling pays grid from the filtered pay data and keeps the
' slots in step with the scroll bar. There are two layouts: in roster-by-employee mode each slot
' is a day for one staff member, and otherwise each slot is a staff row for the current day. Each
' slot pairs a paid strip, mroShift(Index), with a rostered strip, mroRoster(Index), plus a total
' label. The row shown is miTopVisibleLine + Index. The scroll handler moves miTopVisibleLine and
' triggers a full refresh. Staff come from mTSStaff, splits from mFiltered, and holiday parts from
' mSubmitted.
Imports C1.Win.C1Input
Imports WelroDex.ObsaTo
Namespace WelroDex
Partial Friend Class uctPays
    Inherits System.Windows.Forms.UserControl

#Region "    Fields and properties"

#End Region

#Region "    Methods"

    Private Sub RefreshShiftControlFromFilter(ByVal Index As Integer)
        Dim lblDay As Label
        Dim lblRowTotal As Label
        Dim iDayIndex As Integer
        Dim iStaffIndex As Integer
        Dim roPaysRow As clPays.clRow
        Dim sngHours As Single
        Dim sngWage As Single
        Dim sWage As String
        Dim iPaid As Integer
        Dim roPaid As clPays.clSplit
        Dim iRostered As Integer
        Dim roRostered As clPays.clSplit
        Dim rosClockTimes As List(Of RosterStrip.clSetTimes)
        Dim iClock As Integer
        Dim roClock As clPays.clClock

        Dim lblName As Label
        Dim lblDayTotal As Label
        Dim roRow As clPays.clRow
        Dim sStaffCode As String
        Dim iStaffIdx As Integer
        Dim sngRowHours As Single
        Dim sngRowWage As Single
        Dim sRowWage As String
        Dim iRowPaid As Integer
        Dim roRowPaid As clPays.clSplit
        Dim iRowRostered As Integer
        Dim roRowRostered As clPays.clSplit
        Dim rosRowClockTimes As List(Of RosterStrip.clSetTimes)
        Dim iRowClock As Integer
        Dim roRowClock As clPays.clClock

        ' With no capture in progress, the refresh stops if the selected pays tab's name matches
        ' the looked-up text. That exit also skips the daily-hours and overtime updates at the
        ' end.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            If CompareStrings(CType(GetSelectedTab(GetPaysTabControl(Me)), Control).Name, StringTable.StringTable.GetMessageText(1005250), False) = 0 Then
                Exit Sub
            End If
        End If

        ' The staff list is loaded lazily the first time a slot is refreshed and reused after
        ' that.
        If mTSStaff Is Nothing Then
            mTSStaff = App.RosterHelpers.CurrentStaff
        End If

        If mbRosterByEmployee Then
            ' Slot labels are found by name, built from a looked-up prefix followed by the slot
            ' number.
            lblDay = CType(CType(GetControlsCollection(GetShiftParent(Me)), Control.ControlCollection)(CStr(ConcatStrings(ResolveByIndex(774850), IntegerToText(Index)))), Label)
            If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                ' A normal roster shows the real date, RosterDate plus the day offset. Other
                ' roster types show a weekday name counted from the configured starting weekday.
                lblDay.Text = Format(App.RosterHelpers.RosterDate.AddDays(miTopVisibleLine + Index), CStr(ResolveByIndex(247290)))
            Else
                SetLabelText(lblDay, _comodMain.GetWeekdayNameFromIndex(miTopVisibleLine + Index, _comodFiles.GarviDex.StartingWeekDayIndex, False))
            End If

            lblRowTotal = CType(FindControlByName(GetControlsCollection(GetShiftControlParent()), ConcatStrings(ResolveByIndex(1005142), IntegerToText(Index))), Label)
            iDayIndex = miTopVisibleLine + Index
            iStaffIndex = GetStaffIndexForRosterByEmployee()
            ' When no staff index is found, the slot is left exactly as it was, with no hiding and
            ' no refresh.
            If iStaffIndex <> -1 Then
                If IsGreaterObject(iDayIndex, IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6), False) Then
                    SetControlVisible(mroShift(Index), False)
                    mroRoster(Index).Visible = False
                    lblRowTotal.Visible = False
                Else
                    mroShift(Index).Visible = True
                    SetControlVisible(mroRoster(Index), True)
                    ' In this layout each day holds one row for the selected employee, so only
                    ' Rows(0) is read.
                    roPaysRow = mFiltered.Days(iDayIndex).Rows(0)

                    ' The strips are reused as the grid scrolls. Clearing first stops splits from
                    ' the previously shown day from staying on the strip.
                    mroShift(Index).Clear(New List(Of clPeriod), False, False)
                    SetStripDefaultDepartment(mroShift(Index), JoinStringPair(Cloud.Session.modSession.Username, mTSStaff(iStaffIndex).Code))
                    For iPaid = 0 To roPaysRow.PaidSplits.Count - 1
                        roPaid = roPaysRow.PaidSplits(iPaid)
                        ' Paid splits are drawn with the day's holiday parts from mSubmitted.
                        ' Rostered splits below get an empty period list instead.
                        mroShift(Index).AddSplit(mSubmitted.DayPHParts(iDayIndex), roPaid.Span, roPaid.RoleType, "", roPaid.Department, False, modEnums.enmSplitEnds.NORMAL, False, True, "")
                        roPaid = Nothing
                    Next

                    mroRoster(Index).Clear(New List(Of clPeriod), False, False)
                    mroRoster(Index).SetDefaultDepartment(CStr(JoinStringPair(Cloud.Session.modSession.Username, mTSStaff(iStaffIndex).Code)))
                    For iRostered = 0 To GetSplitCount(roPaysRow.RosteredSplits) - 1
                        roRostered = roPaysRow.RosteredSplits(iRostered)
                        mroRoster(Index).AddSplit(New List(Of clPeriod), roRostered.Span, roRostered.RoleType, "", roRostered.Department, False, modEnums.enmSplitEnds.NORMAL, False, True, "")
                        roRostered = Nothing
                    Next

                    ' The paid strip always gets the clock times, or Nothing to clear them. The
                    ' rostered strip is only updated, and switched to normal clock display, while
                    ' a capture is in progress.
                    If GetClockCount(roPaysRow.ClockTimes) <> 0 Then
                        rosClockTimes = New List(Of RosterStrip.clSetTimes)
                        For iClock = 0 To GetClockCount(roPaysRow.ClockTimes) - 1
                            roClock = roPaysRow.ClockTimes(iClock)
                            rosClockTimes.Add(New RosterStrip.clSetTimes(roClock.ClockTime, roClock.IsAltered, roClock.IsMobile, roClock.IsMobileManual, roClock.GPSx, roClock.GPSy, roClock.MobileTimeDiffMins, roClock.MobileManualLocation, roClock.Department, roClock.ClockedInRole, roClock.IsClockIn))
                            roClock = Nothing
                        Next
                        If AppSettings.ControlHelpers.CaptureInProgress Then
                            SetStripClockTimeDisplay(mroRoster(Index), RosterStrip.enmClockTimeDisplay.NORMAL)
                            mroRoster(Index).SetClockTimes(rosClockTimes)
                        End If
                        mroShift(Index).SetClockTimes(rosClockTimes)
                    Else
                        mroShift(Index).SetClockTimes(Nothing)
                        If AppSettings.ControlHelpers.CaptureInProgress Then
                            mroRoster(Index).SetClockTimes(Nothing)
                        End If
                    End If

                    ' Paid minutes become hours, for example 450 minutes gives 7.5.
                    sngHours = CSng(GetRowMinutesPaid(roPaysRow) / 60)
                    sngWage = 0
                    ' A wage is only computed when costs are showing, the user may see financials,
                    ' and the staff entry is either not valid or the user may see admin
                    ' financials. Otherwise the wage stays 0.
                    If mbCostsShowing Then
                        If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                            If iStaffIndex <> -1 Then
                                If Not IsStaffEntryValid(mTSStaff(iStaffIndex)) OrElse IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                                    sngWage = roPaysRow.GetTotalDayWage(NewDepartmentFilter)
                                End If
                            End If
                        End If
                    End If

                    ' A zero wage becomes an empty string, so the total shows hours alone. When
                    ' hours are also zero the label ends up blank.
                    sWage = If(sngWage = 0, "", Format(sngWage, StringTable.StringTable.GetMessageText(245938)))
                    If sngHours <> 0 Then
                        SetLabelText(lblRowTotal, ConcatThreeStrings(FormatValue(sngHours, ResolveByIndex(17134)), StringTable.StringTable.GetMessageText(4824), sWage))
                    Else
                        lblRowTotal.Text = If(sWage, "")
                    End If

                    roPaysRow = Nothing
                    lblRowTotal.Visible = True
                End If
            End If
        Else
            ' In the by-day layout a current day past the roster's last index (13 or 6) leaves the
            ' slot untouched.
            If ReadCurrentDayIndex(Me) > If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then
                Exit Sub
            End If

            lblName = CType(GetShiftControlParent().Controls(CStr(ResolveByIndex(1005096)) & CStr(IntegerToText(Index))), Label)
            lblDayTotal = CType(CType(GetControlsCollection(GetShiftControlParent()), Control.ControlCollection)(CStr(ResolveByIndex(1005142)) & CStr(IntegerToText(Index))), Label)

            If miTopVisibleLine + Index <= mFiltered.Days(GetCurrentDayIndex()).Rows.Count - 1 Then
                roRow = mFiltered.Days(ReadCurrentDayIndex(Me)).Rows(miTopVisibleLine + Index)
                sStaffCode = roRow.StaffCode
                ' A row with no staff code shows fixed looked-up text instead of a name.
                If sStaffCode = "" Then
                    lblName.Text = CStr(ResolveByIndex(23240))
                Else
                    SetLabelText(lblName, _comodMain.StaffName(mTSStaff, True, _comodFiles.LocOpts.ShowSurnameLast, sStaffCode, False, False, "", False))
                End If
                lblName.Visible = True
                mroShift(Index).Visible = True
                SetControlVisible(mroRoster(Index), True)

                mroShift(Index).Clear(New List(Of clPeriod), False, False)
                ' IndexOf gives -1 for a code not in mTSStaff. Such a row still shows its splits,
                ' but it gets no default department and no wage.
                iStaffIdx = mTSStaff.IndexOf(sStaffCode, True)
                If iStaffIdx <> -1 Then
                    mroShift(Index).SetDefaultDepartment(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, mTSStaff(iStaffIdx).Code))
                End If
                For iRowPaid = 0 To roRow.PaidSplits.Count - 1
                    roRowPaid = roRow.PaidSplits(iRowPaid)
                    mroShift(Index).AddSplit(mSubmitted.DayPHParts(ReadCurrentDayIndex(Me)), roRowPaid.Span, roRowPaid.RoleType, "", roRowPaid.Department, False, modEnums.enmSplitEnds.NORMAL, False, True, "")
                    roRowPaid = Nothing
                Next

                ' Unlike the employee layout, the rostered strip here is cleared with, and drawn
                ' with, the current day's holiday parts.
                mroRoster(Index).Clear(mSubmitted.DayPHParts(GetCurrentDayIndex()), False, False)
                If iStaffIdx <> -1 Then
                    SetStripDefaultDepartment(mroRoster(Index), JoinStringPair(Cloud.Session.modSession.Username, mTSStaff(iStaffIdx).Code))
                End If
                For iRowRostered = 0 To GetSplitCount(roRow.RosteredSplits) - 1
                    roRowRostered = roRow.RosteredSplits(iRowRostered)
                    mroRoster(Index).AddSplit(mSubmitted.DayPHParts(GetCurrentDayIndex()), roRowRostered.Span, roRowRostered.RoleType, "", roRowRostered.Department, False, modEnums.enmSplitEnds.NORMAL, False, True, "")
                    roRowRostered = Nothing
                Next

                ' The clock handling matches the employee layout: the paid strip always gets the
                ' times, and the rostered strip only during a capture.
                If GetClockCount(roRow.ClockTimes) <> 0 Then
                    rosRowClockTimes = New List(Of RosterStrip.clSetTimes)
                    For iRowClock = 0 To roRow.ClockTimes.Count - 1
                        roRowClock = roRow.ClockTimes(iRowClock)
                        rosRowClockTimes.Add(New RosterStrip.clSetTimes(roRowClock.ClockTime, roRowClock.IsAltered, roRowClock.IsMobile, roRowClock.IsMobileManual, roRowClock.GPSx, roRowClock.GPSy, roRowClock.MobileTimeDiffMins, roRowClock.MobileManualLocation, roRowClock.Department, roRowClock.ClockedInRole, roRowClock.IsClockIn))
                        roRowClock = Nothing
                    Next
                    If AppSettings.ControlHelpers.CaptureInProgress Then
                        SetStripClockTimeDisplay(mroRoster(Index), RosterStrip.enmClockTimeDisplay.NORMAL)
                        mroRoster(Index).SetClockTimes(rosRowClockTimes)
                    End If
                    mroShift(Index).SetClockTimes(rosRowClockTimes)
                Else
                    mroShift(Index).SetClockTimes(Nothing)
                    If AppSettings.ControlHelpers.CaptureInProgress Then
                        mroRoster(Index).SetClockTimes(Nothing)
                    End If
                End If

                ' Hours are worked out the same way as above, from the row's paid minutes divided
                ' by 60.
                sngRowHours = CSng(roRow.MinutesPaid() / 60)
                sngRowWage = 0
                ' This layout also requires that CanViewStaffEntry returns False for the staff
                ' member before the wage is read.
                If mbCostsShowing Then
                    If IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS) Then
                        If iStaffIdx <> -1 Then
                            If Not RosterRules2.StaffRosterHelpers.CanViewStaffEntry(Cloud.Session.modSession.Username, mTSStaff(iStaffIdx), False, False) Then
                                If Not IsStaffEntryValid(mTSStaff(iStaffIdx)) OrElse IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                                    sngRowWage = roRow.GetTotalDayWage(NewDepartmentFilter)
                                End If
                            End If
                        End If
                    End If
                End If

                ' As in the other layout, a zero wage gives an empty string, so only hours are
                ' shown.
                sRowWage = CStr(If(sngRowWage = 0, "", FormatValue(sngRowWage, StringTable.StringTable.GetMessageText(245938))))
                If sngRowHours <> 0 Then
                    SetLabelText(lblDayTotal, ConcatThreeStrings(FormatValue(sngRowHours, StringTable.StringTable.GetMessageText(17134)), StringTable.StringTable.GetMessageText(4824), sRowWage))
                Else
                    SetLabelText(lblDayTotal, If(sRowWage, ""))
                End If

                roRow = Nothing
                SetControlVisible(lblDayTotal, True)
            Else
                ' Hiding every part of the slot keeps stale names and strips from showing when the
                ' list is shorter than the visible slots.
                SetControlVisible(lblName, False)
                SetControlVisible(mroShift(Index), False)
                SetControlVisible(mroRoster(Index), False)
                SetControlVisible(lblDayTotal, False)
            End If
        End If

        ' Both layouts finish here unless they exited early. The daily hours are recalculated, and
        ' when overtime indication is on this slot's indicator is refreshed.
        UpdateDailyHours()
        If mbIndicateOT Then
            UpdateOvertimeIndicator(Index)
        End If
    End Sub

    ''' <summary>
    ''' Scrolling changes only the top visible line and then refreshes everything. Each slot then
    ''' reads miTopVisibleLine + Index again.
    ''' </summary>
    Private Sub vscRoster_ValueChanged(sender As Object, e As EventArgs)

        ' mbIgnoreScroll lets code set vscRoster.Value without starting a refresh from this
        ' handler.
        If mbIgnoreScroll Then Exit Sub

        miTopVisibleLine = vscRoster.Value

        RefreshMe(0)

    End Sub

#End Region


End Class
End Namespace
