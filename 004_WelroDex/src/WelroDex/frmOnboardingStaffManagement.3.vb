' Drives the onboarding staff form: on load it fills the department, pay group, site and status
' lists, registers inputs for focus highlighting and loads the onboarding config for the
' SportalHelpers site code. Setting OnboardingPin looks up the staff record for that pin, then
' repopulates the form. If no record is found, a new one is created with a fresh pin. InitFields
' clears every control and starts a blank record. DoButtons then sets which actions are available.
Imports PayrollEngine = ObsaTo
Imports WelroDex.Staff_OnBoarding
Imports OnBoardingSupport
Imports FocusHighlight

Namespace WelroDex

Partial Public Class frmOnboardingStaffManagement
    Inherits System.Windows.Forms.Form

#Region "Form Properties"

    Sub LoadStaffObject()
        ' If ReadStaff returns False the form closes itself and stops. The many flags are
        ' positional, so their order must match ReadStaff's parameter list.
        If ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, "", _staff, _staffListCache, _staffList, False, True, True, True, True, True, False, _staffExt, False) = False Then
            Me.Close()
            Exit Sub
        End If
    End Sub

    Public Property OnboardingPin As String
        Get
            Return _onboardingPin
        End Get
        Set(value As String)
            ' The steps run in order: store the pin, load or create the record, repopulate fields,
            ' then show the assigned pin. The text box ends with this value whatever
            ' PopulateFields wrote.
            _onboardingPin = value
            ReadEmployeeInfoByPin(_onboardingPin)
            PopulateFields(True)
            txtPinCode.Text = _onboardingPin
        End Set
    End Property

    Public Property CurrentOnboardEmployee As OnBoardingStaffInfo
        Get
            Return _currentOnboardEmployee
        End Get
        Set(value As OnBoardingStaffInfo)
            _currentOnboardEmployee = value
        End Set
    End Property

#End Region

#Region "Bind Combos"

    Private Sub OnFormLoad(sender As Object, e As EventArgs)
        pnlNonPayroll.Visible = _comodFiles.GarviDex.CentralisedPayrollBureau

        ' Ticked only in centralised bureau mode at a non-bureau location. For example,
        ' centralised True and this location bureau False gives checked.
        chkNonPayrollStaff.Checked = _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau
        chkDoNotSendToCentral.Checked = False
        btnClear.Visible = False

        LoadDropDowns()
        FocusHighlighter.RegisterControls(New Control() {txtDisplayName, txtMobile, txtPayrollCode, _txtEmail, txtFirstName, txtPinCode, _txtSurname, chkNonPayrollStaff, cmbGender, cboDepartment, cboPayGroup})

        _onBoardingConfig = LoadOnBoardingConfig(modSportal.SiteCodeForSportal())
        ' Only system engineers may edit the pin.
        txtPinCode.ReadOnly = Not _comodFiles.Access.IsSystemEngineer

    End Sub

    Public Sub LoadDropDowns()

        Dim pg As clGroups.clPayGroup

        'Load Departments
        pnldept.Visible = _comodFiles.Depts.Use

        cboDepartment.Items.Clear()
        cboDepartment.Items.Add(ResString.AddNewDepartment)

        ' Index 0 holds the add-new entry, so department d lands at index d + 1.
        For d = 0 To _comodFiles.Depts.Items.Count - 1
            cboDepartment.Items.Add(_comodFiles.Depts.Items(d).Name)
        Next

        'Load Pay Groups

        pg = _comodFiles.Groups.At(0) 'Consider the first pay group as the staff should be added in the first payrun start with only if we have one pay group move on
        cboPayGroup.Items.Clear()
        cboPayGroup.Items.Add(ResString.AddNewDepartment)
        For gs = 0 To pg.Groups.Count - 1
            cboPayGroup.Items.Add(pg.Groups(gs).Name)
        Next


        Dim site As clGarviDexSettings.clSite

        For l = 0 To _comodFiles.GarviDex.Sites.Count - 1
            site = _comodFiles.GarviDex.Sites(l)


            ' The "Internal Reporting" site is keyed by SiteCodeForSportal instead of its name.
            Dim AddThisSite As String = If(_comodFiles.GarviDex.Sites(l).SiteName <> "Internal Reporting", _comodFiles.GarviDex.Sites(l).SiteName, modSportal.SiteCodeForSportal())

            ' A site is listed if the user can access it, or if this location is the central
            ' bureau, in which case every site is listed.
            If _comodFiles.Access.SiteIsAvailable(AddThisSite) Or (_comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau) Then
                cboStore.Add(site.FullSiteName, site.FullSiteName, AddThisSite, False)
            End If

            site = Nothing
        Next

        If cboStore.Count > 0 Then
            cboStore(False) = 0
        End If

        ' With a single site there is nothing to choose, so the combo is locked.
        If _comodFiles.GarviDex.Sites.Count = 1 Then
            cboStore.Enabled = False
        End If

        Dim oUtils As New Utils()
        ' Status choices come from the eOnboardingStatus enum values.
        oUtils.LoadCombo(cmbStatus, GetType(OnBoardingStaffInfo.eOnboardingStatus))
    End Sub

    ''' <summary>
    ''' The TFN and SFN flags only go into the Tag of their buttons. Save and Save-and-send are
    ''' enabled if any of the record, new or ready flags is set.
    ''' </summary>
    Sub DoButtons(ByVal HaveRecord As Boolean, ByVal NewRecord As Boolean, ByVal HasTFN As Boolean, HasSFN As Boolean, ByVal ReadyForPayroll As Boolean)

        btnDelete.Enabled = HaveRecord
        btnPrintCompletedOnboarding.Enabled = ReadyForPayroll Or HaveRecord
        btnSave.Enabled = HaveRecord Or ReadyForPayroll Or NewRecord

        btnSaveSFN.Tag = HasSFN
        btnSaveTFN.Tag = HasTFN

        btnSendEmailToPayroll.Enabled = ReadyForPayroll
        btnSaveAndSend.Enabled = HaveRecord Or ReadyForPayroll Or NewRecord

    End Sub

