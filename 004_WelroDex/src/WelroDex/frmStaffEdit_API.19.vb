' Handlers for the staff edit form covering emailing a staff member, turning mobile clock-on
' access on or off, opening app store pages, keeping the end-of-day hide options consistent, and
' handing over to the onboarding editor. The mobile handler writes generated credentials into the
' mobile text fields, and the email and onboarding handlers call ValidateStaffEntry or SaveInfo
' first and stop or skip their dialog when these fail.
Imports ObsaTo.Core
Imports MessageDialogs
Imports Helpers2
Imports AppSettings

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents txtEmail As System.Windows.Forms.TextBox
    Protected WithEvents chkMobile As uctGroupCheck
    ''' <summary>
    ''' Filled with a fresh GUID string when the new mobile app box is ticked, and cleared when it
    ''' is unticked for a matching original password.
    ''' </summary>
    Protected WithEvents txtMobilePassword As System.Windows.Forms.TextBox

    Private Sub SendStaffEmail(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Nothing is prompted or sent unless the current entry passes the form's validation.
        If Not ValidateStaffEntry() Then
            Exit Sub
        End If

        _comodSerialise.ReadLocOpts(Me, "", "")

        ' A null saved sender address becomes an empty string so that Trim and the check below
        ' never see Nothing.
        Dim sTo As String = If(_comodFiles.LocOpts.MyEmailAddress, "")

        ' The user is prompted only when the saved sender address is blank or invalid, and a
        ' prompted address is saved only after it passes the check, so a bad entry is never
        ' persisted.
        If Trim(sTo) = "" OrElse _comodMain.CheckEmailAddress(sTo, False) = False Then
            sTo = SkinModule.PromptInput(StringTable.StringTable.GetMessageText(426152), StringTable.StringTable.GetMessageText(426296), "")
            If _comodMain.CheckEmailAddress(sTo, False) = False Then
                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(426348), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
            _comodFiles.LocOpts.MyEmailAddress = sTo
            _comodSerialise.WriteLocOpts(Me)
        End If

        Dim e2email As String = txtEmail.Text

        ' The recipient prompt starts with the staff email, and the user may edit or replace it.
        e2email = SkinModule.PromptInput(StringTable.StringTable.GetMessageText(426394), StringTable.StringTable.GetMessageText(426538), e2email)

        If _comodMain.CheckEmailAddress(e2email, False) = False Then
            MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(426348), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim sCompany As String
        ' The business name wins, and the registration line is the fallback only when the name is
        ' empty.
        If _comodFiles.UserSettings.BusinessName = "" Then
            sCompany = _comodFiles.GarviDex.RegLine1
        Else
            sCompany = _comodFiles.UserSettings.BusinessName
        End If

        ' The parts are joined with no separators.
        Dim sBody As String = txtFirstName.Text & sCompany & txtEmail.Text

        ' The subject reuses the message text that titles the recipient prompt.
        Dim msg As New EmailMessage(sTo, e2email, StringTable.StringTable.GetMessageText(426538), sBody, "", "", "", False)

        Dim frm As New frmSendEmail(msg)
        frm.ShowDialog(Me)

        ' Confirmation shows only when the send form reports exactly one message sent, and the
        ' form is disposed either way.
        If frm.retMessagesSent = 1 Then
            MessageBoxCompat.ShowMessage(Me, "Your email has been sent to " & e2email & StringTable.StringTable.GetMessageText(17374), MsgBoxStyle.OkOnly, Nothing)
        End If
        frm.Dispose()

    End Sub

    Public Sub emailaddrchanged(ByVal sender As Object, ByVal e As EventArgs)

        ' Late-bound read of the sender's Text, so any control with a Text property can raise
        ' this.
        txtMobileUsername.Text = CStr(sender.Text)

    End Sub

    Public Sub ChkNewMobileAppCheckChange(ByVal sender As Object, ByVal e As EventArgs) Handles chkNewMobileApp.CheckedChanged

        ' Both handlers are detached while the boxes are cleared, so clearing them cannot re-enter
        ' this method and show the message again.
        If Not _comodFiles.GarviDex.EnableMobileApp Then
            RemoveHandler chkMobile.CheckedChanged, AddressOf ChkNewMobileAppCheckChange
            RemoveHandler chkNewMobileApp.CheckedChanged, AddressOf ChkNewMobileAppCheckChange
            chkMobile(False) = False
            chkNewMobileApp(False) = False
            MessageBoxCompat.ShowMessage(Me, "Your BridaTo administrator has not enabled the option to allow staff to clock on and off with their mobile phone.", MsgBoxStyle.OkOnly, StringTable.StringTable.GetMessageText(143256))
            AddHandler chkMobile.CheckedChanged, AddressOf ChkNewMobileAppCheckChange
            AddHandler chkNewMobileApp.CheckedChanged, AddressOf ChkNewMobileAppCheckChange
            Exit Sub
        End If

        Dim strMess As String = ""

        If sender Is chkMobile Then

            ' The box has already changed, so an unchecked state here means the user is removing
            ' mobile access.
            Dim isUnchecking As Boolean = Not chkMobile(False)
            Dim siteMatch As Boolean = (modSportal.SportalSiteRec.SiteEnabled = StringTable.StringTable.GetMessageText(12138))

            If siteMatch And isUnchecking Then
                strMess = StringTable.StringTable.GetMessageText(430516)
                strMess &= StringTable.StringTable.GetMessageText(430650)
                strMess &= StringTable.StringTable.GetMessageText(430766)
                strMess &= StringTable.StringTable.GetMessageText(430874)
                ' Yes accepts the removal and No puts the tick back. If the tick comes back and
                ' the event is raised again, the box is checked, so the handler does nothing more.
                If MessageBoxCompat.ShowMessage(Me, strMess, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, StringTable.StringTable.GetMessageText(430930)) = DialogResult.Yes Then
                    Exit Sub
                End If
                sender.Checked = True
                Exit Sub
            ElseIf isUnchecking Then
                If Not siteMatch Then
                    strMess = StringTable.StringTable.GetMessageText(430962)
                    strMess &= StringTable.StringTable.GetMessageText(430650)
                    strMess &= StringTable.StringTable.GetMessageText(431096)
                    strMess &= StringTable.StringTable.GetMessageText(431284)
                    strMess &= StringTable.StringTable.GetMessageText(431402)
                    ' Any answer other than Yes restores the tick, and Yes explicitly leaves it
                    ' off.
                    If MessageBoxCompat.ShowMessage(Me, strMess, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, StringTable.StringTable.GetMessageText(430930)) <> DialogResult.Yes Then
                        sender.Checked = True
                        Exit Sub
                    End If
                    sender.Checked = False
                End If
            End If

        ElseIf sender Is chkNewMobileApp Then

            Dim isChecked As Boolean = chkNewMobileApp(False)
            Dim siteMatch As Boolean = (modSportal.SportalSiteRec.SiteEnabled = StringTable.StringTable.GetMessageText(12138))

            If isChecked Then

                If txtEmail.Text = "" Then
                    MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(431458), MsgBoxStyle.OkOnly, Nothing)
                    chkNewMobileApp(False) = False
                    Exit Sub
                Else
                    txtMobileClient.Text = StringTable.StringTable.GetMessageText(420246)
                    txtMobileUsername.Text = LCase(txtEmail.Text)
                    txtMobilePassword.Text = Guid.NewGuid.ToString
                End If

                ' This runs only after the email check above has passed, so it shows at most one
                ' message for the same click.
                If Not siteMatch Then
                    strMess = StringTable.StringTable.GetMessageText(431634)
                    strMess &= StringTable.StringTable.GetMessageText(431284)
                    MessageBoxCompat.ShowMessage(Me, strMess, MsgBoxStyle.Exclamation, Nothing)
                    sender.Checked = False
                    Exit Sub
                End If

                ' The tick is taken back if the filled-in entry then fails validation.
                If Not ValidateStaffEntry() Then
                    sender.Checked = False
                End If

            ElseIf mOrig.MobileClockPassword IsNot Nothing AndAlso mOrig.MobileClockPassword.EndsWith(StringTable.StringTable.GetMessageText(420228)) Then
                txtMobilePassword.Text = ""
                txtMobileUsername.Text = ""
            End If

        End If

    End Sub

    Public Sub GotoAppStore(ByVal sender As Object, ByVal e As EventArgs)

        ' A click on pbapple opens one store page, and a click on any other sender opens the
        ' other.
        If sender Is pbapple Then
            Try
                ' Errors from starting the browser are swallowed, so a failed launch shows nothing
                ' to the user.
                Process.Start("https://itunes.apple.com/us/app/bridato-mobile-time-clock/idAPP_STORE_ID?ls=1&mt=8")
            Catch ex As Exception

            End Try
        Else
            Try
                Process.Start("https://play.google.com/store/apps/details?id=ANDROID_PACKAGE_ID&feature=related_apps")
            Catch ex As Exception

            End Try
        End If
    End Sub

    Public Sub appstoremouseover(ByVal sender As Object, ByVal e As EventArgs)
        ' The hand cursor marks the store images as clickable until mouse leave restores the
        ' default.
        Me.Cursor = ControlHelpers.GetHandCursor()
    End Sub

    Public Sub appstoremouseleave(ByVal sender As Object, ByVal e As EventArgs) Handles pbapple.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub UncheckConflictingHideOption(ByVal sender As Object, ByVal e As EventArgs)

        ' When both end-of-day options are ticked, this handler clears the hide option, leaving
        ' always-show in place.
        If chkHideOnEndOfDay.Checked Then
            If chkAlwaysShowOnEndOfDay.Checked Then
                chkHideOnEndOfDay.Checked = False
            End If
        End If

    End Sub

    Private Sub chkHideOnEndOfDay_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkHideOnEndOfDay.CheckedChanged

        ' Here the hide option wins instead, and always-show is cleared.
        If chkHideOnEndOfDay.Checked Then
            If chkAlwaysShowOnEndOfDay.Checked Then
                chkAlwaysShowOnEndOfDay.Checked = False
            End If
        End If

        ' Hiding at end of day forces and locks the timesheet hide, and unticking only unlocks it
        ' without clearing it.
        If chkHideOnEndOfDay.Checked Then
            chkHideOnTimesheet.Checked = True
            chkHideOnTimesheet.Enabled = False
        Else
            chkHideOnTimesheet.Enabled = True
        End If

    End Sub

    Private Sub ValidateEmailEntry(ByVal sender As Object, ByVal e As EventArgs)

        ' An empty email is allowed, and only a non-empty value that fails the onboarding check
        ' triggers the error and returns focus.
        If txtEmail.Text <> "" Then
            If Not ValidateOnboardingValue(txtEmail.Text) Then
                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(424558), MsgBoxStyle.Critical, StringTable.StringTable.GetMessageText(424738))
                txtEmail.Focus()
            End If
        End If

    End Sub

    Private Sub OpenOnboardingStaffEditor(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The buttons are disabled so they cannot be pressed again during the save and the modal
        ' editor, and they are re-enabled afterwards whether or not the save succeeded.
        btnOk.Enabled = False
        btnCancel.Enabled = False
        btnEditOnboard.Enabled = False

        ' The onboarding editor opens only after a successful save, with PendingStaffItem as the
        ' staff record to edit.
        If SaveInfo() Then

            Dim frm As New frmOnboardingStaffManagement(frmOnboardingStaffManagement.eFormEntryMode.FromStaffEdit, frmOnboardingStaffManagement.eEditmodes.Editing_Staff, PendingStaffItem)

            Call SetStartPosition(frm, FormStartPosition.CenterParent)
            Call SetOwnerEX(frm, Me)
            frm.chkDoNotSendToCentral.Enabled = True
            frm.pnlReview.Visible = False
            SkinModule.SkinFormAndFitScreen(frm, True)
            frm.ShowDialog(Me)
            frm.Dispose()

        End If

        btnOk.Enabled = True
        btnCancel.Enabled = True
        btnEditOnboard.Enabled = True

    End Sub

End Class
End Namespace
