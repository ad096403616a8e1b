' Saves the general settings form. It first checks the reply-to address, then copies the control
' values into the local options, site settings and global roster settings held by _comodFiles. It
' writes and uploads these and pushes the user settings through the API while a waiting overlay is
' shown. If the legacy look box is ticked, it asks for confirmation, clears the machine-level
' UseNewLook flag and closes open forms. Otherwise it refreshes the main roster when AAA mode
' changed, then closes. The other handlers keep the department boxes consistent and resize the
' roster tab preview whose size SaveSettings stores.
Imports ObsaTo.Core
Namespace WelroDex
Partial Public Class frmNewLookSettingsGeneral
    Inherits Form

    Private Sub SaveSettings(sender As Object, e As EventArgs)
        ' A blank reply-to address is allowed and saved as blank. Only non-blank text is checked,
        ' and a failed check selects the text and leaves before anything is written.
        If ntbReplyTo.Text.Trim() <> "" Then
            If Not IsValidEmail(ntbReplyTo.Text.Trim(), False) Then
                ntbReplyTo.SelectAll()
                ntbReplyTo.Focus()
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        End If

        ' The overlay is disposed when the Using block ends, even if one of the writes throws.
        Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            ' Local options are re-read before being overwritten field by field, then written and
            ' uploaded.
            _comodSerialise.ReadLocOpts(Me, "", "")
            _comodFiles.LocOpts.MyEmailAddress = ntbReplyTo.Text.Trim()
            ' The setting is the inverse of the checkbox: ticking surnames-first stores
            ' ShowSurnameLast as False.
            _comodFiles.LocOpts.ShowSurnameLast = Not nckShowSurnamesFirst.Checked
            _comodFiles.LocOpts.MinShiftMinutes = CInt(nudMinSplitLength.Value)
            _comodFiles.LocOpts.Roster.NLRosterTabsOverride = nlRBResize(False)
            _comodFiles.LocOpts.Roster.NlRosterTabFontSize = nlRB.Font.Size
            ' Width and font size come from the nlRB preview as adjusted by OnResizeFontChanged,
            ' not from a numeric input.
            _comodFiles.LocOpts.Roster.NLRosterTabWidth = nlRB.Width
            _comodSerialise.WriteLocOpts(Me)
            _comodSerialise.UploadLocOptsToServer(Me)

            _comodFiles.SiteSettings.ShowSales = nckTrackWagePcnt(False)
            _comodFiles.SiteSettings.UseSales = nraSales.Checked
            _comodFiles.SiteSettings.HighlightAboveWageTolerance = nckHighlightWagePcnt(False)
            _comodFiles.SiteSettings.WagePercentTolerance = CSng(nudWagePcnt.Value)
            _comodFiles.SiteSettings.SiteLevelSalesByDepartment = nckWagePcntByDept.Checked
            _comodFiles.SiteSettings.EnableClockNotes = nckDisplayClockNotes(False)
            _comodFiles.SiteSettings.SecondsForClockNotes = CInt(nudClockNotesSecs.Value)
            _comodFiles.SiteSettings.TCP.ShowWhenLate = nckLateMessage(False)
            _comodFiles.SiteSettings.TCP.LateMinutes = CInt(nudLateMessage.Value)
            _comodFiles.SiteSettings.EnableMobileClockProximityCheck = nlchkEnableMobileProximityCheck.Checked
            _comodFiles.SiteSettings.EnableMobileClockingByDefault = nlchkMobileClockingByDefault.Checked
            _comodFiles.SiteSettings.StaffOnboardingEnabled = nckEnableOnboarding.Checked

            _comodFiles.GlobalSettings.Roster.EnableSearchingContextMenu = nckEnableSearching.Checked
            _comodFiles.GlobalSettings.Roster.EnableManualTime = nckEnterTimesManually.Checked
            ' The department setting changes only when departments are not centrally controlled
            ' and setup at site is allowed. In every other case Depts.Use keeps its stored value.
            If Not _comodFiles.Depts.CentralControl Then
                If _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                    _comodFiles.Depts.Use = nckDepartments.Checked
                End If
            End If
            _comodFiles.GlobalSettings.Roster.UseQualifications = nckQualifications.Checked

            modSportal.SendSiteSettings(Cloud.Session.modSession.Username, _comodFiles.SiteSettings)
            MobileAppClocktimesSettings(True)

            ' True only when both the centralised bureau flag and this location's bureau flag are
            ' set.
            Dim isPayrollBureau As Boolean = _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau

            UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclSiteSettings(_currentUserSettings, _comodFiles.SiteSettings)
            UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclGlobalRosterSettings(_currentUserSettings, _comodFiles.GlobalSettings.Roster)
            ' This is copied after the department decision above, so the API receives the final
            ' value. The write is given both the previous and current settings.
            _currentUserSettings.Departments.Use = _comodFiles.Depts.Use
            _comodSerialise.WriteUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, _previousUserSettings, _currentUserSettings, True, isPayrollBureau)
        End Using

        ' This path exits without the AAA refresh or Me.Close. The settings above are already
        ' saved whichever button is chosen.
        If nckLegacyLook.Checked Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.OK Then
                _comodSerialise.ReadMachineSettings()
                _comodFiles.Machine.UseNewLook = False
                _comodSerialise.WriteMachineSettings()

                ' Forms are gathered into a list first because closing a form removes it from
                ' OpenForms, which would shift the indices mid-loop.
                Dim formsToClose As New List(Of Form)
                For formIndex As Integer = My.Application.OpenForms.Count - 1 To 0 Step -1
                    If Not String.Equals(My.Application.OpenForms(formIndex).Name, "") Then
                        formsToClose.Add(My.Application.OpenForms(formIndex))
                    End If
                Next
                For closeIndex As Integer = formsToClose.Count - 1 To 0 Step -1
                    formsToClose(closeIndex).Close()
                Next
            Else
                nckLegacyLook.Checked = False
            End If
            Exit Sub
        End If

        ' The roster is refreshed only if the stored AAA mode differs from _aaaModeEnabled and a
        ' main form is set.
        If _comodFiles.LocOpts.Roster.AAAMode <> _aaaModeEnabled Then
            If _mainForm IsNot Nothing Then
                _mainForm.RefreshRoster()
            End If
        End If
        Me.Close()
    End Sub

    Private Sub nckDepartments_CheckedChanged(sender As Object, e As EventArgs)
        ' Under central control the box is forced back to Depts.Use. The message appears only when
        ' _hasChanges is False.
        If _comodFiles.Depts.CentralControl Then
            If Not _hasChanges Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            End If
            nckDepartments.Checked = _comodFiles.Depts.Use
        End If
        ' Unticking departments also clears the by-department wage option, so SaveSettings stores
        ' False for it.
        nckWagePcntByDept.Visible = nckDepartments.Checked
        If Not nckDepartments.Checked Then
            nckWagePcntByDept.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Width changes in steps of 5 and font size in steps of 1 bold point, using nlRBFontPlus's
    ''' font family. For example, 9.75 becomes 8.75. At size 1, 1 - 1 = 0 fails the check, so the
    ''' font stays. Width has no lower bound.
    ''' </summary>
    Private Sub OnResizeFontChanged(sender As Object, e As EventArgs)
        If sender Is nlRBWidthMinus Then
            With nlRB
                .Width = .Width - 5
            End With
        ElseIf sender Is nlRBWidthPlus Then
            With nlRB
                .Width = .Width + 5
            End With
        ElseIf sender Is nlRBFontPlus Then
            nlRB.Font = New Font(nlRBFontPlus.Font.FontFamily, nlRB.Font.Size + 1, FontStyle.Bold)
        ElseIf sender Is nlRBFontMinus Then
            If nlRB.Font.Size - 1 > 0 Then nlRB.Font = New Font(nlRBFontPlus.Font.FontFamily, nlRB.Font.Size - 1, FontStyle.Bold)
        ElseIf sender Is nlRBDefault Then
            ' Restores a width of 115 and a font size of about 9.75 points.
            nlRB.Width = 115
            nlRB.Font = New Font(nlRBFontPlus.Font.FontFamily, 9.749999F, FontStyle.Bold)
        End If
    End Sub

    Private Sub ShowHelp(sender As Object, e As EventArgs)
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Resets back to the default size", MsgBoxStyle.OkOnly, Nothing)
    End Sub

    ''' <summary>
    ''' Clicking does nothing because the handler is empty.
    ''' </summary>
    Private Sub OnPlaceholderClick(sender As Object, e As EventArgs)

    End Sub
End Class
End Namespace
