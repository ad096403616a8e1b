' Supports a staff editing form: it keeps rate grid rows in step with ticked entitlements,
' switches the hours box between typed and manually entered hours, validates mobile clock settings
' and emails mobile login details. btnManualHours.Tag holds a HoursTotal that
' RefreshManualHoursState reads and EditManualHours replaces after its dialog. PromptAndSendEmail
' runs ValidateStaffEntry first, so a missing or duplicate mobile username stops the email before
' any prompt appears. The sender address comes from local options and is saved back there when the
' user has to type it.
Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form


    Protected WithEvents txtMobileClient As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Shows or hides each rate grid row whose first-column cell tag equals the checked item's Tag,
    ''' matching the item's check state. Rows with other tags are left as they are.
    ''' </summary>
    Private Sub OnRatesItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles lvwEntitlements.ItemChecked
        Dim rowIndex As Integer
        Dim lastRow As Integer

        ' Subtracting one gives the last zero-based index, so an empty grid yields -1 and the loop
        ' does not run.
        lastRow = DirectCast(GetUsrRows(grdRates), uctGrid.rowAddInfo).Count - 1
        For rowIndex = 0 To lastRow
            If GetCellTag(GetGridValue(grdRates, 0, rowIndex)) = e.Item.Tag Then

                SetRowVisible(GetUsrRowAt(grdRates, rowIndex), e.Item.Checked)

            End If
        Next

    End Sub

    ''' <summary>
    ''' When manual hours is on, the hours box is disabled and shows the total held in the button's
    ''' Tag. When it is off, the box becomes editable and keeps its current value.
    ''' </summary>
    Private Sub RefreshManualHoursState(sender As Object, e As EventArgs)
        SetControlEnabled(GetUpdHours(Me), Not chkManualHours(False))
        If chkManualHours(False) Then
            ' The DirectCast requires btnManualHours.Tag to already hold a HoursTotal, or it
            ' throws.
            DirectCast(GetUpdHours(Me), NumericUpDown).Value = CDec(DirectCast(btnManualHours.Tag, HoursTotal).TotalHours())
        End If


    End Sub

    Private Sub EditManualHours(sender As Object, e As EventArgs)
        '	Edit any manual hours
        Dim frmManHrs As frmStaffManualHrs
        ' The title name is the first name, the separator text and the surname, or just the
        ' surname when the first name is empty.
        frmManHrs = New frmStaffManualHrs(DirectCast(btnManualHours.Tag, HoursTotal).DailyHours, If(txtFirstName.Text = "", "", txtFirstName.Text & ResolveControlIndex(4832)) & txtSurname.Text)
        frmManHrs.ShowDialog(Me)
        ' On cancel, the Tag and the hours box stay unchanged. Otherwise the Tag gets a new
        ' HoursTotal built from the returned minutes and the box shows its total.
        If Not frmManHrs.retCancelled Then
            btnManualHours.Tag = New HoursTotal(frmManHrs.retMinutes)
            SetNumericValue(GetUpdHours(Me), CDec(DirectCast(btnManualHours.Tag, HoursTotal).TotalHours()))
        End If


    End Sub

    Private Function ValidateStaffEntry() As Boolean
        '	returns TRUE if the data is valid

        Dim i As Integer
        Dim findUsername As Integer

        ' Without extended staff edit rights, the mobile fields are not checked and the entry
        ' counts as valid.
        If Not mbCanEditStaffExt Then
            Return True
        End If

        If DirectCast(GetChkMobile(Me), uctGroupCheck)(False) OrElse chkNewMobileApp(False) Then
            ' Only one branch runs. The mobile check takes precedence over the new app check when
            ' both are ticked.
            If DirectCast(GetChkMobile(Me), uctGroupCheck)(False) Then

                ' A username that is empty or only whitespace is rejected.
                If DirectCast(GetMobileUsernameBox(Me), TextBox).Text.Trim = "" Then
                    Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(425748), MsgBoxStyle.OkOnly, Nothing)
                    Return False
                End If

                ' Compares the username against every staff member who is not terminated, ignoring
                ' case, so "JSmith" clashes with "jsmith". The first clash names that person and
                ' fails validation.
                findUsername = mFullStaffList.Items.Count - 1
                For i = 0 To findUsername
                    If WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsTerminated(mFullStaffList.Items(i)) Then
                        Continue For
                    End If
                    ' When editing, the record with the original code is skipped so that the staff
                    ' member's own saved username is not reported as a clash.
                    If mbForEdit AndAlso mFullStaffList.Items(i).Code = mOrig.Code Then
                        Continue For
                    End If
                    If mFullStaffList.Items(i).MobileClockUsername.ToLower = DirectCast(GetMobileUsernameBox(Me), TextBox).Text.ToLower Then
                        Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, ResolveControlIndex(425888) & WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(msSiteName, mFullStaffList.Items(i), True, False, _comodMain.UsingXero(False), IsPayrollMode(), True, False, False, False) & ResolveControlIndex(17374), MsgBoxStyle.OkOnly, Nothing)
                        Return False
                    End If
                Next

            ElseIf chkNewMobileApp(False) Then

                ' The new app branch requires an email address and then runs the same duplicate
                ' scan on the username box.
                If Trim(DirectCast(GetTxtEmail(Me), TextBox).Text) = "" Then
                    Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, ResolveControlIndex(426006), MsgBoxStyle.OkOnly, Nothing)
                    Return False
                End If

                findUsername = mFullStaffList.Items.Count - 1
                For i = 0 To findUsername
                    If WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsTerminated(mFullStaffList.Items(i)) Then
                        Continue For
                    End If
                    If mbForEdit AndAlso mFullStaffList.Items(i).Code = mOrig.Code Then
                        Continue For
                    End If
                    ' Lowercases through ToLowerText here rather than String.ToLower.
                    If ToLowerText(mFullStaffList.Items(i).MobileClockUsername) = ToLowerText(DirectCast(GetMobileUsernameBox(Me), TextBox).Text) Then
                        Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, ResolveControlIndex(425888) & WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(msSiteName, mFullStaffList.Items(i), True, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), True, False, False, False) & ResolveControlIndex(17374), MsgBoxStyle.OkOnly, Nothing)
                        Return False
                    End If
                Next

            End If
        End If

        Return True
    End Function


    ''' <summary>
    ''' Validates first, settles on a sender and a recipient, builds the instruction text and opens
    ''' the send dialog. Any invalid address ends the method without sending.
    ''' </summary>
    Private Sub PromptAndSendEmail(sender As Object, e As EventArgs) Handles btnMobileEmail.Click
        Dim sFrom As String
        Dim emailAddress As String
        Dim sMessage As String
        Dim email As ObsaTo.Core.EmailMessage

        If Not ValidateStaffEntry() Then Exit Sub

        ' Reloads local options so the sender check sees the currently stored address.
        _comodSerialise.ReadLocOpts(Me, "", "")

        sFrom = If(_comodFiles.LocOpts.MyEmailAddress IsNot Nothing, _comodFiles.LocOpts.MyEmailAddress, "")

        ' Prompts when the stored sender is blank or fails the address check. An accepted address
        ' is written back so later sends skip this prompt.
        If sFrom.Trim = "" OrElse Not _comodMain.CheckEmailAddress(sFrom, False) Then
            sFrom = InputBox(Global.StringTable.StringTable.GetMessageText(426152), ResolveControlIndex(426296), "")
            If Not _comodMain.CheckEmailAddress(sFrom, False) Then
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(426348), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
            _comodFiles.LocOpts.MyEmailAddress = sFrom
            _comodSerialise.WriteLocOpts(Me)
        End If

        emailAddress = DirectCast(GetTxtEmail(Me), TextBox).Text
        ' The recipient prompt starts from the staff email field and lets the user change it.
        emailAddress = InputBox(ResolveControlIndex(426394), ResolveControlIndex(426538), emailAddress)
        If Not _comodMain.CheckEmailAddress(emailAddress, False) Then
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, ResolveControlIndex(426348), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' The body joins message-table fragments with the staff name, the mobile URL label text
        ' (three times), the client text and the username.
        sMessage = Global.StringTable.StringTable.GetMessageText(426600) & txtFirstName.Text & ResolveControlIndex(4832) & txtSurname.Text & ResolveControlIndex(426622)
        sMessage = sMessage & Global.StringTable.StringTable.GetMessageText(426636)
        sMessage = sMessage & ResolveControlIndex(426842)
        sMessage = sMessage & ResolveControlIndex(426982)
        sMessage = sMessage & ResolveControlIndex(427140)
        sMessage = sMessage & ResolveControlIndex(427256)
        sMessage = sMessage & ResolveControlIndex(427302)
        sMessage = sMessage & Global.StringTable.StringTable.GetMessageText(427378) & GetLabelText(GetMobileUrlLabel(Me)) & ResolveControlIndex(427412)
        sMessage = sMessage & Global.StringTable.StringTable.GetMessageText(427486)
        sMessage = sMessage & ResolveControlIndex(427618)
        sMessage = sMessage & ResolveControlIndex(427642)
        sMessage = sMessage & ResolveControlIndex(427378) & GetLabelText(GetMobileUrlLabel(Me)) & ResolveControlIndex(427754)
        sMessage = sMessage & Global.StringTable.StringTable.GetMessageText(427822)
        sMessage = sMessage & ResolveControlIndex(428090)
        sMessage = sMessage & ResolveControlIndex(428466)
        sMessage = sMessage & ResolveControlIndex(428502)
        sMessage = sMessage & ResolveControlIndex(427378) & GetLabelText(GetMobileUrlLabel(Me)) & Global.StringTable.StringTable.GetMessageText(428620)
        sMessage = sMessage & ResolveControlIndex(428696)
        sMessage = sMessage & ResolveControlIndex(428760)
        sMessage = sMessage & ResolveControlIndex(428836)
        sMessage = sMessage & Global.StringTable.StringTable.GetMessageText(428908)
        sMessage = sMessage & ResolveControlIndex(428978) & txtMobileClient.Text & Global.StringTable.StringTable.GetMessageText(4824)
        sMessage = sMessage & ResolveControlIndex(429030) & DirectCast(GetMobileUsernameBox(Me), TextBox).Text & Global.StringTable.StringTable.GetMessageText(4824)

        ' The password appears only when the box has text. An empty box adds a different fragment
        ' instead.
        If DirectCast(GetMobilePasswordBox(Me), TextBox).Text = "" Then
            sMessage = sMessage & ResolveControlIndex(429086)
        Else
            sMessage = sMessage & ResolveControlIndex(429134) & DirectCast(GetMobilePasswordBox(Me), TextBox).Text & Global.StringTable.StringTable.GetMessageText(4824)
            sMessage = sMessage & ResolveControlIndex(429190)
        End If

        sMessage = sMessage & ResolveControlIndex(429238)

        email = New ObsaTo.Core.EmailMessage(sFrom, emailAddress, ResolveControlIndex(426538), sMessage, "", "", "", False)
        Dim frmEmail As New frmSendEmail(email)
        frmEmail.ShowDialog(Me)
        ' The confirmation shows only when the send dialog reports exactly one message sent.
        If frmEmail.retMessagesSent = 1 Then
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, ResolveControlIndex(429404) & emailAddress & ResolveControlIndex(17374), MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub
End Class
End Namespace
