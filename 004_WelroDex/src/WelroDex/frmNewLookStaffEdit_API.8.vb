' Adjusts a staff edit form, a partial class built on the base staff form, by overriding its hooks
' and handling control events. It reaches its controls either directly by field or through helper
' accessors. The overrides decide what is visible or editable for accruals, mobile clock-in,
' allowances and entitlements. The event handlers keep the tax file number, fund account and
' pay-split controls in step with their check boxes and selectors. All state lives in the form's
' controls and in the site record the form holds.
Imports ObsaTo
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmNewLookStaffEdit_API
    Inherits WelroDex.frmStaffEdit_API

    ''' <summary>
    ''' The override has no body, so when the base form calls this hook no control is changed.
    ''' </summary>
    Protected Overrides Sub DisableControlsUnavailableToSites()

    End Sub

    Protected Overrides Sub DisableAccrualEditing()

        ' Stores False in the Tag of both accrual list views rather than disabling them; only the
        ' adjust button is actually disabled.
        nlvAccruals.Tag = False

        GetAccrualsListView2(Me).Tag = False

        nbtAdjust.Enabled = False

    End Sub

    Protected Overrides Sub SetMobileAccess(ByVal SportalRec As cls_v2_SiteStaffLink)
        Dim SiteEnabled As Boolean
        Dim OldMobileEnabled As Boolean
        Dim NewMobileEnabled As Boolean

        ' Set the mobile clock in site enabled

        OldMobileEnabled = ngcMobileOld.Checked

        ' Compares against the exact string "Enabled"; any other value counts as a disabled site.
        SiteEnabled = SportalSiteRec.SiteEnabled = "Enabled"

        If SportalSiteRec.SiteEnabled = "Enabled" Then
            ' Takes the mobile setting from the staff link record only when the site is enabled,
            ' so a disabled site always starts from False.
            NewMobileEnabled = CBool(SportalRec.MobileClockinWithApp = "Enabled")
        Else
            NewMobileEnabled = False
        End If

        ' Shows the portal-required note only for a disabled site; the old-mobile branch below can
        ' show it again for an enabled site.
        GetMobileNewPortalRequiredTextBox(Me).Visible = SportalSiteRec.SiteEnabled <> "Enabled"

        ' Defaults to the new style when the site is enabled and neither style is on. For example,
        ' old unticked, record "Disabled" and site "Enabled" ends up in the True branch.
        If OldMobileEnabled = False AndAlso NewMobileEnabled = False AndAlso SiteEnabled = True Then
            NewMobileEnabled = True
        End If

        Select Case NewMobileEnabled

            Case True

                GetMobileOldGroupBox(Me).Visible = False

                GetMobileNewGroupCheck(Me).Visible = True

                GetMobileOldClientTextBox(Me).Text = ""

            ' Reached only for a disabled site or when the old style is ticked, because of the
            ' default set above.
            Case False

                Select Case OldMobileEnabled
                    Case True

                        GetMobileOldGroupBox(Me).Visible = True

                        ngcMobileNew.Visible = False

                        ' Overrides the earlier hide, so an enabled site with the old style still
                        ' shows the portal note, with the email button disabled.
                        If SiteEnabled Then
                            GetMobileNewPortalRequiredTextBox(Me).Visible = True
                            GetMobileNewSendEmailButton(Me).Enabled = False
                        End If

                    ' Both styles off here means the site is disabled.
                    Case False

                        ngcMobileOld.Visible = False

                        GetMobileNewGroupCheck(Me).Visible = True

                        GetMobileOldClientTextBox(Me).Text = ""

                End Select

        End Select

    End Sub

    Protected Overrides Sub HideAllowances()

        GetAloGridPanel(Me).Visible = False

        nlbAllow.Visible = False

        GetAllowDeductGroupBox(Me).Visible = False

    End Sub

    Protected Overrides Sub SetEntitlementVisibility(ByVal Visible As Boolean)

        If Visible = False Then

            GetEntGridPanel(Me).Visible = False
            nlbEntitlements.Visible = False

            GetEntitlementsListView2(Me).Visible = False

            ' Moves the allowance panel into the place the hidden entitlement panel took, closing
            ' the gap.
            GetAloGridPanel(Me).Left = GetEntGridPanel(Me).Left

            GetAllowDeductGroupBox(Me).AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

        Else

            pnlEntGrid.Visible = True

            ' Places the allowance panel relative to the rates panel width; with a width of 900
            ' its Left becomes 647.
            GetAloGridPanel(Me).Left = GetRates2Panel(Me).Width - 253

            GetAloGridPanel(Me).Visible = True

            GetEntitlementsLabel(Me).Visible = True

            nlvEntitlements.Visible = True

            GetEntitlementsListView2(Me).AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)

            GetAllowDeductGroupBox(Me).AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

        End If

    End Sub


    Private Sub OnResizeEntitlementColumns(sender As Object, e As System.EventArgs)

        GetRatesGrid3(Me).ResizeColumn(50, 0)

        GetRatesGrid3(Me).ResizeColumn(35, 1)

        nlvEntitlements.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)

        GetAllowDeductGroupBox(Me).AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

        ' AutoSize is turned off first so the fixed width of 150 is kept.
        GetDobDate(Me).AutoSize = False

        ndtDOB.Width = 150

    End Sub
    Private Sub OnNoTFNCheckedChanged(sender As Object, e As System.EventArgs)

        ' The TFN box is read-only while no-TFN is ticked. Ticking it also clears the number;
        ' unticking leaves the box empty but editable.
        txtTFN.ReadOnly = Me.chkNoTFN.Checked

        If GetNoTfnCheck(Me).Checked = False Then Exit Sub

        GetTfnTextBox(Me).Text = ""

    End Sub
    Private Sub OnTfnStatusChanged(sender As Object, e As System.EventArgs)

        Dim Visible As Boolean

        ' The advised date label and picker are shown only when this one status is selected.
        Visible = GetNoTfnReasonBox(Me).SelectedValue = TFNStatus.Employee_has_advised_application_or_enquiry_is_lodged

        lblNoTFNAdvised.Visible = Visible
        dtpNoTFNAdvised.Visible = Visible

    End Sub

    Private Sub OnAccountTypeChanged(sender As Object, e As System.EventArgs)

        ' The checkbox switches between bank details and a member number, and sets the labels for
        ' each mode.
        GetBankDetailsPanel(Me).Visible = ReadSmsCheckbox(Me).Checked

        ReadMemberNoLabel(Me).Visible = Not ReadSmsCheckbox(Me).Checked
        ReadMemberNo(Me).Visible = Not ReadSmsCheckbox(Me).Checked

        If ReadSmsCheckbox(Me).Checked = False Then

            ReadFundUsIorEsaLabel(Me).Text = "Fund"
            lblAccountName.Text = ""

        Else
            lblFundUSIorESA.Text = "USI"
            ReadAccountNameLabel(Me).Text = "~"

        End If

    End Sub

    ''' <summary>
    ''' All three split events route to one refresh, so every change rebuilds the whole split layout
    ''' from the current values.
    ''' </summary>
    Private Sub OnSplitSettingsChanged(sender As Object, e As System.EventArgs)

        RefreshSplitControls()

    End Sub

    Private Sub OnSplitValueChanged(sender As Object, e As System.EventArgs)

        RefreshSplitControls()

    End Sub

    Private Sub OnSplitCheckChanged(sender As Object, e As System.EventArgs)

        RefreshSplitControls()

    End Sub

    Private Sub RefreshSplitControls()

        Dim medChildren As Decimal

        pnlSplit_0.Visible = chkSplit.Checked

        GetSplitPanel1(Me).Visible = chkSplit.Checked

        ' The split count decides which rows show. With a count of 2 the second row and its
        ' up-down appear, and the third stays hidden.
        ReadSplitPanel2(Me).Visible = GetSplitCheckBox(Me).Checked AndAlso ReadUpdSplit(Me).Value > Decimal.One

        GetSplitPanel3(Me).Visible = GetSplitCheckBox(Me).Checked AndAlso GetNumericValue2(ReadUpdSplit(Me)) > 2

        GetSplitUpDown1(Me).Visible = chkSplit.Checked AndAlso ReadUpdSplit(Me).Value > Decimal.One
        updSplit_2.Visible = GetSplitCheckBox(Me).Checked AndAlso GetNumericValue2(ReadUpdSplit(Me)) > 2

        ReadDollarsLabel0(Me).Visible = Not ReadSplitByPercentCheck(Me).Checked

        ' In percent mode, a dollar label for a later row still shows when the count equals that
        ' row's number.
        ReadDollarsLabel1(Me).Visible = (ReadSplitByPercentCheck(Me).Checked = False OrElse GetNumericValue2(ReadUpdSplit(Me)) = 1)
        ReadDollarsLabel2(Me).Visible = (chkSplitByPercent.Checked = False OrElse GetNumericValue2(ReadUpdSplit(Me)) = 2)

        lblPercent_0.Visible = chkSplitByPercent.Checked

        ReadPercentLabel1(Me).Visible = ReadSplitByPercentCheck(Me).Checked AndAlso ReadUpdSplit(Me).Value > 1

        ReadPercentLabel2(Me).Visible = (chkSplitByPercent.Checked AndAlso ReadUpdSplit(Me).Value > 2)

        ' Percent mode allows whole numbers up to 99, and dollar mode allows two decimals up to
        ' 100000. A lower Maximum pulls any larger existing value down to 99.
        If chkSplitByPercent.Checked Then

            GetSplitUpDown0(Me).DecimalPlaces = 0
            GetSplitUpDown1(Me).DecimalPlaces = 0
            updSplit_2.DecimalPlaces = 0

            GetSplitUpDown0(Me).Maximum = 99
            updSplit_1.Maximum = 99
            updSplit_2.Maximum = 99

        Else

            updSplit_0.DecimalPlaces = 2
            GetSplitUpDown1(Me).DecimalPlaces = 2
            updSplit_2.DecimalPlaces = 2

            updSplit_0.Maximum = 100000
            GetSplitUpDown1(Me).Maximum = 100000
            GetSplitUpDown2(Me).Maximum = 100000

        End If

        medChildren = GetNumericValue2(ReadUpdSplit(Me))

        ' Counts outside 1 to 3 leave the label texts as they were.
        Select Case medChildren
            Case 1
                ReadDollarsLabel1(Me).Text = ""

            Case 2
                lblDollars_1.Text = "$"
                ReadDollarsLabel2(Me).Text = ""

            Case 3
                ReadDollarsLabel1(Me).Text = "$"
                lblDollars_2.Text = "$"

        End Select

    End Sub


End Class
End Namespace
