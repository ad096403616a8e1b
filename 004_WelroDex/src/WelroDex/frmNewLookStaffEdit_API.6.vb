' Partial form class for editing a staff record: it applies the brand colour theme, shows the
' section panel that matches the side-menu key read through scrMain(False), and locks controls
' when a site works under central control. Each visibility check and LeaveTabIsSelected read that
' same scrMain(False) key, so the menu must exist before they run. RefreshPanelVisibility only
' hands off to ApplyPanelVisibility.
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Partial Public Class frmNewLookStaffEdit_API
    Inherits frmStaffEdit_API

    ''' <summary>
    ''' Colours the form and its named controls first, then walks up to four levels of Controls.
    ''' Because the walk runs afterwards, a named panel found in the first two levels of nesting is
    ''' overwritten with BG.
    ''' </summary>
    Public Sub UpdateBrandTheme()
        Me.BackColor = ModNewLookColours.BG
        Me.ForeColor = ModNewLookColours.FG

        Me.NewTitleBar1.BackColor = ModNewLookColours.REBRAND_BG
        Me.NewTitleBar1.ForeColor = ModNewLookColours.FG

        scrMain.BackColor = ModNewLookColours.BG

        ngrRates.BackColor = ModNewLookColours.BG
        Me.ngrDepartments.BackColor = ModNewLookColours.REBRAND_BG

        ngrAllowDeduct.BackgroundColor = ModNewLookColours.BG

        Me.pnlAloGrid.BackColor = ModNewLookColours.REBRAND_BG
        Me.pnlEntGrid.BackColor = ModNewLookColours.BG

        Me.nlvEntitlements.BackColor = ModNewLookColours.BG
        Me.nlbEntitlements.BackColor = ModNewLookColours.REBRAND_BG

        Me.pnlQualifications.BackColor = ModNewLookColours.BG
        Me.ngrQualifications.BackColor = ModNewLookColours.REBRAND_BG
        Me.ngrQualifications.Styles.EmptyArea.BackColor = ModNewLookColours.BG

        Me.nlvAccruals.BackColor = ModNewLookColours.REBRAND_BG
        Me.pnlOnboarding.BackColor = ModNewLookColours.REBRAND_BG
        Me.nlvDocuments.BackColor = ModNewLookColours.REBRAND_BG

        ' Labels at every level reached get BG on FG. Panels at levels one and two get BG, panels
        ' at level three get REBRAND_BG, and only labels are recoloured inside those. Anything
        ' nested deeper is left alone.
        For Each ctl In Me.Controls
            If TypeOf ctl Is Label Then
                ctl.BackColor = ModNewLookColours.BG
                ctl.ForeColor = ModNewLookColours.FG
            End If
            If TypeOf ctl Is Panel Then
                ctl.BackColor = ModNewLookColours.BG
                For Each c In ctl.Controls
                    If TypeOf c Is Label Then
                        c.BackColor = ModNewLookColours.BG
                        c.ForeColor = ModNewLookColours.FG
                    End If
                    If TypeOf c Is Panel Then
                        c.BackColor = ModNewLookColours.BG
                        For Each d In c.Controls
                            If TypeOf d Is Label Then
                                d.BackColor = ModNewLookColours.BG
                                d.ForeColor = ModNewLookColours.FG
                            End If
                            If TypeOf d Is Panel Then
                                d.BackColor = ModNewLookColours.REBRAND_BG
                                For Each f In d.Controls
                                    If TypeOf f Is Label Then
                                        f.BackColor = ModNewLookColours.BG
                                        f.ForeColor = ModNewLookColours.FG
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns False while scrMain is still Nothing, for example during construction, and whenever
    ''' leave templates are in use. Otherwise it returns True only when the current key is exactly
    ''' "Leave".
    ''' </summary>
    Protected Overrides Function LeaveTabIsSelected() As Boolean
        If scrMain Is Nothing Then Return False
        If _comodFiles.UserSettings.LeaveTemplates.Use Then Return False
        Return scrMain(False) = "Leave"
    End Function

    ''' <summary>
    ''' Event-handler signature, so it can be wired to an event. It copies the form's Text onto the
    ''' custom title bar.
    ''' </summary>
    Private Sub UpdateTitleBarText(ByVal sender As System.Object, ByVal e As System.EventArgs)
        NewTitleBar1.Text = Me.Text
    End Sub

    Private Sub RefreshPanelVisibility()
        ApplyPanelVisibility()
    End Sub

    ' The side-menu keys of the sections that have no literal key in ApplyPanelVisibility.
    Private Const PayrollDetails As String = "Payroll Details"
    Private Const Rostering As String = "Rostering"
    Private Const StaffOptions As String = "Staff Options"
    Private Const Accruals As String = "Accruals"
    Private Const StaffNotes As String = "Staff Notes"
    Private Const Payment As String = "Payment"

    ''' <summary>
    ''' The sixteen panels compare against sixteen distinct keys, so at most one is shown after each
    ''' call. An unrecognised key hides them all. The keys "pnlOverrides" and "nlpSuper" must match
    ''' the menu entries exactly as written.
    ''' </summary>
    Private Sub ApplyPanelVisibility()
        pnlPayroll.Visible = scrMain(False) = PayrollDetails
        Me.pnlRates2.Visible = scrMain(False) = "Rates"
        Me.pnlStores.Visible = scrMain(False) = "Stores"
        Me.pnlRostering.Visible = scrMain(False) = Rostering
        Me.pnlOptions.Visible = scrMain(False) = StaffOptions
        Me.pnlQualifications.Visible = scrMain(False) = "Qualifications"
        pnlAccruals.Visible = scrMain(False) = Accruals
        Me.pnlLeave.Visible = scrMain(False) = "Leave"
        ' On every switch to "Leave", the template week selector returns to its first entry.
        If scrMain(False) = "Leave" Then
            Me.ncoTemplateWeek.SelectedIndex = 0
        End If
        pnlOverrides.Visible = scrMain(False) = "pnlOverrides"
        Me.pnlOther.Visible = scrMain(False) = "Other"
        Me.pnlOnboarding.Visible = scrMain(False) = "Onboarding"
        Me.pnlLocations.Visible = scrMain(False) = "Locations"

        Me.nlpStaffNotes.Visible = scrMain(False) = StaffNotes
        Me.nlpTaxation.Visible = scrMain(False) = "Taxation"
        Me.nlpSuperannuation.Visible = scrMain(False) = "nlpSuper"
        Me.nlpPayment.Visible = scrMain(False) = Payment
    End Sub

    ''' <summary>
    ''' Only the start date follows the accruals flag. Every other listed control except the two
    ''' hours check boxes is switched off unconditionally, and nothing here switches it back on.
    ''' </summary>
    Protected Overrides Sub DisableControlsUnavailableAtSiteUnderCentral(ByVal AccrualsMaintainedAtSite As Boolean)
        Me.ndtStartDate.Enabled = AccrualsMaintainedAtSite
        Me.ntbPayrollCode.Enabled = False
        Me.ntbFirstName.Enabled = False
        Me.ntbSurname.Enabled = False
        Me.ndtDOB.Enabled = False
        Me.ncoGender.Enabled = False
        Me.ngcTerminate.Enabled = False
        Me.ncoPayGroup.Enabled = False
        Me.pnlPayLevel.Enabled = False
        Me.ncoPayLevel.Enabled = False
        Me.ncoPayLevelAutoAdjust.Enabled = False
        Me.ndtPayLevelAutoAdjust.Enabled = False
        Me.nlvEntitlements.Enabled = False
        Me.ngrAllowDeduct.Enabled = False
        ' Enabled unless payroll is centralised at a bureau other than this location. For example,
        ' CentralisedPayrollBureau = True with ThisLocationIsPayrollBureau = False gives Not True
        ' OrElse False, which is False, so the box is disabled.
        Me.nckManualHours.Enabled = Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau
        Me.nckOverrideHours.Enabled = Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau
        Me.nckNotToPayroll.Enabled = False
        Me.nckHideOnPayrollReports.Enabled = False
        Me.nckContractor.Enabled = False
    End Sub

End Class
End Namespace
