' Recalculates the hour-by-hour staffing figures for the roster day currently shown and writes
' them into the main staff strip (mssStaff) and into each per-department strip in pnlStaffCount.
' It then refreshes a label counting that day's shifts. Both methods read the same shared state:
' the roster day is found from RosterDate plus GetCurrentDayIndex(), and msNewDepartmentFilter
' decides which departments feed the main strip. The ratio checkbox switches between raw
' overlapping hours and children-capacity figures. UpdateStaffPerHour ends by calling
' UpdateTotalHoursSize, so the label is refreshed on every recalculation.
Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits UserControl
    Implements frmStaffSelect_API.iParent, RosterForms.RosterForm.ILeaveView, RosterDayPicker.DayPickerForm.IDayCopyTarget, ReportLibrary.DayRosterForm.IRosterCopier

#Region "New Code: 05/06/2017"

#Region "counter maths"

    Protected Sub UpdateStaffPerHour()
        Dim sd As Date
        Dim hs As Integer

        ' The day is found as an offset from the roster start, and the same date is the key for
        ' mRoster.Days throughout. sd below is the first displayed hour on that date, and each
        ' slot i2 covers sd plus i2 hours.
        Dim nnow As Date = App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())

        sd = mssStaff.FirstHour.ToDate(nnow, False)
        hs = mssStaff.HourCount - 1

        For i2 As Integer = 0 To hs

            ' Three cases are possible. With ratios off, the slot gets the raw overlap over all
            ' filtered departments and no colour. With ratios on, the strip not maximised and
            ' exactly one department filtered, it uses that department's ratio. In every other
            ' case it adds up all accessible departments.
            If Not CType(GetShowRatioCheckBox(Me), CheckBox).Checked Then
                mssStaff.SetStaffDuringHour(i2, Rostering.Calculations.RosterCalculations2.OverlapHoursForRolesAndDepartments(mRoster.Days(nnow), sd.AddHours(i2), msNewDepartmentFilter, _comodMain.GetRolesCountedInWorkedHours(mpayUse, False, True)), 0.0F, Nothing)
            ElseIf Not SplitterMaximized AndAlso msNewDepartmentFilter.Count = 1 Then
                Dim deptIndex As Integer = FindDepartmentIndex(_comodFiles.Depts.Items, msNewDepartmentFilter(0))
                ' Overlap is rounded up to whole staff. For example, 2.4 overlapping hours becomes
                ' 3 staff; with a department ratio of 4 that gives capacity 12, and a child count
                ' of 15 marks the hour red.
                Dim staffInHour As Integer = CInt(Math.Ceiling(Rostering.Calculations.RosterCalculations2.OverlapHoursForRoleAndDepartment(mRoster.Days(nnow), sd.AddHours(i2), msNewDepartmentFilter(0), _comodMain.GetRolesCountedInWorkedHours(mpayUse, False, True))))

                ' GetChildRatio is overridable, so a derived control can supply its own child
                ' count here. The checkbox is not tested again because this branch is only reached
                ' when it is checked.
                If updChildrenPerDay.Visible AndAlso staffInHour * _comodFiles.Depts.Items(deptIndex).Ratio < GetChildRatio().Value Then
                    mssStaff.SetStaffDuringHour(i2, staffInHour * _comodFiles.Depts.Items(deptIndex).Ratio, staffInHour, Color.Red)
                Else
                    mssStaff.SetStaffDuringHour(i2, staffInHour * _comodFiles.Depts.Items(deptIndex).Ratio, 0.0F, Nothing)
                End If
            Else
                ' These arrays are created again on every hour, so only slot i2 is filled and
                ' read.
                Dim capacity(mssStaff.HourCount - 1) As Single
                Dim staffCount(mssStaff.HourCount - 1) As Single

                If _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0 Then
                    For iDept As Integer = 0 To sortedDeptsList.Count - 1
                        ' A department counts if restrictions are off, the user is an admin, or
                        ' the logged-in user's accessible departments include it.
                        If Not _comodFiles.Access.RestrictDepartments OrElse _comodFiles.Access.IsAdmin() OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(sortedDeptsList(iDept)) Then
                            Dim ratioIndex As Integer = FindDepartmentIndex(_comodFiles.Depts.Items, sortedDeptsList(iDept))
                            ' Capacity adds up rounded staff times each department's ratio.
                            ' staffCount keeps the plain rounded staff total shown as the second
                            ' value.
                            capacity(i2) += Math.Ceiling(Rostering.Calculations.RosterCalculations2.OverlapHoursForRoleAndDepartment(mRoster.Days(nnow), sd.AddHours(i2), sortedDeptsList(iDept), _comodMain.GetRolesCountedInWorkedHours(mpayUse, False, True))) * _comodFiles.Depts.Items(ratioIndex).Ratio
                            staffCount(i2) += Math.Ceiling(Rostering.Calculations.RosterCalculations2.OverlapHoursForRoleAndDepartment(mRoster.Days(nnow), sd.AddHours(i2), sortedDeptsList(iDept), _comodMain.GetRolesCountedInWorkedHours(mpayUse, False, True)))
                        End If
                    Next

                    ' When departments are not in use or the list is empty, this branch sets
                    ' nothing for the hour.
                    If updChildrenPerDay.Visible AndAlso capacity(i2) < updChildrenPerDay.Value AndAlso CType(GetShowRatioCheckBox(Me), CheckBox).Checked Then
                        mssStaff.SetStaffDuringHour(i2, capacity(i2), staffCount(i2), Color.Red)
                    Else
                        mssStaff.SetStaffDuringHour(i2, capacity(i2), staffCount(i2), Nothing)
                    End If
                End If
            End If

        Next

        Dim ss As StaffStrip = Nothing

        If _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0 Then
            For iDept As Integer = 0 To sortedDeptsList.Count - 1
                If Not _comodFiles.Access.RestrictDepartments OrElse _comodFiles.Access.IsAdmin() OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(sortedDeptsList(iDept)) Then
                    ' Departments in the filter are already counted in the main strip, so only the
                    ' other accessible departments update their own strips.
                    If Not msNewDepartmentFilter.Contains(sortedDeptsList(iDept)) Then
                        ss = Nothing
                        For Each ctl As Control In pnlStaffCount.Controls
                            ' Each department strip is found by its control name, a string-table
                            ' prefix followed by the department name. If no strip matches, that
                            ' department is skipped.
                            If ctl.Name = StringTable.StringTable.GetMessageText(1005728) & sortedDeptsList(iDept) Then
                                ss = CType(ctl, StaffStrip)
                                Exit For
                            End If
                        Next

                        If ss IsNot Nothing Then
                            Dim hsDept As Integer = mssStaff.HourCount - 1
                            For i3 As Integer = 0 To hsDept
                                If CType(GetShowRatioCheckBox(Me), CheckBox).Checked Then
                                    Dim deptIndex As Integer = FindDepartmentIndex(_comodFiles.Depts.Items, sortedDeptsList(iDept))
                                    ' The product of rounded staff and ratio is converted back to
                                    ' Integer before the comparison with the child count.
                                    Dim ratioCount As Integer = CInt(Math.Ceiling(Rostering.Calculations.RosterCalculations2.OverlapHoursForRoleAndDepartment(mRoster.Days(nnow), sd.AddHours(i3), sortedDeptsList(iDept), _comodMain.GetRolesCountedInWorkedHours(mpayUse, False, True))) * _comodFiles.Depts.Items(deptIndex).Ratio)

                                    If updChildrenPerDay.Visible AndAlso ratioCount < updChildrenPerDay.Value Then
                                        ss.SetStaffDuringHour(i3, ratioCount, CSng(Math.Ceiling(Rostering.Calculations.RosterCalculations2.OverlapHoursForRoleAndDepartment(mRoster.Days(nnow), sd.AddHours(i3), sortedDeptsList(iDept), _comodMain.GetRolesCountedInWorkedHours(mpayUse, False, True)))), Color.Red)
                                    Else
                                        ss.SetStaffDuringHour(i3, ratioCount, CSng(Math.Ceiling(Rostering.Calculations.RosterCalculations2.OverlapHoursForRoleAndDepartment(mRoster.Days(nnow), sd.AddHours(i3), sortedDeptsList(iDept), _comodMain.GetRolesCountedInWorkedHours(mpayUse, False, True)))), Nothing)
                                    End If
                                Else
                                    ss.SetStaffDuringHour(i3, Rostering.Calculations.RosterCalculations2.OverlapHoursForRoleAndDepartment(mRoster.Days(nnow), sd.AddHours(i3), sortedDeptsList(iDept), _comodMain.GetRolesCountedInWorkedHours(mpayUse, False, True)), 0.0F, Nothing)
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If

        UpdateTotalHoursSize()
    End Sub

    Protected Overridable Function GetChildRatio() As NumericUpDown
        Return updChildrenPerDay
    End Function

    Private Sub UpdateTotalHoursSize()
        ' When rostering by employee the label is left exactly as it was.
        If mbRosterByEmployee Then
            Exit Sub
        End If

        Dim nnow As Date = App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())
        Dim shiftCount As Integer = 0

        If mRoster.Days(nnow).Shifts.Count > 0 Then
            For i As Integer = 0 To mRoster.Days(nnow).Shifts.Count - 1
                With mRoster.Days(nnow).Shifts(i)
                    ' With a filter, a shift counts once if any of its splits has a department in
                    ' the filter. Exit For stops a shift with several matching splits from being
                    ' counted twice. Shifts with no splits are never counted.
                    If msNewDepartmentFilter.Count > 0 Then
                        If .Splits.Count > 0 Then
                            For Each split As Object In .Splits
                                ' The split's department is read by late binding, using a property
                                ' name taken from the string table.
                                If msNewDepartmentFilter.Contains(CStr(CallByName(split, StringTable.StringTable.GetMessageText(44968), CallType.Get))) Then
                                    shiftCount += 1
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        If .Splits.Count > 0 Then
                            shiftCount += 1
                        End If
                    End If
                End With
            Next
        End If

        _totalHoursLabel.Parent = pnlStaffCount
        _totalHoursLabel.AutoSize = True
        _totalHoursLabel.Text = StringTable.StringTable.GetMessageText(1005310) & shiftCount
        ' A new bold font is only built when the current one is not bold, so repeated refreshes
        ' reuse it.
        If Not _totalHoursLabel.Font.Bold Then _totalHoursLabel.Font = New Font(_totalHoursLabel.Font, FontStyle.Bold)
        _totalHoursLabel.Size = New Size(_totalHoursLabel.Width, 20)
        ' This places the label 20 pixels in from the right edge of pnlStaffCount. The Top/Right
        ' anchor below keeps it there when the panel is resized.
        _totalHoursLabel.Left = _totalHoursLabel.Parent.Width - 20 - _totalHoursLabel.Width
        _totalHoursLabel.Top = 1

        If modRebrand.ENABLE_REBRAND Then
            _totalHoursLabel.BackColor = GetRebrandBackColour()
            _totalHoursLabel.ForeColor = NewLook.Colours.modNewLookColours.REBRAND_FG
        Else
            ' While a capture is in progress the background becomes white instead of moccasin.
            _totalHoursLabel.BackColor = If(Not AppSettings.ControlHelpers.CaptureInProgress, Color.Moccasin, Color.White)
            _totalHoursLabel.ForeColor = Color.Black
        End If

        _totalHoursLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        _totalHoursLabel.TextAlign = ContentAlignment.MiddleRight
        _totalHoursLabel.Visible = True
        ' Bringing the label to the front keeps the department strips in the same panel from
        ' covering it.
        _totalHoursLabel.BringToFront()
    End Sub

#End Region

#End Region

End Class
End Namespace
