' Validates the rotating-roster and leave-template start dates, then copies the roster option
' controls into the local options, the global roster settings and the site settings, saves each of
' them, and closes the form. Validation runs first and exits on the first failed check, with focus
' on the offending picker and a message shown, so nothing is saved in that case. Saving happens
' under a waiting overlay in a fixed order: local options are written, then global and site
' settings are set, site settings are sent for the user, both are converted into _portalSettings,
' and the user settings are written before PubRosterChangeSave runs.
Imports WelroDex.UserSettingsUtilsv1_0
Imports WelroDex.UserSettingsUtilsv2_0
Imports WelroDex.Cloud.Session
Imports WelroDex.Cloud.Session.Portal
Imports System.ServiceModel
Imports C1.Win.C1Report
Imports C1.C1Pdf

Namespace WelroDex
Partial Public Class frmNewLookSettingsRoster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the save action; the form is closed only when every check passes and the save block
    ''' completes.
    ''' </summary>
    Private Sub SaveRosterSettings(sender As System.Object, e As System.EventArgs)

        Dim datRotationsStart As Date, datPayrollStart As Date
        Dim blnDifferentDate As Boolean, blnProcess As Boolean
        Dim datLeaveStart As Date
        Dim blnLeaveProcess As Boolean
        Dim strCompactOverride As String, strCompactColour As String, strPublish As String
        Dim cb As clGlobalSettings.clRoster
        Dim strSortOrder As String
        Dim blnLeaveDifferentDate As Boolean
        Dim datLeavePayrollStart As Date
        Dim strBreaks As String

        ' Rotation dates are checked only while rotating rosters are switched on; otherwise the
        ' picker value is still stored below without these checks.
        If CType(GetRotationsCheck(Me), uctGroupCheck)(False) Then

            ' Weekday with Monday as the first day returns 1 to 7, so subtracting 1 gives 0 to 6
            ' to compare with StartingWeekDayIndex; a Wednesday gives 3 - 1 = 2 and passes only
            ' when the index is 2. The message turns the index back into a day name by adding 1.
            If Weekday(GetPickerDate(ndtRotations), FirstDayOfWeek.Monday) - 1 <> _comodFiles.GarviDex.StartingWeekDayIndex Then
                CType(GetPickerRotations(Me), Control).Focus()
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ResolveResourceText(407388)) & WeekdayName(_comodFiles.GarviDex.StartingWeekDayIndex + 1, False, FirstDayOfWeek.Monday) & StringTable.StringTable.GetMessageText(17374), MsgBoxStyle.Exclamation, Nothing)
                Exit Sub
            End If

            If _comodFiles.GarviDex.CentralisedPayrollBureau Then

                ' Both dates go through the same format text before being compared, so they are
                ' compared in the same form.
                datRotationsStart = CDate(CStr(FormatValue(ndtRotations.Value, ResolveResourceText(17108))))

                datPayrollStart = ParseDate(FormatValue(_comodFiles.GarviDex.CentralisedPayrollStartDate, ResolveResourceText(17108)))

                ' A rotation that starts before the bureau's payroll start date is rejected, and
                ' the message includes that payroll date.
                If datPayrollStart > datRotationsStart Then
                    CType(GetPickerRotations(Me), Control).Focus()
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatThreeStrings(ResolveResourceText(407498), DateToText(datPayrollStart), ResolveResourceText(17374))), MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If

                ' Alignment with the payroll fortnight applies only for fortnightly timesheets
                ' when the first site does not process weekly.
                If _comodFiles.GarviDex.FortnightlyTimesheet AndAlso Not _comodFiles.GarviDex.Sites(0).ProcessWeekly Then

                    ' Steps the payroll start forward a fortnight at a time until it reaches or
                    ' passes the rotation start. With a payroll start on the 1st and a rotation
                    ' start on the 22nd: 1, 15, 29, which stops on the 29th, not equal to the
                    ' 22nd; with a rotation start on the 15th it stops exactly on the 15th.
                    While datPayrollStart < datRotationsStart
                        datPayrollStart = datPayrollStart.AddDays(14)
                    End While

                    blnDifferentDate = datPayrollStart <> datRotationsStart

                    blnProcess = True
                    ' On alternate fortnights the rotation must start off the payroll fortnight
                    ' (the 22nd case); otherwise it must land exactly on it (the 15th case).
                    If _comodFiles.GarviDex.Sites(0).ProcessOnAlternateFortnights Then
                        blnProcess = blnDifferentDate
                    Else
                        blnProcess = Not blnDifferentDate
                    End If

                    If Not blnProcess Then
                        CType(GetPickerRotations(Me), Control).Focus()
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(255848), MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If

                End If

            End If

        End If

        ' Repeats the weekday, payroll-start and fortnight checks for the leave template, using
        ' its own variables and picker; it is reached only after the rotation checks pass.
        If nckLeaveTemplate(False) Then

            If GetWeekdayNumber(GetPickerDate(ndtLeaveBegin), FirstDayOfWeek.Monday) - 1 <> _comodFiles.GarviDex.StartingWeekDayIndex Then
                FocusControl(GetPickerLeaveBegin(Me))
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(950338) & CStr(GetWeekdayName(_comodFiles.GarviDex.StartingWeekDayIndex + 1, False, FirstDayOfWeek.Monday)) & CStr(ResolveResourceText(17374)), MsgBoxStyle.Exclamation, Nothing)
                Exit Sub
            End If

            If _comodFiles.GarviDex.CentralisedPayrollBureau Then

                datLeaveStart = ParseDate(FormatValue(GetPickerDate(ndtLeaveBegin), StringTable.StringTable.GetMessageText(17108)))

                datLeavePayrollStart = CDate(CStr(FormatValue(_comodFiles.GarviDex.CentralisedPayrollStartDate, ResolveResourceText(17108))))

                If datLeavePayrollStart > datLeaveStart Then
                    FocusControl(ndtLeaveBegin)
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatThreeStrings(StringTable.StringTable.GetMessageText(950444), CStr(datLeavePayrollStart), ResolveResourceText(17374))), MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If

                If _comodFiles.GarviDex.FortnightlyTimesheet AndAlso Not _comodFiles.GarviDex.Sites(0).ProcessWeekly Then

                    ' Same fortnight stepping as for rotations: the payroll start moves forward 14
                    ' days at a time until it is no earlier than the leave start.
                    While datLeavePayrollStart < datLeaveStart
                        datLeavePayrollStart = datLeavePayrollStart.AddDays(14)
                    End While

                    blnLeaveDifferentDate = datLeavePayrollStart <> datLeaveStart

                    blnLeaveProcess = True
                    If _comodFiles.GarviDex.Sites(0).ProcessOnAlternateFortnights Then
                        blnLeaveProcess = blnLeaveDifferentDate
                    Else
                        blnLeaveProcess = Not blnLeaveDifferentDate
                    End If

                    If Not blnLeaveProcess Then
                        CType(GetPickerLeaveBegin(Me), Control).Focus()
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ResolveResourceText(255848)), MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If

                End If

            End If

        End If

        ' The overlay is disposed at End Using, which also happens if a call inside throws, and
        ' always before the form is closed.
        Using ovlWait As New AppSettings.ControlHelpers.WaitingOverlay(Me)

            ' Called before the local option assignments below and paired with WriteLocOpts after
            ' them.
            _comodSerialise.ReadLocOpts(Me, "", "")

            ' Custom email text is used only when its group is on and the text is not blank after
            ' trimming. When off, only UseEmailText is cleared, and any stored EmailText is left
            ' as it was.
            If CType(GetMessageCheck(Me), uctGroupCheck)(False) AndAlso ntbMessage.Text.Trim() <> "" Then
                _comodFiles.LocOpts.Roster.UseEmailText = True
                _comodFiles.LocOpts.Roster.EmailText = CStr(GetTextBoxText(GetMessageTextBox(Me)))
            Else
                _comodFiles.LocOpts.Roster.UseEmailText = False
            End If

            _comodFiles.LocOpts.Roster.ReadReceipt = GetCheckBoxChecked(GetReadReceiptCheck(Me))
            _comodFiles.LocOpts.Roster.PrintTotalHours = GetCheckBoxChecked(GetPrintTotalHoursCheck(Me))

            ' Combo text is matched against resource strings to pick the enum value; any text that
            ' matches none, an empty selection included, falls to TIME_ONLY.
            strCompactOverride = CStr(GetComboText(ncoCompact))
            Select Case strCompactOverride

                Case CStr(ResolveResourceText(949736))
                    _comodFiles.LocOpts.Roster.CompactPrint = modEnums.enmCompactPrinting.DEPT_ROLE_TIME

                Case CStr(ResolveResourceText(949796))
                    _comodFiles.LocOpts.Roster.CompactPrint = modEnums.enmCompactPrinting.DEPT_TIME

                Case CStr(ResolveResourceText(949852))
                    _comodFiles.LocOpts.Roster.CompactPrint = modEnums.enmCompactPrinting.ROLE_TIME

                Case Else
                    _comodFiles.LocOpts.Roster.CompactPrint = modEnums.enmCompactPrinting.TIME_ONLY

            End Select

            _comodFiles.LocOpts.Roster.ConsolidateShifts = GetCheckBoxChecked(GetOnlyStartAndEndCheck(Me))
            _comodFiles.LocOpts.Roster.UltraCompactRowsInCompactRoster = GetCheckBoxChecked(GetCompactNamesCheck(Me))
            _comodFiles.LocOpts.Roster.PrintQualifications = nckQualifications.Checked

            strCompactColour = CType(GetCompactColoursCheck(Me), NewCombo).Text
            ' As with compact printing, unmatched colour text falls to DEFAULT_COLOUR.
            Select Case strCompactColour
                Case StringTable.StringTable.GetMessageText(949958)
                    _comodFiles.LocOpts.Roster.CompactPrintingColour = modEnums.enmCompactPrintingColour.DEPT_COLOUR
                Case CStr(ResolveResourceText(949920))
                    _comodFiles.LocOpts.Roster.CompactPrintingColour = modEnums.enmCompactPrintingColour.ROLE_COLOUR
                Case CStr(ResolveResourceText(950008))
                    _comodFiles.LocOpts.Roster.CompactPrintingColour = modEnums.enmCompactPrintingColour.QUALIFICATION_COLOUR
                Case Else
                    _comodFiles.LocOpts.Roster.CompactPrintingColour = modEnums.enmCompactPrintingColour.DEFAULT_COLOUR
            End Select

            ' The address is _footerText alone when the CC box is empty; otherwise a resource
            ' separator and the CC text are appended.
            _comodFiles.LocOpts.MyEmailAddress = CStr(ConcatStrings(_footerText, If(CStr(GetTextBoxText(ntbCC)) <> "", CStr(ResolveResourceText(70308)) & CStr(GetTextBoxText(ntbCC)), "")))

            ' Local options are written here, before any global or site setting is changed, so
            ' they stay saved even if a later step fails.
            _comodSerialise.WriteLocOpts(Me)

            ' With publishing off the option is NO_PUBLISH; with it on, text that matches neither
            ' the portal-only nor the SMS entry saves EMAIL.
            If CType(GetPublishRostersCheck(Me), uctGroupCheck)(False) Then
                strPublish = CType(GetPublishRostersCombo(Me), NewCombo).Text
                Select Case strPublish
                    Case StringTable.StringTable.GetMessageText(813724)
                        _comodFiles.GlobalSettings.Roster.Publish = modEnums.enmRosterPublishOptions.PORTAL_ONLY
                    Case CStr(ResolveResourceText(813736))
                        _comodFiles.GlobalSettings.Roster.Publish = modEnums.enmRosterPublishOptions.SMS
                    Case Else
                        _comodFiles.GlobalSettings.Roster.Publish = modEnums.enmRosterPublishOptions.EMAIL
                End Select
            Else
                _comodFiles.GlobalSettings.Roster.Publish = modEnums.enmRosterPublishOptions.NO_PUBLISH
            End If

            _comodFiles.GlobalSettings.Roster.AllowRosterUntilCloseOrRequired = CType(GetRosterUntilCloseCheck(Me), CheckBox).Checked

            ' An unchecked loading group stores 0 instead of the box value; budget spreading below
            ' follows the same rule.
            If nckPcntLoading(False) Then
                _comodFiles.GlobalSettings.Roster.PercentageBudgetLoading = ToSingleValue(GetNumericValue(GetLoadingPercentBox(Me)))
            Else
                _comodFiles.GlobalSettings.Roster.PercentageBudgetLoading = 0F
            End If

            If CType(GetSpreadAmountCheck(Me), uctGroupCheck)(False) Then
                _comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets = ToSingleValue(GetNumericValue(GetSpreadAmountBox(Me)))
            Else
                _comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets = 0F
            End If

            _comodFiles.GlobalSettings.Roster.EnableAlertForMaxSplitHours = CType(GetMaxSplitMinsCheck(Me), uctGroupCheck)(False)
            ' The maximum split minutes are stored whether or not the alert for them is enabled.
            _comodFiles.GlobalSettings.Roster.MaxSplitMinutes = ToIntValue(GetNumericValue(GetMaxSplitMinsUpDown(Me)))
            _comodFiles.GlobalSettings.Roster.ExtendNotes = nckExtendedNotes.Checked
            _comodFiles.GlobalSettings.Roster.NoSalaryCost = GetCheckBoxChecked(GetExcludeUnrosteredSalariedCheck(Me))
            _comodFiles.GlobalSettings.Roster.EnableBudgetDollarCheck = CType(GetSetBudgetCheck(Me), uctGroupCheck)(False)
            _comodFiles.GlobalSettings.Roster.EnableBudgetDollarCheckByDepartment = nckBudgetCheckByDepartment.Checked
            _comodFiles.GlobalSettings.Roster.EmailOnRosterChanges = CType(GetEmailChangesCheck(Me), uctGroupCheck)(False)
            _comodFiles.GlobalSettings.Roster.RosterChangeEmails = StripCtlChars(CType(GetEmailChangesTextBox(Me), NewTextBox).Text)
            _comodFiles.GlobalSettings.Roster.SepNotesByDept = CType(GetNotesPerDeptCheck(Me), CheckBox).Checked

            ' cb serves as a shorter name for the roster settings until it is set to Nothing after
            ' the public-holiday block.
            cb = _comodFiles.GlobalSettings.Roster

            cb.UseDailyNotes = nckPrintDailyNotes.Checked
            cb.PrintRosterByDay = nckDayByDay(False)
            cb.DayByDayDetailed = CType(GetDetailedCheck(Me), CheckBox).Checked
            cb.PrintAllDepartmentsIfShiftMatches = GetCheckBoxChecked(GetAllDeptShiftsCheck(Me))
            cb.PrintDailyCount = GetCheckBoxChecked(nckDailyStaffCount)
            cb.AlwaysPrintAllStaff = nckPrintAllStaff.Checked
            cb.DoNotPrintUnassignedShiftsOnRoster = GetCheckBoxChecked(GetNoPrintUnassignedCheck(Me))
            cb.AllowDailyNote = CType(GetAllowDailyNoteCheck(Me), uctGroupCheck)(False)

            ' Both flags are stored per user name. The live-roster box is inverted: ticking it
            ' turns off the published snapshot.
            SetRepublishOptionalFlag(modSession.Username, GetCheckBoxChecked(GetRePublishOptionalCheck(Me)))
            SetUsingPublishedSnapshot(modSession.Username, Not GetCheckBoxChecked(GetUseLiveRosterOnPortalCheck(Me)))

            ' Unmatched break text falls to PRINT_BREAK_HOURS.
            strBreaks = CType(GetBreaksCombo(Me), NewCombo).Text
            Select Case strBreaks
                Case CStr(ResolveResourceText(950248))
                    cb.BreakPrint = modEnums.enmBreakPrinting.PRINT_BREAK_TIMES
                Case CStr(ResolveResourceText(950308))
                    cb.BreakPrint = modEnums.enmBreakPrinting.DO_NOT_PRINT_BREAKS
                Case Else
                    cb.BreakPrint = modEnums.enmBreakPrinting.PRINT_BREAK_HOURS
            End Select

            ' Printing breaks in place of departments is saved as true only when its box is ticked
            ' and the breaks combo is not on the entry that maps to DO_NOT_PRINT_BREAKS above.
            cb.PrintBreaksInsteadOfDepts = If(GetCheckBoxChecked(GetBreaksInsteadOfDeptsCheck(Me)), CStr(GetComboText(GetBreaksCombo(Me))) <> StringTable.StringTable.GetMessageText(950308), False)

            ' Unmatched sort text falls to SORT_BY_FIRST_NAME.
            strSortOrder = CStr(GetComboText(ncoSorting))
            Select Case strSortOrder

                Case StringTable.StringTable.GetMessageText(807308)
                    cb.SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_FIRST_NAME

                Case CStr(ResolveResourceText(807368))
                    cb.SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_SURNAME

                Case CStr(ResolveResourceText(807422))
                    cb.SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_ROSTER_BY_EMPLOYEE

                Case CStr(ResolveResourceText(807498))
                    cb.SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_ROLE_THEN_FIRST_NAME

                Case StringTable.StringTable.GetMessageText(807542)
                    cb.SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_ROLE_THEN_SURNAME

                Case StringTable.StringTable.GetMessageText(807580)
                    cb.SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_FIRST_NAME

                Case StringTable.StringTable.GetMessageText(807636)
                    cb.SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_SURNAME

                Case CStr(ResolveResourceText(619120))
                    cb.SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_START_TIME

                Case CStr(ResolveResourceText(25432))
                    cb.SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_SURNAME

                Case Else
                    cb.SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_FIRST_NAME

            End Select

            ' A custom department order is saved only when the alphabetical-departments box is
            ' unticked and the sort is one of the two department sorts (the same resource texts
            ' that map to the department sort values above).
            cb.CustomDeptOrder = If(Not CType(GetDeptsAlphaCheck(Me), CheckBox).Checked, ncoSorting.Text = CStr(ResolveResourceText(807580)) OrElse CStr(GetComboText(GetSortingCombo(Me))) = CStr(ResolveResourceText(807636)), False)

            cb.MultiDepts = CType(GetAllowMultiDeptsCheck(Me), CheckBox).Checked
            cb.CustomHeader = CType(GetCustomHeaderCheck(Me), uctGroupCheck)(False)
            cb.CustomHeaderText = ntbCustomHeader.Text
            cb.PrintTextAtBottom = nckCustomFooter(False)
            cb.TextToPrintAtBottom = CType(GetCustomFooterBox(Me), NewTextBox).Text
            cb.EnableRosterByEmployeeFooter = CType(GetCustomFooterByEmpCheck(Me), uctGroupCheck)(False)
            cb.RosterByEmployeeFooterText = CStr(GetTextBoxText(GetCustomFooterByEmpBox(Me)))
            cb.OnlyPrintDaysWithShifts = GetCheckBoxChecked(GetOnlyPrintDaysWithShiftsCheck(Me))

            ' The public-holiday role settings are updated only while a debugger is attached;
            ' otherwise their stored values are left unchanged. No selection (SelectedIndex -1)
            ' saves an empty role.
            If IsDebuggerAttached() Then
                cb.EnableDefaultPHRole = nckEnableDefaultRoleForPH(False)
                If CType(GetDefaultPhRole(Me), NewCombo).SelectedIndex = -1 Then
                    cb.DefaultPHRole = ""
                Else
                    cb.DefaultPHRole = CStr(ConvertToString(CType(GetDefaultPhRole(Me), ComboBox).SelectedItem))
                End If
            End If

            cb = Nothing

            ' Rotation and leave-template settings are stored whether or not those features are
            ' on, and .Date drops any time part from the picker values.
            _comodFiles.SiteSettings.RotatingRosters.Use = nckRotations(False)
            _comodFiles.SiteSettings.RotatingRosters.WeekCount = CInt(GetNumericValue(GetRotationsUpDown(Me)))
            _comodFiles.SiteSettings.RotatingRosters.StartDate = GetPickerDate(ndtRotations).Date

            _comodFiles.SiteSettings.LeaveTemplate.Use = CType(GetLeaveTemplateCheck(Me), uctGroupCheck)(False)
            _comodFiles.SiteSettings.LeaveTemplate.WeekCount = ToIntValue(GetNumericValue(GetLeaveRotationsUpDown(Me)))
            _comodFiles.SiteSettings.LeaveTemplate.StartDate = GetPickerDate(ndtLeaveBegin).Date

            _comodFiles.SiteSettings.CheckUnassignedShift = GetCheckBoxChecked(GetWarnUnassignedCheck(Me))

            ' Site settings are sent for the current user before they are converted into the
            ' portal settings.
            modSportal.SendSiteSettings(modSession.Username, _comodFiles.SiteSettings)

            ' Site settings and global roster settings are converted into _portalSettings, then
            ' written by WriteUserSettingsAPI2_0 along with _userSettings.
            UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclSiteSettings(_portalSettings, _comodFiles.SiteSettings)
            UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclGlobalRosterSettings(_portalSettings, _comodFiles.GlobalSettings.Roster)

            ' Because this is set after both conversions, the value from this check box is the one
            ' written below.
            _portalSettings.Portal.CompareLveTplOnFirstPub = GetCheckBoxChecked(GetCompareLveTplCheck(Me))

            _comodSerialise.WriteUserSettingsAPI2_0(Me, modSession.Username, _userSettings, _portalSettings, True, False)

            ' Runs inside the overlay, after the user settings have been written.
            PubRosterChangeSave()

        End Using

        ' Reached only when every validation above has passed.
        CloseForm(Me)

    End Sub

End Class
End Namespace
