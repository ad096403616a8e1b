' Holds the payroll settings form's handlers for unlinking API accounts, storing MYOB credentials
' and switching between department and role mapping. Most credential handlers write a textbox
' value into one of two stores: the global local options (_comodFiles.LocOpts) when
' StorePayrollCredentialsGlobally is set, or otherwise the MYOB part of mMappings. Those handlers
' only write while IsInitializing is True. The department and role checkbox handlers share the
' visibility rules for cboJobType and chkPrompt, and each re-checks the other box so both are
' never left unchecked.
Imports WelroDex.Cloud.Session
Imports WelroDex.modEnums

Namespace WelroDex
Partial Public Class frmSettingsDB
    Inherits System.Windows.Forms.Form

    Private Sub HandleUnlinkApiClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only these four formats have an unlink path; any other mPayrollFormat does nothing. A
        ' confirmation message appears only when the unlink call returns True.
        Select Case mPayrollFormat
            Case enmPayrollFormat.RECKON_ONE, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                If OAuthUtilsv2_0.modAPIOAuthv2_0.UnlinkFromReckon(Me, msSiteNameToUseForAuthThroughAPI, True, False) Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookUpById(395060)), MsgBoxStyle.OkOnly, Nothing)
                End If
            Case enmPayrollFormat.XERO_WEB_AUTH_ONCE
                ' Xero is unlinked by Username, while the Reckon, MYOB and iPayroll branches pass
                ' msSiteNameToUseForAuthThroughAPI.
                If OAuthUtilsv2_0.modAPIOAuthv2_0.UnlinkFromXero(Me, Username, True, False) Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(394932), MsgBoxStyle.OkOnly, Nothing)
                End If
            Case enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                If OAuthUtilsv2_0.modAPIOAuthv2_0.UnlinkFromMYOB(Me, msSiteNameToUseForAuthThroughAPI, True, False) Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookUpById(384322)), MsgBoxStyle.OkOnly, Nothing)
                End If
            Case enmPayrollFormat.IPAYROLL
                If OAuthUtilsv2_0.modAPIOAuthv2_0.UnlinkFromIPayroll(Me, msSiteNameToUseForAuthThroughAPI, True, False) Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookUpById(395192)), MsgBoxStyle.OkOnly, Nothing)
                End If
        End Select
    End Sub


    Private Sub SaveMyobEmailSetting(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMyMYOBEmail.TextChanged
        If Not IsInitializing Then Exit Sub
        ' When credentials are not stored globally and mMappings is Nothing, the edit is not
        ' stored anywhere.
        If _comodFiles.LocOpts.StorePayrollCredentialsGlobally Then
            _comodFiles.LocOpts.LocalPayrollMyMYOBEmail = txtMyMYOBEmail.Text
        ElseIf mMappings IsNot Nothing Then
            ' Update MYOB settings object if one has been created
            mMappings.MYOB.MyMYOBEmail = Me.txtMyMYOBEmail.Text
        End If
    End Sub

    Private Sub SaveMyobPasswordSetting(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not IsInitializing Then Exit Sub
        If _comodFiles.LocOpts.StorePayrollCredentialsGlobally Then
            _comodFiles.LocOpts.LocalPayrollMyMYOBPassword = txtMyMYOBPassword.Text
        ElseIf mMappings IsNot Nothing Then
            ' Update MYOB settings object if one has been created
            mMappings.MYOB.MyMYOBPassword = Me.txtMyMYOBPassword.Text
        End If
    End Sub

    Private Sub LoadMyobRemoteAddress(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The address always goes to mMappings, whatever the global credentials setting is.
        If Not IsInitializing Then Exit Sub
        ' Update MYOB settings object if one has been created
        If mMappings IsNot Nothing Then
            mMappings.MYOB.RemoteIPAddress = Me.txtMYOBIP.Text
        End If
    End Sub

    Private Sub SaveMyobPassword(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not IsInitializing Then Exit Sub
        If _comodFiles.LocOpts.StorePayrollCredentialsGlobally Then
            _comodFiles.LocOpts.LocalPayrollPassword = txtPassword.Text
        ElseIf mMappings IsNot Nothing Then
            ' Update MYOB settings object if one has been created
            mMappings.MYOB.Password = Me.txtPassword.Text
        End If
    End Sub

    Private Sub SaveMyobUserId(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not IsInitializing Then Exit Sub
        If _comodFiles.LocOpts.StorePayrollCredentialsGlobally Then
            _comodFiles.LocOpts.LocalPayrollUserID = txtUserID.Text
        ElseIf mMappings IsNot Nothing Then
            ' Update MYOB settings object if one has been created
            mMappings.MYOB.UserID = Me.txtUserID.Text
        End If
    End Sub

    Private Sub LoadMyobUserId(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Update MYOB settings object if one has been created
        If IsInitializing AndAlso mMappings IsNot Nothing Then
            ' Stores the IP text only when the uctGroupCheck returned by GetMyobIpGroup gives True
            ' for the index False; otherwise it stores an empty string.
            mMappings.MYOB.RemoteIPAddress = If(CType(GetMyobIpGroup(Me), uctGroupCheck)(False), Me.txtMYOBIP.Text, "")
        End If
    End Sub

    Private Sub SaveAllMyobCredentials(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStoreCredentialsGlobally.CheckedChanged
        If Not IsInitializing Then Exit Sub

        ' Follows the checkbox's new state rather than the LocOpts flag, copying all four current
        ' textbox values into whichever store now applies. The previous store keeps its old
        ' values.
        If chkStoreCredentialsGlobally.Checked Then
            _comodFiles.LocOpts.LocalPayrollMyMYOBEmail = txtMyMYOBEmail.Text
            _comodFiles.LocOpts.LocalPayrollMyMYOBPassword = txtMyMYOBPassword.Text
            _comodFiles.LocOpts.LocalPayrollUserID = txtUserID.Text
            _comodFiles.LocOpts.LocalPayrollPassword = txtPassword.Text
        ElseIf mMappings IsNot Nothing Then
            mMappings.MYOB.MyMYOBEmail = Me.txtMyMYOBEmail.Text
            mMappings.MYOB.MyMYOBPassword = Me.txtMyMYOBPassword.Text
            mMappings.MYOB.UserID = Me.txtUserID.Text
            mMappings.MYOB.Password = txtPassword.Text
        End If

    End Sub

    Private Sub UpdateRoleAndDepartmentControls(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkByRole.CheckedChanged
        ' cboJobType shows only when both department and role are ticked. For the two Reckon
        ' hosted formats, chkPrompt is shown exactly when cboJobType is hidden.
        If chkByDepartment.Checked AndAlso chkByRole.Checked Then
            cboJobType.Visible = True
            Select Case mPayrollFormat
                Case enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    chkPrompt.Visible = False
            End Select
        Else
            cboJobType.Visible = False
            Select Case mPayrollFormat
                Case enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    chkPrompt.Visible = True
            End Select
        End If
        ' Keeps at least one box ticked. Setting chkByDepartment.Checked raises its own
        ' CheckedChanged handler, which runs the same visibility rules again. For example,
        ' unticking role while department is unticked ticks department, and cboJobType stays
        ' hidden.
        If Not chkByRole.Checked AndAlso Not chkByDepartment.Checked Then
            chkByDepartment.Checked = True
        End If
    End Sub

    Private Sub UpdatePayrollFormatVisibility(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkByDepartment.CheckedChanged
        ' Mirrors UpdateRoleAndDepartmentControls with the two checkboxes swapped, so the
        ' visibility rules must be changed in both handlers together.
        If chkByDepartment.Checked AndAlso chkByRole.Checked Then
            cboJobType.Visible = True
            Select Case mPayrollFormat
                Case enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    chkPrompt.Visible = False
            End Select
        Else
            cboJobType.Visible = False
            Select Case mPayrollFormat
                Case enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    chkPrompt.Visible = True
            End Select
        End If
        If Not chkByDepartment.Checked AndAlso Not chkByRole.Checked Then
            chkByRole.Checked = True
        End If
    End Sub

    Private Sub cboPayrollEndPoint_SelectedIndexChanged_1(ByVal sender As System.Object, _
                                                          ByVal e As System.EventArgs)

        ' Only MYOB_ADVANCED_API reacts to an endpoint change, and mMappings must already be set
        ' here or reading MYOB fails.
        If mPayrollFormat = enmPayrollFormat.MYOB_ADVANCED_API Then
            ' When the text matches message 156234, both checkboxes are shown so department and
            ' role can be combined. Otherwise the radio buttons are shown instead.
            If CType(sender, ComboBox).Text = StringTable.StringTable.GetMessageText(156234) Then
                chkByDepartment.Visible = True
                chkByRole.Visible = True
                radByDepartment.Visible = False
                radByRole.Visible = False
                ' Setting these Checked values can raise the checkbox handlers, which may hide
                ' cboJobType. The following line runs after them, so cboJobType ends up visible.
                chkByDepartment.Checked = mMappings.MYOB.ByDepartment
                chkByRole.Checked = mMappings.MYOB.ByRole
                cboJobType.Visible = True
            Else
                chkByDepartment.Visible = False
                chkByRole.Visible = False
                radByDepartment.Visible = True
                radByRole.Visible = True
                cboJobType.Visible = False
                ' cboJobType is hidden before the radio buttons are loaded from the same
                ' ByDepartment and ByRole values.
                radByDepartment.Checked = mMappings.MYOB.ByDepartment
                radByRole.Checked = mMappings.MYOB.ByRole
            End If
        End If
    End Sub

End Class
End Namespace
