' Copies the roster choices on the user setup form into the global roster settings and the local
' roster options, writes both stores, then closes the form. The sort, break and compact-print
' boxes are matched against text loaded from resources, so each list item must equal one of those
' strings to be mapped. The global roster object is rebuilt from scratch on each save, while the
' local options are read and then changed in place. The other handlers cancel the form, start
' video help on F1, and keep the sort list in step with the print-by-day tick.
Imports WelroDex.UserSettingsUtilsv2_0

Namespace WelroDex
Partial Public Class frmUserSetup
    Inherits Form

    ''' <summary>
    ''' The order is fixed: fill a fresh global roster object, read, change and write the local
    ''' options, then convert the roster and write the user settings. Only after both writes does
    ''' the form close.
    ''' </summary>
    Private Sub SaveRosterSettings(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Any roster property not assigned below keeps its clRoster default, because nothing is
        ' copied from the previous object.
        _comodFiles.GlobalSettings.Roster = New clGlobalSettings.clRoster

        With _comodFiles.GlobalSettings.Roster

            .UseDailyNotes = modCommonFunctions.IsChecked(chkDailyNotes)

            ' Each Case loads its text at match time. If no text matches the selection, or nothing
            ' is selected, SortPrintedRoster keeps its default from the new object.
            Select Case cbSortPrintedRosterBy.SelectedItem

                Case LoadResource(25432)
                    .SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_SURNAME

                Case StringTable.StringTable.GetMessageText(245464)
                    .SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_FIRST_NAME

                Case LoadResource(807308)
                    .SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_FIRST_NAME

                Case StringTable.StringTable.GetMessageText(807368)
                    .SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_SURNAME

                Case StringTable.StringTable.GetMessageText(807580)
                    .SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_FIRST_NAME

                Case LoadResource(807636)
                    .SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_SURNAME

                Case LoadResource(807422)
                    .SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_ROSTER_BY_EMPLOYEE

                Case LoadResource(807542)
                    .SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_ROLE_THEN_SURNAME

                Case StringTable.StringTable.GetMessageText(807498)
                    .SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_ROLE_THEN_FIRST_NAME

                ' This start-time text is in the list only while print-by-day is ticked (see
                ' PopulateSortOptions).
                Case LoadResource(619120)
                    .SortPrintedRoster = modEnums.enmRosterSortOptions.SORT_BY_START_TIME

            End Select

            ' Both sides are upper-cased, so the match ignores case. An item must be selected,
            ' because ToString is called on SelectedItem.
            Select Case UCase(cbPrintingBreaks.SelectedItem.ToString)

                Case LoadResource(809776).ToUpper
                    .BreakPrint = modEnums.enmBreakPrinting.PRINT_BREAK_HOURS

                Case UCase(LoadResource(809834))
                    .BreakPrint = modEnums.enmBreakPrinting.PRINT_BREAK_TIMES

                Case UCase(StringTable.StringTable.GetMessageText(813682))
                    .BreakPrint = modEnums.enmBreakPrinting.DO_NOT_PRINT_BREAKS

            End Select

            ' The up-down Value is a Decimal and is narrowed to Single here.
            .PercentageBudgetLoading = CSng(updPcntLoading.Value)
            .SpreadAmountAcrossBudgets = CSng(updSpreadAmount.Value)
            .AllowRosterUntilCloseOrRequired = chkRosterUntil.Checked
            .EnableSearchingContextMenu = modCommonFunctions.IsChecked(chkEnableSearching)
            .DoNotPrintUnassignedShiftsOnRoster = modCommonFunctions.IsChecked(chkNoPrintUnassignedShifts)
            .PrintRosterByDay = chkPrintRosterByDay.Checked
            .DayByDayDetailed = modCommonFunctions.IsChecked(chkDetailed)
            .AlwaysPrintAllStaff = modCommonFunctions.IsChecked(chkAlwaysPrintAllStaff)
            .ExtendNotes = modCommonFunctions.IsChecked(chkExtendNotes)

            .PrintDailyCount = modCommonFunctions.IsChecked(chkDailyCount)

            .SepNotesByDept = chkSepNotesByDept.Checked

            ' This is the inverse of the tick: a ticked salary box gives NoSalaryCost False, and
            ' an unticked box gives True.
            .NoSalaryCost = chkSalaryInCostings.Checked = False

            .PrintBreaksInsteadOfDepts = modCommonFunctions.IsChecked(chkBreakInsteadOfDept)

            .PrintTextAtBottom = chkTextAtBottom.Checked
            .TextToPrintAtBottom = txtTextAtBottom.Text

            .EnableRosterByEmployeeFooter = chkRosterByEmployeeFooter.Checked
            .RosterByEmployeeFooterText = txtRosterByEmployeeFooter.Text

            .UseGradient = chkUseGradient.Checked

            .CustomHeader = chkCustomHeader.Checked
            .CustomHeaderText = txtCustomHeader.Text

            .CustomDeptOrder = modCommonFunctions.IsChecked(chkCustomisedDeptOrder)
            .EnableManualTime = chkEnableManualTime.Checked
            .PrintAllDepartmentsIfShiftMatches = modCommonFunctions.IsChecked(chkPrintAllDepartmentsIfShiftMatches)

            .EnableAlertForMaxSplitHours = chkEnableAlerForMaxSplitHours.Checked

            ' CInt rounds a Decimal to the nearest whole number, with halves going to the even
            ' side, so 2.5 becomes 2 and 3.5 becomes 4.
            .MaxSplitMinutes = CInt(updMaxSplitMins.Value)

            .EnableBudgetDollarCheck = modCommonFunctions.IsChecked(chkExceedSetBudget)

            ' If neither radio is checked, the fallback is the same insert action as the first
            ' branch.
            If rdInsertLeaveShift_Into_Roster.Checked Then
                .WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.InsertLeaveShift_Into_Roster
            ElseIf rdRemoveRosterShift_And_UseLeaveShift.Checked Then
                .WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.RemoveRosterShift_And_UseLeaveShift
            Else
                .WholeDay_Leave_Request_RosterLeaveAction = clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster.InsertLeaveShift_Into_Roster
            End If

            .EmailOnRosterChanges = uctRosterchangeemail.Checked
            ' Control characters, such as line breaks typed into the box, are removed before the
            ' address list is stored.
            .RosterChangeEmails = StripCtlChars(txtRosterchangeemails.Text)

            ' When the box is unticked, the result is NO_PUBLISH. When it is ticked, the portal
            ' text gives PORTAL_ONLY, either of two texts gives SMS, and any other selection,
            ' including none, gives EMAIL. The full path names the same object as the With block.
            If uctGroupChkPublish.Checked Then

                Select Case cmbPublishingOption.SelectedItem
                    Case LoadResource(813724)
                        _comodFiles.GlobalSettings.Roster.Publish = modEnums.enmRosterPublishOptions.PORTAL_ONLY
                    Case LoadResource(813736), LoadResource(813754)
                        _comodFiles.GlobalSettings.Roster.Publish = modEnums.enmRosterPublishOptions.SMS
                    Case Else
                        _comodFiles.GlobalSettings.Roster.Publish = modEnums.enmRosterPublishOptions.EMAIL
                End Select

            Else

                _comodFiles.GlobalSettings.Roster.Publish = modEnums.enmRosterPublishOptions.NO_PUBLISH

            End If

        End With

        ' The local options are read before the assignments below and written back at the end.
        ' Reading after the changes would let the read overwrite them.
        _comodSerialise.ReadLocOpts(Me, "", "")

        _comodFiles.LocOpts.Roster.UseDeptColors = chkUseRoleColors.Checked
        _comodFiles.LocOpts.Roster.DisableBGImage = modCommonFunctions.IsChecked(chkDisableBGImage)
        _comodFiles.LocOpts.Roster.PrintTotalHours = modCommonFunctions.IsChecked(chkPrintTotalHours)
        _comodFiles.LocOpts.ShowSurnameLast = radSurnameLast.Checked
        _comodFiles.LocOpts.MinShiftMinutes = CInt(updMinShiftMins.Value)

        ' Unlike the global roster, LocOpts is not recreated. When nothing matches, CompactPrint
        ' keeps the value it already held.
        Select Case cbCompactRosterIncludes.SelectedItem

            Case LoadResource(808682)
                _comodFiles.LocOpts.Roster.CompactPrint = modEnums.enmCompactPrinting.DEPT_ROLE_TIME

            Case StringTable.StringTable.GetMessageText(808736)
                _comodFiles.LocOpts.Roster.CompactPrint = modEnums.enmCompactPrinting.DEPT_TIME

            Case StringTable.StringTable.GetMessageText(808788)
                _comodFiles.LocOpts.Roster.CompactPrint = modEnums.enmCompactPrinting.ROLE_TIME

            Case LoadResource(808828)
                _comodFiles.LocOpts.Roster.CompactPrint = modEnums.enmCompactPrinting.TIME_ONLY

        End Select

        _comodFiles.LocOpts.Roster.ConsolidateShifts = modCommonFunctions.IsChecked(chkConsolidateShifts)
        _comodFiles.LocOpts.Roster.UltraCompactRowsInCompactRoster = modCommonFunctions.IsChecked(chkMoreCompact)
        _comodFiles.LocOpts.Roster.PrintQualifications = chkPrintQualifications.Checked

        ' The same rule applies here: an unmatched selection leaves CompactPrintingColour
        ' unchanged.
        Select Case cbCompactRosterPrinting.SelectedItem

            Case LoadResource(270124)
                _comodFiles.LocOpts.Roster.CompactPrintingColour = modEnums.enmCompactPrintingColour.DEFAULT_COLOUR

            Case LoadResource(808270)
                _comodFiles.LocOpts.Roster.CompactPrintingColour = modEnums.enmCompactPrintingColour.ROLE_COLOUR

            Case StringTable.StringTable.GetMessageText(808298)
                _comodFiles.LocOpts.Roster.CompactPrintingColour = modEnums.enmCompactPrintingColour.DEPT_COLOUR

            Case LoadResource(808338)
                _comodFiles.LocOpts.Roster.CompactPrintingColour = modEnums.enmCompactPrintingColour.QUALIFICATION_COLOUR

        End Select

        ' The local options are written before the global roster settings are converted and saved.
        _comodSerialise.WriteLocOpts(Me)

        ' This fills _convertedSettings from the roster object just built. That object is then
        ' passed, with _originalSettings and the session user name, to the user settings write.
        modAPIUserSettingsv2_0.ConvertFromclGlobalRosterSettings(_convertedSettings, _comodFiles.GlobalSettings.Roster)

        _comodSerialise.WriteUserSettingsAPI2_0(Me,
                                                        WelroDex.Cloud.Session.modSession.Username,
                                                        _originalSettings,
                                                        _convertedSettings,
                                                        True,
                                                        False)

        Close()

    End Sub

    ''' <summary>
    ''' Nothing is read or written on cancel, so the stored settings stay as they were.
    ''' </summary>
    Private Sub CancelClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Close()

    End Sub

    ''' <summary>
    ''' Only F1 is acted on; every other key passes through untouched.
    ''' </summary>
    Private Sub HandleHelpKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Select Case e.KeyCode

            Case Keys.F1

                ' Marking the key handled stops it from being processed further before video
                ' assist starts.
                e.Handled = True
                _comodMain.StartVideoAssist()

        End Select

    End Sub

    ''' <summary>
    ''' Keeps the start-time sort option in the list only while print-by-day is ticked. When ticked
    ''' and the option is missing (index -1), it is appended at the end. The IndexOf check prevents
    ''' a duplicate on repeated calls. When unticked and the option is present, it is removed.
    ''' </summary>
    Private Sub PopulateSortOptions(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim intIndex As Integer

        intIndex = cbSortPrintedRosterBy.Items.IndexOf(LoadResource(619120))

        If chkPrintRosterByDay.Checked Then

            If intIndex = -1 Then cbSortPrintedRosterBy.Items.Add(LoadResource(619120))

        Else

            If Not intIndex = -1 Then

                cbSortPrintedRosterBy.Items.RemoveAt(intIndex)

                ' If the removed option was the one shown, the selection moves to the first item,
                ' so the box never shows a choice that is no longer listed. This needs at least
                ' one item left.
                If cbSortPrintedRosterBy.Text = LoadResource(619120) Then cbSortPrintedRosterBy.SelectedIndex = 0

            End If

        End If

        ' The detailed day-by-day tick is cleared whenever print-by-day is off, so it is never
        ' saved as ticked without it.
        If Not chkPrintRosterByDay.Checked Then chkDetailed.Checked = False

    End Sub

End Class
End Namespace

Namespace WelroDex
    ''' <summary>
    ''' Small form helpers shared by the settings screens.
    ''' </summary>
    Friend Module modCommonFunctions
        ''' <summary>
        ''' Whether a tick box is ticked: a plain check box, or a group check box, which holds its
        ''' tick in its own Checked property.
        ''' </summary>
        Friend Function IsChecked(ByVal box As Control) As Boolean
            ' Any other control type gives False. Nothing also gives False, because TypeOf on
            ' Nothing is False.
            If TypeOf box Is CheckBox Then Return DirectCast(box, CheckBox).Checked
            If TypeOf box Is uctGroupCheck Then Return DirectCast(box, uctGroupCheck).Checked
            Return False
        End Function
    End Module
End Namespace
