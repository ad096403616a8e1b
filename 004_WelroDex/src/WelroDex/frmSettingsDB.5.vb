' Fills the settings form from the saved payroll settings held in mMappings.MYOB, creating an
' empty settings object first when none exists. It sets the connection flags, then builds one list
' row per site whose columns depend on mPayrollFormat and on whether Xero is in use. It then sets
' the hourly-rate options, fills the driver list from registry value names, and shows or hides the
' job-costing controls. Last it loads credentials, timeout and batch limits and the timesheet
' status. Viewpoint client secrets go into SettingValues by site name instead of into the grid,
' and the form is skinned only after every control has its value.
Namespace WelroDex
    Partial Public Class frmSettingsDB
        Inherits Form

        Private Sub LoadSettings(sender As Object, e As EventArgs)
            Dim existing As clGlobalSettings.MyobSettings
            Dim item As ListViewItem
            Dim fileIndex As Integer
            Dim valueNames As String()

            ' Runs only at run time, so the designer never touches mMappings or the registry.
            If Me.DesignMode Then Return

            ' A new settings object is stored back into mMappings, so every read below sees its
            ' defaults and later code finds a non-null MYOB entry.
            If mMappings.MYOB Is Nothing Then
                mMappings.MYOB = New clGlobalSettings.MyobSettings()
            End If
            existing = mMappings.MYOB

            chkPremier.Checked = existing.UsePremier
            chkEnterprise.Checked = existing.UseEnterprise

            ' If working out the connect type throws, the combo falls back to its first entry
            ' instead of failing the load.
            Try
                cboConnect.Text = GetPremierConnectType(existing)
            Catch ex As Exception
                cboConnect.SelectedIndex = 0
            End Try

            ' With neither Premier nor Enterprise ticked, the first entry is forced even if a
            ' connect type was found above.
            If Not chkPremier.Checked AndAlso Not chkEnterprise.Checked Then
                cboConnect.SelectedIndex = 0
            End If

            For siteIndex As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                item = lvwFiles.Items.Add(_comodFiles.GarviDex.Sites(siteIndex).FullSiteName)

                ' The lookup key is the site name only when this location is the payroll bureau of
                ' a centralised bureau; otherwise it is the session user name, so every row looks
                ' up the same company file.
                fileIndex = existing.IndexOfCompanyFile(If(_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau, _comodFiles.GarviDex.Sites(siteIndex).SiteName, Cloud.Session.modSession.Username))

                ' No saved company file for this key, so the row gets blank cells. The Reckon
                ' auth-once and MYOB Advanced padding below gives those rows as many cells as a
                ' saved row: four for Reckon auth-once, five for MYOB Advanced.
                If fileIndex = -1 Then
                    item.SubItems.Add("")
                    ' Xero, Taldetec cross-charging and MYOB Advanced leave the pay group batch
                    ' blank here; MYOB Advanced shows it in its last cell below. Other formats
                    ' show the site's batch.
                    If _comodMain.UsingXero(mRunningParallel) OrElse mPayrollFormat = modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING OrElse mPayrollFormat = modEnums.enmPayrollFormat.MYOB_ADVANCED_API Then
                        item.SubItems.Add("")
                    Else
                        item.SubItems.Add(_comodFiles.GarviDex.Sites(siteIndex).PayGroupBatch)
                    End If
                    item.SubItems.Add("")

                    If mPayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE Then
                        item.SubItems.Add("")
                    ElseIf mPayrollFormat = modEnums.enmPayrollFormat.MYOB_ADVANCED_API Then
                        item.SubItems.Add("")
                        item.SubItems.Add(If(_comodMain.UsingXero(mRunningParallel), "", _comodFiles.GarviDex.Sites(siteIndex).PayGroupBatch))
                    End If
                Else
                    ' A saved company file exists, so its values fill the cells in the column
                    ' order that the current format uses.
                    With existing.CompanyFiles(fileIndex)
                        ' Column order differs by format: Taldetec puts the job number before the
                        ' company file, and Xero puts it after.
                        If mPayrollFormat = modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING Then
                            item.SubItems.Add(.JobNumber)
                            item.SubItems.Add(.CompanyFile)
                            item.SubItems.Add("")
                        ElseIf _comodMain.UsingXero(mRunningParallel) Then
                            item.SubItems.Add(.CompanyFile)
                            item.SubItems.Add(.JobNumber)
                            item.SubItems.Add("")
                        ElseIf mPayrollFormat = modEnums.enmPayrollFormat.COMPANION_SOFTWARE Then
                            item.SubItems.Add(_comodFiles.GarviDex.Sites(siteIndex).PayGroupBatch)
                            item.SubItems.Add(.JobNumber)
                            item.SubItems.Add("")
                        ElseIf mPayrollFormat = modEnums.enmPayrollFormat.MYOB_ADVANCED_API Then
                            item.SubItems.Add(.CompanyFile)
                            If .MYOBAdvanced IsNot Nothing Then
                                item.SubItems.Add(.MYOBAdvanced.URL)
                                item.SubItems.Add(.MYOBAdvanced.ClientId)
                                item.SubItems.Add(.MYOBAdvanced.ClientSecret)
                            Else
                                item.SubItems.Add("")
                                item.SubItems.Add("")
                                item.SubItems.Add("")
                            End If
                            ' The pay group batch is always the site's own, even when a company
                            ' file is saved.
                            item.SubItems.Add(_comodFiles.GarviDex.Sites(siteIndex).PayGroupBatch)
                        ElseIf mPayrollFormat = modEnums.enmPayrollFormat.SAASU Then
                            item.SubItems.Add(.CompanyFile)
                        ElseIf mPayrollFormat = modEnums.enmPayrollFormat.VIEWPOINT Then
                            ' For Viewpoint the third cell stays blank and the client secret is
                            ' kept in SettingValues under the company file's site name instead of
                            ' being shown in the grid.
                            If .MYOBAdvanced IsNot Nothing Then
                                item.SubItems.Add(.MYOBAdvanced.URL)
                                item.SubItems.Add(.MYOBAdvanced.ClientId)
                                item.SubItems.Add("")
                                If Not SettingValues.ContainsKey(.SiteName) Then
                                    SettingValues.Add(.SiteName, "")
                                End If
                                SettingValues(.SiteName) = .MYOBAdvanced.ClientSecret
                            Else
                                item.SubItems.Add("")
                                item.SubItems.Add("")
                                item.SubItems.Add("")
                                ' Makes sure each Viewpoint site has an entry even without stored
                                ' credentials; a value already present is left as it is.
                                If Not SettingValues.ContainsKey(.SiteName) Then
                                    SettingValues.Add(.SiteName, "")
                                End If
                            End If
                        Else
                            item.SubItems.Add(.CompanyFile)
                            item.SubItems.Add(_comodFiles.GarviDex.Sites(siteIndex).PayGroupBatch)
                            item.SubItems.Add(.JobNumber)
                        End If

                        ' The status cell is added after the format-specific cells, so it is
                        ' always the last column for Reckon auth-once.
                        If mPayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE Then
                            item.SubItems.Add(.Status)
                        End If
                    End With
                End If

                ' Tags the row with the same key used for the company file lookup above.
                item.Tag = If(_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau, _comodFiles.GarviDex.Sites(siteIndex).SiteName, Cloud.Session.modSession.Username)
            Next

            ' Under Xero only UpdateRatesInXero decides the radio. Otherwise "only check" wins
            ' over "do not update", and updating is the default when neither flag is set.
            If _comodMain.UsingXero(mRunningParallel) Then
                If existing.UpdateRatesInXero Then
                    radUpdateHourly.Checked = True
                Else
                    radNoUpdateOrCheckHourly.Checked = True
                End If
            ElseIf existing.OnlyCheckHourlyRates Then
                radOnlyCheckHourly.Checked = True
                ' The no-negative-one option is loaded only when only checking rates is chosen.
                chkNoNegOne.Checked = existing.NoNegOneTS
            ElseIf existing.DoNotUpdateHourlyRates Then
                radNoUpdateOrCheckHourly.Checked = True
            Else
                radUpdateHourly.Checked = True
            End If

            Try
                ' OpenSubKey returns Nothing when the key is missing; GetValueNames then throws,
                ' and the empty Catch leaves the driver list empty.
                Using driverKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(CStr(LookUpById(394154)), False)
                    valueNames = driverKey.GetValueNames()
                End Using
                For i As Integer = 0 To valueNames.Length - 1
                    cboDriver.Items.Add(valueNames(i))
                Next
            Catch ex As Exception
            End Try

            Try
                cboDriver.Text = existing.Driver
            Catch ex As Exception
            End Try

            ' When no driver was saved, the list is scanned from the end, so the last matching
            ' name wins; for items A1, B, A2 where both A entries match, A2 is picked.
            If cboDriver.Text = "" Then
                For x As Integer = cboDriver.Items.Count - 1 To 0 Step -1
                    If cboDriver.Items(x).ToString().ToUpper().StartsWith(CStr(LookUpById(394236))) Then
                        cboDriver.Text = CStr(cboDriver.Items(x))
                        Exit For
                    End If
                Next
            End If

            Select Case mPayrollFormat
                Case modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    chkByDepartment.Visible = mbAllowJobCosting
                    chkByRole.Visible = mbAllowJobCosting
                    radByDepartment.Visible = False
                    radByRole.Visible = False
                Case modEnums.enmPayrollFormat.MYOB_ADVANCED_API
                    ' For MYOB Advanced the job-costing check boxes appear only when the timesheet
                    ' status equals the looked-up value, and the radio buttons only when it
                    ' differs.
                    chkByDepartment.Visible = mbAllowJobCosting AndAlso existing.TimesheetStatus = CStr(LookUpById(156234))
                    chkByRole.Visible = mbAllowJobCosting AndAlso existing.TimesheetStatus = CStr(LookUpById(156234))
                    radByDepartment.Visible = existing.TimesheetStatus <> CStr(LookUpById(156234))
                    radByRole.Visible = existing.TimesheetStatus <> Global.StringTable.StringTable.GetMessageText(156234)
                Case modEnums.enmPayrollFormat.VIEWPOINT
                    chkByDepartment.Visible = mbAllowJobCosting
                    chkByRole.Visible = mbAllowJobCosting
                    radByDepartment.Visible = False
                    radByRole.Visible = False
                ' Other formats hide the check boxes but leave the radio buttons' visibility as
                ' the designer set it.
                Case Else
                    chkByDepartment.Visible = False
                    chkByRole.Visible = False
            End Select

            chkPrompt.Checked = existing.PromptCred
            chkAllocMYOBStartPeriod.Checked = Not existing.AllocTSToDay
            chkJobCosting(False) = existing.ByDepartment OrElse existing.ByRole

            radByDepartment.Checked = existing.ByDepartment
            radByRole.Checked = existing.ByRole
            ' With neither department nor role saved, the department radio is chosen so one option
            ' is always selected.
            If Not existing.ByDepartment AndAlso Not existing.ByRole Then
                radByDepartment.Checked = True
            End If

            chkByDepartment.Checked = existing.ByDepartment
            chkByRole.Checked = existing.ByRole

            txtDefaultTrack.Text = existing.DefaultJobCode
            chkXeroManual(False) = existing.UseManualXeroAuth
            chkXeroFullManual.Checked = existing.UseFullManualXeroAuth
            chkXeroIndividually.Checked = existing.CreateXeroEntriesIndividually

            chkMYOBIP(False) = Not existing.UseMYOBCloud
            ' A blank saved address shows the looked-up default text instead.
            txtMYOBIP.Text = If(existing.RemoteIPAddress = "", CStr(LookUpById(261492)), existing.RemoteIPAddress)

            ' Local options are read before the next line uses
            ' LocOpts.StorePayrollCredentialsGlobally.
            _comodSerialise.ReadLocOpts(Me, "", "")
            chkStoreCredentialsGlobally.Checked = _comodFiles.LocOpts.StorePayrollCredentialsGlobally
            txtUserID.Text = _comodMain.GetUserIdForPayrollSystem(mMappings.MYOB)
            txtPassword.Text = _comodMain.GetPasswordForPayrollSystem(mMappings.MYOB)
            txtMyMYOBEmail.Text = GetMyobEmail(mMappings.MYOB)
            txtMyMYOBPassword.Text = GetMyobPassword(mMappings.MYOB)

            chkMaxTimeoutMYOB(False) = existing.EnableTimeout
            ' Timeouts above 3000 are shown as 3000; for example 5000 becomes 3000 and 120 stays
            ' 120.
            updMaxTimeoutMYOB.Value = If(existing.RequestTimeoutSeconds > 3000, 3000, existing.RequestTimeoutSeconds)
            chkSplitTimesheetBatches(False) = existing.EnableTimesheetBatchOverride
            ' The stored batch size is shown only when the override is on; otherwise 50 is shown,
            ' whatever was saved.
            updSplitTimesheetBatches.Value = If(chkSplitTimesheetBatches(False), existing.SplitTimesheetBatches, 50)

            chkEnableServiceItems.Checked = existing.EmpJobCost
            chkEnableSuppliers.Checked = existing.EnableSuppliers

            If _comodMain.UsingXero(mRunningParallel) Then
                cbTimesheetStatus.Visible = True
                lblTimesheetStatus.Visible = True
                cbTimesheetStatus.SelectedItem = existing.TimesheetStatus
            ElseIf mPayrollFormat = modEnums.enmPayrollFormat.MYOB_ADVANCED_API Then
                cbTimesheetStatus.Visible = True
                lblTimesheetStatus.Visible = True
                ' For MYOB Advanced a status equal to the looked-up value selects the first entry
                ' rather than being matched by text.
                If existing.TimesheetStatus = CStr(LookUpById(147072)) Then
                    cbTimesheetStatus.SelectedIndex = 0
                Else
                    cbTimesheetStatus.SelectedItem = existing.TimesheetStatus
                End If
            End If

            ' Only the local reference is dropped; the settings object stays in mMappings.MYOB.
            existing = Nothing

            ' Skinning and fitting run after all values are set, so the layout reflects the final
            ' visibility of every control.
            Global.Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
            IsInitializing = True
        End Sub

    End Class

End Namespace
