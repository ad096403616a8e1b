' Adapts the department settings form to the new-look controls and lets site-level clock-on and
' department options be edited. The constructor pairs base-form controls with new-look ones and
' decides whether the import button is shown from the primary payroll format, then from the
' parallel one. When the form is shown, CallShown reads the site settings into the checkboxes
' before running the base logic. WriteSiteSettingsForNewLook copies the checkbox values back and
' sends them to the portal and the user-settings store. Event handlers keep the "required" and
' link controls enabled in step with their parent checkboxes.
Imports API = ObsaTo
Imports AppSettings
Imports MessageDialogs
Imports WelroDex.Cloud.Session.modSession
Imports WelroDex.modEnums
Imports WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0

Namespace WelroDex
Partial Public Class frmNewLookSettingsDepartments_API
    Inherits frmDepartments_API

    Public Sub New()

        MyBase.New()

        ' Set before InitializeControls; only the parallel-payroll branch below sets it back to
        ' True.
        _importAllowed = False

        ' This call is required by the designer.
        InitializeControls()

        Me.nlvDepartments.OverrideNewLookColor = True
        ' Each helper call takes a base-form control first and its new-look counterpart second.
        ControlHelpers.CopyListViewSettings(Me.lvwDepartments, Me.nlvDepartments, True)

        ControlHelpers.ReplaceControl(Me.btnDepartmentDelete, Me.nbtDelete)
        ControlHelpers.ReplaceControl(Me.btnDepartmentEdit, Me.nbtEdit)
        ControlHelpers.ReplaceControl(Me.btnDepartmentCreate, Me.nbtCreate)
        ControlHelpers.ReplaceControl(Me.btnMoveDeptUp, Me.nbtUp)
        ControlHelpers.ReplaceControl(Me.btnMoveDeptDown, Me.nbtDown)
        ControlHelpers.ReplaceControl(Me.btnAddImage, Me.nlbtnAddImage)
        ControlHelpers.ReplaceControl(Me.pnlImage, Me.nlpnlImage)
        ControlHelpers.ReplaceControl(Me.btnRemoveImage, Me.nlbtnRemoveImage)
        ControlHelpers.ReplaceControl(Me.pbDept, Me.nlpbDept)

        ControlHelpers.CopyFlexGridSettings(Me.fgMain, Me.ndgMain, True)

        ControlHelpers.ReplaceControl(Me.btnCancel, Me.nbtCancel)
        ControlHelpers.ReplaceControl(Me.btnOK, Me.nbtDone)

        ' For any format not listed here, the import button keeps its designer visibility. For a
        ' listed one it shows only when both Depts.Use and MYOB.ByDepartment are true.
        Select Case _comodFiles.GarviDex.PayrollFormat
            Case enmPayrollFormat.QUICKBOOKS,
                enmPayrollFormat.VIEWPOINT,
                enmPayrollFormat.RECKON_HOSTED,
                enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, enmPayrollFormat.XERO_API, enmPayrollFormat.XERO_WEB_AUTH_ONCE,
                enmPayrollFormat.MYOB_ADVANCED_API
                nlbtImport.Visible = _comodFiles.Depts.Use AndAlso _comodFiles.GlobalSettings.MYOB.ByDepartment
        End Select

        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            ' The parallel format is consulted only when the primary format left the button
            ' hidden. For example, an unlisted primary with a parallel XERO_API sets
            ' _importAllowed True even if the two flags keep the button hidden.
            If Not nlbtImport.Visible Then
                Select Case _comodFiles.GarviDex.ParallelPayrollFormat
                    Case enmPayrollFormat.QUICKBOOKS,
                        enmPayrollFormat.VIEWPOINT,
                        enmPayrollFormat.RECKON_HOSTED,
                        enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, enmPayrollFormat.XERO_API, enmPayrollFormat.XERO_WEB_AUTH_ONCE,
                        enmPayrollFormat.MYOB_ADVANCED_API
                        nlbtImport.Visible = _comodFiles.Depts.Use AndAlso _comodFiles.GlobalSettings.MYOB.ByDepartment
                        _importAllowed = True
                End Select
            End If
        End If

    End Sub

    Protected Overrides Sub SizeDepartmentColumns()
        ' Sizes the new-look list rather than the base list.
        Call AutoSizeListColumns(Me.nlvDepartments)
    End Sub

    Protected Overrides Sub CallShown()

        ' The overlay is disposed at End Using, including on the early exit below.
        Using waitOverlay As New ControlHelpers.WaitingOverlay(Me)
            ' If reading site settings fails, the form is closed and the base CallShown never
            ' runs.
            If Not _comodSerialise.ReadSiteSettings(Me, True, False, True) Then
                CloseForm4(Me)
                Exit Sub
            End If

            Me.nckPromptDeptAtClockOn.Checked = _comodFiles.SiteSettings.PromptForDeptAtClockon

            ' With ClockRoleDeptMandatory True and NoPromptForClockOnRoleOnDesktop True, this box
            ' is hidden and unchecked. It is enabled only while the prompt box is checked.
            Me.nchkDeptRequiredAtClockin.Enabled = Me.nckPromptDeptAtClockOn.Checked
            Me.nchkDeptRequiredAtClockin.Visible = Not _comodFiles.GarviDex.Custom.NoPromptForClockOnRoleOnDesktop
            Me.nchkDeptRequiredAtClockin.Checked = If(_comodFiles.SiteSettings.ClockRoleDeptMandatory,
                                                   Not _comodFiles.GarviDex.Custom.NoPromptForClockOnRoleOnDesktop,
                                                   False)

            Me.nckShowDeptFilter(False) = _comodFiles.SiteSettings.AllowDeptFilteringInTime
            Me.nckShowClockedInRegardless.Checked = Not _comodFiles.SiteSettings.DisableShowingStaffFromFilter

            ' UseLinkedRoles can be forcibly disabled using a managerial switch
            nckLinkDeptsRoles.Enabled = _comodFiles.GarviDex.DepartmentOption = enmDeptOptions.ALLOW_SETUP_AT_SITE AndAlso
                Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau

            Me.nckLinkDeptsRoles.Checked = _comodFiles.SiteSettings.UseLinkedRoles

            ' Enabled only when linking is allowed and currently switched on;
            ' UpdateLinkButtonState applies the same rule.
            Me.btnLink.Enabled = If(nckLinkDeptsRoles.Enabled, Me.nckLinkDeptsRoles.Checked, False)

            ' Runs after the checkboxes are filled. The image panel is hidden in both branches
            ' after it.
            MyBase.CallShown()

            If _comodFiles.SiteSettings.PromptForDeptAtClockon Then
                Me.nlpnlImage.Visible = False
                Me.nlbtnShowImages.Visible = _comodFiles.GarviDex.Custom.UseDeptImages
            Else
                Me.nlpnlImage.Visible = False
                Me.nlbtnShowImages.Visible = False
            End If
        End Using

    End Sub


    Protected Overrides Sub WriteSiteSettingsForNewLook()

        Dim usSettings As New API.Core.UserSettings
        Dim siteSettings As API.Core.UserSettings

        ' usSettings is captured before any control values are copied in, so it holds the prior
        ' site settings. siteSettings, built below, holds the updated ones.
        ConvertFromclSiteSettings(usSettings, _comodFiles.SiteSettings)
        _comodFiles.SiteSettings.PromptForDeptAtClockon = Me.nckPromptDeptAtClockOn.Checked
        _comodFiles.SiteSettings.AllowDeptFilteringInTime = Me.nckShowDeptFilter(False)
        _comodFiles.SiteSettings.DisableShowingStaffFromFilter = Not Me.nckShowClockedInRegardless.Checked

        ' UseLinkedRoles can be forcibly disabled using a managerial switch
        _comodFiles.SiteSettings.UseLinkedRoles = nckLinkDeptsRoles.Checked

        ' When the prompt box is unchecked, the box is disabled and the stored mandatory value is
        ' left unchanged.
        If Me.nchkDeptRequiredAtClockin.Enabled Then
            _comodFiles.SiteSettings.ClockRoleDeptMandatory = Me.nchkDeptRequiredAtClockin.Checked
        End If

        siteSettings = New API.Core.UserSettings
        ConvertFromclSiteSettings(siteSettings, _comodFiles.SiteSettings)

        ' The portal receives the updated settings before they are written locally.
        SendSiteSettingsToPortal(Username, _comodFiles.SiteSettings)

        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Me, Username, usSettings, siteSettings, True)

    End Sub

    Protected Overrides Sub DisableDepartmentEditing()

        ' Hides the list and every editing button so that departments cannot be changed from this
        ' form.
        Me.nlvDepartments.Visible = False
        Me.nbtDelete.Visible = False
        Me.nbtEdit.Visible = False
        Me.nbtCreate.Visible = False
        Me.nbtUp.Visible = False
        Me.nbtDown.Visible = False
    End Sub

    Private Sub OnRoleClockonPromptChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' When department and role prompts may not both be on, checking the department prompt
        ' while the role prompt is on asks for confirmation, defaulting to No. Yes clears the role
        ' prompt in memory; No unchecks the department box.
        If Not _comodFiles.GarviDex.Custom.AllowDeptandRoleClockon Then
            If Me.nckPromptDeptAtClockOn.Checked Then

                If _comodFiles.SiteSettings.PromptForRoleAtClockon Then

                    If MessageBoxCompat.ShowMessage(Me, "Are you sure you wish to remove role requirement for clock ons", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Yes Then
                        _comodFiles.SiteSettings.PromptForRoleAtClockon = False
                    Else
                        Me.nckPromptDeptAtClockOn.Checked = False
                    End If
                End If
            End If
        End If

        ' Runs on every change, so the required box follows the final state of the prompt box.
        Me.nchkDeptRequiredAtClockin.Enabled = Me.nckPromptDeptAtClockOn.Checked

    End Sub

#Region "Department and role linking"

    Private Sub OpenDeptRoleLinking(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dfLink As frmNewLookDeptRoleLinking = New frmNewLookDeptRoleLinking

        ShowFormDialog(dfLink, Me)
        ' Once set, the updated flag stays set even if a later linking dialog changes nothing.
        mDepartmentsUpdated = mDepartmentsUpdated OrElse dfLink.DeptsModified

    End Sub


    Private Sub UpdateLinkButtonState(ByVal sender As System.Object, ByVal e As System.EventArgs)

        btnLink.Enabled = If(nckLinkDeptsRoles.Enabled, nckLinkDeptsRoles.Checked, False)
    End Sub

#End Region


End Class
End Namespace
