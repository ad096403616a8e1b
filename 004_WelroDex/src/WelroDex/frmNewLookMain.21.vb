' Routes a click on a menu item of the main form to the dialog or action that goes with it,
' matching the item's caption against localised text looked up by numeric id. Several
' payroll-related branches share one sequence: clone the GarviDex settings, re-read and clone the
' global settings, ask which payroll to use when parallel payrolls run, then switch the clones to
' the parallel format if that payroll was chosen. The resulting copies are passed to a modal
' dialog, so the shared objects in _comodFiles are not the ones the dialog is given. A few
' branches also act after their dialog closes: the options view is refreshed, a restore may close
' the form, and onboarding entries may drop a settings menu entry.
Imports Microsoft.Win32

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits Form

    ''' <summary>
    ''' Matching is by item.Text alone, so a caption must equal the looked-up text exactly; a
    ''' caption that matches no Case falls through the Select and the click does nothing.
    ''' </summary>
    Private Sub HandleMenuItemClick(ByVal item As MenuItem)

        Dim selection As String = item.Text
        ' Select Case takes the first Case whose text matches, so if two ids resolved to the same
        ' caption only the earlier branch would run.
        Select Case selection
            Case StringTable.StringTable.GetMessageText(882444)
                Dim parallelsMode As Boolean = False
                ' Works on a clone so that switching PayrollFormat to the parallel format changes
                ' only this copy, not the shared GarviDex settings.
                Dim x As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)
                ' The read comes before the clone on the next line, so whatever it loads into
                ' _comodFiles.GlobalSettings is captured in the copy passed on.
                _comodSerialise.ReadGlobalSettings(Me, False, True, True, False)
                Dim exportSettings As clGlobalSettings = _comodMain.Clone(_comodFiles.GlobalSettings)

                ' The chooser appears only when parallel payrolls are on. Cancel leaves the
                ' handler with nothing opened, No selects the parallel payroll, and any other
                ' result keeps the primary one.
                If _comodFiles.GarviDex.RunningParallelPayrolls Then
                    Dim chooser As New frmNewLookParallelPayrollChooser
                    Dim chooserResult As DialogResult = chooser.ShowDialog(Me)
                    If chooserResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    If chooserResult = Windows.Forms.DialogResult.No Then parallelsMode = True
                End If

                If parallelsMode Then
                    ' Only the clone's format is switched, so the test below and the dialog see
                    ' the parallel format. The export settings are rebuilt by converting the live
                    ' GlobalSettings rather than the clone taken above.
                    x.PayrollFormat = x.ParallelPayrollFormat
                    exportSettings = ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(_comodFiles.GlobalSettings)
                End If

                ' Example: with the parallel payroll chosen and ParallelPayrollFormat set to
                ' ATTACHE_SINGLE_FILE, frmAttache opens even if the primary format is different;
                ' every other format goes to frmNewLookMeridian.
                If x.PayrollFormat = modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE Then
                    Dim fAb As New frmAttache(parallelsMode, exportSettings)
                    fAb.ShowDialog(Me)
                Else
                    Dim fMeridian As New frmNewLookMeridian(parallelsMode, x.PayrollFormat, exportSettings)
                    fMeridian.ShowDialog(Me)
                End If

            ' Same clone, choose and convert sequence as the branch above, but every format opens
            ' the payroll connection form with the chosen format and settings.
            Case CStr(GetResourceByIndex(882372))
                Dim parallelsMode As Boolean = False
                Dim x As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)
                _comodSerialise.ReadGlobalSettings(Me, False, True, True, False)
                Dim connectionSettings As clGlobalSettings = _comodMain.Clone(_comodFiles.GlobalSettings)

                If _comodFiles.GarviDex.RunningParallelPayrolls Then
                    Dim chooser As New frmNewLookParallelPayrollChooser
                    Dim chooserResult As DialogResult = chooser.ShowDialog(Me)
                    If chooserResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    If chooserResult = Windows.Forms.DialogResult.No Then parallelsMode = True
                End If

                If parallelsMode Then
                    x.PayrollFormat = x.ParallelPayrollFormat
                    connectionSettings = ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(_comodFiles.GlobalSettings)
                End If

                Dim fConnection As New frmNewLookSettingsPayrollConnection(parallelsMode, x.PayrollFormat, connectionSettings)
                fConnection.ShowDialog(Me)

            ' Three different captions open the same staff import form. It gets the whole GarviDex
            ' clone but only the MYOB part of the global settings.
            Case CStr(GetResourceByIndex(882246)), CStr(GetResourceByIndex(882326)), CStr(GetResourceByIndex(880714))
                Dim parallelsMode As Boolean = False
                Dim x As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)
                _comodSerialise.ReadGlobalSettings(Me, False, True, True, False)
                Dim bulkImportSettings As clGlobalSettings = _comodMain.Clone(_comodFiles.GlobalSettings)

                If _comodFiles.GarviDex.RunningParallelPayrolls Then
                    Dim chooser As New frmNewLookParallelPayrollChooser
                    Dim chooserResult As DialogResult = chooser.ShowDialog(Me)
                    If chooserResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    If chooserResult = Windows.Forms.DialogResult.No Then parallelsMode = True
                End If

                If parallelsMode Then
                    x.PayrollFormat = x.ParallelPayrollFormat
                    bulkImportSettings = ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(_comodFiles.GlobalSettings)
                End If

                Dim frmstaffImport_API As New frmNewLookImportStaff_API(parallelsMode, x, bulkImportSettings.MYOB)
                ' If the new form was disposed during construction, nothing is shown.
                If Not frmstaffImport_API.IsDisposed Then ShowFormDialog(frmstaffImport_API, Me)

            Case CStr(GetResourceByIndex(882220))

                ' This test reads the live PayrollFormat, not a clone. With the FlareHR flag or
                ' the ASCENDER format, the generic bulk import form opens with no parallel chooser
                ' at all.
                If _comodFiles.GarviDex.Custom.EnableFlareHRBulkStaffImport OrElse
                   _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then

                    Dim expImpForm As New frmBulkImport_API()
                    If Not expImpForm.IsDisposed Then ShowFormDialog(expImpForm, Me)

                Else

                    ' In every other case, the same clone and parallel choice feed the staff
                    ' import form, this time with the full global settings object.
                    Dim parallelsMode As Boolean = False
                    Dim x As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)
                    _comodSerialise.ReadGlobalSettings(Me, False, True, True, False)
                    Dim importGl As clGlobalSettings = _comodMain.Clone(_comodFiles.GlobalSettings)

                    If _comodFiles.GarviDex.RunningParallelPayrolls Then
                        Dim chooser As New frmNewLookParallelPayrollChooser
                        Dim chooserResult As DialogResult = chooser.ShowDialog(Me)
                        If chooserResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
                        If chooserResult = Windows.Forms.DialogResult.No Then parallelsMode = True
                    End If

                    If parallelsMode Then
                        x.PayrollFormat = x.ParallelPayrollFormat
                        importGl = ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(_comodFiles.GlobalSettings)
                    End If

                    Dim frmstaffImport_API As New frmImportMeridianStaff_API(parallelsMode, x, importGl)
                    If Not frmstaffImport_API.IsDisposed Then ShowFormDialog(frmstaffImport_API, Me)

                End If

            Case CStr(GetResourceByIndex(882746))
                Dim fPayroll As New frmNewLookSettingsPayroll
                ' The legacy-look control is hidden before the payroll settings dialog is shown.
                SetControlVisible(fPayroll.nckLegacyLook, False)
                fPayroll.ShowDialog(Me)

            Case CStr(GetResourceByIndex(882176))
                Dim fGeneral As New frmNewLookSettingsGeneral(Me)
                fGeneral.ShowDialog(Me)

            Case StringTable.StringTable.GetMessageText(880620)
                Dim fRoster As New frmNewLookSettingsRoster
                fRoster.ShowDialog(Me)
                ' Runs only after the modal roster dialog has closed, so the main form's options
                ' view picks up whatever that dialog changed.
                RefreshOptionsView(False)

            Case CStr(GetResourceByIndex(335778))
                Dim fLeave As New frmNewLookSettingsLeave
                fLeave.ShowDialog(Me)

            Case CStr(GetResourceByIndex(882500))
                Dim fPayLevels As New frmNewLookSettingsPayLevels("")
                fPayLevels.ShowDialog(Me)

            Case StringTable.StringTable.GetMessageText(882664)
                Dim fHolidays As New frmNewLookSettingsPublicHolidays("")
                fHolidays.ShowDialog(Me)
                ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is
                ' disposed here once it returns.
                fHolidays.Dispose()

            Case CStr(GetResourceByIndex(882524))
                Dim fQualifications As New frmNewLookSettingsQualifications_API
                fQualifications.ShowDialog(Me)

            Case CStr(GetResourceByIndex(882556))
                Dim fDepartments As New frmNewLookSettingsDepartments_API
                fDepartments.ShowDialog(Me)

            Case StringTable.StringTable.GetMessageText(882582)
                Dim fRoles As New frmNewLookSettingsRoles
                fRoles.ShowDialog(Me)

            Case CStr(GetResourceByIndex(882810))
                Dim fTimesheets As New frmNewLookSettingsTimesheets
                fTimesheets.ShowDialog(Me)

            Case CStr(GetResourceByIndex(883160))
                Dim fColours As New frmNewLookSettingsColours
                fColours.ShowDialog(Me)

            Case CStr(GetResourceByIndex(883126))
                Dim fLocations As New frmNewLookStaffLocations_API
                fLocations.ShowDialog(Me)

            Case CStr(GetResourceByIndex(883230))
                Dim fSurvey As New frmNewLookSurveySettings
                fSurvey.ShowDialog(Me)

            Case CStr(GetResourceByIndex(882994))
                Dim fPortal As New frmNewLookPortalSetup
                fPortal.ShowDialog(Me)

            Case CStr(GetResourceByIndex(882940))
                ' Reads a value named after the assembly plus a suffix, under a key path that
                ' gains an extra segment on 64-bit Windows. GetValue returns the "" default when
                ' the value is missing, so a missing value also differs from the expected text and
                ' leads to the write.
                If My.Computer.Registry.GetValue(GetResourceByIndex(260792) & If(Environment.Is64BitOperatingSystem, GetResourceByIndex(260852), "") & GetResourceByIndex(260880),
                                                 My.Application.Info.AssemblyName & GetResourceByIndex(261030), "") <> StringTable.StringTable.GetMessageText(261042) Then
                    ' Writes the DWORD 11000 under the same key and value name that were just
                    ' read.
                    Try
                        My.Computer.Registry.SetValue(StringTable.StringTable.GetMessageText(260792) & CStr(If(Environment.Is64BitOperatingSystem, GetResourceByIndex(260852), "")) & CStr(GetResourceByIndex(260880)),
                                                      My.Application.Info.AssemblyName & GetResourceByIndex(261030), 11000, RegistryValueKind.DWord)
                    Catch ex As Exception
                        ' If the registry write fails, its message is shown and the handler exits,
                        ' so the mobile settings form is not opened.
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetResourceByIndex(261124) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End Try
                End If

                Dim fMobile As New frmNewLookMobileSettings
                fMobile.ShowDialog(Me)

            Case StringTable.StringTable.GetMessageText(882890)
                Dim fClockin As New frmNewLookBatchMobileClockin
                fClockin.ShowDialog(Me)

            Case StringTable.StringTable.GetMessageText(880472)
                Dim fAudit As New frmNewLookAuditSelection(modEnums.enmAuditType.ROSTER)
                fAudit.ShowDialog(Me)

            Case CStr(GetResourceByIndex(883192))
                Dim fAudit As New frmNewLookAuditSelection(modEnums.enmAuditType.STAFF)
                fAudit.ShowDialog(Me)

            Case CStr(GetResourceByIndex(883208))
                Dim fAudit As New frmNewLookAuditSelection(modEnums.enmAuditType.TIMESHEETS)
                fAudit.ShowDialog(Me)

            Case CStr(GetResourceByIndex(882776))
                ' Backup and restore share frmNewLookBackup_API. The first argument picks backup
                ' (True) or restore (False), with the user name, password and
                ' PureAPIMasqueradingAs value taken from _comodFiles.Access.
                Dim fBackup As New frmNewLookBackup_API(True, CStr(GetUserName(_comodFiles.Access)), CStr(GetPassword(_comodFiles.Access)), _comodFiles.Access.PureAPIMasqueradingAs)
                fBackup.ShowDialog(Me)

            Case StringTable.StringTable.GetMessageText(882792)
                Dim fRestore As New frmNewLookBackup_API(False, CStr(GetUserName(_comodFiles.Access)), CStr(GetPassword(_comodFiles.Access)), _comodFiles.Access.PureAPIMasqueradingAs)
                fRestore.ShowDialog(Me)
                ' The restore dialog reports through retCloseApp whether the application should
                ' end; Close then closes this main form.
                If fRestore.retCloseApp Then
                    Close()
                End If

            Case CStr(GetResourceByIndex(882472))
                Dim fAward As New frmAwardTest
                ' The form layout is applied before the award test form is shown.
                ApplyFormLayout(fAward)
                fAward.ShowDialog(Me)

            Case CStr(GetResourceByIndex(883578))
                ' When UsesOptAllow is off, this caption does nothing.
                If _comodFiles.GarviDex.Custom.UsesOptAllow Then
                    Dim fOptAllow As New frmOptAllowSettings
                    fOptAllow.ShowDialog()
                End If

            Case CStr(GetResourceByIndex(883046))
                ' When onboarding is already provisioned, the dialog is skipped and an entry is
                ' removed by key from the settings menu instead.
                If IsOnboardingProvisioned() Then
                    GetSettingsMenu().MenuItems.RemoveByKey(CStr(GetResourceByIndex(883022)))
                Else
                    Dim fProvision As New frmNewLookProvisionOnboarding
                    fProvision.ShowDialog(Me)
                End If

            Case CStr(GetResourceByIndex(883090))
                ' Same provisioning check as the branch above, here guarding the form that links
                ' to an existing onboarding setup.
                If IsOnboardingProvisioned() Then
                    GetSettingsMenu().MenuItems.RemoveByKey(StringTable.StringTable.GetMessageText(883022))
                Else
                    Dim fLink As New frmNewLookOnboardingLinkToExisting
                    fLink.ShowDialog(Me)
                End If

            Case StringTable.StringTable.GetMessageText(883264)
                Dim fSales As New frmNewLookSales
                fSales.ShowDialog(Me)

            Case StringTable.StringTable.GetMessageText(880556)
                Dim fSalesSettings As New frmNewLookSalesSettings
                fSalesSettings.ShowDialog(Me)

            Case CStr(GetResourceByIndex(882698))
                ' Users and sites are reloaded through _comodMain, with this form passed in.
                _comodMain.LoadUsersAndSites(Me)

            Case StringTable.StringTable.GetMessageText(882424)
                LoadSitesAndPayrollSettings()

            Case StringTable.StringTable.GetMessageText(880584)
                ImportAccruals()

            Case StringTable.StringTable.GetMessageText(882396)

        End Select

    End Sub
End Class
End Namespace
