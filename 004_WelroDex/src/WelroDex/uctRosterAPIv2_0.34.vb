' Roster view control logic that sizes the staff panel, reacts to the ratio checkbox and the
' child-count and notes inputs, refreshes the main form's alert button and repairs the departments
' set on shift splits. FixSplitDepartment starts the repair. It skips rosters that started too
' long ago and hands off to RemoveSplitDept when departments are off or none exist. Otherwise it
' runs UpdateSplitDept over every day and shift of mRoster. The handlers share the current roster,
' the local options in _comodFiles.LocOpts and the Changed event. The child-count and ratio
' handlers both finish with UpdateStaffPerHour so the staff figures follow the edit.
Imports ObsaTo.Core

Namespace WelroDex
Partial Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl
    Implements frmStaffSelect_API.iParent, RosterForms.RosterForm.ILeaveView, RosterDayPicker.DayPickerForm.IDayCopyTarget, ReportLibrary.DayRosterForm.IRosterCopier

    ' Repeats Changed and UpdateAlerts of uctRosterAPIv2_0.vb (lines 36 and 44), the copies that are built.
#If False Then
    Public Event Changed As RosterForms.RosterForm.ILeaveView.ChangedHandler Implements RosterForms.RosterForm.ILeaveView.Changed
    Public Event UpdateAlerts As RosterForms.RosterForm.ILeaveView.UpdateAlertsHandler Implements RosterForms.RosterForm.ILeaveView.UpdateAlerts
