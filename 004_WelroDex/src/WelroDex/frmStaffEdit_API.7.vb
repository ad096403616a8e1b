' Rebuilds the staff edit form whenever the pay group selection changes. It shows or hides the
' casual-loading label, the timesheet-hiding check, the fixed-hours controls, the overtime
' override and the entitlements list according to the chosen group. It then rebuilds the rate grid
' from the group's alternate-rate columns and re-ticks entitlements from the staff record or the
' group defaults. When the group name matches no group, the dependent controls are hidden and the
' accruals tab is removed. Pay level lists are refreshed on every change.
Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents lblCasLoaded As System.Windows.Forms.Label
    Protected WithEvents chkManualHours As uctGroupCheck
    ''' <summary>
    ''' Its Tag carries the HoursTotal whose total is used for the hours box while manual hours are
    ''' ticked.
    ''' </summary>
    Protected WithEvents btnManualHours As System.Windows.Forms.Button

    Private Sub cboPayGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim h As Single
        Dim lGroupNames As List(Of String)
        Dim glEntitlements As List(Of clGroups.clEntitle)
        Dim iCol As Integer
        Dim pCol As clGroups.clColumn
        Dim s As String
        Dim sAltName As String
        Dim bFound As Boolean
        Dim iItem As Integer
        Dim iGroup As Integer
        Dim lvi As ListViewItem
        Dim iRow As Integer

        ' The list stays hidden and not required unless the chosen group turns out to have
        ' entitlements.
        CType(GetEntitlementsListView(Me), Control).Visible = False
        mbEntReq = False

        ' IndexOfGroup returns -1 when the combo text names no group, which selects the Else
        ' branch further down.
        i = mpayUse.IndexOfGroup(cboPayGroup.Text)
        If i <> -1 Then
            lblCasLoaded.Text = StringResources2.StringTable.GetMessageText(420636) & CStr(mpayUse.Groups(i).CasLoad.Percent) & StringResources2.StringTable.GetMessageText(420690)
            ' The percentage text is set even when the label stays hidden; it is shown only when
            ' casual loading is both used and included in the base rate.
            lblCasLoaded.Visible = mpayUse.Groups(i).CasLoad.Use AndAlso mpayUse.Groups(i).CasLoad.InBase

            ' Groups not sent to payroll force the timesheet-hiding check on and lock it.
            If mpayUse.Groups(i).NotToPayroll Then
                SetCheckBoxChecked(GetHideOnTimesheetCheck(Me), True)
                CType(GetHideOnTimesheetCheck(Me), Control).Enabled = False
            Else
                ' Under a centralised payroll bureau, only the bureau location sees this check.
                CType(GetHideOnTimesheetCheck(Me), Control).Visible = Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau
                CType(GetHideOnTimesheetCheck(Me), Control).Enabled = True
            End If

            If mpayUse.Groups(i).UsesFixedHours() Then
                pnlHrsPer.Visible = True
                chkManualHours.Visible = True
                lblHours.Visible = True
                updHours.Visible = True
                mbHrsPerReq = True
                ' With manual hours ticked, the hours box is read-only and shows the total taken
                ' from the button's Tag.
                If chkManualHours(False) Then
                    updHours.Enabled = False
                    updHours.Value = CDec(CType(btnManualHours.Tag, HoursTotal).TotalHours())
                Else
                    ' The box stays editable unless this is a non-bureau site under a central
                    ' bureau that may create staff.
                    updHours.Enabled = Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau OrElse Not _comodFiles.GarviDex.Custom.SiteUnderCentralCanCreateStaff
                    If mpayUse.Groups(i).UsesWeeklySalary() Then
                        lblHours.Text = StringResources2.StringTable.GetMessageText(338540)
                        updHours.Value = CDec(mOrig.FixedHours)
                    ElseIf mpayUse.Groups(i).UsesFortnightlySalary() Then
                        lblHours.Text = StringResources2.StringTable.GetMessageText(338384)
                        updHours.Value = CDec(mOrig.FixedHours)
                    ElseIf _comodFiles.GarviDex.FortnightlyTimesheet Then
                        ' A fortnightly timesheet shows two weeks of the stored weekly figure; for
                        ' example, 38 stored hours display as 76.
                        updHours.Value = CDec(mOrig.FixedHours * 2.0F)
                    Else
                        updHours.Value = CDec(mOrig.FixedHours)
                    End If
                End If
                ConfigureOvertimeOverride(i)
            Else
                pnlHrsPer.Visible = False
                chkManualHours.Visible = False
                lblHours.Visible = False
                updHours.Visible = False
                mbHrsPerReq = False
                ConfigureOvertimeOverride(i)
            End If

            'Update grid
            h = CSng(grdRates(1, 0).Value)
            grdRates.usrRows.Clear()
            PopulateRateGrid(False, StringResources2.StringTable.GetMessageText(143210), StringResources2.StringTable.GetMessageText(143210), h, "", "", False)

            lGroupNames = New List(Of String)

            ' Adds one grid row per alternate base rate that the group uses; several columns
            ' sharing one base rate yield a single row because lGroupNames records the names
            ' already added.
            For iCol = 0 To mpayUse.Columns.Count - 1
                pCol = mpayUse.Columns(iCol)
                If pCol.UseAltRate Then
                    If mpayUse.GroupUsesColumn(mpayUse.Groups(i).Name, pCol.Name, False) Then
                        s = pCol.NameOrAltBaseRate()
                        sAltName = CStr(GetColumnDisplayName(pCol))
                        If Not lGroupNames.Contains(s) Then
                            PopulateRateGrid(mpayUse.GroupUsesColumn(mpayUse.Groups(i).Name, s, True), s, sAltName,
                                StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetAltHourlyRate(mOrig, s, GetCurrentDateTime(), _comodFiles.PayLevels, _comodFiles.GarviDex, _comodFiles.PayLevelAutoAdjust, True, ""),
                                CStr(StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetPayrollCodeForAltHourlyRate(mOrig, s, False)),
                                CStr(If(_comodFiles.GarviDex.RunningParallelPayrolls, StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetPayrollCodeForAltHourlyRate(mOrig, s, True), "")),
                                pCol.MapToMYOB)
                            lGroupNames.Add(s)
                            ' Optional columns are hidden unless a matching name is among the
                            ' ticked items of the entitlements list as it stands at this point,
                            ' before it is rebuilt below.
                            If pCol.IsOpt Then
                                bFound = False
                                For iItem = 0 To CType(GetEntitlementsListView(Me), ListView).CheckedItems.Count - 1
                                    If CType(GetEntitlementsListView(Me), ListView).CheckedItems(iItem).Tag = s Then
                                        bFound = True
                                    End If
                                Next
                                If Not bFound Then
                                    SetRowVisible(GetUsrRowAt(grdRates, grdRates.usrRows.Count - 1), False)
                                End If
                            End If
                        End If
                    End If
                End If
                pCol = Nothing
            Next

            glEntitlements = mpayUse.GroupEntitlements(mpayUse.Groups(i).Name, True)
            If glEntitlements.Count <> 0 Then
                mbEntReq = True
                CType(GetEntitlementsListView(Me), ListView).Items.Clear()
                For iGroup = 0 To glEntitlements.Count - 1
                    lvi = CType(GetEntitlementsListView(Me), ListView).Items.Add(CStr(GetEntitleDisplayName(glEntitlements(iGroup))))
                    lvi.Tag = glEntitlements(iGroup).Name
                    ' When editing, an entitlement is ticked unless the staff record lists it as
                    ' not allowed; a new record takes the group's default instead.
                    If mbForEdit Then
                        lvi.Checked = Not mOrig.NotAllowed.Contains(glEntitlements(iGroup).Name)
                    Else
                        lvi.Checked = glEntitlements(iGroup).DefChecked
                    End If
                    ' Each grid row whose first-cell Tag equals the entitlement name is shown only
                    ' while that entitlement is ticked.
                    For iRow = 0 To grdRates.usrRows.Count - 1
                        If grdRates(0, iRow).Tag = glEntitlements(iGroup).Name Then
                            SetRowVisible(GetUsrRowAt(grdRates, iRow), lvi.Checked)
                        End If
                    Next
                Next
                SetEntitlementVisibility(True)
            Else
                SetEntitlementVisibility(False)
                mbEntReq = False
            End If

            LoadAccruals(True)
            ' The average-weekly-hours panel appears only for groups whose accruals are based on
            ' it.
            CType(GetPnlAvgWeeklyHrs(Me), Control).Visible = mpayUse.Groups(i).AccrualsUseAvgWeeklyHrs()
        Else
            SetEntitlementVisibility(False)
            lblCasLoaded.Visible = False
            pnlHrsPer.Visible = False
            chkManualHours.Visible = False
            lblHours.Visible = False
            updHours.Visible = False
            mbHrsPerReq = False
            ' The accruals tab is removed only if present, so repeated changes to an unknown group
            ' do no harm.
            If CType(GetMainTabControl(Me), TabControl).TabPages.Contains(tabAccruals) Then
                CType(GetMainTabControl(Me), TabControl).TabPages.Remove(tabAccruals)
            End If
        End If

        ' Runs for both known and unknown groups, after the group-dependent controls are set.
        PopulatePayLevelAutoAdjust()
        PopulatePayLevels()
    End Sub

    ''' <summary>
    ''' Sets the overtime override check for the group at index c: its caption, visibility and
    ''' starting tick. It is called from both branches of the fixed-hours test in the pay group
    ''' handler.
    ''' </summary>
    Private Sub ConfigureOvertimeOverride(ByVal c As Integer)
        Dim b As Boolean
        If mpayUse.Groups(c).OT.AllowOverride Then
            b = True
            ' A threshold of -1 counts as unset; the caption follows the first period that is set,
            ' checked in the order weekly, fortnightly or two-weekly, four-weekly, then
            ' eight-weekly.
            If mpayUse.Groups(c).OT.AftMinsWk <> -1 Then
                chkOverride.Text = StringResources2.StringTable.GetMessageText(420726)
            ElseIf mpayUse.Groups(c).OT.AftMinsFN <> -1 OrElse mpayUse.Groups(c).OT.AftMins2Wk <> -1 Then
                chkOverride.Text = StringResources2.StringTable.GetMessageText(410858)
            ElseIf mpayUse.Groups(c).OT.AftMins4Wk <> -1 Then
                chkOverride.Text = StringResources2.StringTable.GetMessageText(420792)
            ElseIf mpayUse.Groups(c).OT.AftMins8Wk <> -1 Then
                chkOverride.Text = StringResources2.StringTable.GetMessageText(420868)
            Else
                ' With override allowed but no threshold set, nothing further is changed here.
                b = False
            End If

            If b Then
                chkOverride.Visible = True
                mbOverrideReq = True
                ' Fixed-hours groups take the starting value from the stored override hours, and
                ' other groups from the stored fixed hours; either way the box is ticked only when
                ' that value is above zero.
                If mpayUse.Groups(c).UsesFixedHours() Then
                    CType(GetUpdHrsBefOT(Me), NumericUpDown).Value = CDec(mOrig.OverrideOvertimeHours)
                    If mOrig.OverrideOvertimeHours > 0.0F Then
                        chkOverride(False) = True
                    End If
                Else
                    CType(GetUpdHrsBefOT(Me), NumericUpDown).Value = CDec(mOrig.FixedHours)
                    If mOrig.FixedHours > 0.0F Then
                        chkOverride(False) = True
                    End If
                End If
            End If
        Else
            ' Groups that do not allow an override hide the check and drop it from the required
            ' fields.
            chkOverride.Visible = False
            mbOverrideReq = False
        End If
    End Sub
End Class
End Namespace
