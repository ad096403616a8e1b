' Loads, edits and saves one onboarding staff record held in the shared CurrentOnboardEmployee
' property. ReadEmployeeInfoByEmail fills that property, either from the staff lookup or as a
' blank record with a new PIN, and PopulateFields copies it into the controls or back out of them.
' Saving runs SaveAndCloseClicked, then SaveInfo, ValidInput and PopulateFields(False), and
' finally SendStaffEmail. The property must be set before PopulateFields or SaveInfo run, because
' both read it without a null check.
Imports System.Math
Imports Renci.SshNet
Imports System.ComponentModel
Imports ObsaTo.BridaToAPI
Imports System.ServiceModel
Imports WelroDex.Staff_OnBoarding
Imports System.Timers
Imports System.Runtime.CompilerServices
Namespace WelroDex
Partial Public Class frmOnboardingStaffManagement
    Inherits System.Windows.Forms.Form

#Region "Startup\Form control functions"

#Region "Populate Fields"
    ' Repeats CurrentOnboardEmployee of frmOnboardingStaffManagement.3.vb (line 35), the copy that is built.
#If False Then
    Public Property CurrentOnboardEmployee As OnBoardingStaffInfo
#End If

    ''' <summary>
    ''' Returns True when the lookup finds a record for the email. Otherwise it returns False and
    ''' leaves a new blank record with a generated PIN and empty prompt sections, so callers can
    ''' always use CurrentOnboardEmployee afterwards.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> Public Function ReadEmployeeInfoByEmail(EmailStr As String) As Boolean
        CurrentOnboardEmployee = OnBoardingSupport.SportalHelpers.LoadStaffInfo(GetSportalSiteCode(), OnBoardingSupport.SportalHelpers.StaffLookupMode.ByEmail, EmailStr, False)

        If CurrentOnboardEmployee Is Nothing Then
            'Only add if no exist
            CurrentOnboardEmployee = New OnBoardingStaffInfo
            CurrentOnboardEmployee.PinCode = GetNewPin()
            CurrentOnboardEmployee.Employee_Client_Prompts = New UserPromptSections
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' ForDisplay True copies the record into the controls. False copies the controls back into the
    ''' record. It returns True in every case, including when the form is closing and nothing is
    ''' copied.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> Public Function PopulateFields(Optional ForDisplay As Boolean = True) As Boolean
        If FormIsClosing Then Return True

        If ForDisplay Then
            With CurrentOnboardEmployee
                txtPayrollCode.Text = .ExternalPayrollCode
                txtDisplayName.Text = .DisplayName
                txtMobile.Text = .MobileNumber
                txtEmail.Text = .EmployeeEmail
                _txtFirstName.Text = .FirstName
                _txtPinCode.Text = .PinCode
                txtSurname.Text = .Surname
                If .DefaultDepartment = "" Then
                    ' Index 0 stands for "none". Reading back treats any SelectedIndex of 0 or
                    ' less as an empty department, so an empty value survives a display-and-save
                    ' round trip.
                    cboDepartment.SelectedIndex = 0
                Else
                    cboDepartment.SelectedItem = .DefaultDepartment
                End If
                If .PayGroup = "" Then
                    cboPayGroup.SelectedIndex = 0
                Else
                    cboPayGroup.SelectedItem = .PayGroup
                End If
                ' Nothing on a Date means its default value, so an unset date clears the picker
                ' rather than showing that default.
                If .StartDate = Nothing Then
                    _dteStart.Value = Nothing
                Else
                    _dteStart.Value = .StartDate.ToString("d")
                End If
                If .DOB = Nothing Then
                    _dteDOB.Value = Nothing
                Else
                    _dteDOB.Value = .DOB.ToString("d")
                End If
                ' With no gender stored, the selection is cleared. Reading back only writes
                ' Gender when an item is selected, so an existing value is kept.
                If .Gender <> "" Then
                    cmbgender.SelectedItem = .Gender
                Else
                    cmbgender.SelectedIndex = -1
                End If
                chkNonPayrollStaff.Checked = .NonPayrollStaff
                chkDoNotSendToCentral.Checked = .DoNotSendToCentralisedPayroll
                cmbStatus.DropDownStyle = ComboBoxStyle.DropDown
                cmbStatus.Enabled = True
                cmbStatus.SelectedValue = CurrentOnboardEmployee.OnBoardingStatus
            End With

            ' Both the review panel and the last DoButtons flag rely on the enum order: any status
            ' at or after Completed_By_Employee counts as completed.
            DoButtons(True, True, CurrentOnboardEmployee.HasTFN, CurrentOnboardEmployee.HasSFN, CurrentOnboardEmployee.OnBoardingStatus >= OnBoardingStaffInfo.eOnboardingStatus.Completed_By_Employee)
            pnlReview.Visible = CurrentOnboardEmployee.OnBoardingStatus >= OnBoardingStaffInfo.eOnboardingStatus.Completed_By_Employee
            LoadCompletedInfo()
        Else
            With CurrentOnboardEmployee
                ' With no store selected, the site code becomes an empty string.
                .SiteCode = CStr(If(cboStore.SelectedKey Is Nothing, "", cboStore.SelectedKey))
                .ExternalPayrollCode = txtPayrollCode.Text
                .DisplayName = txtDisplayName.Text
                .MobileNumber = txtMobile.Text
                .EmployeeEmail = txtEmail.Text
                .FirstName = _txtFirstName.Text
                .PinCode = _txtPinCode.Text
                .Surname = txtSurname.Text
                If cboDepartment.SelectedIndex > 0 Then
                    .DefaultDepartment = CStr(cboDepartment.SelectedItem)
                Else
                    .DefaultDepartment = ""
                End If
                If cboPayGroup.SelectedIndex > 0 Then
                    .PayGroup = CStr(cboPayGroup.SelectedItem)
                Else
                    .PayGroup = ""
                End If
                ' An empty picker text is the signal for a cleared date, which is stored as
                ' Nothing.
                If _dteStart.Text <> "" Then
                    .StartDate = CDate(_dteStart.Value)
                Else
                    .StartDate = Nothing
                End If
                If _dteDOB.Text = "" Then
                    .DOB = Nothing
                Else
                    .DOB = CDate(_dteDOB.Value)
                End If
                If cmbgender.SelectedIndex >= 0 Then
                    .Gender = CStr(cmbgender.SelectedItem)
                End If
                .NonPayrollStaff = chkNonPayrollStaff.Checked
                ' The status combo's SelectedValue is cast straight to the status enum.
                .OnBoardingStatus = CType(cmbStatus.SelectedValue, OnBoardingStaffInfo.eOnboardingStatus)
                .DoNotSendToCentralisedPayroll = chkDoNotSendToCentral.Checked
            End With
        End If

        Return True
    End Function