#End If

    ''' <summary>
    ''' Height starts at one staff strip plus one pixel, adds one strip for each department the user
    ''' may see, and adds 30 more when ratios are shown. Example: three departments, all visible,
    ''' with ratios on, gives 4 × STAFF_STRIP_HEIGHT + 31.
    ''' </summary>
    Private Function setPnlHeight() As Integer
        Dim iHeight As Integer

        Dim sCurrentDepartmentStaffView As String

        iHeight = STAFF_STRIP_HEIGHT + 1

        For Each d As clGarviDexSettings.clDepartment In _comodFiles.Depts.Items
            sCurrentDepartmentStaffView = d.Name
            ' With restriction on, an admin counts every department and any other user counts only
            ' those in their AccessibleDepartments list.
            If _comodFiles.Access.RestrictDepartments Then
                If _comodFiles.Access.IsAdmin() OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(sCurrentDepartmentStaffView) Then
                    iHeight += STAFF_STRIP_HEIGHT
                End If
            Else
                iHeight += STAFF_STRIP_HEIGHT
            End If
        Next

        If _comodFiles.GarviDex.ShowRatios Then
            iHeight += 30
        End If

        Return iHeight
    End Function

    Protected Sub chkShowRatio_CheckedChanged(sender As Object, e As EventArgs)
        ' Ignores the event while the control is still being set up, so set-up never writes
        ' options.
        If mbInitialised = False Then Exit Sub

        ' Options are re-read just before the change and written straight after, so only this flag
        ' is altered on top of whatever is current.
        ReadLocOpts(Me.ParentForm, "", "")

        _comodFiles.LocOpts.Roster.SetRatio = chkShowRatio.Checked

        WriteLocOpts(Me.ParentForm)

        UpdateStaffPerHour()

        ' The label changes only when the staff-per-hour display is on; the saved setting and the
        ' staff-per-hour update happen either way.
        If _comodFiles.LocOpts.ShowStaffPerHour = False Then Exit Sub

        If chkShowRatio.Checked Then
            lblStaff.Text = "Ratio"
        Else
            lblStaff.Text = "Staff"
        End If
    End Sub

    Private Sub updChildrenPerDay_TextChanged(sender As Object, e As EventArgs) Handles updChildrenPerDay.TextChanged
        ' The edited day is the roster start plus the selected day index, and DateValue keeps only
        ' its date part for the lookup in mRoster.Days.
        Dim dt As Date = App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())
        dt = DateValue(dt)
        'value entered in this field should be stored in baby roster property.
        'and the baby roster property will be displayed in this field

        Dim i As Integer = mRoster.Days(dt).DepartmentInfo(If(msNewDepartmentFilter.Count > 0, msNewDepartmentFilter(0), "")).ChildCount
        ' Counts are kept per department: the first entry of the department filter, or the empty
        ' name when no filter is set. The old value is read first so Changed fires only when the
        ' number actually differs, not on every text event.
        mRoster.Days(dt).DepartmentInfo(If(msNewDepartmentFilter.Count > 0, msNewDepartmentFilter(0), "")).ChildCount = updChildrenPerDay.Value
        If i <> updChildrenPerDay.Value Then
            RaiseEvent Changed()
        End If

        UpdateStaffPerHour()
    End Sub

    Private Sub txtDailyNotes_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode <> Keys.A Then Exit Sub

        ' Only Ctrl on its own matches, so Ctrl+Shift+A or Ctrl+Alt+A do not select anything.
        Select Case e.Modifiers
            Case Keys.Control
                txtDailyNotes.SelectAll()
        End Select
    End Sub

    ' The alert button's two fonts, made once rather than on every refresh.
    Private Shared ReadOnly moAlertFontBold As New Font("Arial", 8.75F, FontStyle.Bold)
    Private Shared ReadOnly moAlertFontRegular As New Font("Arial", 8.75F, FontStyle.Regular)

    Private Sub UpdateAlertButton()

        ' During a capture the alerts are not computed here. UpdateAlerts passes the same
        ' arguments to its handlers, and the button is left as it is.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            RaiseEvent UpdateAlerts(False, App.RosterHelpers.RosterDate, App.RosterHelpers.RosterType, Nothing, Nothing, mRoster)
            Exit Sub
        End If

        My.Forms.frmMain.Alerts = modAlert.Alert(False, App.RosterHelpers.RosterDate, App.RosterHelpers.RosterType, Nothing, Nothing, mRoster)

        With My.Forms.frmMain
            ' When there are alerts, the button shows the count in bold with an exclamation icon
            ' above the text. Otherwise it goes back to plain centred text with no image. Example:
            ' 3 alerts give "Alerts (3)".
            If .Alerts.Count > 0 Then
                .btnAlerts.Text = "Alerts (" & CStr(.Alerts.Count) & ")"
                .btnAlerts.TextAlign = ContentAlignment.BottomCenter
                .btnAlerts.Font = moAlertFontBold
                .btnAlerts.Image = GetExclamationIcon()
                .btnAlerts.ImageAlign = ContentAlignment.TopCenter
            Else
                .btnAlerts.Text = "Alerts"
                .btnAlerts.Font = moAlertFontRegular
                .btnAlerts.TextAlign = ContentAlignment.MiddleCenter
                .btnAlerts.Image = Nothing
            End If
            ' Refresh repaints the button at once rather than at the next paint.
            .btnAlerts.Refresh()
        End With
    End Sub

    Public Sub FixSplitDepartment() Implements RosterForms.RosterForm.ILeaveView.FixSplitDepartment
        Dim dt As Date

        dt = Now
        Dim bHas14 As Boolean

        bHas14 = _comodFiles.GarviDex.FortnightlyRoster

        ' Rosters that started more than one roster period ago are left alone. Example: a weekly
        ' roster viewed 8 days after its start exits because 8 > 7, but at exactly 7 days it is
        ' still checked. A fortnightly roster allows 14.
        If dt.Date > App.RosterHelpers.RosterDate.AddDays(If(bHas14, 14, 7)) Then Exit Sub

        ' When departments are turned off or none are defined, split departments go to
        ' RemoveSplitDept instead of being checked.
        If _comodFiles.Depts.Use = False Then
            RemoveSplitDept()
            Exit Sub
        End If
        If _comodFiles.Depts.Items.Count <= 0 Then
            RemoveSplitDept()
            Exit Sub
        End If

        UpdateSplitDept()
    End Sub

    Private Sub UpdateSplitDept()
        Dim sErr As String = ""
        Dim iDay As Integer
        Dim iLastDay As Integer

        Dim dt As Date

        Dim iShift As Integer
        Dim sStaffCode As String

        Dim iSplit As Integer
        Dim sCurrent As String

        Dim sNewDepartment As String

        Dim slDepartmentsUserCanSee As List(Of String)

        Dim slDepartmentsToRemove As Generic.SortedList(Of String, String)
        Dim sRemoveFromDepartment As String
        Dim sRemovedDeptErr As String
        Dim sAllRemovedDeptsErr As String

        Dim iNumberOfDepartmentsToRemove As Integer

        Dim iCurrentDepartmentCount As Integer

        Dim rst As Roster

        ' Messages are keyed by department name or staff code, so each problem is reported once
        ' however many splits it touches. SortedList also puts the final message in key order.
        slDepartmentsToRemove = New Generic.SortedList(Of String, String)

        rst = mRoster

        iLastDay = rst.Days.Count - 1
        For iDay = 0 To iLastDay
            dt = rst.Days(iDay).Date

            iShift = rst.Days(dt).Shifts.Count - 1
            Do While iShift >= 0

                sStaffCode = rst.Days(dt).Shifts(iShift).StaffCode

                ' On shifts with no staff code, invalid departments are only blanked. On staffed
                ' shifts, the split may instead be moved to the staff member's first department.
                If sStaffCode = "" Then
                    'Splits of shift
                    iNumberOfDepartmentsToRemove = rst.Days(dt).Shifts(iShift).Splits.Count - 1

                    Do While iNumberOfDepartmentsToRemove >= 0
                        sRemoveFromDepartment = rst.Days(dt).Shifts(iShift).Splits(iNumberOfDepartmentsToRemove).Department

                        If sRemoveFromDepartment <> "" Then
                            If _comodFiles.Depts.IsValidDepartment(sRemoveFromDepartment) = False Then
                                rst.Days(dt).Shifts(iShift).Splits(iNumberOfDepartmentsToRemove).Department = ""

                                ' The department is blanked on every affected split, but its
                                ' message is stored only the first time that department is found.
                                If slDepartmentsToRemove.Keys.Contains(sRemoveFromDepartment) = False Then
                                    sRemovedDeptErr = StringTable.StringTable.GetMessageText(1008154) & sRemoveFromDepartment & StringTable.StringTable.GetMessageText(1008182)
                                    slDepartmentsToRemove.Add(sRemoveFromDepartment, sRemovedDeptErr)
                                End If
                            End If
                        End If

                        iNumberOfDepartmentsToRemove -= 1
                    Loop
                Else
                    'Splits of shift
                    iSplit = rst.Days(dt).Shifts(iShift).Splits.Count - 1

                    Do While iSplit >= 0
                        sCurrent = rst.Days(dt).Shifts(iShift).Splits(iSplit).Department

                        slDepartmentsUserCanSee = New List(Of String)
                        ' The split's department goes into the list when it has a name or when
                        ' departments exist. InDepartment then checks the staff member against
                        ' that list.
                        If sCurrent <> "" OrElse _comodFiles.Depts.Items.Count > 0 Then
                            slDepartmentsUserCanSee.Add(sCurrent)
                        End If

                        If _comodMain.InDepartment(sStaffCode, slDepartmentsUserCanSee) = False Then
                            sNewDepartment = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, sStaffCode)

                            ' The new department is used when it is valid, or when the split
                            ' already named a department and none are defined.
                            If _comodFiles.Depts.IsValidDepartment(sNewDepartment) OrElse (sCurrent <> "" AndAlso _comodFiles.Depts.Items.Count = 0) Then
                                rst.Days(dt).Shifts(iShift).Splits(iSplit).Department = sNewDepartment

                                ' Only the first reassignment found for a staff member is
                                ' reported; later splits for the same code change silently.
                                If slDepartmentsToRemove.Keys.Contains(sStaffCode) = False Then
                                    sAllRemovedDeptsErr = CStr(LookupByIndex(1007924)) & App.RosterHelpers.CurrentStaff.FullNameFromCode(sStaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, True, False)

                                    If sNewDepartment = "" Then
                                        sAllRemovedDeptsErr = sAllRemovedDeptsErr & StringTable.StringTable.GetMessageText(1007970)
                                    Else
                                        ' The message names the department the split held, when it
                                        ' had one, and then the department it was moved to.
                                        sAllRemovedDeptsErr = sAllRemovedDeptsErr & StringTable.StringTable.GetMessageText(1008040) & If(slDepartmentsUserCanSee(0) <> "", CStr(LookupByIndex(1008080)) & slDepartmentsUserCanSee(0) & StringTable.StringTable.GetMessageText(1008096), "")
                                        sAllRemovedDeptsErr = sAllRemovedDeptsErr & CStr(LookupByIndex(1008104)) & sNewDepartment & CStr(LookupByIndex(1008116))
                                        slDepartmentsToRemove.Add(sStaffCode, sAllRemovedDeptsErr)
                                    End If
                                End If
                            End If
                        End If

                        iSplit -= 1
                    Loop
                End If

                iShift -= 1
            Loop
        Next

        ' Edits were made through rst, which was set from mRoster, and this local reference is
        ' dropped before the report is built.
        rst = Nothing

        sErr = ""

        iCurrentDepartmentCount = slDepartmentsToRemove.Count - 1
        For i As Integer = 0 To iCurrentDepartmentCount
            ' Each stored message is followed by separator text 4824, in key order.
            sErr = sErr & slDepartmentsToRemove.Values(i) & StringTable.StringTable.GetMessageText(4824)
        Next

        ' No dialog appears when no split was cleared or reassigned.
        If sErr = "" Then Exit Sub

        MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, sErr, MsgBoxStyle.OkOnly, Nothing)
    End Sub

End Class
End Namespace
