' Looks up and edits a staff member's onboarding record. When a staff record is passed in, the
' lookup is by staff code; otherwise it is by the email typed into the form. The constructors
' store the incoming record and its email. When the form is shown, it initialises its fields,
' loads staff data and, if a record was supplied, loads that record's onboarding info and disables
' editing. LoadStaffOnBoardingInfo is the central path: it fetches existing onboarding info, or
' builds it from a matching staff entry, or starts a blank one with a fresh PIN, then repopulates
' the fields.
Imports WelroDex.Staff_OnBoarding
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmOnboardingStaffManagement
    Inherits Form

    Dim _onboardingPin$ = ""
    Dim _currentOnboardEmployee As Staff_OnBoarding.OnBoardingStaffInfo = New Staff_OnBoarding.OnBoardingStaffInfo()

    Public Editmode As eEditmodes = eEditmodes.Editing_Staff
    Public EntryMode As eFormEntryMode = eFormEntryMode.FromOnboardingMenu

    ''' <summary>
    ''' Email of the record passed to a constructor, used when the form is shown to load its
    ''' onboarding info; it stays empty when the no-record constructor is used.
    ''' </summary>
    Private _initialEmail$ = ""

    ''' <summary>
    ''' Set to True only by the FormClosing handler; it is public so other code can check whether
    ''' the form is shutting down.
    ''' </summary>
    Public FormIsClosing As Boolean = False

    ''' <summary>
    ''' The layout is built before anything else. A Nothing record throws, so this constructor never
    ''' leaves _initialEmail unset.
    ''' </summary>
    Public Sub New(ByVal EntryMode As eFormEntryMode, ByVal Editmode As eEditmodes, ByVal stfRec As StaffListItem)

        MyBase.New()
        BuildOnboardingLayout()

        Me.EntryMode = EntryMode

        If stfRec Is Nothing Then Throw New Exception(Cloud.strModule & "Method called with Nothing object supplied")

        ' store incoming record
        _selectedStaffItem = stfRec
        _initialEmail = stfRec.Email

        ' store enumerations
        Me.Editmode = Editmode

    End Sub

    ''' <summary>
    ''' Same as the StaffListItem constructor, but this record takes priority when the lookup
    ''' chooses a staff code.
    ''' </summary>
    Public Sub New(ByVal EntryMode As eFormEntryMode, ByVal Editmode As eEditmodes, ByVal stfRec As clStaff.Entry)

        MyBase.New()
        BuildOnboardingLayout()

        Me.EntryMode = EntryMode

        If stfRec Is Nothing Then Throw New Exception(Cloud.strModule & "Method called with Nothing object supplied")

        ' store incoming record
        _selectedEntry = stfRec
        _initialEmail = stfRec.Email

        ' store enumerations
        Me.Editmode = Editmode

    End Sub

    ''' <summary>
    ''' No record is stored here, so any lookup falls back to the typed email.
    ''' </summary>
    Public Sub New(ByVal EntryMode As eFormEntryMode, ByVal Editmode As eEditmodes)

        MyBase.New()
        BuildOnboardingLayout()

        Me.EntryMode = EntryMode

        ' store enumerations
        Me.Editmode = Editmode

    End Sub

    Public Sub LoadStaffOnBoardingInfo(ByVal EmailAddr As String, ByVal PinCode As String)

        Dim showChildForm As Boolean = False
        Dim CurrentStaffPin = ""
        Dim stfEntry As clStaff.Entry
        Dim msg As String
        Dim WantImport As Boolean
        Dim onboardee As Staff_OnBoarding.OnBoardingStaffInfo

        ' With both email and PIN empty there is nothing to look up, and the current fields are
        ' left untouched.
        If EmailAddr = "" AndAlso PinCode = "" Then Exit Sub

        If PinCode <> "" Then
            If CurrentOnboardEmployee.EmployeeEmail.ToLower <> "" AndAlso CurrentOnboardEmployee.EmployeeEmail.ToLower <> EmailAddr.ToLower Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(459926), MsgBoxStyle.YesNo, StringTable.StringTable.GetMessageText(460084)) = DialogResult.Yes Then Exit Sub
            End If
        End If

        onboardee = Nothing

        ' attempt to retrieve the staff
        If _selectedEntry IsNot Nothing Then
            onboardee = OnBoardingSupport.SportalHelpers.LoadStaffInfo(modSportal.SiteCodeForSportal(), OnBoardingSupport.SportalHelpers.StaffLookupMode.ByStaffCode, _selectedEntry.Code, False)
        ElseIf _selectedStaffItem IsNot Nothing Then
            onboardee = OnBoardingSupport.SportalHelpers.LoadStaffInfo(modSportal.SiteCodeForSportal(), OnBoardingSupport.SportalHelpers.StaffLookupMode.ByStaffCode, _selectedStaffItem.Code, False)
        Else
            onboardee = OnBoardingSupport.SportalHelpers.LoadStaffInfo(modSportal.SiteCodeForSportal(), OnBoardingSupport.SportalHelpers.StaffLookupMode.ByEmail, EmailAddr, False)
        End If

        If onboardee Is Nothing Then

            ' No onboarding record exists yet, so existing staff data is checked for an entry with
            ' this email to import from.
            If EmailAddr <> "" AndAlso MailServices.OnboardingEmailHelper.HasMatchingEmail(EmailAddr, _staff, _staffList) Then

                stfEntry = MailServices.OnboardingEmailHelper.FindMatchingEntry(EmailAddr, _staff, _staffList)

                msg = StringTable.StringTable.GetMessageText(460100) & EmailAddr & StringTable.StringTable.GetMessageText(460140)
                msg = msg & stfEntry.FirstName & StringTable.StringTable.GetMessageText(4832) & stfEntry.Surname
                msg = msg & StringTable.StringTable.GetMessageText(460196)

                WantImport = True

                ' The user is asked only when the form was opened without a record; with a record,
                ' the import happens without a prompt.
                If _selectedStaffItem Is Nothing AndAlso _selectedEntry Is Nothing Then
                    WantImport = MessageDialogs.MessageBoxCompat.ShowMessage(Me, msg, MsgBoxStyle.YesNo, "") = DialogResult.Yes
                End If

                If WantImport Then
                    onboardee = New OnBoardingStaffInfo()
                    With onboardee
                        ' The site code is the session Username, and DOB and StartDate are copied
                        ' only when the entry marks them as known or set.
                        .DefaultDepartment = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, stfEntry.Code)
                        .DisplayName = RosterRules2.StaffRosterHelpers.GetStaffDisplayName(Cloud.Session.modSession.Username, stfEntry.Code)
                        If Not stfEntry.UnknownDOB Then .DOB = stfEntry.DOB
                        .EmployeeEmail = EmailAddr
                        .ExternalPayrollCode = stfEntry.ExternalPayrollCode
                        .FirstName = stfEntry.FirstName
                        .Gender = stfEntry.Gender
                        .MobileNumber = _staffExt.MobileNo(stfEntry)
                        .NonPayrollStaff = stfEntry.IsNonPayrollEntry
                        .OnboardingStatus = OnBoardingStaffInfo.eOnboardingStatus.Pending
                        .PayGroup = stfEntry.PayGroup
                        .SiteCode = Cloud.Session.modSession.Username
                        .StaffCode = stfEntry.Code
                        If stfEntry.StartDateSet Then .StartDate = stfEntry.StartDate
                        .Surname = stfEntry.Surname
                        .NonPayrollStaff = stfEntry.IsNonPayrollEntry
                        .SiteCode = Cloud.Session.modSession.Username
                    End With
                Else
                    ' When the import is declined, the form and the current employee are cleared
                    ' and the method exits before repopulating.
                    ResetFields(Me)
                    Me.CurrentOnboardEmployee = Nothing
                    _txtEmail.Text = ""
                    _txtEmail.Focus()
                    Exit Sub
                End If

            End If

            ' This is reached for an imported record or for a wholly new one; either way it needs
            ' a fresh PIN and the typed email shown.
            showChildForm = True

            If onboardee Is Nothing Then onboardee = New OnBoardingStaffInfo()

            CurrentStaffPin = GetNewPin()

        End If

        'so we havne't returned then load the staff
        ResetFields(Me)

        Me.CurrentOnboardEmployee = onboardee

        PopulateFields(True)

        ' These are written after PopulateFields, so the typed email and the new PIN override
        ' whatever it put there.
        If showChildForm Then
            _txtEmail.Text = EmailAddr
            txtPinCode.Text = CurrentStaffPin
        End If

    End Sub

    Private Sub OnEmailTextBoxChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The email is trimmed but the PIN is passed as typed.
        LoadStaffOnBoardingInfo(Trim(Me._txtEmail.Text), Me.txtPinCode.Text)

    End Sub

    Private Sub OnFormShown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        InitFields()

        LoadStaffObject()

        ' Forms opened with a record load it at once and then lock the editable controls, so they
        ' start read-only.
        If _selectedStaffItem IsNot Nothing OrElse _selectedEntry IsNot Nothing Then
            LoadStaffOnBoardingInfo(_initialEmail, "")
            DisableEditableControls(Me)
        End If

        ' The checkbox is shown and ticked only when the centralised payroll bureau setting is on;
        ' these settings are applied after any load.
        Me.chkCentralPayrollBureau.Visible = _comodFiles.GarviDex.CentralisedPayrollBureau

        Me.chkCentralPayrollBureau.Checked = _comodFiles.GarviDex.CentralisedPayrollBureau

        Me.chkNonPayrollStaff.Enabled = False
        Me.chkDoNotSendToCentral.Enabled = True
        Me.cmbStatus.Enabled = False

    End Sub

    Private Sub OnOnboardingUpdated(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' An empty site code falls back to a string-table text before sending.
        Dim siteCode As String = CurrentOnboardEmployee.SiteCode
        If siteCode = "" Then siteCode = StringTable.StringTable.GetMessageText(114552)

        PopulateFields(False)

        ' The Delete action is sent. Only on success is the user told, the form reset and
        ' InformationChanged raised; a failed send changes nothing.
        If OnBoardingSupport.SportalHelpers.SendStaffEmail(siteCode, CurrentOnboardEmployee, Staff_OnBoarding.OnBoardingConfig.eUpdateactions.Delete) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(460292), MsgBoxStyle.OkOnly, Nothing)
            ResetFields(Me)
            RaiseEvent InformationChanged()
        End If

    End Sub

    ''' <summary>
    ''' A reset only reinitialises the fields and does not clear the current employee.
    ''' </summary>
    Private Sub OnResetRequested(sender As Object, e As EventArgs)

        InitFields()

    End Sub

    Private Sub frmOnboardingStaffManagement_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.FormIsClosing = True
    End Sub

End Class
End Namespace