#End Region

    ''' <summary>
    ''' Collects one message per failed check and shows them together in a single dialog. It returns
    ''' False if any check failed. A blank email produces only the "missing" message, since the
    ''' format check runs only on non-blank text.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> Public Function ValidInput() As Boolean
        'Else we'll iterate thru and add any found control to report.
        Dim aNoEntryFoundInControls As New System.Collections.Generic.List(Of String)
        Dim aControl As Control = Nothing

        If Trim(txtEmail.Text) = "" Then
            aNoEntryFoundInControls.Add(StringTable.StringTable.GetMessageText(459474))
            aControl = txtEmail
        End If
        If txtEmail.Text.Trim <> "" AndAlso Not OnBoardingSupport.SportalHelpers.IsValidEmailAddress(txtEmail.Text) Then
            aNoEntryFoundInControls.Add(StringTable.StringTable.GetMessageText(459536))
            aControl = txtEmail
        End If

        ' A blank PIN is filled with a new one as a side effect, even when other checks fail.
        If _txtPinCode.Text = "" Then _txtPinCode.Text = GetNewPin()

        If _dteDOB.Text = "" Then
            aNoEntryFoundInControls.Add(StringTable.StringTable.GetMessageText(459624))
            If aControl Is Nothing Then aControl = _dteDOB
        End If

        If aNoEntryFoundInControls.Count > 0 Then
            ' The report is a heading followed by one "- " line per failure. For example, a blank
            ' email and a blank DOB give a heading plus two lines.
            Dim ReportStr As String = StringTable.StringTable.GetMessageText(459694)
            For Each F As String In aNoEntryFoundInControls
                ReportStr += vbNewLine & "- " & F
            Next

            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ReportStr, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        'Return without any message if everything is ok.
        Return True

    End Function

    <MethodImpl(MethodImplOptions.NoInlining)> Public Sub ClearUnusedPins()
    End Sub

    ''' <summary>
    ''' Returns False when validation fails. Otherwise it returns the result of SendStaffEmail.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> Public Function SaveInfo() As Boolean
        If ValidInput() = False Then
            Return False
        End If

        ' The PIN sent is taken from the record before PopulateFields(False) overwrites it with
        ' the text box value. If the record's PIN is empty, a string-table message is sent in its
        ' place.
        Dim PinCodeStr As String = CurrentOnboardEmployee.PinCode
        If PinCodeStr = "" Then
            PinCodeStr = StringTable.StringTable.GetMessageText(114552)
        End If
        PopulateFields(False)

        ' Only records still Pending get their prompt sections reset. A copy of the configured
        ' prompts is used when prompts are enabled, and empty sections otherwise.
        If CurrentOnboardEmployee.OnBoardingStatus = OnBoardingStaffInfo.eOnboardingStatus.Pending Then
            If _onBoardingConfig.ClientPromptsEnabled Then
                CurrentOnboardEmployee.Employee_Client_Prompts = _comodMain.Clone(_onBoardingConfig.ClientPrompts)
            Else
                CurrentOnboardEmployee.Employee_Client_Prompts = New UserPromptSections
            End If
        End If

        ClearUnusedPins()
        If OnBoardingSupport.SportalHelpers.SendStaffEmail(PinCodeStr, CurrentOnboardEmployee, OnBoardingConfig.eUpdateactions.Save) Then Return True

        Return False

    End Function

#End Region
    ''' <summary>
    ''' Does nothing further if the save fails. After a success it confirms, clears the form and
    ''' raises InformationChanged for listeners.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)> Private Sub SaveAndCloseClicked(sender As Object, e As EventArgs)
        If SaveInfo() = False Then Exit Sub
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(459862), MsgBoxStyle.OkOnly, Nothing)
        ResetFields(Me)
        RaiseEvent InformationChanged()
        ' When opened from staff edit the form closes. Otherwise it starts a fresh blank record
        ' with a new PIN, as the not-found path of ReadEmployeeInfoByEmail does, and shows that
        ' PIN.
        If EntryMode = eFormEntryMode.FromStaffEdit Then
            Me.Close()
        Else
            CurrentOnboardEmployee = New OnBoardingStaffInfo
            CurrentOnboardEmployee.PinCode = GetNewPin()
            CurrentOnboardEmployee.Employee_Client_Prompts = New UserPromptSections
            _txtPinCode.Text = CurrentOnboardEmployee.PinCode
        End If
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)> Private Sub EmptyEventHandler(sender As Object, e As EventArgs)
    End Sub

End Class
End Namespace
