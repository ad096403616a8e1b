' Saves the database settings form. It checks the timeout box, requires a login and reloads the
' user settings, then copies the controls into two targets: the MyobSettings in mMappings.MYOB and
' the DBSettings in PendingUserSettings.DB. Each lvwFiles row is read column by column according
' to mPayrollFormat. It goes into the company-file list and into a freshly created SiteInfo list,
' which belongs to SecondaryParallel when mRunningParallel is set and to PendingMappings
' otherwise. Settings and mappings are read before they are changed, and the mappings are written
' before the user settings, after which the form closes.
Imports ObsaTo.Core

Imports WelroDex.clGlobalSettings
Imports WelroDex.MappingUtilsv2_0
Imports WelroDex.modEnums


Namespace WelroDex
Partial Public Class frmSettingsDB
    Inherits Form

    ''' <summary>
    ''' Exits early in three places. Failed validation or a failed login leave the form open with
    ''' nothing saved. A failed settings read closes the form without saving.
    ''' </summary>
    Private Sub SaveSettingsAndClose(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cmyob As MyobSettings
        Dim ds As DBSettings = Nothing
        Dim dbi As DBSiteInfo

        ' A checked timeout of zero seconds is rejected before anything is read or written, so the
        ' user can correct it with the form still open.
        If chkMaxTimeoutMYOB.Checked AndAlso updMaxTimeoutMYOB.Value = 0 Then
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(394246), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If Not GetLogin(Me) Then Exit Sub

        ' Reloads StoredUserSettings and PendingUserSettings for the session user so the edits
        ' below start from saved values. If this returns False the form closes, unlike the two
        ' checks above, which leave it open.
        If Not _comodSerialise.ReadUserSettingsAPI2_0(Me, Cloud.Session.Username, StoredUserSettings, PendingUserSettings, True, False) Then
            Close()
            Exit Sub
        End If

        cmyob = mMappings.MYOB

        cmyob.UsePremier = chkPremier.Checked
        cmyob.UseEnterprise = chkEnterprise.Checked
        cmyob.PremierConnectType = cboConnect.Text

        ' The company-file list is rebuilt on every save. Rows removed from lvwFiles therefore
        ' disappear, and one entry is added per list row, in list order.
        cmyob.CompanyFiles = New List(Of MyobSettings.clCoFile)
        For i As Integer = 0 To lvwFiles.Items.Count - 1
            'do not know what index each lvw item belongs to so match on tag = lvw site name
            Dim cofile As New MyobSettings.clCoFile
            cofile.SiteName = CType(lvwFiles.Items(i).Tag, String)
            ' Column meaning depends on the format: Taldetec cross charging keeps the job number
            ' in column 1 and the company file in column 2. Xero is tested before the formats
            ' below, so it takes their place whenever it applies.
            If mPayrollFormat = enmPayrollFormat.TALDETEC_CROSS_CHARGING Then
                cofile.CompanyFile = lvwFiles.Items(i).SubItems(2).Text
                cofile.JobNumber = lvwFiles.Items(i).SubItems(1).Text
            ElseIf _comodMain.UsingXero(mRunningParallel) Then
                cofile.CompanyFile = lvwFiles.Items(i).SubItems(1).Text
                cofile.JobNumber = lvwFiles.Items(i).SubItems(2).Text
            ElseIf mPayrollFormat = enmPayrollFormat.COMPANION_SOFTWARE Then
                ' COMPANION_SOFTWARE rows set only JobNumber, from column 2, and leave CompanyFile
                ' at the new object's default.
                cofile.JobNumber = lvwFiles.Items(i).SubItems(2).Text
            ElseIf mPayrollFormat = enmPayrollFormat.MYOB_ADVANCED_API Then
                cofile.CompanyFile = lvwFiles.Items(i).SubItems(1).Text
                ' cofile is newly created, so MYOBAdvanced is created before its fields are
                ' filled. For example, a row of site, file, url, id and secret gives CompanyFile
                ' from column 1 and URL, ClientId and ClientSecret from columns 2 to 4.
                If cofile.MYOBAdvanced Is Nothing Then cofile.MYOBAdvanced = New MyobSettings.clMYOBAdvanced
                cofile.MYOBAdvanced.URL = lvwFiles.Items(i).SubItems(2).Text
                cofile.MYOBAdvanced.ClientId = lvwFiles.Items(i).SubItems(3).Text
                cofile.MYOBAdvanced.ClientSecret = lvwFiles.Items(i).SubItems(4).Text
            ElseIf mPayrollFormat = enmPayrollFormat.VIEWPOINT Then
                If cofile.MYOBAdvanced Is Nothing Then cofile.MYOBAdvanced = New MyobSettings.clMYOBAdvanced
                cofile.MYOBAdvanced.URL = lvwFiles.Items(i).SubItems(1).Text
                cofile.MYOBAdvanced.ClientId = lvwFiles.Items(i).SubItems(2).Text
                ' In VIEWPOINT the secret does not come from the list. It is looked up in
                ' SettingValues by the row's Tag and left unset when that key is absent. No
                ' CompanyFile or JobNumber is set for this format.
                If SettingValues.ContainsKey(CStr(lvwFiles.Items(i).Tag)) Then
                    cofile.MYOBAdvanced.ClientSecret = SettingValues(CStr(lvwFiles.Items(i).Tag))
                End If
            Else
                ' Every other format takes the company file from column 1 and the job number from
                ' column 3, and skips column 2.
                cofile.CompanyFile = lvwFiles.Items(i).SubItems(1).Text
                cofile.JobNumber = lvwFiles.Items(i).SubItems(3).Text
            End If
            cmyob.CompanyFiles.Add(cofile)
        Next i

        cmyob.Driver = cboDriver.Text

        ' With UsingXero true only radUpdateHourly is stored and the other two rate flags keep
        ' their previous values. Otherwise UpdateRatesInXero is the one left unchanged.
        If _comodMain.UsingXero(mRunningParallel) Then
            cmyob.UpdateRatesInXero = radUpdateHourly.Checked
        Else
            cmyob.DoNotUpdateHourlyRates = radNoUpdateOrCheckHourly.Checked
            cmyob.OnlyCheckHourlyRates = radOnlyCheckHourly.Checked
        End If

        ' For QUICKBOOKS and both RECKON_HOSTED formats NoNegOneTS is forced True, whatever
        ' chkNoNegOne shows. The same rule is repeated for ds below.
        If mPayrollFormat = enmPayrollFormat.QUICKBOOKS OrElse mPayrollFormat = enmPayrollFormat.RECKON_HOSTED OrElse mPayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE Then
            cmyob.NoNegOneTS = True
        Else
            cmyob.NoNegOneTS = chkNoNegOne.Checked
        End If

        ' This runs after the rate choices above, so HR3 formats always end with rates neither
        ' updated nor checked, whichever radio button was selected.
        If mPayrollFormat = enmPayrollFormat.HR3 OrElse mPayrollFormat = enmPayrollFormat.HR3_TEXT_FILE Then
            cmyob.UpdateRatesInXero = False
            cmyob.OnlyCheckHourlyRates = False
            cmyob.DoNotUpdateHourlyRates = True
        End If

        ' AllocTSToDay stores the inverse of the start-of-period box, while
        ' ds.AllocTSToStartOfPeriod below stores it directly.
        cmyob.AllocTSToDay = Not chkAllocMYOBStartPeriod.Checked

        ' Both flags are False whenever chkJobCosting is unchecked, regardless of the radio
        ' buttons.
        cmyob.ByDepartment = chkJobCosting.Checked AndAlso radByDepartment.Checked
        cmyob.ByRole = chkJobCosting.Checked AndAlso radByRole.Checked
        ' SelectedIndex is cast straight to enmJobMapping, so the combo's item order must match
        ' the enum values.
        cmyob.JobMapping = CType(cboJobType.SelectedIndex, enmJobMapping)

        If Not _comodMain.UsingXero(mRunningParallel) Then cmyob.DefaultJobCode = txtDefaultTrack.Text

        cmyob.PromptCred = chkPrompt.Checked
        cmyob.UseManualXeroAuth = chkXeroManual.Checked
        cmyob.UseFullManualXeroAuth = chkXeroFullManual.Checked
        cmyob.CreateXeroEntriesIndividually = chkXeroIndividually.Checked

        ' An unchecked IP box stores an empty address. The same box sets UseMYOBCloud to its
        ' opposite below.
        cmyob.RemoteIPAddress = If(chkMYOBIP.Checked, txtMyobIP.Text, "")

        ' Local options are reloaded before the credential flag is changed and are then written
        ' back by WriteLocOpts. The other local options therefore keep their stored values.
        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.StorePayrollCredentialsGlobally = chkStoreCredentialsGlobally.Checked
        ' With global storage the four credentials go into cmyob. Otherwise they go only into the
        ' local options, and cmyob's credential fields are left as they were.
        If chkStoreCredentialsGlobally.Checked Then
            cmyob.UserID = txtUserID.Text
            cmyob.Password = txtPassword.Text
            cmyob.MyMYOBEmail = txtMyMYOBEmail.Text
            cmyob.MyMYOBPassword = txtMyMYOBPassword.Text
        Else
            _comodFiles.LocOpts.LocalPayrollUserID = txtUserID.Text
            _comodFiles.LocOpts.LocalPayrollPassword = txtPassword.Text
            _comodFiles.LocOpts.LocalPayrollMyMYOBEmail = txtMyMYOBEmail.Text
            _comodFiles.LocOpts.LocalPayrollMyMYOBPassword = txtMyMYOBPassword.Text
        End If
        _comodSerialise.WriteLocOpts(Me)

        cmyob.UseMYOBCloud = Not chkMYOBIP.Checked

        cmyob.EnableTimeout = chkMaxTimeoutMYOB.Checked
        ' For example, checked with 300 gives 300, and unchecked always gives 120. No cap is
        ' applied here; ds.TimeoutSecs below caps at 3000.
        If chkMaxTimeoutMYOB.Checked Then
            cmyob.RequestTimeoutSeconds = CInt(updMaxTimeoutMYOB.Value)
        Else
            cmyob.RequestTimeoutSeconds = 120
        End If

        cmyob.EnableTimesheetBatchOverride = chkSplitTimesheetBatches.Checked
        ' Unchecked gives a batch size of 50. Checked takes the up-down value converted to
        ' Integer.
        If chkSplitTimesheetBatches.Checked Then
            cmyob.SplitTimesheetBatches = CInt(updSplitTimesheetBatches.Value)
        Else
            cmyob.SplitTimesheetBatches = 50
        End If

        cmyob.TimesheetStatus = CStr(cboTimesheetStatus.SelectedItem)
        cmyob.EmpJobCost = chkEnableServiceItems.Checked
        cmyob.EnableSuppliers = chkEnableSuppliers.Checked
        cmyob = Nothing

        ' ds is the DB section of the pending user settings, which WriteUserSettingsAPI2_0 saves
        ' at the end. It receives most of the values just set on cmyob, under its own field names.
        ds = PendingUserSettings.DB

        ' Premier wins if both boxes are checked, and with neither checked the edition is PLUS.
        If chkPremier.Checked Then
            ds.MYOBEdition = MYOBEdition.PREMIER
        ElseIf chkEnterprise.Checked Then
            ds.MYOBEdition = MYOBEdition.ENTERPRISE
        Else
            ds.MYOBEdition = MYOBEdition.PLUS
        End If
        ds.PremierConnectType = cboConnect.Text

        ' Parallel mode reloads both parallels, replaces the secondary's SiteInfo with an empty
        ' list and refills it with the same column rules used for the company files.
        If mRunningParallel Then
            _comodSerialise.ReadParallelsAPI2_0(Me, Cloud.Session.Username, PrimaryParallel, SecondaryParallel, False, False)
            SecondaryParallel.Mappings.SiteInfo = New APIDictionaryList(Of String, DBSiteInfo)
            For i As Integer = 0 To lvwFiles.Items.Count - 1
                'do not know what index each lvw item belongs to so match on tag = lvw site name
                dbi = SecondaryParallel.Mappings.SiteInfo(CStr(lvwFiles.Items(i).Tag))
                If mPayrollFormat = enmPayrollFormat.TALDETEC_CROSS_CHARGING Then
                    dbi.DBName = lvwFiles.Items(i).SubItems(2).Text
                    dbi.JobNumber = lvwFiles.Items(i).SubItems(1).Text
                ElseIf _comodMain.UsingXero(mRunningParallel) Then
                    dbi.DBName = lvwFiles.Items(i).SubItems(1).Text
                    dbi.JobNumber = lvwFiles.Items(i).SubItems(2).Text
                ElseIf mPayrollFormat = enmPayrollFormat.COMPANION_SOFTWARE Then
                    dbi.JobNumber = lvwFiles.Items(i).SubItems(2).Text
                ElseIf mPayrollFormat = enmPayrollFormat.MYOB_ADVANCED_API Then
                    dbi.DBName = lvwFiles.Items(i).SubItems(1).Text
                    dbi.MYOBAdvanced.URL = lvwFiles.Items(i).SubItems(2).Text
                    dbi.MYOBAdvanced.ClientId = lvwFiles.Items(i).SubItems(3).Text
                    dbi.MYOBAdvanced.ClientSecret = lvwFiles.Items(i).SubItems(4).Text
                ElseIf mPayrollFormat = enmPayrollFormat.VIEWPOINT Then
                    dbi.MYOBAdvanced.URL = lvwFiles.Items(i).SubItems(1).Text
                    dbi.MYOBAdvanced.ClientId = lvwFiles.Items(i).SubItems(2).Text
                    If SettingValues.ContainsKey(CStr(lvwFiles.Items(i).Tag)) Then
                        dbi.MYOBAdvanced.ClientSecret = SettingValues(CStr(lvwFiles.Items(i).Tag))
                    End If
                Else
                    dbi.DBName = lvwFiles.Items(i).SubItems(1).Text
                    dbi.JobNumber = lvwFiles.Items(i).SubItems(3).Text
                End If
                dbi = Nothing
            Next i
        Else
            ' The non-parallel path reloads StoredMappings and PendingMappings and applies the
            ' same per-format column rules to PendingMappings.SiteInfo.
            _comodSerialise.ReadMappingsAPI2_0(Me, Cloud.Session.Username, StoredMappings, PendingMappings, False)
            PendingMappings.SiteInfo = New APIDictionaryList(Of String, DBSiteInfo)
            For i As Integer = 0 To lvwFiles.Items.Count - 1
                'do not know what index each lvw item belongs to so match on tag = lvw site name
                dbi = PendingMappings.SiteInfo(CStr(lvwFiles.Items(i).Tag))
                If mPayrollFormat = enmPayrollFormat.TALDETEC_CROSS_CHARGING Then
                    dbi.DBName = lvwFiles.Items(i).SubItems(2).Text
                    dbi.JobNumber = lvwFiles.Items(i).SubItems(1).Text
                ElseIf _comodMain.UsingXero(mRunningParallel) Then
                    dbi.DBName = lvwFiles.Items(i).SubItems(1).Text
                    dbi.JobNumber = lvwFiles.Items(i).SubItems(2).Text
                ElseIf mPayrollFormat = enmPayrollFormat.COMPANION_SOFTWARE Then
                    dbi.JobNumber = lvwFiles.Items(i).SubItems(2).Text
                ElseIf mPayrollFormat = enmPayrollFormat.MYOB_ADVANCED_API Then
                    dbi.DBName = lvwFiles.Items(i).SubItems(1).Text
                    dbi.MYOBAdvanced.URL = lvwFiles.Items(i).SubItems(2).Text
                    dbi.MYOBAdvanced.ClientId = lvwFiles.Items(i).SubItems(3).Text
                    dbi.MYOBAdvanced.ClientSecret = lvwFiles.Items(i).SubItems(4).Text
                ElseIf mPayrollFormat = enmPayrollFormat.VIEWPOINT Then
                    dbi.MYOBAdvanced.URL = lvwFiles.Items(i).SubItems(1).Text
                    dbi.MYOBAdvanced.ClientId = lvwFiles.Items(i).SubItems(2).Text
                    If SettingValues.ContainsKey(CStr(lvwFiles.Items(i).Tag)) Then
                        dbi.MYOBAdvanced.ClientSecret = SettingValues(CStr(lvwFiles.Items(i).Tag))
                    End If
                Else
                    dbi.DBName = lvwFiles.Items(i).SubItems(1).Text
                    dbi.JobNumber = lvwFiles.Items(i).SubItems(3).Text
                End If
                dbi = Nothing
            Next i
        End If

        ' Unlike cmyob, ds.Auth always receives the user ID and password, whether or not
        ' chkStoreCredentialsGlobally is set.
        ds.Auth.Username = txtUserID.Text
        ds.Auth.Password = txtPassword.Text

        ds.Driver = cboDriver.Text

        ' For example, with UsingXero false and neither radNoUpdateOrCheckHourly nor
        ' radOnlyCheckHourly checked, the result is UPDATE. With UsingXero true, radUpdateHourly
        ' alone chooses between UPDATE and NO_UPDATE_OR_CHECK.
        If _comodMain.UsingXero(mRunningParallel) Then
            If radUpdateHourly.Checked Then
                ds.RateTreatment = DBRateTreatment.UPDATE
            Else
                ds.RateTreatment = DBRateTreatment.NO_UPDATE_OR_CHECK
            End If
        ElseIf radNoUpdateOrCheckHourly.Checked Then
            ds.RateTreatment = DBRateTreatment.NO_UPDATE_OR_CHECK
        ElseIf radOnlyCheckHourly.Checked Then
            ds.RateTreatment = DBRateTreatment.CHECK_ONLY
        Else
            ds.RateTreatment = DBRateTreatment.UPDATE
        End If

        ' This is placed after the choice above so HR3 formats always end with NO_UPDATE_OR_CHECK.
        If mPayrollFormat = enmPayrollFormat.HR3 OrElse mPayrollFormat = enmPayrollFormat.HR3_TEXT_FILE Then
            ds.RateTreatment = DBRateTreatment.NO_UPDATE_OR_CHECK
        End If

        If mPayrollFormat = enmPayrollFormat.QUICKBOOKS OrElse mPayrollFormat = enmPayrollFormat.RECKON_HOSTED OrElse mPayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE Then
            ds.NoNegOneTS = True
        Else
            ds.NoNegOneTS = chkNoNegOne.Checked
        End If

        ds.AllocTSToStartOfPeriod = chkAllocMYOBStartPeriod.Checked

        ' RECKON_HOSTED formats and VIEWPOINT read job costing from the check boxes
        ' chkByDepartment and chkByRole, and only those paths set JobMapping. Other formats read
        ' the radio buttons. MYOB_ADVANCED_API compares the TimesheetStatus already loaded in ds,
        ' because the combo's value is written to it only further down.
        Select Case mPayrollFormat
            Case enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, enmPayrollFormat.VIEWPOINT
                ds.ByDept = chkJobCosting.Checked AndAlso chkByDepartment.Checked
                ds.ByRole = chkJobCosting.Checked AndAlso chkByRole.Checked
                ds.JobMapping = CType(cboJobType.SelectedIndex, DBJobMapping)
            Case enmPayrollFormat.MYOB_ADVANCED_API
                If ds.TimesheetStatus = Global.StringTable.StringTable.GetMessageText(156234) Then
                    ds.ByDept = chkJobCosting.Checked AndAlso chkByDepartment.Checked
                    ds.ByRole = chkJobCosting.Checked AndAlso chkByRole.Checked
                    ds.JobMapping = CType(cboJobType.SelectedIndex, DBJobMapping)
                Else
                    ds.ByDept = chkJobCosting.Checked AndAlso radByDepartment.Checked
                    ds.ByRole = chkJobCosting.Checked AndAlso radByRole.Checked
                End If
            Case Else
                ds.ByDept = chkJobCosting.Checked AndAlso radByDepartment.Checked
                ds.ByRole = chkJobCosting.Checked AndAlso radByRole.Checked
        End Select

        If Not _comodMain.UsingXero(mRunningParallel) Then ds.DefaultJobCode = txtDefaultTrack.Text

        ds.Auth.PromptAtConnect = chkPrompt.Checked
        ds.Auth.Manual = chkXeroManual.Checked
        ds.CreateTSIndividually = chkXeroIndividually.Checked

        ' The IP box drives both RemoteIPAddress and UseCloud as opposites: checked gives the
        ' typed address and UseCloud False.
        ds.Auth.RemoteIPAddress = If(chkMYOBIP.Checked, txtMyobIP.Text, "")
        ' The second credential pair is always copied into ds.Auth, regardless of the storage
        ' choice.
        ds.Auth.Username2 = txtMyMYOBEmail.Text
        ds.Auth.Password2 = txtMyMYOBPassword.Text
        ds.Auth.UseCloud = Not chkMYOBIP.Checked

        ds.TimeoutSecs.Set = chkMaxTimeoutMYOB.Checked
        If chkMaxTimeoutMYOB.Checked Then
            ' Checked values above 3000 are capped: 5000 becomes 3000 and 300 stays 300. Unchecked
            ' stores 120.
            ds.TimeoutSecs.Value = CInt(If(updMaxTimeoutMYOB.Value > 3000D, 3000D, updMaxTimeoutMYOB.Value))
        Else
            ds.TimeoutSecs.Value = 120
        End If

        ds.SplitTimesheetBatches.Set = chkSplitTimesheetBatches.Checked
        If chkSplitTimesheetBatches.Checked Then
            ds.SplitTimesheetBatches.Value = CInt(updSplitTimesheetBatches.Value)
        Else
            ds.SplitTimesheetBatches.Value = 50
        End If

        ds.TimesheetStatus = CStr(cboTimesheetStatus.SelectedItem)
        ds.EmpJobCost = chkEnableServiceItems.Checked
        ds.EnableSuppliers = chkEnableSuppliers.Checked
        ds = Nothing

        ' Mappings are written before the user settings, and the form closes only after both
        ' writes have been called.
        If mRunningParallel Then
            ' While a capture is in progress, ConvertFromGlobalSettings from mMappings is skipped
            ' and the mappings are written without it.
            If Not Global.AppSettings.ControlHelpers.CaptureInProgress Then
                ConvertFromGlobalSettings(SecondaryParallel.Mappings, mMappings)
            End If
            _comodSerialise.WriteParallelsAPI2_0(Me, Cloud.Session.Username, PrimaryParallel, SecondaryParallel, False)
        Else
            If Not Global.AppSettings.ControlHelpers.CaptureInProgress Then
                ConvertFromGlobalSettings(PendingMappings, mMappings)
            End If
            _comodSerialise.WriteMappingsAPI2_0(Me, Cloud.Session.Username, StoredMappings, PendingMappings, False)
        End If

        ' The user settings, including ds, are written last. Close runs whatever this call
        ' returns.
        _comodSerialise.WriteUserSettingsAPI2_0(Me, Cloud.Session.Username, StoredUserSettings, PendingUserSettings, True, False)
        Close()

    End Sub


End Class
End Namespace
