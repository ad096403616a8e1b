' Builds and drives a leave-entry form for staff. LoadStaff fills the staff combo from the current
' staff list, filtered by the pay-group roles that allow booking, by department, and by leave
' inside StartDate to EndDate. OnFormShown prepares the grid, theming and pay period, then fixes
' the staff selection and template button. OnStaffSelected applies the pending leave of the
' previously shown staff before switching to the new one and refreshing days, grid and accruals.
' IsBusy and IsDirty gate that switch, and the local-options helpers round-trip one stored
' setting.
Namespace WelroDex
Partial Public Class frmLeaveSpecific
    Inherits System.Windows.Forms.Form

    ' Repeats StaffCode of frmLeaveSpecific.vb (line 16), the copy that is built.
#If False Then
    Public Property StaffCode As String
#End If

    ''' <summary>
    ''' Code of the staff whose leave is on screen; OnStaffSelected applies pending leave against it
    ''' before replacing it with the new selection.
    ''' </summary>
    Private SelectedStaffCode As String

    ''' <summary>
    ''' Rebuilds cboStaff. Initialising detaches the selection handler while loading;
    ''' ChangeFromCboDepts stops the department combo from being moved to match a staff member.
    ''' </summary>
    Public Overloads Sub LoadStaff(Optional ByVal Initialising As Boolean = False, Optional ByVal ChangeFromCboDepts As Boolean = False)

        Dim GroupsForUser As List(Of String)
        Dim CurrDept As String
        Dim iRole As Integer
        Dim iGroup As Integer
        Dim iOrder As Integer
        Dim iLeave As Integer
        Dim OnLeave As Boolean
        Dim PassesDept As Boolean
        Dim DeptName As String

        ' Detached so that setting SelectedIndex to 0 during the first load does not run
        ' OnStaffSelected.
        If Initialising Then
            RemoveHandler cboStaff.SelectedIndexChanged, AddressOf OnStaffSelected
        End If

        GroupsForUser = New List(Of String)
        RoleNames.Clear()

        ' Only roles with AllowBook contribute their names and their applicable groups; each group
        ' is stored once.
        For iRole = 0 To PayGroup.Roles.Count - 1
            If PayGroup.Roles(iRole).AllowBook Then
                RoleNames.Add(PayGroup.Roles(iRole).Name)
                For iGroup = 0 To PayGroup.Roles(iRole).ApplicGroups.Count - 1
                    If Not GroupsForUser.Contains(PayGroup.Roles(iRole).ApplicGroups(iGroup)) Then
                        GroupsForUser.Add(PayGroup.Roles(iRole).ApplicGroups(iGroup))
                    End If
                Next
            End If
        Next

        cboStaff.Clear()
        ' The staff list is sorted before the loop, so entries are added to the combo in that
        ' order.
        App.RosterHelpers.CurrentStaff.Sort(True, False)

        CurrDept = CStr(cboDepts.SelectedKey)

        For iOrder = 0 To App.RosterHelpers.CurrentStaff.Count - 1
            OnLeave = False
            DeptName = App.RosterHelpers.CurrentStaff(iOrder).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False)

            ' An empty StaffCode lists every staff member; otherwise only the matching code
            ' passes.
            If StaffCode = "" OrElse App.RosterHelpers.CurrentStaff(iOrder).Code = StaffCode Then

                For iLeave = 0 To LeaveDates.Count - 1
                    ' True when a leave entry for this staff starts on or after StartDate and its
                    ' ReadLeaveDate is on or before EndDate. The loop stops at the first match, so
                    ' the lookup suffix is appended once.
                    OnLeave = LeaveDates(iLeave).getDateOfLeave >= StartDate And ReadLeaveDate(LeaveDates(iLeave)) <= EndDate And LeaveDates(iLeave).getStaffCode = App.RosterHelpers.CurrentStaff(iOrder).Code
                    If OnLeave Then
                        DeptName &= CStr(GetLookupValue(771206))
                        Exit For
                    End If
                Next

                ' Staff on leave in the range are kept even when their pay group is outside the
                ' bookable groups.
                If GroupsForUser.Contains(App.RosterHelpers.CurrentStaff(iOrder).PayGroup) OrElse OnLeave Then
                    PassesDept = True

                    ' Unless CurrDept equals the lookup value 773976, staff must belong to
                    ' CurrDept for the session user.
                    If CurrDept <> CStr(GetLookupValue(773976)) Then
                        PassesDept = RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(iOrder).Code).Contains(CurrDept)
                        ' Outside a department-combo change, a non-matching staff member moves the
                        ' combo to their first department. CurrDept is updated, so later staff are
                        ' tested against that department.
                        If Not PassesDept And Not ChangeFromCboDepts Then
                            cboDepts.SelectByKey(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(iOrder).Code), False, False)
                            CurrDept = CStr(cboDepts.SelectedKey)
                            PassesDept = True
                        End If
                    End If

                    ' Terminated staff are listed only when on leave in the range; their display
                    ' text gets the message-16318 prefix.
                    If PassesDept And (OnLeave Or Not App.RosterHelpers.CurrentStaff(iOrder).IsTerminated) Then
                        cboStaff.Add(DeptName, CStr(IIf(App.RosterHelpers.CurrentStaff(iOrder).IsTerminated, StringTable.StringTable.GetMessageText(16318) & DeptName, DeptName)), App.RosterHelpers.CurrentStaff(iOrder).Code, False)
                    End If
                End If
            End If
        Next

        ' Selects the first entry, or clears the text when no staff qualified.
        If cboStaff.Count > 0 Then
            cboStaff.SelectedIndex = 0
        Else
            cboStaff.Text = ""
        End If

        If Initialising Then
            AddHandler cboStaff.SelectedIndexChanged, AddressOf OnStaffSelected
        End If

    End Sub

    Private Sub OnStaffSelected(sender As Object)

        Dim LeaveTemplate As List(Of clStaffExt.clShiftTemplate)

        ' Does nothing while busy or when IsDirty is false.
        If IsBusy Then
            Exit Sub
        End If

        If Not IsDirty Then
            Exit Sub
        End If

        If cboStaff.SelectedIndex >= 0 Then

            ' Runs before SelectedStaffCode is reassigned, so pending leave is applied to the
            ' staff being left, not the one just chosen.
            ApplyLeaveDates(SelectedStaffCode, False, -1)

            RefreshAllDays()

            RefreshLeaveGrid()

            SelectedStaffCode = CStr(cboStaff.KeyValue(cboStaff.SelectedIndex))

            ShowAccruals(False)

            LeaveTemplate = New List(Of clStaffExt.clShiftTemplate)

            If _comodFiles.SiteSettings.LeaveTemplate.Use Then
                LeaveTemplate = App.RosterHelpers.BuildShiftTemplates(SelectedStaffCode)
            Else
                LeaveTemplate = RosterRules2.StaffRosterHelpers.GetStaffShiftTemplates(SelectedStaffCode)
            End If
            ' The template button shows only when a non-empty template list has at least one
            ' split.
            btnAddFromTemplate.Visible = If(LeaveTemplate IsNot Nothing AndAlso LeaveTemplate.Count > 0, HasTemplateSplits(SelectedStaffCode, LeaveTemplate), False)

            If btnAddFromTemplate.Visible Then
                ' Templates are offered automatically only when this staff has no leave between
                ' StartDate and EndDate.
                If Not LeaveDates.getLeaveFromStaffAndDate(SelectedStaffCode, StartDate, EndDate).Count > 0 Then
                    ShowLeaveTemplate(sender, Nothing)
                End If
            End If

        End If

    End Sub

    Private Sub frmLeaveSpecific_Closed(sender As Object, e As FormClosedEventArgs)

    End Sub

    Private Sub frmLeaveSpecific_Shown(sender As Object, e As EventArgs)

        ' Skipped in the designer. HasUnsavedChanges takes the EnableManualTime value here, before
        ' OnFormShown sets that setting to False.
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            InitialiseForm()
            HasUnsavedChanges = _comodFiles.GlobalSettings.Roster.EnableManualTime
        End If

    End Sub

    Private Sub OnScrollBarMouseDown(sender As Object, e As MouseEventArgs)

        If e.Delta < 0 Then
            If Me.vscMain.Value < (CInt(Me.vscMain.Maximum) - 18) Then Me.vscMain.Value += 1
        Else
            If Me.vscMain.Value > 0 Then Me.vscMain.Value -= 1
        End If

    End Sub

    Private Sub OnFormShown(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim frm As Form
        Dim iDay As Integer
        Dim LeaveTemplateList As List(Of clStaffExt.clShiftTemplate)
        Dim StaffTemplateList As List(Of clStaffExt.clShiftTemplate)

        ' Panel1 is hidden while a capture is in progress.
        Me.Panel1.Visible = Not AppSettings.ControlHelpers.CaptureInProgress

        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If

        ' A close requested before the form showed is honoured here, before any setup.
        If CloseRequested Then
            Close()
            Exit Sub
        End If

        _comodFiles.GlobalSettings.Roster.EnableManualTime = False

        LastPayDate = GetCurrentDateValue()
        ' Adds 13 days for fortnightly timesheets and 6 otherwise. Starting from day 0, the period
        ' ends on day 13 (14 days) or day 6 (7 days).
        Me.LastPayDate = LastPayDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))

        InitGrid()

        PaintFormStrips()

        frm = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)

        ' Each date row is themed by the rule result for the date held in its label's Tag.
        For iDay = 0 To DateLabels.Length - 1
            ApplyRowTheme(iDay, TestDateRule(CDate(DateLabels(iDay).Tag)))
        Next

        ' Cleared before the staff handling below, because OnStaffSelected exits while IsBusy is
        ' set.
        IsBusy = False

        ' With no preset staff code, the template button follows whichever staff the combo
        ' currently selects.
        If mStaffCode = "" Then
            LeaveTemplateList = New List(Of clStaffExt.clShiftTemplate)

            If _comodFiles.SiteSettings.LeaveTemplate.Use Then
                LeaveTemplateList = App.RosterHelpers.BuildShiftTemplates(CStr(cboStaff.SelectedKey))
            Else
                LeaveTemplateList = RosterRules2.StaffRosterHelpers.GetStaffShiftTemplates(CStr(cboStaff.SelectedKey))
            End If
            btnAddFromTemplate.Visible = If(LeaveTemplateList IsNot Nothing AndAlso LeaveTemplateList.Count > 0, HasTemplateSplits(CStr(cboStaff.SelectedKey), LeaveTemplateList), False)
        Else
            StaffTemplateList = New List(Of clStaffExt.clShiftTemplate)

            If _comodFiles.SiteSettings.LeaveTemplate.Use Then
                StaffTemplateList = App.RosterHelpers.BuildShiftTemplates(mStaffCode)
            Else
                StaffTemplateList = RosterRules2.StaffRosterHelpers.GetStaffShiftTemplates(mStaffCode)
            End If

            ' The combo is moved to the preset staff without raising events. OnStaffSelected is
            ' then called directly so that staff's data loads.
            cboStaff.SelectByKey(mStaffCode, False, False)

            btnAddFromTemplate.Visible = If(StaffTemplateList IsNot Nothing AndAlso StaffTemplateList.Count > 0, HasTemplateSplits(mStaffCode, StaffTemplateList), False)

            OnStaffSelected(cboStaff)
        End If

        Me.lblLastPay.Text = FormatDateTime(LastPayDate, Microsoft.VisualBasic.DateFormat.GeneralDate)

    End Sub

    ''' <summary>
    ''' Returns True as soon as any day of any template has one or more splits. An empty list
    ''' returns False; callers check for Nothing before calling.
    ''' </summary>
    Public Function HasTemplateSplits(Scode As String, LeaveTemplate As List(Of clStaffExt.clShiftTemplate)) As Boolean
        Dim iShift As Integer
        Dim iDay As Integer

        If LeaveTemplate.Count > 0 Then
            For iShift = 0 To LeaveTemplate.Count - 1
                For iDay = 0 To LeaveTemplate(iShift).Days.Count - 1
                    If LeaveTemplate(iShift).Days(iDay).Splits.Count > 0 Then
                        Return True
                    End If
                Next
            Next
        End If

        Return False

    End Function

    ''' <summary>
    ''' Y is used as the label width and the top is fixed at 5. Head chooses a height of 22;
    ''' otherwise the height is 44.
    ''' </summary>
    Private Sub AddHeaderLabel(ByVal Caption As String, ByVal Align As System.Drawing.ContentAlignment, ByVal X As Integer, ByVal Y As Integer, ByVal Head As Boolean)

        Dim lc As Label

        lc = New Label
        lc.Parent = GetLeavePanel(Me)

        lc.Text = Caption
        lc.TextAlign = Align
        lc.Font = New Font(lc.Font, FontStyle.Bold)

        If Head Then
            lc.SetBounds(X, 5, Y, 22)
        Else
            lc.SetBounds(X, 5, Y, 44)
        End If

    End Sub

    Private Function GetLastInsertMinutes() As Integer
        ' Re-reads the local options first, so the stored value is returned rather than a cached
        ' one.
        _comodSerialise.ReadLocOpts(Me, "", "")
        Return _comodFiles.LocOpts.LastInsertIntoShiftMinutes
    End Function

    Private Sub SetLastInsertMinutes(ByVal Minutes As Integer)
        ' Reads, changes one field and writes back, so the other local options keep their stored
        ' values.
        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.LastInsertIntoShiftMinutes = Minutes
        _comodSerialise.WriteLocOpts(Me)
    End Sub

End Class
End Namespace
