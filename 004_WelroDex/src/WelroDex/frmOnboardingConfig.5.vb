' Maps onboarding settings in both directions between this form's controls and a
' Staff_OnBoarding.OnBoardingConfig object, through one method that takes a direction flag. With
' ForUpdate True it reads the checkboxes, radio buttons, text boxes and attachment paths into the
' config, then calls itself with False. That second pass repaints every control from the config it
' just built, so the screen shows the saved shape. With ForUpdate False it also fills empty email
' HTML with default text and copies stored attachments to the temp folder. Both directions share
' _promptSections and ListOfOnboardingAttachmentsPaths with the rest of the form.
Namespace WelroDex
Partial Public Class frmOnboardingConfig
    Inherits Form

    ''' <summary>
    ''' ConfigObject is ByRef so that when the caller passes Nothing, the new config created below
    ''' replaces the caller's variable. Callers of either direction can therefore pass an unset
    ''' reference.
    ''' </summary>
    Public Sub MapInputsFromToConfig(ByRef ConfigObject As Staff_OnBoarding.OnBoardingConfig, ForUpdate As Boolean)

        If ConfigObject Is Nothing Then

            ConfigObject = New Staff_OnBoarding.OnBoardingConfig

        End If

        If ForUpdate Then

            ' Save direction: the config is overwritten from the controls, and the method then
            ' recurses at the end to refresh the form.
            With ConfigObject

                .ClientPromptsEnabled = Me.chkCustomPrompts.Checked

                .ClientPrompts = _promptSections

                .SiteCode = ThisSiteNameContextToSite()

                .SiteName = _comodFiles.GarviDex.GetFullSiteName(ThisSiteNameContextToSite())

                ' With exactly one site, the name from the site lookup above is replaced by the
                ' result of GetFullSiteName with an empty code.
                If _comodFiles.GarviDex.Sites.Count = 1 Then

                    .SiteName = _comodFiles.GarviDex.GetFullSiteName("")

                End If

                ' Centralised Contact Fields
                .Centralised_Payroll_Contact.ContactEmail = Me.txtPayrollContact_Email.Text

                .Centralised_Payroll_Contact.ContactMobile = Me.txtPayrollContact_Mobile.Text

                .Centralised_Payroll_Contact.ContactPhoneNumber = Me.txtPayrollContact_PhNumber.Text

                .Centralised_Payroll_Contact.Contactname = Me.txtCentralisedContact_Name.Text

                .SendPayrollNotificationEmail = Me.chkSendPayrollOnoboardedInformation.Checked

                .ReplyToEmail = Me.txtReplyTo.Text

                ' The contact list is rebuilt from scratch on every save, so a contact whose
                ' checkbox is cleared is dropped rather than left over from an earlier save.
                .Site_Contacts = New List(Of Staff_OnBoarding.OnBoardingConfig.OnBoardingContactInfo)

                ' Contact 1 Fields (Set 0)
                If chkContact1(False) Then

                    ' Index 0 is safe here because the list was just created empty and this is its
                    ' first Add.
                    .Site_Contacts.Add(New Staff_OnBoarding.OnBoardingConfig.OnBoardingContactInfo)

                    .Site_Contacts(0).ContactEmail = Me.txtEmpContact1Email.Text

                    .Site_Contacts(0).ContactMobile = Me.txtEmpContact1Mobile.Text

                    .Site_Contacts(0).ContactPhoneNumber = Me.txtEmpContact1PhNumber.Text

                    .Site_Contacts(0).Contactname = Me.txtEmpContact1Name.Text

                End If

                ' Map Contact 2
                If chkContact2(False) Then

                    .Site_Contacts.Add(New Staff_OnBoarding.OnBoardingConfig.OnBoardingContactInfo)

                    ' Count - 1 is used because contact 2 lands at index 0 when contact 1 is not
                    ' ticked. For example, with only contact 2 ticked the list holds one entry,
                    ' and the reload pass below then shows it in the contact 1 fields.
                    .Site_Contacts(.Site_Contacts.Count - 1).ContactEmail = Me.txtEmpContact2Email.Text

                    .Site_Contacts(.Site_Contacts.Count - 1).ContactMobile = Me.txtEmpContact2Mobile.Text

                    .Site_Contacts(.Site_Contacts.Count - 1).ContactPhoneNumber = Me.txtEmpContact2PhNumber.Text

                    .Site_Contacts(.Site_Contacts.Count - 1).Contactname = Me.txtEmpContact2Name.Text

                End If

                .Collect_TaxDetails = Me.chkCollectTaxDetails.Checked

                ' If neither of the first two TFN radios is checked, PrintAndBringIn is stored, so
                ' the manual radio is the fallback whether or not it is checked.
                If Me.rdNOATOTFNForm.Checked Then

                    .ATOTFNFormaction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.NoATOFormOffered

                ElseIf Me.rdATOTFNeCopy.Checked Then

                    .ATOTFNFormaction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.UploadScannedForm

                Else

                    .ATOTFNFormaction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.PrintAndBringIn

                End If

                .Collect_SuperDetails = Me.chkCollectSuperInfo.Checked

                ' Unlike the TFN block there is no Else here. When none of the three super radios
                ' is checked, ATOSuperFormAction keeps whatever value the config already had.
                If Me.rdNoSuperForm.Checked Then

                    .ATOSuperFormAction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.NoATOFormOffered

                ElseIf Me.rdATOSuperManual.Checked Then

                    .ATOSuperFormAction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.PrintAndBringIn

                ElseIf Me.rdATOSupereCopy.Checked Then

                    .ATOSuperFormAction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.UploadScannedForm

                End If

                .Site_RecommendedSuperFundName_URL = Me.txtSuggestedSuperFundURL.Text

                .Site_RecommendedSuperFundNumber = CStr(Me.cmbSuperFunds.SelectedValue)

                .Collect_BankDetails = Me.chkBankDetails.Checked

                ' Set StaffOBA Options (The collect Fields)
                .Collect_StaffEmail = Me._chkStaffEmail.Checked

                .Collect_NOK = _chk_collectNOK(False)

                .Collect_NOK_HomeNo = Me.chkNokContactHomePh.Checked

                .Collect_NOK_Mobile = Me.chkNokContactMobile.Checked

                .Collect_NOK_Address = Me.chkNokContactAddress.Checked

                .Collect_NOK_Name = Me.chkNokContactName.Checked

                .Collect_StaffHomeNo = Me._chk_StaffHomeNumber.Checked

                .Collect_StaffMobile = Me._chk_StaffMobile.Checked

                .Collect_StaffAddress = Me._chkStaff_Address.Checked

                .Collect_StaffDOB = Me._chk_StaffDOB.Checked

                .Collect_StaffName = Me._chk_StaffName.Checked

                ' Attachments are replaced only when the form holds at least one path. An empty or
                ' missing path list leaves the config's existing attachments untouched. Each path
                ' is wrapped in its own SportalFileStore for the current site.
                If Me.ListOfOnboardingAttachmentsPaths IsNot Nothing AndAlso Me.ListOfOnboardingAttachmentsPaths.Count > 0 Then

                    ConfigObject.ListOfStandardEmailAttachments = New List(Of SportalFileStore)

                    ConfigObject.ListOfStandardEmailAttachments.Clear()

                    For Each AttachmentPath As String In Me.ListOfOnboardingAttachmentsPaths

                        Dim FS As New SportalFileStore(ThisSiteNameContextToSite(), VirtualPathForStorage())
                        FS.AddFile(AttachmentPath)

                        ConfigObject.ListOfStandardEmailAttachments.Add(FS)

                    Next

                    Me.LoadAttachments()

                End If

                ' Re-entering with False reloads every control from the config just written. This
                ' normalises the display, for example by moving a lone contact 2 into the contact
                ' 1 slot, and it re-materialises attachments into the temp folder.
                MapInputsFromToConfig(ConfigObject, False)

            End With

        Else

            ' Centralised Contact Fields
            With ConfigObject

                Me.txtPayrollContact_Email.Text = .Centralised_Payroll_Contact.ContactEmail

                Me.txtPayrollContact_Mobile.Text = .Centralised_Payroll_Contact.ContactMobile

                Me.txtPayrollContact_PhNumber.Text = .Centralised_Payroll_Contact.ContactPhoneNumber

                Me.txtCentralisedContact_Name.Text = .Centralised_Payroll_Contact.Contactname

                Me.chkSendPayrollOnoboardedInformation.Checked = .SendPayrollNotificationEmail

                ' VB string equality treats Nothing as equal to "", so a missing or blank payroll
                ' email body is filled with default text. The load path changes the config object
                ' itself here, not just the form.
                If .Centralised_Payroll_Email_HTML = "" Then

                    .Centralised_Payroll_Email_HTML = OnBoardingSupport.SportalHelpers.AqaSettingText

                End If

                Me.txtReplyTo.Text = .ReplyToEmail

            End With

            ' Site Contacts
            With ConfigObject

                ' Up to two site contacts are shown, in list order. Any entry beyond index 1 is
                ' ignored by the form.
                If .Site_Contacts.Count > 0 Then

                    chkContact1(False) = True

                    Me.txtEmpContact1Email.Text = .Site_Contacts(0).ContactEmail

                    Me.txtEmpContact1Mobile.Text = .Site_Contacts(0).ContactMobile

                    Me.txtEmpContact1PhNumber.Text = .Site_Contacts(0).ContactPhoneNumber

                    Me.txtEmpContact1Name.Text = .Site_Contacts(0).Contactname

                    If .Site_Contacts.Count > 1 Then

                        chkContact2(False) = True

                        Me.txtEmpContact2Email.Text = .Site_Contacts(1).ContactEmail

                        Me.txtEmpContact2Mobile.Text = .Site_Contacts(1).ContactMobile

                        Me.txtEmpContact2PhNumber.Text = .Site_Contacts(1).ContactPhoneNumber

                        Me.txtEmpContact2Name.Text = .Site_Contacts(1).Contactname

                    Else

                        chkContact2(False) = False
                        Me.txtEmpContact2Email.Text = ""
                        Me.txtEmpContact2Mobile.Text = ""
                        Me.txtEmpContact2PhNumber.Text = ""
                        Me.txtEmpContact2Name.Text = ""

                    End If

                Else

                    ' With no stored contacts, contact 1 is still ticked and all eight fields are
                    ' blanked. The contact 2 flag is not changed in this branch.
                    chkContact1(False) = True
                    Me.txtEmpContact1Email.Text = ""
                    Me.txtEmpContact1Mobile.Text = ""
                    Me.txtEmpContact1PhNumber.Text = ""
                    Me.txtEmpContact1Name.Text = ""
                    Me.txtEmpContact2Email.Text = ""
                    Me.txtEmpContact2Mobile.Text = ""
                    Me.txtEmpContact2PhNumber.Text = ""
                    Me.txtEmpContact2Name.Text = ""

                End If

            End With

            ' Tax Details
            With ConfigObject

                Me.chkCollectTaxDetails.Checked = .Collect_TaxDetails

                ' The handler is called directly because assigning Checked its current value
                ' raises no CheckedChanged event in WinForms. The call makes sure the dependent
                ' controls follow the loaded value either way.
                OnTaxDetailsCheckedChanged(Me.chkCollectTaxDetails, Nothing)

                ' Each radio is set from an equality test against one enum value. If the stored
                ' action matches none of the three, all three radios end up unchecked.
                Me.rdNOATOTFNForm.Checked = (.ATOTFNFormaction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.NoATOFormOffered)

                Me.rdATOTFNeCopy.Checked = (.ATOTFNFormaction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.UploadScannedForm)

                Me.rdATOTFNManual.Checked = (.ATOTFNFormaction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.PrintAndBringIn)

            End With

            ' Super Details
            With ConfigObject

                Me.rdNoSuperForm.Checked = (.ATOSuperFormAction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.NoATOFormOffered)

                Me.rdATOSuperManual.Checked = (.ATOSuperFormAction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.PrintAndBringIn)

                Me.txtSuggestedSuperFundURL.Text = .Site_RecommendedSuperFundName_URL

                Me.rdATOSupereCopy.Checked = (.ATOSuperFormAction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.UploadScannedForm)

                Me.cmbSuperFunds.SelectedValue = .Site_RecommendedSuperFundNumber

                Me.chkCollectSuperInfo.Checked = .Collect_SuperDetails

                ' As with tax details, the handler is invoked explicitly so the super section's
                ' dependent controls match Collect_SuperDetails even when Checked did not change.
                OnSuperInfoCheckedChanged(Me.chkCollectSuperInfo, Nothing)

            End With

            ' Set StaffOBA Options (The collect Fields)
            With ConfigObject

                Me.chkBankDetails.Checked = .Collect_BankDetails

                Me._chkStaffEmail.Checked = .Collect_StaffEmail

                _chk_collectNOK(False) = .Collect_NOK

                Me.chkNokContactHomePh.Checked = .Collect_NOK_HomeNo

                Me.chkNokContactMobile.Checked = .Collect_NOK_Mobile

                Me.chkNokContactAddress.Checked = .Collect_NOK_Address

                Me.chkNokContactName.Checked = .Collect_NOK_Name

                Me._chk_StaffHomeNumber.Checked = .Collect_StaffHomeNo

                Me._chk_StaffMobile.Checked = .Collect_StaffMobile

                Me._chkStaff_Address.Checked = .Collect_StaffAddress

                Me._chk_StaffDOB.Checked = .Collect_StaffDOB

                Me._chk_StaffName.Checked = .Collect_StaffName

                ' Same empty-or-Nothing rule as the payroll HTML above. The welcome email body
                ' gets default text and that text is written into the config.
                If .Site_Welcome_email_HTML = "" Then

                    .Site_Welcome_email_HTML = OnBoardingSupport.SportalHelpers.UelSettingText

                End If

            End With

            ' The prompts grid is cut back to one row before LoadPromptsGrid refills it, so
            ' prompts from an earlier load do not pile up.
            Me.grdCustomQuestions.Rows.Count = 1

            Me.chkCustomPrompts.Checked = ConfigObject.ClientPromptsEnabled

            ' Called directly so the custom-prompt section's visibility matches the loaded flag,
            ' whether or not the checkbox state changed.
            UpdateSectionVisibility(Me.chkCustomPrompts, Nothing)

            ' _promptSections is taken from the config, so the next save writes these same
            ' sections back through ClientPrompts.
            _promptSections = ConfigObject.ClientPrompts

            LoadPromptsGrid(_promptSections)

            ' Email Attachments
            With ConfigObject

                ' When the config has no attachments, the form's existing path list is left as it
                ' was rather than cleared.
                If .ListOfStandardEmailAttachments IsNot Nothing AndAlso .ListOfStandardEmailAttachments.Count > 0 Then

                    Me.ListOfOnboardingAttachmentsPaths = New List(Of String)

                    Me.ListOfOnboardingAttachmentsPaths.Clear()

                    Dim TempDir As String = IO.Path.GetTempPath

                    Dim FileMaterialisedPath As String = ""

                    For Each PromptAttachment As SportalFileStore In .ListOfStandardEmailAttachments

                        ' Each stored attachment is written to the system temp folder under its
                        ' stored file name. The path returned is kept so that a later save can
                        ' re-wrap the files from disk.
                        FileMaterialisedPath = PromptAttachment.GetFileToDisk(TempDir, PromptAttachment.FileStoreFileName)

                        Me.ListOfOnboardingAttachmentsPaths.Add(FileMaterialisedPath)

                    Next

                    Me.LoadAttachments()

                End If

            End With

        End If

    End Sub

End Class
End Namespace
