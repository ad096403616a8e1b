' Drives the portal setup wizard's tab navigation and builds its review summary from the choices
' made on earlier tabs. ShowSiteInfoConfirmation reads the radio buttons, check boxes and text
' fields of whichever setup mode is chosen, then fills summary labels and shows or hides summary
' panels. The navigation handlers clear _activeTab, call ShowCounts when leaving the review tab,
' and change tabs only when okToChangeActiveIndex returns True. Changing the setup mode sets
' whether the workday length can be edited, then calls SetTabView and HideShowTabEmailDetails.
Namespace WelroDex
Partial Public Class frmPortalSetup
    Inherits Form

#Region "tabView"
    ''' <summary>
    ''' Starts by hiding ten summary panels, so each later block only has to show the ones that
    ''' apply. Advanced and Express modes have separate radio buttons for rosters, leave and
    ''' unavailability, so most conditions pair a radio with the mode that owns it.
    ''' </summary>
    Public Sub ShowSiteInfoConfirmation()
        ' Skips the summary logic in the designer, where control state is not meaningful.
        If DesignMode Then
            Return
        End If
        pnlViewRoster.Visible = False
        pnlDelegates.Visible = False
        pnlViewRstrNRelease.Visible = False
        pnlAllow.Visible = False
        pnlEmailAdminLeave.Visible = False
        pnlSend.Visible = False
        pnlAllowStaff.Visible = False
        pnlEmailReceive.Visible = False
        pnlViewCompleteRoster.Visible = False
        pnlOverlap.Visible = False
        If rdAdvanced.Checked Then
            lblSetupType.Text = LookupResourceString(704898)
        Else
            lblSetupType.Text = StringResources2.StringTable.GetMessageText(704952)
        End If
        lblSite.Text = txtSiteName.Text
        lblWorkdayLength.Text = txtworkdaylength.Text & LookupResourceString(738016)
        lblStartofworkday.Text = txtstartofworkday.Value.ToString(StringResources2.StringTable.GetMessageText(67500)) & StringResources2.StringTable.GetMessageText(738036)
        ' With no time zone selected the label is cleared instead of calling ToString on Nothing.
        If cmbTimzezones.SelectedItem Is Nothing Then
            lblTimzezones.Text = ""
        Else
            lblTimzezones.Text = cmbTimzezones.SelectedItem.ToString
        End If
        lblViewUnpublished.Text = ""
        ' The roster row is shown in both branches; only the Yes/No text differs. A Yes radio
        ' counts only for its own mode: rd_Yes_Roster checked while Express is selected still
        ' gives "No".
        If (rd_Yes_Roster.Checked And rdAdvanced.Checked) Or (rdExp_YesRosters.Checked And rdExpress.Checked) Then
            pnlViewRoster.Visible = True
            lbl_Yes_Roster.Text = "Yes"
            If chkViewCompleteRoster.Checked Or chkViewUnpublished.Checked Then
                If chkViewCompleteRoster.Checked Then
                    pnlViewCompleteRoster.Visible = True
                End If
                ' The unpublished-roster row applies only in Advanced mode. Otherwise the
                ' back-date leave panel is hidden here, but the leave block below can show it
                ' again.
                If chkViewUnpublished.Checked And rdAdvanced.Checked Then
                    lblViewUnpublished.Text = "Yes"
                    pnlViewRstrNRelease.Visible = True
                Else
                    lblViewUnpublished.Text = ""
                    pnlBackDateLeave.Visible = False
                End If
            End If
        Else
            pnlViewRoster.Visible = True
            lbl_Yes_Roster.Text = "No"
        End If

        ' Any Yes choice for leave or unavailability, from either mode, shows the allow panel.
        If rdExp_YesLeave.Checked OrElse rd_Yes_Allowleave.Checked Or rd_Yes_Unavailability.Checked Then
            lblViewUnpublished.Text = ""
            pnlAllow.Visible = True
        Else
            pnlAllow.Visible = False
        End If

        ' Only the Advanced leave option shows the staff leave details and the admin email row.
        If rd_Yes_Allowleave.Checked Then
            pnlAllowStaff.Visible = True
            lblEmailAdminLeave.Visible = True
            lblEmailAdminLeaveYesNo.Visible = True
            If chkEmailStaffLeave.Checked Or chkBackDateLeave.Checked Or chkEmailAdminLeave.Checked Or chkAllowLVIntoPubRoster.Checked Then
                If chkAllowLVIntoPubRoster.Checked Then
                    pnlOverlap.Visible = True
                End If
                If chkBackDateLeave.Checked Then
                    pnlBackDateLeave.Visible = True
                End If
            End If
        Else
            lblEmailAdminLeave.Visible = False
            lblEmailAdminLeaveYesNo.Visible = False
        End If

        If rd_Yes_Allowleave.Checked Or rd_Yes_Unavailability.Checked Then
            If chkEmailStaffLeave.Checked Then
                pnlSend.Visible = True
                ' The send label's text depends on which Advanced options are on: leave only,
                ' unavailability only, or both. Each case uses a different resource message.
                If rd_Yes_Allowleave.Checked And Not rd_Yes_Unavailability.Checked Then
                    lblSend.Text = StringResources2.StringTable.GetMessageText(738056)
                    lblSendYesNo.Text = "Yes"
                ElseIf Not rd_Yes_Allowleave.Checked And rd_Yes_Unavailability.Checked Then
                    lblSend.Text = StringResources2.StringTable.GetMessageText(738228)
                    lblSendYesNo.Text = "Yes"
                ElseIf rd_Yes_Allowleave.Checked And rd_Yes_Unavailability.Checked Then
                    lblSend.Text = StringResources2.StringTable.GetMessageText(713130)
                    lblSendYesNo.Text = "Yes"
                End If
            End If
            If chkEmailAdminLeave.Checked Then
                pnlEmailAdminLeave.Visible = True
                pnlEmailReceive.Visible = True
                lblEmailReceiveyesNo.Text = txtAdminEmailsForLeave.Text
                ' Email details are shown in Advanced mode, or in Express mode when departmental
                ' emails are checked.
                If rdAdvanced.Checked Or ChkDeptEmails.Checked Then
                    pnlEmailDetails.Visible = True
                Else
                    pnlEmailDetails.Visible = False
                End If
            End If
        End If

        ' Yes is tested before No. If no unavailability radio in either mode is selected, only the
        ' portal label is cleared, and lblAllowUnavailabilityRequests keeps its earlier text.
        If rd_Yes_Unavailability.Checked Or rdExp_YesAvailability.Checked Then
            lblAllowStaffEnterUnavportal.Text = "Yes"
            lblAllowUnavailabilityRequests.Text = "Yes"
        ElseIf rd_No_Unavailability.Checked Or rdExp_NoAvailability.Checked Then
            lblAllowStaffEnterUnavportal.Text = "No"
            lblAllowUnavailabilityRequests.Text = "No"
        Else
            lblAllowStaffEnterUnavportal.Text = ""
        End If

        ' If no leave radio in either mode is selected, the label keeps its earlier text.
        If rd_Yes_Allowleave.Checked Or rdExp_YesLeave.Checked Then
            lblAllowLeaveBookingRequests.Text = "Yes"
        ElseIf rd_No_Allowleave.Checked Or rdExp_NoLeave.Checked Then
            lblAllowLeaveBookingRequests.Text = "No"
        End If
    End Sub

    Private Sub SelectFirstTab(sender As Object, e As EventArgs) Handles butFirst.Click
        ' Each navigation button clears the remembered tab before okToChangeActiveIndex is
        ' consulted.
        _activeTab = Nothing
        If okToChangeActiveIndex() Then
            tbsPortalSetup.SelectedIndex = 0
        End If
    End Sub

    Private Sub GoToPreviousTab(sender As Object, e As EventArgs) Handles butBack.Click
        _activeTab = Nothing
        If tbsPortalSetup.SelectedTab Is tabReview Then
            ShowCounts()
        End If
        ' And does not short-circuit, so okToChangeActiveIndex runs even on the first tab. The
        ' index check keeps the move from going below 0.
        If okToChangeActiveIndex() And tbsPortalSetup.SelectedIndex > 0 Then
            tbsPortalSetup.SelectedIndex -= 1
        End If
    End Sub

    Private Sub GoToNextTab(sender As Object, e As EventArgs) Handles butNext.Click
        _activeTab = Nothing
        If tbsPortalSetup.SelectedTab Is tabReview Then
            ShowCounts()
        End If
        ' Stops at the last tab. As with Back, okToChangeActiveIndex is evaluated even when no
        ' move is possible.
        If okToChangeActiveIndex() And tbsPortalSetup.SelectedIndex < tbsPortalSetup.TabCount - 1 Then
            tbsPortalSetup.SelectedIndex += 1
        End If
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Close()
    End Sub

    Private Sub GoToLastTab(sender As Object, e As EventArgs) Handles butLast.Click
        _activeTab = Nothing
        ' Close does not return from this method, so the remaining steps still run after it.
        If tbsPortalSetup.SelectedTab Is tabFinished Then
            Close()
        End If
        If tbsPortalSetup.SelectedTab Is tabReview Then
            ShowCounts()
        End If
        If okToChangeActiveIndex() Then
            tbsPortalSetup.SelectedIndex = tbsPortalSetup.TabCount - 1
        End If
    End Sub

    ''' <summary>
    ''' Handles only rdAdvanced.CheckedChanged, which fires both when Advanced becomes checked and
    ''' when it becomes unchecked. The help text is the same in both modes; only whether the workday
    ''' length can be edited differs.
    ''' </summary>
    Private Sub ApplySetupModeVisibility(sender As Object, e As EventArgs) Handles rdAdvanced.CheckedChanged
        If rdExpress.Checked Or rdAdvanced.Checked Then
            pnlBtns.Visible = True
        End If
        If rdAdvanced.Checked Then
            lblHelp.Text = "If you click either Home Based or Departmental setup below you can use the workday length to define your working hours."
            txtworkdaylength.Enabled = True
        ElseIf rdExpress.Checked Then
            lblHelp.Text = "If you click either Home Based or Departmental setup below you can use the workday length to define your working hours."
            txtworkdaylength.Enabled = False
        End If
        pnlSetupDetails.Visible = True
        SetTabView(False)
        HideShowTabEmailDetails()
    End Sub

    Private Sub UpdateAdminAccessVisibility(sender As Object, e As EventArgs)
        ' The admin access section is shown only while the Yes choice is checked.
        Admin_Access_Now_Div.Visible = rd_Yes_Setup_Admin_Now.Checked
    End Sub

    Private Sub UpdateAdminSelectionVisibility(sender As Object, e As EventArgs)
        ' Clears the admin name and email on every change, so values typed for one kind of admin
        ' do not carry over to the other.
        txtAdminstaffname.Text = ""
        txtemailaddressforadmin.Text = ""
        Admin_Selectionlist_Div.Visible = rd_Staffmember_Asadmin.Checked
        Admin_Entry_NonStaff_Div.Visible = rd_NON_Staffmember_Asadmin.Checked
    End Sub

    Private Sub rdExpresTabEmail_Yes_CheckedChanged(sender As Object, e As EventArgs)
        ' The show-complete option is visible only while Express rosters is set to Yes.
        chkexp_showcomplete.Visible = rdExp_YesRosters.Checked
    End Sub

#End Region

End Class
End Namespace
