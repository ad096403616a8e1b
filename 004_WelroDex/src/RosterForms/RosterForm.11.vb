' Loads a roster into the form and handles finalising it and confirming unsaved changes, with a
' shared budget check. LoadRosterView sets the read-only and lock flags on App.RosterHelpers, sets
' up the timesheet, and sets the title and finalise button according to the roster type.
' OnFinaliseClick and ConfirmSaveChanges both run ProcessRosterUpdate, then ValidateRosterUpdate,
' then PublishRoster, stopping at the first that returns False. ValidateBudget returns True when a
' budget is exceeded and fills its ByRef message for the prompts that warn about it.
Imports MessageDialogs
Imports WelroDex

Namespace RosterForms
    Partial Friend Class RosterForm
        Inherits System.Windows.Forms.Form

        Private Sub LoadRosterView(viewType As modEnums.enumRosterType, readOnlyView As Boolean, rotationWeek As Integer, templateName As String, discardSavedFile As Boolean)
            ' Public holidays are read only for normal and rotating rosters, since a template view
            ' has no real dates.
            If viewType <> modEnums.enumRosterType.TEMPLATE Then
                ReadPubHols(Nothing, "", False, True, True, True, True)
                ReadLocalPubHols(Nothing, False, True, True, True, True)
            End If

            App.RosterHelpers.IsReadOnly = readOnlyView
            CType(GetEditToolbar(Me), Control).Enabled = Not App.RosterHelpers.IsReadOnly
            CType(GetEditPanel(Me), Control).Enabled = Not App.RosterHelpers.IsReadOnly
            App.RosterHelpers.RosterType = viewType
            App.RosterHelpers.IsLocked = True

            ' _isLoaded2 is True only while the checkbox is set from the saved option, so any code
            ' run by the checkbox's change event during this assignment sees the flag raised.
            _isLoaded2 = True
            CType(GetRosterByEmployeeCheckBox(Me), CheckBox).Checked = LocOpts.Roster.LastSelectedRosterByEmployee
            _isLoaded2 = False

            btnFinaliseRoster.Text = CStr(LoadResourceString(775900))
            btnFinaliseRoster.Enabled = True

            _submittedRoster = New clSubmitted()
            ' The timesheet covers 14 days (RosterDate to RosterDate+13) when rosters are
            ' fortnightly, otherwise 7 days (RosterDate to RosterDate+6).
            _timesheet = New ObsaTo.Core.Timesheet(App.RosterHelpers.RosterDate, App.RosterHelpers.RosterDate.AddDays(If(GarviDex.FortnightlyRoster, 13, 6)))

            ' OnPeriodChanged is detached while the default site is selected and reattached
            ' afterwards, so the selection made here should not trigger it; with one site the
            ' combo is left alone.
            If _sites.Count > 1 Then
                RemoveSelectionHandler(GetFilterComboBox(Me), New EventHandler(AddressOf OnPeriodChanged))
                SetComboSelectedItem(ComboBox1, App.RosterHelpers.DefaultSiteName)
                AddSelectionHandler(GetFilterComboBox(Me), New EventHandler(AddressOf OnPeriodChanged))
            End If

            Select Case viewType
                Case modEnums.enumRosterType.NORMAL_ROSTER
                    Me.Text = GetRotatingWeekLabel()
                    ' Comparing a Date to Nothing tests for the default date, so the finalise
                    ' button appears only when a roster date has been set.
                    If App.RosterHelpers.RosterDate <> Nothing Then
                        btnFinaliseRoster.Visible = True
                        If ContainsFinalisedDate(FinalisedRosters, App.RosterHelpers.RosterDate) Then
                            btnFinaliseRoster.Text = "Unfinalise Roster"
                            ' Unfinalising is enabled for admins, or for users who are not denied
                            ' it.
                            btnFinaliseRoster.Enabled = Access.IsAdmin() OrElse Not Access.Allowed(enumUserPerm.DENY_UNFINALISE_ROSTERS)
                        End If
                    End If

                Case modEnums.enumRosterType.ROTATING_ROSTER
                    ' Rotating rosters have no real dates, so the date navigator and finalise
                    ' button are hidden below and the title shows the rotation week.
                    App.RosterHelpers.RotationWeek2 = rotationWeek
                    Me.Text = BuildVersionInfo() & StringTable.StringTable.GetMessageText(778040) & CStr(If(GarviDex.FortnightlyRoster, LoadResourceString(246902), LoadResourceString(246926))) & CStr(App.RosterHelpers.RotationWeek2) & StringTable.StringTable.GetMessageText(16844)
                    CType(GetDateNavigator(Me), Control).Visible = False
                    btnFinaliseRoster.Visible = False

                Case modEnums.enumRosterType.TEMPLATE
                    App.RosterHelpers.DepartmentFilter = templateName
                    Me.Text = BuildVersionInfo() & StringTable.StringTable.GetMessageText(5448) & App.RosterHelpers.DepartmentFilter & CStr(LoadResourceString(778084))
                    btnCheckAccruals.Visible = False
                    btnFinaliseRoster.Visible = True
                    ' Templates are recorded as finalised by their name, held in DepartmentFilter,
                    ' not by date.
                    If FinalisedRosters.ContainsTemplate(App.RosterHelpers.DepartmentFilter) Then
                        btnFinaliseRoster.Text = "Unfinalise Roster"
                        btnFinaliseRoster.Enabled = Access.IsAdmin() OrElse Not Access.Allowed(enumUserPerm.DENY_UNFINALISE_ROSTERS)
                    End If

            End Select

            ' These steps run after the roster type and flags are set above, so the refresh and
            ' department load see the new values.
            RefreshRosterReferences(True)
            LoadDepartments()
            ApplyRosterByEmployee(GetFormInstance(Me), LocOpts.Roster.LastSelectedRosterByEmployee)
            SetPaysRosterByEmployee(GetRosterGrid(Me), LocOpts.Roster.LastSelectedRosterByEmployee)
            ' The date panel is shown only when the roster is not viewed by employee.
            CType(GetRosterDatePanel(Me), Control).Visible = Not CType(GetRosterByEmployeeCheckBox(Me), CheckBox).Checked
            CType(GetWelcomeControl(Me), Control).Visible = False
            CType(GetDefaultViewOption(Me), RadioButton).Checked = True
            pnlMenu.Visible = True
            CType(GetDepartmentPanel(Me), Control).Visible = True
            SetPanelVisible(GetRosterControl(), True)

            If discardSavedFile Then
                DeleteRosterFile(False)
            End If

            _isLoading = False

            ' DayOfWeek counts Sunday as 0, so subtracting 1 gives a Monday-based index: Wednesday
            ' 3 becomes 2, Sunday 0 becomes -1 and is wrapped to 6.
            Dim wom As Integer = CInt(App.RosterHelpers.RosterDate.DayOfWeek) - 1
            If wom < 0 Then wom = 6

            If Not Access.IsAdmin() AndAlso Access.Allowed(enumUserPerm.DENY_MODIFY_ROSTERS) Then
                ShowMessage(Me, StringTable.StringTable.GetMessageText(777652), LoadResourceString(143256), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' wom is already 0 to 6, so Mod 7 leaves it unchanged; the message appears when the
            ' roster date's weekday differs from the configured start day, and both indexes get +1
            ' because WeekdayName takes a 1-based day.
            If wom Mod 7 <> GarviDex.StartingWeekDayIndex Then
                ShowMessage(Me, "Adjusted the roster start date to fall within the week defined in WageLoch as the start of the week. (" & WeekdayName(wom + 1) & " to " _
                         & WeekdayName(GarviDex.StartingWeekDayIndex + 1), "WageLoch", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Private Sub OnFinaliseClick(sender As Object, e As EventArgs)
            Using cursor As New DelayCursor(Me)
                ' Read-only rosters cannot be finalised; the method exits before any budget check
                ' or update.
                If App.RosterHelpers.IsReadOnly Then
                    MessageBoxCompat.ShowMessage(Me, "Can not finalise when roster is read only", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If

                Dim budgetMessage As String = ""
                ' A True result means a budget was exceeded; answering No cancels, and Yes carries
                ' on to finalise despite the overrun.
                If ValidateBudget(budgetMessage) Then
                    If ShowMessageBox(Me, budgetMessage & ".  Try again?", "WageLoch", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If

                ' Each step runs only if the previous one succeeded.
                If ProcessRosterUpdate(Me, _currentRoster, _legacyRoster, _currentRoster2) Then
                    If ValidateRosterUpdate(Me, _currentRoster, _legacyRoster, _currentRoster2) Then
                        PublishRoster()
                    End If
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Returns True when the caller may go on (for example close or switch roster) and False
        ''' when it should stop.
        ''' </summary>
        Private Function ConfirmSaveChanges() As Boolean
            If App.RosterHelpers.IsReadOnly Then Return True

            ' While _isLoading is True the user gets Yes/No/Cancel: Yes publishes and returns True
            ' only if update, validation and publish all succeed; No discards and returns True;
            ' Cancel returns False.
            If _isLoading Then
                PlayBeep()
                Dim budgetMessage As String = ""
                ' The prompt includes the budget overrun text when ValidateBudget reports one,
                ' otherwise a plain save question.
                Dim answer As System.Windows.Forms.DialogResult = MessageBoxCompat.ShowMessage(Me, If(ValidateBudget(budgetMessage), budgetMessage & StringTable.StringTable.GetMessageText(778568), CStr(LoadResourceString(778508))), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, Nothing)

                If answer = System.Windows.Forms.DialogResult.Yes Then
                    If ProcessRosterUpdate(Me, _currentRoster, _legacyRoster, _currentRoster2) Then
                        If ValidateRosterUpdate(Me, _currentRoster, _legacyRoster, _currentRoster2) Then
                            If PublishRoster() Then Return True
                            Return False
                        End If
                        Return False
                    End If
                    Return False
                ElseIf answer = System.Windows.Forms.DialogResult.No Then
                    Return True
                End If

                Return False
            End If

            Dim changeMessage As String = ""
            ' Otherwise the only check is the budget; answering No to changing roster returns
            ' False.
            If ValidateBudget(changeMessage) Then
                If WelroDex.MessageBox.modMessageBox.Show(Me, changeMessage & ", do you want to change to the new roster?", "WageLoch", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then
                    Return False
                End If
            End If

            Return True
        End Function

        Public Function ValidateBudget(ByRef message As String) As Boolean
            ' With the check disabled the result is False and message is left as passed in.
            If Not GlobalSettings.Roster.EnableBudgetDollarCheck Then Return False

            If GlobalSettings.Roster.EnableBudgetDollarCheckByDepartment Then
                ' By-department mode builds the message from a header, then appends each
                ' department whose variance is positive; the amount is included only for users
                ' allowed to see financials. For variances 50, -20 and 0, only the first
                ' department is appended and the result is True.
                Dim departmentVariances As List(Of RosterCalculations.RosterHelpers.DepartmentBudgetVariance) = RosterCalculations.RosterHelpers.CalculateBudgetVariances(CType(GetParentForm(Me), Form), _currentRoster, _selectedDepartments, _addedDepartments)
                message = StringTable.StringTable.GetMessageText(778930)

                Dim exceeded As Boolean = False
                For index As Integer = 0 To departmentVariances.Count - 1
                    If departmentVariances(index).Variance > 0 Then
                        message &= If(Not Access.Allowed(enumUserPerm.SEE_FINANCIALS), departmentVariances(index).DepartmentName & CStr(LoadResourceString(4824)), departmentVariances(index).DepartmentName & StringTable.StringTable.GetMessageText(25846) & CStr(departmentVariances(index).Variance) & StringTable.StringTable.GetMessageText(4824))
                        exceeded = True
                    End If
                Next
                ' message is overwritten with the header even when no department exceeded, though
                ' the result is then False.
                Return exceeded
            End If

            Dim variances As List(Of RosterCalculations.RosterHelpers.DepartmentBudgetVariance) = RosterCalculations.RosterHelpers.CalculateBudgetVariances(Me, _currentRoster, _selectedDepartments, _addedDepartments)
            ' Outside department mode only the first variance is checked; an empty list means no
            ' overrun.
            If variances.Count <= 0 Then Return False

            If variances(0).Variance > 0 Then
                ' The formatted amount is appended only for users with the SEE_FINANCIALS
                ' permission.
                message = CStr(LoadResourceString(778852)) & If(Access.Allowed(enumUserPerm.SEE_FINANCIALS), CStr(LoadResourceString(127756)) & CStr(FormatValue(variances(0).Variance, LoadResourceString(245938))), "")
                Return True
            End If

            Return False
        End Function

    End Class
End Namespace
