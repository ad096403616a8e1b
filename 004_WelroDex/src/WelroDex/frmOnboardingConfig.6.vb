' Builds and maintains the form's tag buttons for the welcome and payroll email templates, loads
' the form's fields and saves the onboarding configuration. AddEmailTags creates one button per
' comma-separated tag in two settings strings. Clicking a button copies its Tag to the clipboard.
' SetEmailTagText marks each button by whether its tag appears in an HTML body. Each button's
' state is kept as a " {{T}}" or " {{F}}" prefix on its text. SaveConfig writes the inputs through
' SportalHelpers and then reloads the form through InitFields.
Imports WelroDex.Staff_OnBoarding
Imports OnBoardingSupport
Imports MessageDialogs
Namespace WelroDex
Partial Public Class frmOnboardingConfig
    Inherits Form

#Region " Email Templates Related (Placeholders, HTML Peices and Options ... )"
    Public Sub AddEmailTags()
        Dim btn As Button
        Dim listEmailTags As List(Of String) = SportalHelpers.DibSettingText.Split(","c).ToList
        Dim listPayrollTags As List(Of String) = SportalHelpers.QwkSettingText.Split(","c).ToList
        ' Clearing both panels first keeps repeated calls from stacking duplicate buttons.
        pnlAddTags.Controls.Clear()
        pnlAddPayrollTag.Controls.Clear()
        For Each sTag As String In listEmailTags
            btn = New Button
            btn.FlatStyle = FlatStyle.Flat
            With btn
                .FlatAppearance.BorderSize = 1
                .TextAlign = ContentAlignment.MiddleCenter
                .Padding = New Padding(3, 3, 3, 3)
                .Margin = New Padding(3, 20, 3, 20)
                .Height += 25
                ' The Tag keeps the raw tag for copying, while the caption drops "CustomType"
                ' before FormalCase, so a tag "CustomTypeAddress" is captioned from "Address".
                .Text = _formatUtils.FormalCase(sTag.Replace("CustomType", ""))
                .Tag = sTag
                AddHandler .Click, AddressOf InsertWelcomeTag
                .Dock = DockStyle.Top
            End With
            pnlAddTags.Controls.Add(btn)
        Next
        For Each sTag As String In listPayrollTags
            btn = New Button
            btn.FlatStyle = FlatStyle.Flat
            With btn
                .FlatAppearance.BorderSize = 1
                .TextAlign = ContentAlignment.MiddleCenter
                .Padding = New Padding(3, 3, 3, 3)
                .Margin = New Padding(3, 20, 3, 20)
                .Height += 25
                .Text = _formatUtils.FormalCase(sTag.Replace("CustomType", ""))
                .Tag = sTag
                AddHandler .Click, AddressOf InsertPayrollTag
                .Dock = DockStyle.Top
            End With
            pnlAddPayrollTag.Controls.Add(btn)
        Next

    End Sub
    Public Sub InsertWelcomeTag(ByVal Sender As Object, ByVal e As EventArgs)
        ' Sender is late-bound. A caption starting with " {{T}}" flips to " {{F}}" without
        ' touching the clipboard. Otherwise the Tag is copied and the caption is marked " {{T}}".
        ' Both markers are stripped before prefixing, so they never accumulate.
        If Sender.Text.ToString.StartsWith(" {{T}}") Then
            Sender.Text = " {{F}}" + Sender.Text.Replace(" {{F}}", "").Replace(" {{T}}", "")
        Else
            Clipboard.SetText(CStr(Sender.Tag))
            Sender.Text = " {{T}}" + Sender.Text.Replace(" {{F}}", "").Replace(" {{T}}", "")
        End If
    End Sub
    Public Sub InsertPayrollTag(ByVal Sender As Object, ByVal e As EventArgs)
        ' Same toggle as InsertWelcomeTag, wired to the payroll panel's buttons.
        If Sender.Text.ToString.StartsWith(" {{T}}") Then
            Sender.Text = " {{F}}" + Sender.Text.Replace(" {{F}}", "").Replace(" {{T}}", "")
        Else
            Clipboard.SetText(CStr(Sender.Tag))
            Sender.Text = " {{T}}" + Sender.Text.Replace(" {{F}}", "").Replace(" {{T}}", "")
        End If
    End Sub
    ''' <summary>
    ''' Controls that are not Buttons, or that have no Tag, are skipped. Contains is an ordinal,
    ''' case-sensitive match against the raw Tag, not the caption.
    ''' </summary>
    Public Sub SetEmailTagText(ByVal WhichOne As Panel, ByVal htmlBody As String)
        Dim strTag As String
        For Each ctrl As Object In WhichOne.Controls
            If TypeOf ctrl Is Button Then
                If ctrl.Tag IsNot Nothing Then
                    strTag = CStr(ctrl.Tag)
                    If htmlBody.Contains(strTag) Then
                        ctrl.Text = " {{T}}" + ctrl.Text.Replace(" {{F}}", "").Replace(" {{T}}", "")
                    Else
                        ctrl.Text = " {{F}}" + ctrl.Text.Replace(" {{F}}", "").Replace(" {{T}}", "")
                    End If
                End If
            End If
        Next
    End Sub
