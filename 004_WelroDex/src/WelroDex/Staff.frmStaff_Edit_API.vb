' Builds an onboarding record for a new staff member from this edit form's fields, saves it, and
' can email the new employee a welcome message with the site's standard attachments.
' SaveOnboarding drives the process: it resolves the site, loads that site's onboarding
' configuration, and validates the email. It then finds or creates the staff record by email,
' copies the form's fields into it and saves it. While the record is still Pending, it assembles
' the copy list, subject, body and attachments and shows a preview dialog. Only after the preview
' is confirmed does it mark the record as sent and save it a second time.
Imports WelroDex.Staff_OnBoarding
Imports WelroDex.Staff_OnBoarding.OnBoardingConfig
Imports ObsaTo.Core.EmployeeMgt
Imports WelroDex.Cloud.Session
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.Utilities
Imports WelroDex.Staff
Imports WelroDex.PivotCalculateEngine.PivotEngine
Imports WelroDex.Staff_OnBoarding.OnBoardingStaffInfo
Imports OnBoardingSupport
Imports MailServices
Imports MessageDialogs
Imports Helpers2


Namespace WelroDex
Partial Public Class frmStaffEdit_API
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps the employment-basis combo's item text to a FlareEmploymentBasis. Both no selection
    ''' (index -1) and any text that matches no case fall back to FullTime, so the result is never
    ''' empty.
    ''' </summary>
    Private Function GetFlareEmploymentBasis() As FlareEmploymentBasis

        If cbFlareStatus.SelectedIndex = -1 Then
            Return FlareEmploymentBasis.FullTime
        End If

        Select Case cbFlareStatus.SelectedItem
            Case "Casual"
                Return FlareEmploymentBasis.Casual

            Case "Fixed term"
                Return FlareEmploymentBasis.FixedTerm

            Case "Commission only"
                Return FlareEmploymentBasis.CommissionOnly

            Case "Superannuation Income Stream"
                Return FlareEmploymentBasis.SuperIncomeStream

            Case "Part time"
                Return FlareEmploymentBasis.PartTime

            Case "Labour Hire"
                Return FlareEmploymentBasis.LabourHire

            Case "Volunteer"
                Return FlareEmploymentBasis.Volunteer

            Case "Fixed Term Part Time"
                Return FlareEmploymentBasis.FixedTermPartTime

            ' This case compares against a resolved string rather than a literal, and selecting
            ' that item yields Contractor.
            Case ResolveControlIndex(268694)
                Return FlareEmploymentBasis.Contractor

            Case Else
                Return FlareEmploymentBasis.FullTime

        End Select

    End Function

		''' <summary>
		''' Returns False only when the site has no onboarding configuration, the email is blank or
		''' the email fails validation. Every other path, including the catch and a cancelled
		''' preview, returns True.
		''' </summary>
		Public Function SaveOnboarding() As Boolean

			Dim ThisOnboarding As OnBoardingConfig
			Dim StaffMember As OnBoardingStaffInfo
			Dim result As Boolean

			Dim WsiteCode As String
			Dim sEmail As String
			Dim sQuestion As String
			Dim bDoNotSendToPayroll As Boolean
			Dim AddEmailTo As String

			Dim EmailAttachmentFiles As List(Of String)
			Dim EmailBody As String
			Dim EmailSubject As String
			Dim wsiteContact As String
			Dim frmPreview As frmOnboardingEmailPreview

			result = True

			' When the original staff row already has a list item code, onboarding is skipped
			' entirely and the call counts as successful.
			If GetStaffListItemCode(mOrig) <> "" Then
				Return True
			End If

			Try

				bDoNotSendToPayroll = False

				' The site comes from the store combo's selected key. If no key is selected, the
				' logged-in username is used as the site code.
				WsiteCode = CStr(If(CType(GetCboStore(Me), uctSortedCombo).SelectedKey IsNot Nothing, CType(GetCboStore(Me), uctSortedCombo).SelectedKey, modSession.Username))

				ThisOnboarding = SportalHelpers.LoadOnBoardingConfig(WsiteCode)

				If ThisOnboarding Is Nothing Then
					MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(424240)), MsgBoxStyle.OkOnly, Nothing)
					Return False
				End If

				' The lower-cased, trimmed email is used only for validation and lookup. The
				' record itself later stores the text exactly as typed.
				sEmail = Trim(txtEmail.Text.ToLower())

				If sEmail = "" Then
					MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(424382)), MsgBoxStyle.OkOnly, Nothing)
					Return False
				End If

				If Not ValidateOnboardingValue(sEmail) Then
					MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(424558), MsgBoxStyle.Critical, StringTable.StringTable.GetMessageText(424738))
					Return False
				End If

				' Looks for an existing onboarding record for this email at the site. Nothing
				' means the staff member is new to onboarding.
				StaffMember = CType(ApplyOnboardingUpdate(WsiteCode, SportalHelpers.StaffLookupMode.ByEmail, sEmail, True), OnBoardingStaffInfo)

				If StaffMember Is Nothing Then
					StaffMember = New OnBoardingStaffInfo
					' A new record gets a freshly generated unique pin, which becomes the key both
					' saves use, and starts as Pending so that it qualifies for the welcome email
					' below.
					SetPinCode(StaffMember, SportalHelpers.GenerateUniqueCode(True))
					StaffMember.OnBoardingStatus = OnBoardingStaffInfo.eOnboardingStatus.Pending
					SetNonPayrollStaff(StaffMember, mbIsNonPayroll)

					' Only new non-payroll staff trigger the Yes/No question. An existing record
					' keeps whatever payroll flag it already had.
					If mbIsNonPayroll Then
						sQuestion = StringTable.StringTable.GetMessageText(424770)
						sQuestion &= StringTable.StringTable.GetMessageText(424904)
						sQuestion &= CStr(ResolveControlIndex(425064))
						bDoNotSendToPayroll = MessageBoxCompat.ShowMessage(Me, sQuestion, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ResolveControlIndex(425192)) = DialogResult.Yes
					End If

					SetDoNotSendToPayroll(StaffMember, bDoNotSendToPayroll)
				End If

				With StaffMember
					.SiteCode = WsiteCode
					SetExternalPayrollCode(StaffMember, GetTxtPayrollCode(Me).Text)
					SetDisplayName(StaffMember, GetTxtDisplayName(Me).Text)
					.MobileNumber = NormalizeNumber(CStr(GetTxtMobile(Me).Text))

					.EmployeeEmail = txtEmail.Text
					.FirstName = txtFirstName.Text
					.Surname = txtSurname.Text

					' Index 0 is treated like no selection, so the first combo item always stores
					' an empty department. The pay group below follows the same rule.
					If cboDepartment.SelectedIndex <= 0 Then
						.DefaultDepartment = ""
					Else
						.DefaultDepartment = cboDepartment.SelectedItem.ToString()
					End If

					If GetCboPayGroup(Me).SelectedIndex <= 0 Then
						SetPayGroup(StaffMember, "")
					Else
						SetPayGroup(StaffMember, CType(GetCboPayGroup(Me), ComboBox).SelectedItem.ToString())
					End If

					' An empty date value clears the date. Otherwise CDate parses the text, and
					' unparsable text throws into the catch below.
					If dteStart.Value = "" Then
						.StartDate = Nothing
					Else
						.StartDate = StringToDate(dteStart.Value)
					End If

					If dteDOB.Value = "" Then
						.DOB = Nothing
					Else
						.DOB = StringToDate(dteDOB.Value)
					End If

					' With no gender selected, the record's existing gender is left as it was.
					If cmbgender.SelectedIndex >= 0 Then
						.Gender = cmbgender.SelectedItem.ToString()
					End If

					' The configuration is loaded again here instead of reusing ThisOnboarding.
					' Next-of-kin fields are written only when that configuration collects them.
					If CollectsNextOfKin(SportalHelpers.LoadOnBoardingConfig(WsiteCode)) Then
						Dim NextOfKin As OnBoardingConfig.OnBoardingContactInfo = CType(GetNextOfKinContact(StaffMember), OnBoardingConfig.OnBoardingContactInfo)
						SetContactAddress(NextOfKin, txtEmpContactAddress.Text)
						NextOfKin.ContactEmail = CType(GetContactEmailTextBox(Me), TextBox).Text
						NextOfKin.ContactMobile = txtEmpContactMobile.Text
						SetContactName(NextOfKin, GetContactNameTextBox(Me).Text)
						SetContactPhoneNumber(NextOfKin, txtEmpContactPhNumber.Text)
						NextOfKin.ContactRelationship = txtempContactRelationship.Text
					End If
				End With

				' The first save persists the record before any email work, so it stays stored as
				' Pending even if the preview is cancelled or fails.
				ApplyStaffUpdate(GetPinCode(StaffMember), StaffMember, OnBoardingConfig.eUpdateactions.Save)

				' Only Pending records get the welcome email, so an existing record that was
				' already sent is only updated.
				If StaffMember.OnBoardingStatus = OnBoardingStaffInfo.eOnboardingStatus.Pending Then

					AddEmailTo = ""

					' The copy list starts with the forgot-password address when there is one, and
					' site contacts are appended after it.
					If GetForgotEmail(_comodFiles.Access) <> "" Then
						AddEmailTo = CStr(GetForgotEmail(_comodFiles.Access))
					End If

					For iSiteIndex As Integer = 0 To ThisOnboarding.Site_Contacts.Count - 1
						wsiteContact = CStr(GetContactEmail(ThisOnboarding.Site_Contacts(iSiteIndex)))

						' A site contact is added unless its lower-cased, trimmed address is blank or
						' already one of the addresses in the copy list, the forgot-password address
						' included.
						If Trim(wsiteContact) <> "" AndAlso Not Array.Exists(AddEmailTo.ToLower().Split(New String() {CStr(ResolveControlIndex(425256))}, StringSplitOptions.None), Function(s) s.Trim() = Trim(wsiteContact.ToLower())) Then
							' Addresses are joined with the same separator used to split them
							' above. For example, a copy list "a@x" plus contacts "A@x" and "b@y"
							' becomes "a@x", separator, "b@y".
							If AddEmailTo <> "" Then
								AddEmailTo = AddEmailTo & CStr(ResolveControlIndex(425256)) & wsiteContact
							Else
								AddEmailTo = wsiteContact
							End If
						End If
					Next

					EmailBody = OnboardingEmailHelper.BuildWelcomeEmail(WsiteCode, StaffMember)
					EmailSubject = CStr(TransformText(WsiteCode))

					' Each standard attachment is written to disk, and the resulting file paths
					' are handed to the preview.
					EmailAttachmentFiles = New List(Of String)

					With ThisOnboarding
						For iIndex As Integer = 0 To .ListOfStandardEmailAttachments.Count - 1
							Dim Attachment As SportalFileStore
							Attachment = .ListOfStandardEmailAttachments(iIndex)
							EmailAttachmentFiles.Add(Attachment.GetFileToDisk("", ""))
						Next
					End With

					frmPreview = New frmOnboardingEmailPreview(txtEmail.Text, AddEmailTo, EmailSubject, EmailBody, EmailAttachmentFiles)

					SkinModule.SkinFormAndFitScreen(frmPreview, True)

					' If the preview is not confirmed, the record stays Pending and the method
					' returns True without recording any email.
					If (frmPreview.ShowDialog() <> DialogResult.OK) Then
						' At least one file is too big
						MessageBoxCompat.ShowMessage(Me, "Cannot save this staff record as at least one of the selected attchements is too big", MsgBoxStyle.OkOnly, Nothing)
						frmPreview.Dispose()
						Return result
					End If

					' The stored body and recipient come from the preview, not from the values
					' passed in, because the user may change them there.
					StaffMember.OnBoardingStatus = OnBoardingStaffInfo.eOnboardingStatus.Sent_To_Employee
					StaffMember.WelcomeEmailHTML = frmPreview.EmailbodyUsed
					SetWelcomeEmailSent(StaffMember, True)
					StaffMember.WelcomeEmailSentOn = Now
					SetWelcomeEmailSentTo(StaffMember, GetEmailPreviewRecipient(frmPreview).Text)
					frmPreview.Dispose()

					' The second save persists the sent status, body, timestamp and recipient onto
					' the same pin-keyed record.
					ApplyStaffUpdate(GetPinCode(StaffMember), StaffMember, OnBoardingConfig.eUpdateactions.Save)

					MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(425266)), MsgBoxStyle.OkOnly, Nothing)
				End If

			Catch ex As Exception
				' Any exception shows a message and falls through to return True. The record may
				' already have been saved by then.
				MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(425498)), MsgBoxStyle.OkOnly, Nothing)
			End Try

			Return result

		End Function


	

    ' Helpers for SaveOnboarding, written from its calls and the neighbouring onboarding forms.

    ' The same check the onboarding support module applies to staff emails: one @, no spaces,
    ' and a dot in the domain.
    Private Shared Function ValidateOnboardingValue(ByVal email As String) As Boolean
        Return SportalHelpers.IsValidEmailAddress(email)
    End Function

    ' Reads the site's existing onboarding record for the value (email, pin or staff code per
    ' mode), as frmOnboardingStaffManagement does; Nothing when there is none.
    Private Shared Function ApplyOnboardingUpdate(ByVal siteCode As String, ByVal mode As SportalHelpers.StaffLookupMode, ByVal value As String, ByVal addSuffix As Boolean) As Object
        Return SportalHelpers.LoadStaffInfo(siteCode, mode, value, addSuffix)
    End Function

    ' Stores the record under its pin code, as the other onboarding saves do.
    Private Shared Function ApplyStaffUpdate(ByVal pinCode As Object, ByVal staff As OnBoardingStaffInfo, ByVal action As OnBoardingConfig.eUpdateactions) As Boolean
        Return SportalHelpers.SendStaffEmail(CStr(pinCode), staff, action)
    End Function

    Private Shared Sub SetDoNotSendToPayroll(ByVal target As Object, ByVal value As Boolean)
        ' Throws InvalidCastException when the target is not an OnBoardingStaffInfo.
        DirectCast(target, OnBoardingStaffInfo).DoNotSendToCentralisedPayroll = value
    End Sub

    Private Shared Function StringToDate(ByVal text As Object) As Date
        ' CDate parses using the current culture and throws InvalidCastException when the text
        ' cannot be read as a date.
        Return CDate(text)
    End Function

    ' Next-of-kin details are kept only when the site's configuration asks for them.
    Private Shared Function CollectsNextOfKin(ByVal config As OnBoardingConfig) As Boolean
        ' A missing configuration counts as not collecting next-of-kin details.
        Return config IsNot Nothing AndAlso config.Collect_NOK
    End Function

    ' The staff member's next-of-kin contact, created on first use so it can be filled in.
    Private Shared Function GetNextOfKinContact(ByVal target As Object) As Object
        Dim staff As OnBoardingStaffInfo = DirectCast(target, OnBoardingStaffInfo)
        ' Reusing an existing contact means the form overwrites its fields in place, and any field
        ' the form does not set keeps its old value.
        If staff.NOKContactInfo Is Nothing Then
            staff.NOKContactInfo = New OnBoardingConfig.OnBoardingContactInfo
        End If
        Return staff.NOKContactInfo
    End Function

    Private Shared Function GetContactEmailTextBox(ByVal target As Object) As Object
        ' Casts the target to this form type and returns its contact-email text box.
        Return DirectCast(target, frmStaffEdit_API).txtEmpContactEmail
    End Function

    Private Shared Function GetContactNameTextBox(ByVal target As Object) As TextBox
        Return DirectCast(target, frmStaffEdit_API).txtEmpContactName
    End Function

    ' The logged-in user's forgotten-password email, used as the copy address.
    Private Shared Function GetForgotEmail(ByVal target As Object) As Object
        Return DirectCast(target, clAccess).EmailForgot
    End Function

    ' Subject of the welcome email: the notice naming the site it is for.
    Private Shared Function TransformText(ByVal siteCode As String) As Object
        Return OnboardingEmailHelper.BuildSiteNotice(siteCode)
    End Function

    Private Shared Sub SetWelcomeEmailSentTo(ByVal target As Object, ByVal value As String)
        ' Records the recipient address shown in the preview's To box.
        DirectCast(target, OnBoardingStaffInfo).WelcomeEmailSentToEmail = value
    End Sub

    ' The address the preview was finally sent to, which the user may have edited there.
    Private Shared Function GetEmailPreviewRecipient(ByVal target As Object) As TextBox
        Return DirectCast(target, frmOnboardingEmailPreview).txtEmailTo
    End Function
End Class
End Namespace
