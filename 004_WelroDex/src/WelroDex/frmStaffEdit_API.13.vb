' Sends a new staff member to the payroll onboarding service before the staff record is written,
' then writes the record only if that step succeeded. SaveStaff checks the settings that rule out
' onboarding, and SubmitStaffChanges picks a route by payroll format: a roster CSV export or an
' API call that starts onboarding. Both routes update the passed item's SiteInfo(_siteKey) FlareId
' and Onboarding status and clear IsNonPayroll, so the later Write stores those values.
' ConfirmOnboarding reloads the stored staff list, finds the member by name and runs onboarding on
' a background task while the form keeps pumping messages.
Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Private Function SaveStaff(ByRef a As ObsaTo.Core.StaffListItem) As Boolean
        ' The result starts as True, so each early exit below counts as success even though
        ' nothing is submitted or written here.
        SaveStaff = True
        ' Onboarding is skipped in edit mode, without an API key, when onboarding is turned off
        ' for the site, or when this location is the payroll bureau.
        If mbForEdit Then Exit Function
            If _comodFiles.GarviDex.Flare.APIKey = "" Then Exit Function
            If Not _comodFiles.SiteSettings.StaffOnboardingEnabled Then Exit Function
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then Exit Function

        ' While a capture is running, a waiting overlay covers the form for the whole submit, and
        ' Using disposes it even if SubmitStaffChanges throws.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Using oWait As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                SaveStaff = SubmitStaffChanges(a)
            End Using
        Else
            Cursor = Cursors.WaitCursor
            SaveStaff = SubmitStaffChanges(a)
        End If
    End Function

    Private Function SubmitStaffChanges(ByRef a As ObsaTo.Core.StaffListItem) As Boolean
        Dim bOK As Boolean

            ' The CSV payroll format goes through a roster export, and every other format goes
            ' through the onboarding API.
            If _comodFiles.GarviDex.PayrollFormat = enmPayrollFormat.E_PAYROLL_CSV Then
                bOK = PrepareOnboardingDetails(a)
            Else
                bOK = BeginOnboarding(a)
            End If

        ' The write happens only after onboarding succeeds, so a new FlareId and status are saved
        ' with the rest of the edits. On failure nothing is written and False is returned.
        If bOK Then
            StaffUtilsv2_0.modAPIStaffv2_0.Write(Me, _siteKey, True, mStaffMemberOrig, a, False, Nothing, Nothing, "", "", True)
        End If
        Return bOK
    End Function

    Private Function PrepareOnboardingDetails(ByRef a As ObsaTo.Core.StaffListItem) As Boolean
        Dim sError As String
        Dim sFlareId As String

        ' The export runs only for a member flagged for onboarding who has no FlareId yet, plus a
        ' code, first name, surname and email. Any other member returns True with no change.
        If a.SiteInfo(_siteKey).Onboarding <> 0 AndAlso a.SiteInfo(_siteKey).FlareId = 0 _
            AndAlso CStr(GetStaffListItemCode(a)) <> "" AndAlso a.FirstName <> "" _
            AndAlso a.Surname <> "" AndAlso a.Email <> "" Then
            sError = ""
            sFlareId = ""
            ' An unset DOB or start date is sent as Nothing rather than as a formatted value.
            If Not RosterSync.RosterUploader.ExportStaffRoster(sFlareId, sError, a.Surname, a.FirstName, a.Email,
                                                               If(a.DOB.Set, Format(a.DOB.Value, ""), Nothing),
                                                               If(a.StartDate.Set, Format(a.StartDate.Value, ""), Nothing)) Then
                ' The exporter's error text is shown, and False stops SubmitStaffChanges from
                ' writing.
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, sError, MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If
            ' CLng raises an exception if the returned id is empty or not numeric. The status
            ' becomes ONBOARDING here, while the API route sets ONBOARDED.
            a.SiteInfo(_siteKey).FlareId = CLng(sFlareId)
            a.SiteInfo(_siteKey).Onboarding = ObsaTo.Core.OnboardingStatus.ONBOARDING
            a.IsNonPayroll = False
        End If
        Return True
    End Function

    Private Function BeginOnboarding(ByRef a As ObsaTo.Core.StaffListItem) As Boolean
        Dim sError As String
        Dim bResult As Boolean
        Dim sStatus As String
        Dim bBegin As Boolean
        Dim sName As String
        Dim lFlareId As Long

        sError = ""
        sStatus = ""
        lFlareId = 0
        bBegin = False

            ' A centralised bureau starts onboarding without a prompt when mbOnboarding is set and
            ' this location isn't the bureau. Otherwise the same eligibility as the CSV route
            ' applies, except the code check, and the user must confirm.
            If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                If mbOnboarding AndAlso Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    bBegin = True
                End If
            ElseIf a.SiteInfo(_siteKey).Onboarding <> 0 AndAlso a.SiteInfo(_siteKey).FlareId = 0 _
                AndAlso a.FirstName <> "" AndAlso a.Surname <> "" AndAlso a.Email <> "" Then
                sName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(_siteKey, a, Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False, False, False, False, False)
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & sName & "", MsgBoxStyle.YesNo, "" & sName & "") = DialogResult.Yes Then
                    bBegin = True
                End If
            End If

            ' If the member isn't eligible or the user declines, the method returns True, so the
            ' staff record is still written.
            If Not bBegin Then Return True

            ' On success the call returns the new id through lFlareId, along with bResult and
            ' sStatus.
            If Not _comodMain.BridaToAPIv2_0.BeginFlareOnboarding(_comodMain.UseFlareSandbox, _siteKey, CStr(GetStaffListItemCode(a)), a.FirstName, a.Surname, a.Email,
                                                                 GetFlareEmploymentBasis(), _comodFiles.GarviDex.FinishOnboardingAndSendWelcomeEmail,
                                                                 lFlareId, bResult, sStatus, sError) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, sError, MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If

            a.IsNonPayroll = False
            a.SiteInfo(_siteKey).FlareId = lFlareId
            a.SiteInfo(_siteKey).Onboarding = ObsaTo.Core.OnboardingStatus.ONBOARDED

            ' If the setting is on, a further Yes/No prompt can open an external process once
            ' onboarding has begun.
            If _comodFiles.GarviDex.OpenFlareOnceOnboarded Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.YesNo, "") = DialogResult.Yes Then
                    Process.Start("")
                End If
            End If

        Return True
    End Function

    Private Function ConfirmOnboarding(ByRef a As ObsaTo.Core.StaffListItem) As Boolean
        Dim oLookup As ApiLookupState = Nothing
        Dim oSave As ApiSaveState = Nothing
        Dim tSave As Threading.Tasks.Task
        Dim oMessage As ApiMessageState = Nothing
        Dim tMessage As Threading.Tasks.Task
        Dim sName As String

        ' As in SaveStaff, each early exit below returns True.
        ConfirmOnboarding = True
            If _comodFiles.GarviDex.Flare.APIKey = "" Then Exit Function
            If Not _comodFiles.SiteSettings.StaffOnboardingEnabled Then Exit Function

            ' The edited and original staff lists are read fresh from storage, so the checks below
            ' use the stored copy rather than the in-memory item.
            oLookup = New ApiLookupState(oLookup)
            oLookup.OwnerForm = Me
            oLookup.EditedStaff = New ObsaTo.Core.StaffList
            oLookup.OriginalStaff = New ObsaTo.Core.StaffList
            _comodSerialise.ReadStaffAPI2_0(Me, _siteKey, msSiteName, oLookup.EditedStaff, oLookup.OriginalStaff, True)

            ' The XERO_API flag goes to both FullName and IndexOfName, so the name is built and
            ' matched the same way. A miss returns -1.
            sName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(_siteKey, a, Not _comodFiles.LocOpts.ShowSurnameLast, False,
                                                                                _comodFiles.GarviDex.PayrollFormat = enmPayrollFormat.XERO_API,
                                                                                False, False, False, False, False)
            oLookup.StaffIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(_siteKey, oLookup.OriginalStaff, sName, False, True,
                                                                            _comodFiles.GarviDex.PayrollFormat = enmPayrollFormat.XERO_API,
                                                                            False, "", False)
            If oLookup.StaffIndex = -1 Then Exit Function

            ' With a centralised bureau, only a non-bureau location with mbOnboarding set runs the
            ' non-payroll onboarding, and it does so without a prompt.
            If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                If Not mbOnboarding Then Exit Function
                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then Exit Function

                oMessage = New ApiMessageState(oMessage)
                oMessage.Context = oLookup
                oMessage.StatusMessage = ""
                oMessage.ErrorMessage = ""
                oMessage.FlareId = 0
                ' The task runs off the UI thread while DoEvents keeps the form responsive, which
                ' means user input can be handled before the task completes.
                tMessage = New Threading.Tasks.Task(AddressOf oMessage.RunNonPayrollOnboarding)
                tMessage.Start()
                Do While Not tMessage.IsCompleted
                    My.Application.DoEvents()
                Loop

                ' Any non-empty status message counts as failure and returns False.
                If oMessage.StatusMessage <> "" Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, oMessage.StatusMessage, MsgBoxStyle.OkOnly, Nothing)
                    Return False
                End If
            Else
                ' Every field must be present on the stored member before the user is asked to
                ' confirm.
                If oLookup.OriginalStaff.Items(oLookup.StaffIndex).SiteInfo(_siteKey).Onboarding = 0 Then Exit Function
                If mOrig.SiteInfo(_siteKey).FlareId <> 0 Then Exit Function
                If CStr(GetStaffListItemCode(oLookup.OriginalStaff.Items(oLookup.StaffIndex))) = "" Then Exit Function
                If oLookup.OriginalStaff.Items(oLookup.StaffIndex).FirstName = "" Then Exit Function
                If oLookup.OriginalStaff.Items(oLookup.StaffIndex).Surname = "" Then Exit Function
                If oLookup.OriginalStaff.Items(oLookup.StaffIndex).Email = "" Then Exit Function

                If MessageDialogs.MessageBoxCompat.ShowMessage(Me,
                        "" & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(_siteKey, oLookup.OriginalStaff.Items(oLookup.StaffIndex), Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False, False, False, False, False) & "",
                        MsgBoxStyle.YesNo,
                        "" & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(_siteKey, oLookup.OriginalStaff.Items(oLookup.StaffIndex), Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False, False, False, False, False) & "") <> DialogResult.Yes Then
                    Exit Function
                End If

                oSave = New ApiSaveState(oSave)
                oSave.Context = oLookup
                oSave.Message = ""
                oSave.Status = ""
                oSave.FlareId = 0
                ' The onboarding steps run in the background with the same wait loop.
                tSave = New Threading.Tasks.Task(AddressOf oSave.RunOnboardingSteps)
                tSave.Start()
                Do While Not tSave.IsCompleted
                    My.Application.DoEvents()
                Loop

                ' A message from the save state is shown, but the result stays True.
                If oSave.Message <> "" Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, oSave.Message, MsgBoxStyle.OkOnly, Nothing)
                End If
            End If
    End Function

End Class
End Namespace
