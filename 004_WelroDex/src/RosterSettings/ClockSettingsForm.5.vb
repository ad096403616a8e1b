' Event handlers for a roster clock settings form. Ticking a checkbox enables or disables related
' controls, and the department and role clock-on prompts exclude each other unless a custom
' setting allows both. Other handlers load rows from a remote query and show progress in the title
' bar, open the onboarding configuration dialog and switch onboarding off if no configuration
' loads, and write a registry DWORD before opening the mobile clock settings dialog.
Imports Microsoft.Win32
Imports WelroDex

Namespace RosterSettings
Partial Friend Class ClockSettingsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when the show-yesterday box changes. The picker is enabled only
    ''' while that box is ticked.
    ''' </summary>
    Private Sub OnShowYesterdayChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowYesterday.CheckedChanged
        SetControlEnabled(GetYesterdaysEodBeforePicker(Me), IsChecked(GetShowYesterdayCheck(Me)))
    End Sub

    Private Sub OnCloseClicked(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub OnNoOpClick(sender As Object, e As EventArgs)

    End Sub

    Private Sub RefreshOnboardingState(sender As Object, e As EventArgs)
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub UpdateClockOnOptions(ByVal sender As Object, ByVal e As System.EventArgs)
        ' When the custom setting disallows both, ticking either prompt clears the other, so at
        ' most one stays ticked.
        If Not _comodFiles.GarviDex.Custom.AllowDeptandRoleClockon Then
            If sender Is GetDeptPromptInTimeCheck(Me) Then
                If CType(GetDeptPromptInTimeCheck(Me), CheckBox).Checked Then
                    SetCheckBoxChecked(GetRolePromptInTimeCheck(Me), False)
                End If
            End If

            If sender Is GetRolePromptInTimeCheck(Me) Then
                If IsChecked(GetRolePromptInTimeCheck(Me)) Then
                    SetCheckBoxChecked(GetDeptPromptInTimeCheck(Me), False)
                End If
            End If
        End If

        ' The panel's enabled state comes from a property on sender, read late-bound under a name
        ' from the string table, so sender must expose that property or CallByName throws.
        SetControlEnabled(pnlClockOnDeptOrRoleActions, CBool(CallByName(sender, StringTable.StringTable.GetMessageText(32648), CallType.Get)))
        ' The mandatory box is enabled while either prompt is ticked.
        SetControlEnabled(chkClockDeptRoleMandatory, chkrolepromptintime.Checked Or IsChecked(GetDeptPromptInTimeCheck(Me)))
    End Sub

    Private Sub LoadPubHolidayRows(sender As Object, e As EventArgs) Handles Button1.Click
        Dim dt As DataTable = Nothing
        Dim dtReturned As Object

        Dim rosterAPI As New clsSportalAPI(modSportal.WhichSportalServer, True, 600000)
        With _comodFiles.PubHols
            Dim strSQL As String = ""
            ' The query text is joined from three pieces: two looked up by id and one from the
            ' string table.
            strSQL = CStr(LookupControlById(407766))
            strSQL = strSQL & StringTable.StringTable.GetMessageText(407870)
            strSQL &= CStr(LookupControlById(407924))
            dtReturned = rosterAPI.RunAPIQuery(strSQL, clsSportalAPI_Base.eApiCallType.SQLQuery, clsSportalAPI_Base.eReturnAs.VbDatatable, 2)
        End With

        ' Any result that is not a DataTable ends the handler quietly, with the title left
        ' unchanged.
        If TypeOf dtReturned Is DataTable Then
            dt = DirectCast(dtReturned, DataTable)
        Else
            Exit Sub
        End If

        ' An empty table gives intMax = -1, so the loop body never runs.
        Dim intI As Integer, intMax As Integer = dt.Rows.Count - 1
        For intI = 0 To intMax
            Dim strRowValue As String = CStr(dt.Rows(intI)(CStr(LookupControlById(43298))))
            ' The title shows the zero-based index, so with 5 rows the last update reads 4, then
            ' the separator, 5, more text and the row's column value.
            SetFormText(Me, CStr((intI.ToString() & StringTable.StringTable.GetMessageText(72724) & dt.Rows.Count.ToString() & CStr(LookupControlById(4832))) + dt.Rows(intI)(CStr(LookupControlById(46654)))))
            ' Pumps pending events so each title update can repaint during the loop.
            ProcessEvents()
        Next
    End Sub

    Private Sub OpenOnboardingConfig(sender As Object, e As EventArgs)
        _onboardingConfig = New frmOnboardingConfig()
        Helpers2.SkinModule.SkinFormAndFitScreen(_onboardingConfig, True)
        ShowDialogWith(_onboardingConfig, Me)

        ' Runs after the dialog closes; if no configuration loads for the site code, both the
        ' onboarding check and the site setting are turned off so they agree.
        If OnBoardingSupport.SportalHelpers.LoadOnBoardingConfig(CStr(GetSportalSiteCode())) Is Nothing Then
            CType(GetStaffOnboardingCheck(Me), uctGroupCheck)(False) = False

            With _comodFiles.SiteSettings
                .StaffOnboardingEnabled = False
            End With
        End If
    End Sub

    Private Sub SaveMobileRegistryVersion(sender As System.Object, e As System.EventArgs) Handles btnMobileSettings.Click
        ' Writes only when the current value differs from the expected text; on a 64-bit OS the
        ' key path gains an extra segment, and the value name is the assembly name plus a suffix.
        If GetRegistryValue(GetRegistry(My.Computer), StringTable.StringTable.GetMessageText(260792) & CStr(If(Environment.Is64BitOperatingSystem, LookupControlById(260852), "")) & CStr(LookupControlById(260880)), GetAssemblyName(GetAppInfo(My.Application)) & LookupControlById(261030), "") <> StringTable.StringTable.GetMessageText(261042) Then
            Try
                SetRegistryValue(GetRegistry(GetSharedSettings()), CStr(LookupControlById(260792)) & If(Is64BitOperatingSystem(), StringTable.StringTable.GetMessageText(260852), "") & CStr(LookupControlById(260880)), CType(GetAppInfo(GetApplication()), ApplicationServices.AssemblyInfo).AssemblyName & StringTable.StringTable.GetMessageText(261030), 11000, RegistryValueKind.DWord)
            Catch ex As Exception
                ' A failed write shows the error and returns without opening the mobile dialog.
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupControlById(261124) & GetExceptionMessage(ex)), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End Try
        End If

        ShowDialogWith(New frmMobileClockSettings(), Me)
    End Sub
End Class
End Namespace
