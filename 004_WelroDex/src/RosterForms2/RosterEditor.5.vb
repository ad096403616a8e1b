' Restyles the roster editor for the rebrand colour scheme, fills its sort and department lists,
' and loads either a dated roster or a named template into it. LoadRosterForDate sets read-only
' state from user permissions first, then loads the period and, in order, departments, leave, base
' timesheets, days, alerts and the published label. LoadTemplateRoster reads the template first
' and stops with False if that read fails. Shared state passes through App.RosterHelpers
' (read-only, lock, type, date and staff) and the _submittedRecord and _timesheet fields.
Imports WelroDex
Imports WelroDex.Cloud.Session
Imports WelroDex.NewLook.Colours
Imports WelroDex.TimesheetUtilsv2_0

Namespace RosterForms2
    Partial Friend Class RosterEditor
        Inherits WelroDex.uctRosterAPIv2_0

        ''' <summary>
        ''' Applies fixed rebrand colours to panels and labels. Only the daily notes label and box
        ''' depend on dark mode. scrDays is refreshed after every colour has been set.
        ''' </summary>
        Public Overrides Sub UpdateParentBrandTheme()

            SetControlForeColour(GetPublishedLabel(Me), modNewLookColours.REBRAND_FG)
            SetControlForeColour(GetHeaderLabel(Me), modNewLookColours.REBRAND_FG)

            Me.BackColor = modNewLookColours.REBRAND_BG

            SetControlBackColour(pnlMain, modNewLookColours.REBRAND_BG)
            SetControlBackColour(scrDays, modNewLookColours.REBRAND_BG)

            pnlRoster.ForeColor = GetRosterForeColour()
            pnlRoster.BackColor = modNewLookColours.REBRAND_BG

            SetControlBackColour(GetContentPanel(Me), modNewLookColours.REBRAND_BG)
            SetControlBackColour(GetTopPanel(Me), modNewLookColours.REBRAND_DARK_GREY)
            CType(GetBelowTopPanel(Me), Control).BackColor = modNewLookColours.REBRAND_DARK_GREY

            SetControlForeColour(GetHoursLabel(Me), modNewLookColours.REBRAND_DARK_GREY)
            nlbHoursFor.ForeColor = modNewLookColours.REBRAND_DARK_GREY
            SetControlForeColour(GetSortLabel(Me), modNewLookColours.REBRAND_DARK_GREY)

            ' In dark mode the notes box gets the rebrand background with white text. Otherwise it
            ' gets a white background with black text.
            If (_comodMain.UseRebrandDarkMode()) Then
                SetControlForeColour(GetDailyNotesLabel(Me), GetWhiteColour())

                ntbDailyNotes.BackColor = modNewLookColours.REBRAND_BG
                ntbDailyNotes.ForeColor = Color.White
            Else
                nlbDailyNotes.ForeColor = GetBlackColour()
                CType(GetDailyNotesBox(Me), WelroDex.NewTextBox).BackColor = GetWhiteColour()
                SetTextForeColour(ntbDailyNotes, GetBlackColour())
            End If

            RefreshControl(scrDays)

        End Sub

        ''' <summary>
        ''' Shift controls are placed in pnlRoster, the same panel that UpdateParentBrandTheme
        ''' colours.
        ''' </summary>
        Public Overrides Function GetShiftControlParent() As Control
            Return Me.pnlRoster
        End Function

        Public Sub RefreshEditState()

            ' Departments are reloaded with False only when _forceRefresh is set. Otherwise the
            ' call does nothing.
            If (_forceRefresh) Then
                Me.LoadDepartments(False)
            End If

        End Sub

        Public Sub LoadDepartmentFilters()

            RosterCalculations.RosterHelpers.PopulateColumnCombos(Me.cboSort, Me.cboCopyFrom, Me._submittedRecord)

            ' The department combo shows checkboxes only when the multiple-departments roster
            ' setting is on.
            cboDepartments.CheckBoxes = _comodFiles.GlobalSettings.Roster.MultiDepts

            If _comodFiles.Depts.Use Then

                If (_comodFiles.Depts.Items.Count > 0) Then

                    ' Each department name is added once, and names already in sortedDeptsList are
                    ' skipped. The list is not cleared here, so names from an earlier call stay
                    ' and count as duplicates. For example, Kitchen, Bar, Kitchen ends up as Bar,
                    ' Kitchen after the sort.
                    For Each myDept As WelroDex.clGarviDexSettings.clDepartment In _comodFiles.Depts.Items

                        If (sortedDeptsList.Contains(myDept.Name)) Then
                            Continue For
                        End If
                        sortedDeptsList.Add(myDept.Name)

                    Next
                    sortedDeptsList.Sort()
                End If

            End If

            Me.SetupFullStaffList()

            ' The handler is detached while Checked is set from the saved option, so
            ' chkShowRatio_CheckedChanged does not run for this load. It is re-attached
            ' afterwards.
            RemoveHandler Me.chkShowRatio.CheckedChanged, AddressOf Me.chkShowRatio_CheckedChanged
            Me.chkShowRatio.Checked = _comodFiles.LocOpts.Roster.SetRatio
            AddHandler Me.chkShowRatio.CheckedChanged, AddressOf Me.chkShowRatio_CheckedChanged

        End Sub

        Public Function LoadRosterForDate(DateFrom As Date, UseOtherCity As Boolean, _multiDateStart As Date, isMultiDating As Boolean, isRangeDates As Boolean, _weekOf As String, isFromAlerts As Boolean) As Boolean

            Dim gr As Boolean

            ' Admins are never read-only. Other users are read-only when DENY_MODIFY_ROSTERS
            ' applies to them.
            If _comodFiles.Access.IsAdmin() Then
                gr = False
            Else
                gr = _comodFiles.Access.Allowed(enumUserPerm.DENY_MODIFY_ROSTERS)
            End If

            App.RosterHelpers.IsReadOnly = gr

            SetControlEnabled(GetDayPanel(Me), Not App.RosterHelpers.IsReadOnly)
            SetControlEnabled(GetTemplateButton(Me), Not App.RosterHelpers.IsReadOnly)

            Me.SetRosterWeek(modEnums.enumRosterType.NORMAL_ROSTER, DateFrom)

            _submittedRecord = New WelroDex.clSubmitted()
            ' The timesheet spans 14 days for fortnightly rosters (DateFrom to DateFrom+13) and 7
            ' days otherwise (DateFrom+6). A start on the 1st ends on the 14th or the 7th.
            _timesheet = New ObsaTo.Core.Timesheet(DateFrom, DateFrom.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)))

            ' The submitted record is rebuilt from the stored timesheet only for normal rosters,
            ' and only when confirmed rosters may not be updated. Otherwise it stays the empty
            ' record created above.
            If Not _comodFiles.GarviDex.AllowRosterUpdateAfterConfirmed AndAlso App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                _comodSerialise.ReadSubmittedOrTimesheet(Me.ParentForm, modSession.Username, DateFrom, _timesheet, _submittedRecord, True, True, False, False)
                _submittedRecord = modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(DateFrom, _timesheet, False, Nothing)
            End If

            ' IsReady is cleared before the period loads. If LoadRosterForPeriod sets it, the
            ' function returns False and all later loading steps are skipped.
            RosterStates.LoadStatus.IsReady = False

            Me.LoadRosterForPeriod(DateFrom, UseOtherCity, _multiDateStart, _weekOf, isRangeDates, isMultiDating, isFromAlerts)

            If RosterStates.LoadStatus.IsReady Then
                Return False
            End If

            Me.FixSplitDepartment()

            App.RosterHelpers.IsLocked = True
            Me.Text = BuildRosterCaption()

            Me.ExtSetRosterByEmployee(_comodFiles.LocOpts.Roster.LastSelectedRosterByEmployee)

            ' The template button caption depends on the roster type. The delete button is shown
            ' for normal rosters and hidden for other non-template types. For templates its
            ' visibility is left unchanged.
            If (App.RosterHelpers.RosterType = modEnums.enumRosterType.TEMPLATE) Then
                SetButtonText(GetTemplateButton(Me), GetObjectByIndex(963380))
                SetControlVisible(GetTemplateButton(Me), True)
            ElseIf (App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER) Then
                SetButtonText(GetTemplateButton(Me), StringTable.StringTable.GetMessageText(997576))
                SetControlVisible(btnDelete, True)
            Else
                btnDelete.Visible = False
            End If

            Me.LoadDepartments(True)

            UpdateEditLock(True)

            mbChangedForNewLook = True

            _comodMain.LoadLeaveDates(App.RosterHelpers.CurrentStaff, Me.ParentForm, CStr(DateFrom.Year), False, True)

            populateLeave()

            Me.LoadEightOrFourWeekBaseTS()

            Me.RefreshRosterDays(True)

            OnUpdateAlerts(False, App.RosterHelpers.RosterDate, App.RosterHelpers.RosterType, Nothing, Nothing, CurrentRoster)

            SetControlVisible(lblPublished, App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER)
            ' The caption joins a fixed prefix with one of two texts, chosen by whether
            ' AreAllDaysPublished returns True. The label is visible only for normal rosters.
            SetLabelText(lblPublished, GetObjectByIndex(777554) & If(AreAllDaysPublished(), StringTable.StringTable.GetMessageText(777620), GetObjectByIndex(777580)))

            ' Non-admin users denied roster changes see this notice after the roster loads. The
            ' function still returns True.
            If Not HasAdminRights(_comodFiles.Access) AndAlso _comodFiles.Access.Allowed(enumUserPerm.DENY_MODIFY_ROSTERS) Then
                MessageBox.Show(Me, CStr(GetObjectByIndex(777652)), CStr(GetObjectByIndex(143256)), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If

            Return True

        End Function

        Public Function LoadTemplateRoster(templateName As String, UseOtherCity As Boolean, _multiDateStart As Date, isMultiDating As Boolean, isRangeDates As Boolean, _weekOf As String) As Boolean

            Me.SetRosterWeek(modEnums.enumRosterType.TEMPLATE, App.RosterHelpers.RosterDate)

            Dim IsRosterReadOnly As Boolean = False

            ' ReadTemplate fills GeneratedRoster and CurrentRoster and may set IsRosterReadOnly. A
            ' failed read returns False before the period is loaded.
            If Not _comodSerialise.ReadTemplate(CType(GetOwnerForm(Me), Form), App.RosterHelpers.RosterDate, templateName, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Nothing, GeneratedRoster, CurrentRoster, Nothing, True, True, IsRosterReadOnly, True, True) Then
                Return False
            End If

            ' The template is read-only if the read flagged it, or if the user is a non-admin with
            ' DENY_MODIFY_ROSTERS.
            IsRosterReadOnly = IsRosterReadOnly OrElse (Not _comodFiles.Access.IsAdmin() AndAlso _comodFiles.Access.Allowed(enumUserPerm.DENY_MODIFY_ROSTERS))

            Me.LoadRosterForPeriod(App.RosterHelpers.RosterDate, UseOtherCity, _multiDateStart, _weekOf, isRangeDates, isMultiDating, False)

            Me.InitialiseRoster(modEnums.enumRosterType.TEMPLATE, IsRosterReadOnly, 0, templateName, True)

            Me.FixSplitDepartment()

            ' mbChangedForNewLook is set only when another city is used, a week-of value is given,
            ' or range dates apply.
            Me.mbChangedForNewLook = UseOtherCity OrElse _weekOf <> "" OrElse isRangeDates

            Return True

        End Function

    End Class
End Namespace