#End Region

#Region "Form Init"
    Public Sub InitFields()
        Dim lngWidth As Integer
        ' The form stays disabled while lists and site settings load. The refresh timer is
        ' switched off here and is not switched back on in this method.
        Me.Enabled = False
        _refreshTimer.Enabled = False

        LoadCustomInputTypes()
        LoadSuperFunds()
        txtReplyTo.Text = _comodFiles.Access.EmailForgot
        LoadSiteConfig()
        c1TabControl.SelectedIndex = 0
        chkContact1.Select()
        lngWidth = scEditor.Width - 300
        ' Leaves 300 pixels right of the splitter. When scEditor is narrower than 300, 30% of the
        ' form width is used instead, e.g. a form width of 800 gives 240.
        If lngWidth < 0 Then lngWidth = CInt(Me.Width * 0.3)
        scEditor.SplitterDistance = lngWidth
        Me.Enabled = True
        ' Prompt buttons start disabled even after the form is re-enabled.
        pnlPromptButtons.Enabled = False

    End Sub


#End Region

#Region "ComboBox: Onboarding Custom Type"
    Public Sub LoadCustomInputTypes()
        Dim entry As WelroDex.Staff_OnBoarding.UserPrompt.eOnboardingInputTypes
        ' Keyed by the enum, so entries sort by underlying value. Colons in names become double
        ' quotes for display.
        Dim dic As New SortedDictionary(Of UserPrompt.eOnboardingInputTypes, String)


        For Each entry In [Enum].GetValues(GetType(UserPrompt.eOnboardingInputTypes))
            dic.Add(entry, _formatUtils.FormalCase(entry.ToString).Replace(":", ControlChars.Quote))
        Next
        With Me.cmbPromptType
            ' The source is cleared before the members are reset. BindingSource over the
            ' dictionary yields KeyValuePair items, hence "Key" and "Value".
            .DataSource = Nothing
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .DataSource = New BindingSource(dic, Nothing)
        End With
    End Sub

#End Region

    Private Sub SaveConfig(ByVal sender As Object, ByVal e As EventArgs)
        Dim AppConfig As New OnBoardingConfig
        AppConfig.SiteCode = CurrentSiteCode
        MapInputsFromToConfig(AppConfig, True)
        SportalHelpers.ApplyConfigUpdate(AppConfig, OnBoardingConfig.eUpdateactions.Save)
        ' Reloads the form from stored settings after the save. The success message appears only
        ' if ApplyConfigUpdate returns without throwing.
        InitFields()
        MessageBoxCompat.ShowMessage(Me, "Settings were successfully saved.", MsgBoxStyle.OkOnly, Nothing)
    End Sub

    Private Sub HandleStepComplete(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub HandleStepCancel(ByVal sender As Object, ByVal e As EventArgs) Handles btnResetToPayrollTemplate.Click
    End Sub

#Region "Get asp PDF file"
    Public Sub GetFilecsv(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Public Sub GetFile(ByVal sender As Object, ByVal e As EventArgs)
        sender.Document.GetElementById("ContentPlaceHolder1_gvPDR").SetAttribute("value")
        ' Each call adds another FileDownload handler to the same browser.
        AddHandler CType(sender, System.Windows.Forms.WebBrowser).FileDownload, New EventHandler(AddressOf GetFilecsv)
    End Sub
#End Region

End Class
End Namespace
