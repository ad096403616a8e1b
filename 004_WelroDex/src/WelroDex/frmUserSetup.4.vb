' Loads the roster settings into the user setup form's controls. If departments are turned off or
' empty, it first removes department-only combo items and hides department controls. It then reads
' the user's settings through _comodSerialise and closes the form if that read fails. Next it
' reads location options and maps each stored enum to a combo selection, copying flags and numbers
' into check boxes, radios and up-down controls. When departments are unavailable it also clears
' department-only values in _comodFiles itself, not just on screen. Any combo still without a
' selection is finally given index 1.
Namespace WelroDex
    Partial Public Class frmUserSetup
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Sets values depending on _comodFiles.GlobalSettings.Roster
        ''' </summary>
        Private Sub PopulateSettingsControls(ByVal sender As Object, ByVal e As EventArgs)
            Dim strTextAtBottom As String
            Dim sBreakPrinting As modEnums.enmBreakPrinting
            Dim Roster As clGlobalSettings.clRoster
            Dim CompactPrint As modEnums.enmCompactPrinting
            Dim CompactPrintColour As modEnums.enmCompactPrintingColour
            Dim enRosterPublishOpts As modEnums.enmRosterPublishOptions
            Dim enmSortOptions As modEnums.enmRosterSortOptions
            Dim strText As String

            ' Departments count as unavailable either when Use is off or when Use is on but the
            ' list has zero items. These removals must run before the sort, compact-include and
            ' colour selections below, because those later look the department items up in the
            ' list and fall back when they are missing.
            If Not _comodFiles.Depts.Use OrElse GetDepartmentCount(_comodFiles.Depts.Items) <= 0 Then
                RemoveComboItemAt(GetComboItems(GetSortPrintedRosterByCombo(Me)), GetComboItemIndex(GetComboItems(GetSortPrintedRosterByCombo(Me)), StringResources2.StringTable.GetMessageText(807580)))
                CType(GetComboItems(GetSortPrintedRosterByCombo(Me)), ComboBox.ObjectCollection).RemoveAt(GetComboItemIndex(GetComboItems(GetSortPrintedRosterByCombo(Me)), LoadResource(807636)))
                RemoveComboItemAt(GetComboItems(GetCompactRosterIncludesCombo(Me)), GetComboItemIndex(GetComboItems(GetCompactRosterIncludesCombo(Me)), StringResources2.StringTable.GetMessageText(808682)))
                CType(GetComboItems(GetCompactRosterIncludesCombo(Me)), ComboBox.ObjectCollection).RemoveAt(GetComboItemIndex(GetComboItems(GetCompactRosterIncludesCombo(Me)), LoadResource(808736)))
                RemoveComboItemAt(GetComboItems(GetCompactRosterPrintingCombo(Me)), GetComboItemIndex(GetComboItems(GetCompactRosterPrintingCombo(Me)), LoadResource(808298)))
                SetVisible(GetGroupBox4(Me), False)
                CType(GetBreakInsteadOfDeptCheck(Me), Control).Visible = False
                SetVisible(chkCustomisedDeptOrder, False)
                SetChecked(GetCustomisedDeptOrderCheck(Me), False)
            End If

            ' If the user's settings cannot be read, the form closes and nothing below runs, so no
            ' control is filled from partly loaded settings.
            If Not _comodSerialise.ReadUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, _originalSettings, _convertedSettings, True, False) Then
                Close()
                Exit Sub
            End If

            CType(GetNoPrintUnassignedShiftsCheck(Me), ButtonBase).Text = CStr(LoadResource(812690))
            CType(GetAlwaysPrintAllStaffCheck(Me), ButtonBase).Text = StringResources2.StringTable.GetMessageText(813552)

            ' The spread label's text is chosen by whether GarviDex is set to a fortnightly
            ' roster. The up-down value itself is loaded further down from
            ' SpreadAmountAcrossBudgets.
            If _comodFiles.GarviDex.FortnightlyRoster Then
                lblSpreadAmount.Text = CStr(LoadResource(812538))
            Else
                CType(GetSpreadAmountLabel(Me), Label).Text = CStr(LoadResource(813634))
            End If

            ' Location options are read here, before any _comodFiles.LocOpts value is used below
            ' (surname order, minimum shift minutes and the LocOpts.Roster flags).
            _comodSerialise.ReadLocOpts(Me, "", "")

            ' Only one of the two name-order radios is set. ShowSurnameLast = False ticks
            ' surname-first, and True ticks surname-last.
            If Not _comodFiles.LocOpts.ShowSurnameLast Then
                CType(GetSurnameFirstRadio(Me), RadioButton).Checked = True
            Else
                SetRadioChecked(GetSurnameLastRadio(Me), True)
            End If

            SetChecked(GetDailyNotesCheck(Me), _comodFiles.GlobalSettings.Roster.UseDailyNotes)

            ' Each sort option is matched to its combo item by resource text. A value not listed
            ' here leaves the combo unselected, and the default at the end of the method then
            ' picks index 1.
            enmSortOptions = _comodFiles.GlobalSettings.Roster.SortPrintedRoster
            Select Case enmSortOptions
                Case modEnums.enmRosterSortOptions.SORT_BY_SURNAME
                    SetSelectedItem(GetSortPrintedRosterByCombo(Me), LoadResource(25432))

                Case modEnums.enmRosterSortOptions.SORT_BY_FIRST_NAME
                    SetSelectedItem(cbSortPrintedRosterBy, LoadResource(245464))

                Case modEnums.enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_FIRST_NAME
                    CType(GetSortPrintedRosterByCombo(Me), ComboBox).SelectedItem = LoadResource(807308)

                Case modEnums.enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_SURNAME
                    cbSortPrintedRosterBy.SelectedItem = LoadResource(807368)

                ' The department item may have been removed above. In that case the selection
                ' falls back to a different message text instead of the department one.
                Case modEnums.enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_FIRST_NAME
                    If ComboContainsItem(cbSortPrintedRosterBy.Items, StringResources2.StringTable.GetMessageText(807580)) Then
                        SetSelectedItem(GetSortPrintedRosterByCombo(Me), LoadResource(807580))
                    Else
                        CType(GetSortPrintedRosterByCombo(Me), ComboBox).SelectedItem = StringResources2.StringTable.GetMessageText(320602)
                    End If

                ' If the department-then-surname item was removed above, this falls back to the
                ' same text used for SORT_BY_SURNAME.
                Case modEnums.enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_SURNAME
                    If CType(GetComboItems(GetSortPrintedRosterByCombo(Me)), ComboBox.ObjectCollection).Contains(LoadResource(807636)) Then
                        SetSelectedItem(GetSortPrintedRosterByCombo(Me), LoadResource(807636))
                    Else
                        CType(GetSortPrintedRosterByCombo(Me), ComboBox).SelectedItem = LoadResource(25432)
                    End If

                Case modEnums.enmRosterSortOptions.SORT_BY_ROSTER_BY_EMPLOYEE
                    SetSelectedItem(GetSortPrintedRosterByCombo(Me), LoadResource(807422))

                Case modEnums.enmRosterSortOptions.SORT_BY_ROLE_THEN_FIRST_NAME
                    SetSelectedItem(cbSortPrintedRosterBy, StringResources2.StringTable.GetMessageText(807498))

                Case modEnums.enmRosterSortOptions.SORT_BY_ROLE_THEN_SURNAME
                    SetSelectedItem(GetSortPrintedRosterByCombo(Me), LoadResource(807542))

                ' The start-time item is only added to the list when the stored setting asks for
                ' it. That way the selection below has an item to match.
                Case modEnums.enmRosterSortOptions.SORT_BY_START_TIME
                    If CType(GetComboItems(GetSortPrintedRosterByCombo(Me)), ComboBox.ObjectCollection).IndexOf(LoadResource(619120)) = -1 Then
                        AddComboItem(GetComboItems(cbSortPrintedRosterBy), StringResources2.StringTable.GetMessageText(619120))
                    End If
                    SetSelectedItem(GetSortPrintedRosterByCombo(Me), LoadResource(619120))

            End Select

            ' Break printing maps three enum values to three combo items. Any other value is left
            ' to the index-1 default at the end.
            sBreakPrinting = _comodFiles.GlobalSettings.Roster.BreakPrint
            Select Case sBreakPrinting
                Case modEnums.enmBreakPrinting.PRINT_BREAK_HOURS
                    CType(GetPrintingBreaksCombo(Me), ComboBox).SelectedItem = LoadResource(809776)
                Case modEnums.enmBreakPrinting.PRINT_BREAK_TIMES
                    SetSelectedItem(GetPrintingBreaksCombo(Me), LoadResource(809834))
                Case modEnums.enmBreakPrinting.DO_NOT_PRINT_BREAKS
                    CType(GetPrintingBreaksCombo(Me), ComboBox).SelectedItem = LoadResource(809916)
            End Select

            SetValue(updPcntLoading, _comodFiles.GlobalSettings.Roster.PercentageBudgetLoading)
            SetValue(GetSpreadAmountUpDown(Me), _comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets)

            ' Assigning a NumericUpDown value outside its Minimum..Maximum range throws. When it
            ' does, the control shows 30 instead; for example, a stored value above Maximum
            ' displays as 30.
            Try
                CType(GetMinShiftMinsUpDown(Me), NumericUpDown).Value = _comodFiles.LocOpts.MinShiftMinutes
            Catch ex As Exception
                CType(GetMinShiftMinsUpDown(Me), NumericUpDown).Value = 30
            End Try

            chkEnableAlerForMaxSplitHours(False) = _comodFiles.GlobalSettings.Roster.EnableAlertForMaxSplitHours
            ' Same pattern as the minimum shift minutes: if loading the stored maximum split
            ' minutes throws, the control shows 300.
            Try
                SetValue(updMaxSplitMins, _comodFiles.GlobalSettings.Roster.MaxSplitMinutes)
            Catch ex As Exception
                SetValue(GetMaxSplitMinsUpDown(Me), 300)
            End Try

            SetChecked(chkRosterUntil, _comodFiles.GlobalSettings.Roster.AllowRosterUntilCloseOrRequired)
            SetChecked(GetEnableSearchingCheck(Me), _comodFiles.GlobalSettings.Roster.EnableSearchingContextMenu)
            CType(GetNoPrintUnassignedShiftsCheck(Me), CheckBox).Checked = _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster
            chkPrintRosterByDay(False) = _comodFiles.GlobalSettings.Roster.PrintRosterByDay
            SetChecked(GetDetailedCheck(Me), _comodFiles.GlobalSettings.Roster.DayByDayDetailed)
            SetChecked(chkAlwaysPrintAllStaff, _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff)
            SetChecked(chkDisableBGImage, _comodFiles.LocOpts.Roster.DisableBGImage)
            CType(GetExtendNotesCheck(Me), CheckBox).Checked = _comodFiles.GlobalSettings.Roster.ExtendNotes
            SetChecked(chkDailyCount, _comodFiles.GlobalSettings.Roster.PrintDailyCount)
            chkSepNotesByDept.Checked = _comodFiles.GlobalSettings.Roster.SepNotesByDept
            ' The box shows that salary is included, so it is the inverse of NoSalaryCost.
            ' NoSalaryCost = True leaves it unticked.
            SetChecked(chkSalaryInCostings, Not _comodFiles.GlobalSettings.Roster.NoSalaryCost)
            SetChecked(GetBreakInsteadOfDeptCheck(Me), _comodFiles.GlobalSettings.Roster.PrintBreaksInsteadOfDepts)
            CType(GetChkTextAtBottom(Me), uctGroupCheck)(False) = _comodFiles.GlobalSettings.Roster.PrintTextAtBottom
            CType(GetChkRosterByEmployeeFooter(Me), uctGroupCheck)(False) = _comodFiles.GlobalSettings.Roster.EnableRosterByEmployeeFooter

            ' Before the stored footer text is shown, every occurrence of one resource string in
            ' it is replaced by another. The text at the bottom below goes through the same
            ' replacement with the same pair.
            strText = _comodFiles.GlobalSettings.Roster.RosterByEmployeeFooterText
            strText = CStr(ReplaceText(strText, LoadResource(12150), LoadResource(4824)))
            SetTextBoxText(GetEmployeeFooterTextBox(Me), strText)

            strTextAtBottom = _comodFiles.GlobalSettings.Roster.TextToPrintAtBottom
            strTextAtBottom = CStr(ReplaceText(strTextAtBottom, LoadResource(12150), LoadResource(4824)))
            SetTextBoxText(txtTextAtBottom, strTextAtBottom)

            SetChecked(GetPrintTotalHoursCheck(Me), _comodFiles.LocOpts.Roster.PrintTotalHours)
            CType(GetUseGradientCheck(Me), CheckBox).Checked = _comodFiles.GlobalSettings.Roster.UseGradient
            CType(GetCustomHeaderGroupCheck(Me), uctGroupCheck)(False) = _comodFiles.GlobalSettings.Roster.CustomHeader
            ' The stored custom header text is loaded here. If it comes back empty, a default
            ' header is built further down.
            SetTextBoxText(txtCustomHeader, _comodFiles.GlobalSettings.Roster.CustomHeaderText)
            SetChecked(chkEnableManualTime, _comodFiles.GlobalSettings.Roster.EnableManualTime)
            CType(GetExceedSetBudgetCheck(Me), CheckBox).Checked = _comodFiles.GlobalSettings.Roster.EnableBudgetDollarCheck

            ' The customised department order box is hidden above when departments are
            ' unavailable, so it is only loaded when still visible. It is enabled only while at
            ' least one department sort item remains in the sort combo.
            If IsControlVisible(GetCustomisedDeptOrderCheck(Me)) Then
                SetChecked(chkCustomisedDeptOrder, _comodFiles.GlobalSettings.Roster.CustomDeptOrder)
                If CType(GetComboItems(cbSortPrintedRosterBy), ComboBox.ObjectCollection).Contains(StringResources2.StringTable.GetMessageText(807580)) _
                    OrElse ComboContainsItem(GetComboItems(GetSortPrintedRosterByCombo(Me)), LoadResource(807636)) Then
                    SetEnabled(GetCustomisedDeptOrderCheck(Me), True)
                Else
                    SetEnabled(GetCustomisedDeptOrderCheck(Me), False)
                End If
            End If

            ' This condition is the exact opposite of the pruning test at the start. The two
            ' branches keep the department controls consistent with whether departments are in
            ' use.
            If _comodFiles.Depts.Use AndAlso GetDepartmentCount(_comodFiles.Depts.Items) > 0 Then
                SetVisible(chkUseRoleColors, True)
                chkUseRoleColors.Checked = _comodFiles.LocOpts.Roster.UseDeptColors
                SetVisible(GetPrintAllDepartmentsCheck(Me), True)
                SetChecked(chkPrintAllDepartmentsIfShiftMatches, _comodFiles.GlobalSettings.Roster.PrintAllDepartmentsIfShiftMatches)
            Else
                ' Besides hiding the controls, this branch resets UseDeptColors and
                ' PrintAllDepartmentsIfShiftMatches in the settings objects themselves.
                CType(GetUseRoleColorsCheck(Me), Control).Visible = False
                SetChecked(GetUseRoleColorsCheck(Me), False)
                _comodFiles.LocOpts.Roster.UseDeptColors = False
                SetVisible(chkPrintAllDepartmentsIfShiftMatches, False)
                SetChecked(GetPrintAllDepartmentsCheck(Me), False)
                _comodFiles.GlobalSettings.Roster.PrintAllDepartmentsIfShiftMatches = False
                ' Compact modes that include departments are rewritten to ROLE_TIME in LocOpts.
                ' This runs before CompactPrint is read below, so the compact combo then selects
                ' the role-and-time item.
                If _comodFiles.LocOpts.Roster.CompactPrint = modEnums.enmCompactPrinting.DEPT_ROLE_TIME Or _comodFiles.LocOpts.Roster.CompactPrint = modEnums.enmCompactPrinting.DEPT_TIME Then
                    _comodFiles.LocOpts.Roster.CompactPrint = modEnums.enmCompactPrinting.ROLE_TIME
                End If
            End If

            ' An empty header, whether never set or stored blank, is replaced with GarviDex's
            ' RegLine1, a separator message and RegLine2.
            If GetTextBoxText(txtCustomHeader) = "" Then
                txtCustomHeader.Text = _comodFiles.GarviDex.RegLine1 & StringResources2.StringTable.GetMessageText(4832) & _comodFiles.GarviDex.RegLine2
            End If

            ' Roster is a local reference used only for the leave-behaviour test and is set to
            ' Nothing afterwards.
            Roster = _comodFiles.GlobalSettings.Roster
            ' A whole-day leave request either inserts a leave shift into the roster or removes
            ' the rostered shift and uses the leave shift. Each value ticks its own radio.
            If Roster.WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.InsertLeaveShift_Into_Roster Then
                rdInsertLeaveShift_Into_Roster.Checked = True
            ElseIf Roster.WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.RemoveRosterShift_And_UseLeaveShift Then
                SetRadioChecked(GetRemoveShiftUseLeaveRadio(Me), True)
            Else
                rdInsertLeaveShift_Into_Roster.Checked = True
                rdInsertLeaveShift_Into_Roster.Checked = False
            End If
            Roster = Nothing

            ' The compact include modes are matched by resource text. Both department modes fall
            ' back to the ROLE_TIME item when their entry was pruned at the start.
            CompactPrint = _comodFiles.LocOpts.Roster.CompactPrint
            Select Case CompactPrint
                Case modEnums.enmCompactPrinting.ROLE_TIME
                    CType(GetCompactRosterIncludesCombo(Me), ComboBox).SelectedItem = StringResources2.StringTable.GetMessageText(808788)
                Case modEnums.enmCompactPrinting.DEPT_TIME
                    If ComboContainsItem(cbCompactRosterIncludes.Items, LoadResource(808736)) Then
                        CType(GetCompactRosterIncludesCombo(Me), ComboBox).SelectedItem = LoadResource(808736)
                    Else
                        SetSelectedItem(GetCompactRosterIncludesCombo(Me), LoadResource(808788))
                    End If
                Case modEnums.enmCompactPrinting.DEPT_ROLE_TIME
                    If CType(GetCompactRosterIncludesCombo(Me), ComboBox).Items.Contains(StringResources2.StringTable.GetMessageText(808682)) Then
                        SetSelectedItem(GetCompactRosterIncludesCombo(Me), LoadResource(808682))
                    Else
                        cbCompactRosterIncludes.SelectedItem = LoadResource(808788)
                    End If
                Case modEnums.enmCompactPrinting.TIME_ONLY
                    cbCompactRosterIncludes.SelectedItem = StringResources2.StringTable.GetMessageText(808828)
            End Select

            ' Consolidating shifts is enabled only when the time-only item is selected. Its
            ' checked state is still loaded either way.
            If CType(GetCompactRosterIncludesCombo(Me), ComboBox).SelectedItem = LoadResource(808828) Then
                SetEnabled(chkConsolidateShifts, True)
            Else
                CType(GetConsolidateShiftsCheck(Me), Control).Enabled = False
            End If
            chkConsolidateShifts.Checked = _comodFiles.LocOpts.Roster.ConsolidateShifts

            SetChecked(GetMoreCompactCheck(Me), _comodFiles.LocOpts.Roster.UltraCompactRowsInCompactRoster)
            CType(GetPrintQualificationsCheck(Me), CheckBox).Checked = _comodFiles.LocOpts.Roster.PrintQualifications

            ' With no qualifications defined, the qualification colour item is removed before the
            ' colour setting is matched. The QUALIFICATION_COLOUR case then has no matching item
            ' in the list.
            If _comodFiles.Qualification.Count = 0 Then
                RemoveComboItemAt(GetComboItems(GetCompactRosterPrintingCombo(Me)), CType(GetComboItems(cbCompactRosterPrinting), ComboBox.ObjectCollection).IndexOf(LoadResource(808338)))
            End If

            ' Department colour falls back to the default colour item when its entry was pruned at
            ' the start, in the same way as the department sort and include options.
            CompactPrintColour = _comodFiles.LocOpts.Roster.CompactPrintingColour
            Select Case CompactPrintColour
                Case modEnums.enmCompactPrintingColour.DEFAULT_COLOUR
                    SetSelectedItem(cbCompactRosterPrinting, StringResources2.StringTable.GetMessageText(270124))
                Case modEnums.enmCompactPrintingColour.ROLE_COLOUR
                    CType(GetCompactRosterPrintingCombo(Me), ComboBox).SelectedItem = LoadResource(808270)
                Case modEnums.enmCompactPrintingColour.DEPT_COLOUR
                    If ComboContainsItem(CType(GetCompactRosterPrintingCombo(Me), ComboBox).Items, LoadResource(808298)) Then
                        SetSelectedItem(GetCompactRosterPrintingCombo(Me), LoadResource(808298))
                    Else
                        SetSelectedItem(cbCompactRosterPrinting, LoadResource(270124))
                    End If
                Case modEnums.enmCompactPrintingColour.QUALIFICATION_COLOUR
                    SetSelectedItem(cbCompactRosterPrinting, LoadResource(808338))
            End Select

            uctRosterchangeemail(False) = _comodFiles.GlobalSettings.Roster.EmailOnRosterChanges
            CType(GetRosterChangeEmailsBox(Me), TextBox).Text = _comodFiles.GlobalSettings.Roster.RosterChangeEmails

            With _comodFiles.GlobalSettings.Roster
            End With

            ' The publish option sets the publishing combo by index, so its items must stay in
            ' this order: 0 email, 1 SMS, 2 portal only. Any other value unticks publishing and
            ' clears the selection to -1.
            enRosterPublishOpts = _comodFiles.GlobalSettings.Roster.Publish
            Select Case enRosterPublishOpts
                Case modEnums.enmRosterPublishOptions.EMAIL
                    uctGroupChkPublish(False) = True
                    SetSelectedIndex(GetPublishingOptionCombo(Me), 0)
                Case modEnums.enmRosterPublishOptions.PORTAL_ONLY
                    CType(GetPublishGroupCheck(Me), uctGroupCheck)(False) = True
                    SetSelectedIndex(GetPublishingOptionCombo(Me), 2)
                Case modEnums.enmRosterPublishOptions.SMS
                    CType(GetPublishGroupCheck(Me), uctGroupCheck)(False) = True
                    SetSelectedIndex(GetPublishingOptionCombo(Me), 1)
                Case Else
                    CType(GetPublishGroupCheck(Me), uctGroupCheck)(False) = False
                    CType(GetPublishingOptionCombo(Me), ComboBox).SelectedIndex = -1
            End Select

            ' Final defaults: any of these four combos still at index -1 gets index 1. For
            ' example, a stored sort option with no matching case ends up on the second sort item.
            ' The publishing combo is left out, so it can stay at -1.
            If GetSelectedIndex(cbCompactRosterIncludes) = -1 Then
                cbCompactRosterIncludes.SelectedIndex = 1
            End If

            ' The colour combo can reach this point unselected, for instance after the
            ' qualification item was removed but QUALIFICATION_COLOUR was still stored.
            If CType(GetCompactRosterPrintingCombo(Me), ComboBox).SelectedIndex = -1 Then
                SetSelectedIndex(cbCompactRosterPrinting, 1)
            End If

            If CType(GetSortPrintedRosterByCombo(Me), ComboBox).SelectedIndex = -1 Then
                cbSortPrintedRosterBy.SelectedIndex = 1
            End If

            ' The breaks combo is defaulted the same way, which covers a stored break setting
            ' outside its three cases.
            If GetSelectedIndex(GetPrintingBreaksCombo(Me)) = -1 Then
                cbPrintingBreaks.SelectedIndex = 1
            End If
        End Sub

    End Class
End Namespace