#End Region

#Region "Add Staff"


    Sub InitFields()

        chkNonPayrollStaff.Enabled = False

        PreviewBrowser.Navigate(ResString.Blank)

        Me.txtFirstName.Select()

        ' The reset leaves multi-item combos at -1, so the two combos below are set to 0
        ' afterwards. Each of them has at least the add-new entry.
        ResetFields(Me)

        CurrentOnboardEmployee = New OnBoardingStaffInfo

        cboDepartment.SelectedIndex = 0

        cboPayGroup.SelectedIndex = 0

        Me._txtEmail.Clear()

        ' With no record loaded, every flag is False, so delete, print, save and send are
        ' disabled.
        DoButtons(False, False, False, False, False)

    End Sub

    ''' <summary>
    ''' Clears inputs by exact type match, so subclasses of these controls are left alone. A combo
    ''' with one item keeps it selected; otherwise the selection is cleared.
    ''' </summary>
    Sub ResetFields(ByVal FromItem As Object)
        Dim c As Object
        Dim T As Type


        For Each c In FromItem.Controls

            T = c.GetType
            Select Case True
                Case T Is GetType(TextBox)
                    c.Text = ""

                Case T Is GetType(ComboBox)
                    If c.Items.Count = 1 Then
                        c.SelectedIndex = 0
                    Else
                        c.SelectedIndex = -1
                    End If

                Case T Is GetType(uctDate)
                    DirectCast(c, uctDate).Value = ""

                Case T Is GetType(CheckBox)
                    DirectCast(c, CheckBox).Checked = False

                Case T Is GetType(C1.Win.C1Input.C1DateEdit)
                    DirectCast(c, C1.Win.C1Input.C1DateEdit).Value = Nothing
            End Select

            ' Recursing into every control's children reaches inputs nested inside panels and
            ' group boxes.
            ResetFields(c)

        Next
    End Sub

#End Region

#Region "Events"

    Private Sub OnCancelClicked(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

#End Region

#Region "Staff Information"

    Function GetNewPin() As String
        Return SportalHelpers.GenerateUniqueCode(True)
    End Function

    Public Function ReadEmployeeInfoByPin(PinCode As String) As Boolean

        Dim Success As Boolean = True

        ' When the lookup yields no record, a new one is built with a fresh unique pin and empty
        ' prompts. The function then returns False, so callers still get an object to populate.
        CurrentOnboardEmployee = SportalHelpers.LoadStaffInfo(modSportal.SiteCodeForSportal(), SportalHelpers.StaffLookupMode.ByPin, PinCode, False)

        If CurrentOnboardEmployee Is Nothing Then

            CurrentOnboardEmployee = New OnBoardingStaffInfo()

            CurrentOnboardEmployee.PinCode = GetNewPin()
            CurrentOnboardEmployee.Employee_Client_Prompts = New UserPromptSections()

            Success = False

        End If

        Return Success

    End Function

#End Region

End Class
End Namespace
