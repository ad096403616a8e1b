' Reacts to an edit in a roster strip by revalidating its splits and refreshing hours, cost and
' button styling, then tells listeners through Changed. In employee view each strip is one day for
' a single staff member: the handler stamps the staff code onto the strip's shift, adds that shift
' to the roster day through CheckEmployeeSplit, and refreshes the neighbouring day strips. In day
' view each strip is one shift of the current day, validated in place. Members of objShift are
' resolved at run time through late binding.
Imports C1.Win.C1Command
Imports ObsaTo

Imports WelroDex.Globals
Imports WelroDex.RosterUtilsv2_0._Shift

Namespace WelroDex
    Partial Friend Class uctRosterAPIv2_0
        Inherits System.Windows.Forms.UserControl
        Implements frmStaffSelect_API.IParent, RosterForms.RosterForm.ILeaveView, RosterDayPicker.DayPickerForm.IDayCopyTarget, ReportLibrary.DayRosterForm.IRosterCopier

        ' Repeats Changed of uctRosterAPIv2_0.vb (line 36), the copy that is built.
#If False Then
        Public Event Changed As RosterForms.RosterForm.ILeaveView.ChangedHandler Implements RosterForms.RosterForm.ILeaveView.Changed
#End If

        ''' <summary>
        ''' Sender must be a RosterStripAPIv2_0. Every path ends by refreshing the alert button and
        ''' raising Changed, even when neither mode branch runs.
        ''' </summary>
        Private Sub RosterStrip_SelectionChanged(ByVal Sender As Object)
            Dim btn As Button = New Button
            Dim sCode As String = ""

            Dim cS As RosterStripAPIv2_0 = CType(Sender, RosterStripAPIv2_0)
            ' Strip names carry their index after the underscore, so "RosterStrip_3" gives 3. A
            ' name without a numeric second part makes CInt throw.
            Dim iControlIndex As Integer = CInt(cS.Name.Split("_")(1))

            ' Stays Nothing when the user has no OptAllow setting. ApplyClockValue then receives
            ' Nothing.
            Dim OptAllowList As Core.APIDictionaryList(Of Long, Core.OptAllowance) = Nothing
            If _comodFiles.UserSettings.OptAllow IsNot Nothing Then
                OptAllowList = AllowanceHelpers.AllowanceUtils.CloneToDictionary(_comodFiles.UserSettings.OptAllow)
            End If

            Dim objShift As Object = Nothing

            If mbRosterByEmployee Then
                ' Strips scroll over days. With miTopVisibleLine 7 and strip 2, the strip shows
                ' day offset 9 from RosterDate.
                Dim iDay As Integer = miTopVisibleLine + iControlIndex

                ' With the Hours tab selected, the strip is not revalidated, and sCode stays empty
                ' for the neighbour refresh below.
                If tbcRoster.SelectedTab Is Nothing OrElse tbcRoster.SelectedTab.Name <> tabHours.Name Then
                    sCode = GetStaffCodeForRosterByEmployee()
                    CheckEmployeeSplit(cS, iDay, sCode, iControlIndex)
                    UpdateShiftCost(iControlIndex, True)
                    UpdateDailyHours()
                End If

                ' The strip above shows day iDay-1. It is handed information about its next day,
                ' so fixed splits that cross midnight line up. Strip 0 has no strip above it.
                If iControlIndex > 0 Then
                    CType(GetShiftControlParent().Controls("RosterStrip_" & (iControlIndex - 1)), RosterStripAPIv2_0).UpdateFixedSplitsForNextDay(GetNextDayInfo(sCode, iDay - 1))
                End If

                ' The strip below shows day iDay+1 and receives its previous-day information. The
                ' last strip, SHIFT_SELECTOR_COUNT-1, has no strip below it.
                If iControlIndex < SHIFT_SELECTOR_COUNT - 1 Then
                    CType(GetShiftControlParent().Controls("RosterStrip_" & (iControlIndex + 1)), RosterStripAPIv2_0).UpdateFixedSplitsForPrevDay(GetPrevDayInfo(sCode, iDay + 1))
                End If
            ElseIf GetCurrentDayIndex() <= IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then
                Dim btnShift As Button = CType(GetShiftControlParent().Controls("btnShift_" & iControlIndex), Button)
                Dim btnUnit As Button = CType(GetShiftControlParent().Controls("btnUnit_" & iControlIndex), Button)
                btn = btnShift

                objShift = cS.ShiftRef

                ' A shift with no splits goes back to the default button look and gets no
                ' validation.
                If cS.SplitCount = 0 Then
                    btnShift.ForeColor = GetStaffButtonForeColor()
                    btnShift.UseVisualStyleBackColor = True
                Else
                    ' An empty code means no staff member is assigned to the shift. Outside
                    ' capture, both the fill and the text show the error colours; during capture
                    ' only the text changes, using the error fill colour.
                    If objShift.Code = "" AndAlso Not AppSettings.ControlHelpers.CaptureInProgress Then
                        btnShift.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftFillColour)
                        btnShift.ForeColor = Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftTextColour)
                    ElseIf objShift.Code = "" Then
                        btnShift.ForeColor = Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftFillColour)
                    Else
                        btnShift.ForeColor = GetStaffButtonForeColor()
                        btnShift.UseVisualStyleBackColor = True
                    End If

                    Dim tSplit As clStaff.Entry = New clStaff.Entry
                    ' If the code is not found in the current staff list, tSplit stays a blank
                    ' Entry and CheckValidity gets that entry.
                    Dim iStaffIndex As Integer = App.RosterHelpers.CurrentStaff.IndexOf(objShift.Code, True)
                    If iStaffIndex <> -1 Then
                        tSplit = _comodMain.Clone(Of clStaff.Entry)(App.RosterHelpers.CurrentStaff(iStaffIndex))
                    End If

                    Dim prdSplit As clPeriod = Nothing
                    Dim sValidity As String

                    For iSplit As Integer = 0 To cS.SplitCount - 1
                        ' Each split is placed on the actual calendar date, RosterDate plus the
                        ' current day index, using its start and finish times.
                        prdSplit = New clPeriod(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), CDate(objShift.Splits(iSplit).Start), CDate(objShift.Splits(iSplit).Finish))

                        If objShift.Splits(iSplit).Opt IsNot Nothing Then
                            ' A split from 09:00 to 17:30 gives 510 minutes.
                            Dim iMinutes As Integer = CInt((objShift.Splits(iSplit).Finish - objShift.Splits(iSplit).Start).TotalMinutes)
                            AllowanceHelpers.AllowanceUtils.ApplyClockValue(CType(objShift.Split(iSplit), ObsaTo.Core.Roster.Split).Opt, OptAllowList, iMinutes)
                        End If

                        sValidity = CheckValidity(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), GetCurrentDayIndex(), prdSplit, CStr(objShift.Splits(iSplit).Dept), tSplit, cS.GetSpans(App.RosterHelpers.RosterDate), App.RosterHelpers.RosterDate, iSplit, iControlIndex, CType(cS.ShiftRef.Departments, ObsaTo.Core.APIUnorderedUniqueList(Of String)))
                        ' The validity text for each split index is stored on the strip, which
                        ' then shows the split as invalid or clear.
                        cS.Invalid(iSplit) = sValidity
                    Next
                End If

                ' Break settings go to MinutesRostered, and the minutes are turned into hours. For
                ' example, 510 minutes gives 8.5, shown as "8.50".
                Dim fHours As Single = CSng(MinutesRostered(CType(cS.ShiftRef, ObsaTo.Core.Roster.Shift), _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes) / 60)

                ' A zero-hour shift leaves its label blank rather than showing "0.00".
                If fHours <> 0 Then
                    mlblShiftHours(iControlIndex).Text = Format(fHours, "0.00")
                Else
                    mlblShiftHours(iControlIndex).Text = ""
                End If

                UpdateShiftCost(iControlIndex, True)
                objShift = Nothing
                UpdateDailyHours()
            End If

            If _comodFiles.GarviDex.colourCodeButtons AndAlso cS.ShiftRef IsNot Nothing Then
                ' The colour key is the first department of the shift's staff member.
                Dim sDept As String = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, CStr(cS.ShiftRef.StaffCode))

                Dim clrButtonText As Color
                Dim clrButtonFill As Color
                ' The text and fill colours come back through the two Color arguments.
                _comodFiles.Colours.GetDeptColours(sDept, clrButtonText, clrButtonFill)

                btn.BackColor = clrButtonFill
                btn.ForeColor = clrButtonText
            End If

            UpdateAlertButton()
            RaiseEvent Changed()
        End Sub

        ''' <summary>
        ''' Does nothing when the strip has no shift. If sCode is not in the current staff list, the
        ''' shift still takes the code and its hours are updated, but it is neither added to the day
        ''' nor validated.
        ''' </summary>
        Private Sub CheckEmployeeSplit(RS As RosterStripAPIv2_0, iDay As Integer, sCode As String, iControlIndex As Integer)
            Dim objShift As Object = Nothing
            Dim iPos As Integer
            Dim fHours As Single
            Dim iSplits As Integer
            Dim prdSplit As clPeriod = Nothing
            Dim sValidity As String

            If RS.ShiftRef IsNot Nothing Then
                objShift = RS.ShiftRef
                ' The shift takes the selected employee's code before the lookup, whether or not
                ' the code is found.
                objShift.Code = sCode

                iPos = App.RosterHelpers.CurrentStaff.IndexOf(sCode, True)

                If iPos <> -1 Then
                    ' The shift is added only when the day has none for this staff member, so
                    ' reselecting a strip does not add a second shift to that day.
                    If Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(mRoster.Days(App.RosterHelpers.RosterDate.AddDays(iDay)), sCode) = -1 Then
                        mRoster.Days(App.RosterHelpers.RosterDate.AddDays(iDay)).Shifts.Add(CType(RS.ShiftRef, ObsaTo.Core.Roster.Shift))
                    End If

                    For iSplits = 0 To RS.SplitCount - 1
                        prdSplit = New clPeriod(App.RosterHelpers.RosterDate.AddDays(iDay), CDate(objShift.Splits(iSplits).Start), CDate(objShift.Splits(iSplits).Finish))
                        ' Unlike day view, the staff entry is passed directly from CurrentStaff,
                        ' and the strip's own day offset iDay is used as the day index.
                        sValidity = CheckValidity(App.RosterHelpers.RosterDate.AddDays(iDay), iDay, prdSplit, CStr(objShift.Splits(iSplits).Dept), App.RosterHelpers.CurrentStaff(iPos), RS.GetSpans(App.RosterHelpers.RosterDate), App.RosterHelpers.RosterDate, iSplits, iControlIndex, CType(RS.ShiftRef.Departments, ObsaTo.Core.APIUnorderedUniqueList(Of String)))
                        RS.Invalid(iSplits) = sValidity
                    Next
                End If

                fHours = CSng(MinutesRostered(CType(RS.ShiftRef, ObsaTo.Core.Roster.Shift), _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes) / 60)

                If fHours <> 0 Then
                    mlblShiftHours(iControlIndex).Text = Format(fHours, "0.00")
                Else
                    mlblShiftHours(iControlIndex).Text = ""
                End If

                objShift = Nothing
            End If
        End Sub

    End Class
End Namespace
