' Fills the roster settings form from stored user, location, global, site and user-roster settings
' when it loads, all under a waiting overlay that stays up for the whole load. User settings are
' read first, and if that read fails the form closes before anything else is loaded. Location
' options then drive the compact printing, colour and email controls, followed by the global
' roster options, the site rotation and leave templates, and the per-user options. Several choice
' lists are rebuilt on each load. Options that depend on departments or qualifications are hidden
' or reset when none exist, and the reset writes back to the in-memory setting so the shown text
' matches a listed item.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmNewLookSettingsRoster
    Inherits Form

    ''' <summary>
    ''' Populates every roster setting control in one pass. It reads from several settings objects
    ''' but saves nothing itself, apart from the in-memory corrections made when a stored choice has
    ''' no matching list item.
    ''' </summary>
    Private Sub LoadRosterSettingsForm(sender As Object, e As EventArgs)
        ' The Using block disposes the overlay on every exit, including the early Return taken
        ' when the settings read fails.
        Using waitOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            ' The control starts disabled, and nothing later in this method enables it again.
            nchkPubChangesEnabled.Enabled = False

            ' The bureau flag is True only when centralised payroll bureau mode is on and this
            ' location is itself the bureau. It is passed as the last argument of the settings
            ' read.
            Dim thisLocationIsPayrollBureau As Boolean = GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau
            ' A failed read closes the form and stops the load, so no control below is filled from
            ' partial settings.
            If Not ReadUserSettingsAPI2_0(Me, Username, _userSettings, _portalSettings, True, thisLocationIsPayrollBureau) Then
                Close()
                Return
            End If

            PubRosterChangeLoad()
            ' Runs before any of the LocOpts values below are read.
            ReadLocOpts(Me, "", "")

            ncoCompact.Items.Clear()
            ' The department-based compact layouts are offered only when departments are in use
            ' and at least one exists. Otherwise only two items are listed.
            If Depts.Use AndAlso Depts.Items.Count > 0 Then
                ncoCompact.Items.AddRange(New Object() {StringResources2.StringTable.GetMessageText(949736), StringResources2.StringTable.GetMessageText(949796), StringResources2.StringTable.GetMessageText(949852), StringResources2.StringTable.GetMessageText(949896)})
                Select Case LocOpts.Roster.CompactPrint
                    Case enmCompactPrinting.ROLE_TIME
                        ncoCompact.Text = StringResources2.StringTable.GetMessageText(949852)
                    Case enmCompactPrinting.DEPT_TIME
                        ncoCompact.Text = StringResources2.StringTable.GetMessageText(949796)
                    Case enmCompactPrinting.DEPT_ROLE_TIME
                        ncoCompact.Text = StringResources2.StringTable.GetMessageText(949736)
                    Case Else
                        ncoCompact.Text = StringResources2.StringTable.GetMessageText(949896)
                End Select
            Else
                ' Without departments, all three department or role layouts fall back to the
                ' single 949852 text, so a stored DEPT_TIME setting shows the same as ROLE_TIME.
                ncoCompact.Items.AddRange(New Object() {StringResources2.StringTable.GetMessageText(949852), StringResources2.StringTable.GetMessageText(949896)})
                Select Case LocOpts.Roster.CompactPrint
                    Case enmCompactPrinting.ROLE_TIME, enmCompactPrinting.DEPT_TIME, enmCompactPrinting.DEPT_ROLE_TIME
                        ncoCompact.Text = StringResources2.StringTable.GetMessageText(949852)
                    Case Else
                        ncoCompact.Text = StringResources2.StringTable.GetMessageText(949896)
                End Select
            End If

            nckPrintTotalHours.Checked = LocOpts.Roster.PrintTotalHours
            ' The start-and-end-only option is visible only while the compact choice is the 949896
            ' text, which is the same text every unmatched layout falls back to above.
            nckOnlyStartAndEnd.Visible = (ncoCompact.Text = StringResources2.StringTable.GetMessageText(949896))
            nckOnlyStartAndEnd.Checked = LocOpts.Roster.ConsolidateShifts
            nckCompactNames.Checked = LocOpts.Roster.UltraCompactRowsInCompactRoster
            nckQualifications.Checked = LocOpts.Roster.PrintQualifications
            ' The qualifications option is hidden when no qualifications exist, but its checked
            ' state is still loaded from the setting.
            nckQualifications.Visible = (Qualification.Count > 0)

            ncoCompactColours.Items.Clear()
            ' The two base colour items are always present. The department and qualification items
            ' are appended only when that data exists.
            ncoCompactColours.Items.AddRange(New Object() {StringResources2.StringTable.GetMessageText(270124), StringResources2.StringTable.GetMessageText(949920)})
            If Depts.Use AndAlso Depts.Items.Count > 0 Then
                ncoCompactColours.Items.Add(StringResources2.StringTable.GetMessageText(949958))
            ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.DEPT_COLOUR Then
                LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.DEFAULT_COLOUR
            End If
            If Qualification.Count > 0 Then
                ncoCompactColours.Items.Add(StringResources2.StringTable.GetMessageText(950008))
            ElseIf LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.QUALIFICATION_COLOUR Then
                LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.DEFAULT_COLOUR
            End If
            Select Case LocOpts.Roster.CompactPrintingColour
                Case enmCompactPrintingColour.ROLE_COLOUR
                    ncoCompactColours.Text = StringResources2.StringTable.GetMessageText(949920)
                Case enmCompactPrintingColour.DEPT_COLOUR
                    ncoCompactColours.Text = StringResources2.StringTable.GetMessageText(949958)
                Case enmCompactPrintingColour.QUALIFICATION_COLOUR
                    ncoCompactColours.Text = StringResources2.StringTable.GetMessageText(950008)
                Case Else
                    ncoCompactColours.Text = StringResources2.StringTable.GetMessageText(270124)
            End Select

            nckMessage.Checked(False) = LocOpts.Roster.UseEmailText
            Me.ntbMessage.Text = LocOpts.Roster.EmailText
            nckReadReceipt.Checked = LocOpts.Roster.ReadReceipt

            ' When more than one address is stored, every address after the first goes into the CC
            ' box and the first is left out. For example, three addresses give a CC text of the
            ' second and third, joined by the 70308 text.
            If LocOpts.MyEmailAddress <> "" Then
                ' The 21468 text is replaced with the 33868 text before splitting on semicolons.
                Dim emailList As String = LocOpts.MyEmailAddress.Replace(StringResources2.StringTable.GetMessageText(21468), StringResources2.StringTable.GetMessageText(33868))
                If LocOpts.MyEmailAddress.Split(";"c).Length > 1 Then
                    Dim ccList As String = ""
                    ' The loop starts at 1, so the first address is skipped. The separator is
                    ' added only before the second and later entries.
                    For addressIndex As Integer = 1 To emailList.Split(";"c).Length - 1
                        If addressIndex > 1 Then
                            ccList &= StringResources2.StringTable.GetMessageText(70308)
                        End If
                        ccList &= emailList.Split(";"c)(addressIndex).Trim()
                    Next addressIndex
                    ntbCC.Text = ccList
                End If
            End If

            ' Fortnightly rosters get different labels for the week counts and the spread option.
            ' Weekly rosters change only the spread label.
            If GarviDex.FortnightlyRoster Then
                nlbWeeks.Text = StringResources2.StringTable.GetMessageText(407134)
                nlbLeaveWeeks.Text = StringResources2.StringTable.GetMessageText(407134)
                nckSpreadAmount.Text = StringResources2.StringTable.GetMessageText(941932)
            Else
                nckSpreadAmount.Text = StringResources2.StringTable.GetMessageText(950064)
            End If

            'Get the published roster frequency
            Select Case GlobalSettings.Roster.Publish
                ' Each recognised publish method ticks the option and shows its text. Any other
                ' value unticks it and shows the email text as a placeholder.
                Case enmRosterPublishOptions.EMAIL
                    nckPublishRosters.Checked(False) = True
                    ncoPublishRosters.Text = StringResources2.StringTable.GetMessageText(813856)
                Case enmRosterPublishOptions.PORTAL_ONLY
                    nckPublishRosters.Checked(False) = True
                    ncoPublishRosters.Text = StringResources2.StringTable.GetMessageText(813724)
                Case enmRosterPublishOptions.SMS
                    nckPublishRosters.Checked(False) = True
                    ncoPublishRosters.Text = StringResources2.StringTable.GetMessageText(813736)
                Case Else
                    nckPublishRosters.Checked(False) = False
                    ncoPublishRosters.Text = StringResources2.StringTable.GetMessageText(813856)
            End Select

            nckRosterUntilClose.Checked = GlobalSettings.Roster.AllowRosterUntilCloseOrRequired
            nudPcntLoading.Value = CDec(GlobalSettings.Roster.PercentageBudgetLoading)
            ' The loading box is ticked only for a non-zero percentage. The number box still shows
            ' the value even when it is zero.
            nckPcntLoading.Checked(False) = GlobalSettings.Roster.PercentageBudgetLoading <> 0
            nudSpreadAmount.Value = CDec(GlobalSettings.Roster.SpreadAmountAcrossBudgets)
            ' The spread option follows the same rule: ticked only when the amount is non-zero.
            nckSpreadAmount.Checked(False) = GlobalSettings.Roster.SpreadAmountAcrossBudgets <> 0
            nckMaxSplitMins.Checked(False) = GlobalSettings.Roster.EnableAlertForMaxSplitHours
            ' If converting or assigning the stored minutes throws, the box falls back to 300
            ' rather than aborting the load.
            Try
                nudMaxSplitMins.Value = CDec(GlobalSettings.Roster.MaxSplitMinutes)
            Catch ex As Exception
                nudMaxSplitMins.Value = 300
            End Try

            nckExtendedNotes.Checked = GlobalSettings.Roster.ExtendNotes
            nckExcludeUnrosteredSalaried.Checked = GlobalSettings.Roster.NoSalaryCost
            nckSetBudget.Checked(False) = GlobalSettings.Roster.EnableBudgetDollarCheck
            nckBudgetCheckByDepartment.Checked = GlobalSettings.Roster.EnableBudgetDollarCheckByDepartment
            nckEmailChanges.Checked(False) = GlobalSettings.Roster.EmailOnRosterChanges
            ntbEmailChanges.Text = GlobalSettings.Roster.RosterChangeEmails
            ' Without departments, the notes-per-department option is hidden and its checked state
            ' is left untouched.
            If Depts.Use Then
                nckNotesPerDept.Checked = GlobalSettings.Roster.SepNotesByDept
            Else
                nckNotesPerDept.Visible = False
            End If

            nckRotations.Checked(False) = SiteSettings.RotatingRosters.Use
            Try
                ' If the stored start date cannot be assigned, the fallback below is used.
                ndtRotations.Value = SiteSettings.RotatingRosters.StartDate
            Catch ex As Exception
                Dim StartWeekday As Date = Now
                ' Weekday with Monday as the first day returns 1 to 7, so subtracting 1 gives 0
                ' for Monday. The loop steps forward from today until that index equals the
                ' starting weekday index. For example, on a Wednesday (index 2) with a starting
                ' index of 0, it adds 5 days to reach the next Monday, and if today already
                ' matches, no days are added.
                Do While Weekday(StartWeekday, FirstDayOfWeek.Monday) - 1 <> GarviDex.StartingWeekDayIndex
                    StartWeekday = StartWeekday.AddDays(1)
                Loop
                ndtRotations.Value = StartWeekday
            End Try
            Try
                ' An invalid rotation week count falls back to 1.
                nudRotations.Value = CDec(SiteSettings.RotatingRosters.WeekCount)
            Catch ex As Exception
                nudRotations.Value = 1
            End Try

            nckLeaveTemplate.Checked(False) = SiteSettings.LeaveTemplate.Use
            Try
                ndtLeaveBegin.Value = SiteSettings.LeaveTemplate.StartDate
            Catch ex As Exception
                Dim LeaveWeekday As Date = Now
                ' Same search as for the rotation start: the leave template falls back to the
                ' nearest day on or after today that is the roster's starting weekday.
                Do While Weekday(LeaveWeekday, FirstDayOfWeek.Monday) - 1 <> GarviDex.StartingWeekDayIndex
                    LeaveWeekday = LeaveWeekday.AddDays(1)
                Loop
                ndtLeaveBegin.Value = LeaveWeekday
            End Try
            Try
                nudLeaveRotations.Value = CDec(SiteSettings.LeaveTemplate.WeekCount)
            Catch ex As Exception
                nudLeaveRotations.Value = 1
            End Try

            ncoBreaks.Items.Clear()
            ' The three break items are added before the break setting is read further down, so
            ' the text chosen there is already in the list.
            ncoBreaks.Items.AddRange(New Object() {StringResources2.StringTable.GetMessageText(950202), StringResources2.StringTable.GetMessageText(950248), StringResources2.StringTable.GetMessageText(950308)})

            nckPrintDailyNotes.Checked = GlobalSettings.Roster.UseDailyNotes
            nckDayByDay.Checked(False) = GlobalSettings.Roster.PrintRosterByDay
            nchkAllowDailyNote.Checked(False) = GlobalSettings.Roster.AllowDailyNote
            nckDetailed.Checked = GlobalSettings.Roster.DayByDayDetailed

            ' The department print options are shown when rostering by department or when
            ' departments are in use, and only if at least one department exists. Otherwise they
            ' are hidden and unticked, so a stale tick cannot remain on a hidden box.
            If (GarviDex.DepartmentOption = enmDeptOptions.ROSTER_BY_DEPARTMENT OrElse Depts.Use) AndAlso Depts.Items.Count > 0 Then
                nckAllDeptShifts.Visible = True
                nckAllDeptShifts.Checked = GlobalSettings.Roster.PrintAllDepartmentsIfShiftMatches
                nckBreaksInsteadOfDepts.Visible = True
                nckBreaksInsteadOfDepts.Checked = GlobalSettings.Roster.PrintBreaksInsteadOfDepts
                nckDeptsAlpha.Visible = True
                ' The alphabetical box is the inverse of the custom department order flag.
                nckDeptsAlpha.Checked = Not GlobalSettings.Roster.CustomDeptOrder
                nckAllowMultiDepts.Visible = True
                nckAllowMultiDepts.Checked = GlobalSettings.Roster.MultiDepts
            Else
                nckAllDeptShifts.Visible = False
                nckAllDeptShifts.Checked = False
                nckBreaksInsteadOfDepts.Visible = False
                nckBreaksInsteadOfDepts.Checked = False
                nckDeptsAlpha.Visible = False
                nckDeptsAlpha.Checked = False
                nckAllowMultiDepts.Visible = False
                nckAllowMultiDepts.Checked = False
            End If

            nckDailyStaffCount.Checked = GlobalSettings.Roster.PrintDailyCount
            nckPrintAllStaff.Checked = GlobalSettings.Roster.AlwaysPrintAllStaff
            nckNoPrintUnassigned.Checked = GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster

            ' Any break setting other than the two named values shows the 950202 text.
            Dim BreakPrint As enmBreakPrinting = GlobalSettings.Roster.BreakPrint
            If BreakPrint = enmBreakPrinting.PRINT_BREAK_TIMES Then
                ncoBreaks.Text = StringResources2.StringTable.GetMessageText(950248)
            ElseIf BreakPrint = enmBreakPrinting.DO_NOT_PRINT_BREAKS Then
                ncoBreaks.Text = StringResources2.StringTable.GetMessageText(950308)
            Else
                ncoBreaks.Text = StringResources2.StringTable.GetMessageText(950202)
            End If

            ncoSorting.Items.Clear()
            ' The seven base sort items are always listed. The two department sorts are appended
            ' only when departments exist.
            ncoSorting.Items.AddRange(New Object() {StringResources2.StringTable.GetMessageText(245464), StringResources2.StringTable.GetMessageText(25432), StringResources2.StringTable.GetMessageText(807308), StringResources2.StringTable.GetMessageText(807368), StringResources2.StringTable.GetMessageText(807422), StringResources2.StringTable.GetMessageText(807498), StringResources2.StringTable.GetMessageText(807542)})
            If Depts.Use AndAlso Depts.Items.Count > 0 Then
                ncoSorting.Items.Add(StringResources2.StringTable.GetMessageText(807580))
                ncoSorting.Items.Add(StringResources2.StringTable.GetMessageText(807636))
            ElseIf GlobalSettings.Roster.SortPrintedRoster = enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_FIRST_NAME Then
                GlobalSettings.Roster.SortPrintedRoster = enmRosterSortOptions.SORT_BY_FIRST_NAME
            ElseIf GlobalSettings.Roster.SortPrintedRoster = enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_SURNAME Then
                GlobalSettings.Roster.SortPrintedRoster = enmRosterSortOptions.SORT_BY_SURNAME
            End If

            Select Case GlobalSettings.Roster.SortPrintedRoster
                Case enmRosterSortOptions.SORT_BY_SURNAME
                    ncoSorting.Text = StringResources2.StringTable.GetMessageText(25432)
                Case enmRosterSortOptions.SORT_BY_FIRST_NAME
                    ncoSorting.Text = StringResources2.StringTable.GetMessageText(245464)
                Case enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_FIRST_NAME
                    ncoSorting.Text = StringResources2.StringTable.GetMessageText(807308)
                Case enmRosterSortOptions.SORT_BY_PAYROLL_CODE_THEN_SURNAME
                    ncoSorting.Text = StringResources2.StringTable.GetMessageText(807368)
                Case enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_FIRST_NAME
                    ncoSorting.Text = StringResources2.StringTable.GetMessageText(807580)
                Case enmRosterSortOptions.SORT_BY_DEPARTMENT_THEN_SURNAME
                    ncoSorting.Text = StringResources2.StringTable.GetMessageText(807636)
                Case enmRosterSortOptions.SORT_BY_ROLE_THEN_FIRST_NAME
                    ncoSorting.Text = StringResources2.StringTable.GetMessageText(807498)
                Case enmRosterSortOptions.SORT_BY_ROLE_THEN_SURNAME
                    ncoSorting.Text = StringResources2.StringTable.GetMessageText(807542)
                Case enmRosterSortOptions.SORT_BY_START_TIME
                    ' The start-time item is not in the base list. It is added only when it is the
                    ' stored choice, and the IndexOf check keeps it from being added twice.
                    If ncoSorting.Items.IndexOf(StringResources2.StringTable.GetMessageText(619120)) = -1 Then
                        ncoSorting.Items.Add(StringResources2.StringTable.GetMessageText(619120))
                    End If
                    ncoSorting.Text = StringResources2.StringTable.GetMessageText(619120)
                Case enmRosterSortOptions.SORT_BY_ROSTER_BY_EMPLOYEE
                    ncoSorting.Text = StringResources2.StringTable.GetMessageText(807422)
                ' Any unrecognised sort value shows the first-name text.
                Case Else
                    ncoSorting.Text = StringResources2.StringTable.GetMessageText(245464)
            End Select

            nckCustomHeader.Checked(False) = GlobalSettings.Roster.CustomHeader
            ntbCustomHeader.Text = GlobalSettings.Roster.CustomHeaderText
            nckCustomFooter.Checked(False) = GlobalSettings.Roster.PrintTextAtBottom
            Me.ntbCustomFooter.Text = GlobalSettings.Roster.TextToPrintAtBottom
            nckCustomFooterByEmp.Checked(False) = GlobalSettings.Roster.EnableRosterByEmployeeFooter
            Me.ntbCustomFooterByEmp.Text = GlobalSettings.Roster.RosterByEmployeeFooterText
            nckOnlyPrintDaysWithShifts.Checked = GlobalSettings.Roster.OnlyPrintDaysWithShifts
            nlchkRePublishOptional.Checked = RosterRepublishOptional(Username)
            ' The live-roster box is the inverse of the published flag read for this user.
            nlchkUseLiveRosterOnPortal.Checked = Not ReadUsingPublishedFlag(Username)

            'Get the "always check unassigned shifts when editing" option
            nckWarnUnassignedShift.Checked = UserSettings.Roster.CheckUnassignedShifts

            ' The default public holiday role controls are filled only while a debugger is
            ' attached. Otherwise the checkbox is hidden and the role list is left as it is.
            If Debugger.IsAttached Then
                nckEnableDefaultRoleForPH.Checked(False) = UserSettings.Roster.EnableDefaultPHRole.Set

                'Check the Default PH Role combo
                ncbDefaultPHRole.Items.Clear()
                ' The blank first entry lets the list show no role.
                ncbDefaultPHRole.Items.Add("")
                ' The roles come from the pay group in effect at the current time, and are listed
                ' in index order.
                Dim Payroll = CType(Groups.GetPayGroupAt(Now), clGroups.clPayGroup)
                Dim RoleIndex As Integer
                Dim RoleIndexMax As Integer
                RoleIndexMax = Payroll.Roles.Count - 1
                For RoleIndex = 0 To RoleIndexMax
                    ncbDefaultPHRole.Items.Add(Payroll.Roles(RoleIndex).Name)
                Next RoleIndex

                'Get the default PH Role
                If UserSettings.Roster.EnableDefaultPHRole.Value <> "" Then
                    ' A failed selection is ignored, which leaves the blank or previous selection
                    ' in place.
                    Try
                        ncbDefaultPHRole.SelectedItem = UserSettings.Roster.EnableDefaultPHRole.Value
                    Catch ex As Exception
                    End Try
                End If
            Else
                nckEnableDefaultRoleForPH.Visible = False
            End If
        End Using
    End Sub

End Class
End Namespace
