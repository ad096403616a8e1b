' Builds a payroll-connection settings form whose layout depends on one payroll format. The
' constructor first pairs each designer control with a restyled counterpart through
' ControlHelpers.ReplaceControl or the list-view and numeric copy helpers. It stores both
' references back into form fields through small Shared getter and setter helpers that cast the
' form and the value. It then runs a chain of Select Case blocks on the format that set captions
' from the string tables, show or hide controls, move credential rows, fill list-view headers and
' combo items, and collect the section names handed to the main ButtonListPanel. Later blocks
' overwrite earlier ones for the same control, so their order is part of the result, and
' UpdateControlVisibility runs last.
Namespace WelroDex

    Partial Public Class frmNewLookSettingsPayrollConnection
        Inherits frmSettingsDB

        ''' <summary>
        ''' Builds the payroll-connection settings screen for one payroll format. RunningParallel is
        ''' passed to UsingMYOBCloud and UsingXero, so those two checks can differ from what
        ''' PayrollFormat alone would give. Mappings supplies the stored manual-auth,
        ''' individual-entry and job-mapping values. All control pairing must run after
        ''' InitializeComponent and before the per-format blocks, because those blocks read both the
        ''' field references and the getters set during pairing.
        ''' </summary>
        Public Sub New(ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings)

            ' Set to True only for formats in the credentials list. At the end it decides whether
            ' the credentials entry leads the section list, and it stays True even for a format
            ' whose credential fields are all hidden later.
            Dim bShowCredentialsSection As Boolean
            ' True only for formats that may update rates. It gates the visibility of all three
            ' rate options and every rate caption assignment, so a False value leaves those
            ' captions at their designer text while the options are hidden.
            Dim bAllowRateUpdate As Boolean
            ' Starts True and is cleared only for the no-check list. It only matters when
            ' bAllowRateUpdate is also True, because the check-rates option and the longer
            ' no-update caption both need the two flags together.
            Dim bAllowRateCheck As Boolean
            ' When True, the optional second part of each generated rate caption becomes an empty
            ' string. It changes wording only and never affects which rate options are visible.
            Dim bHideRateNote As Boolean
            ' Stays False for every format outside the four reg-fix cases, so the later visibility
            ' call hides the button outright rather than leaving it at its designer visibility.
            Dim bShowRegFix As Boolean
            ' Governs three things together: whether column titles are written to the co-files
            ' headers, whether ConnectionStateStore.ResourceText is set, and whether the files
            ' entry joins the section list at the end.
            Dim bShowFilesSection As Boolean
            ' Created fresh just before SetItems is called. Entries appear in the order of the Add
            ' calls and are never sorted.
            Dim sections As List(Of String)
            ' General holders for each control pair around ReplaceControl. They are overwritten
            ' block by block, so only the casts right after each call say which field each one
            ' ends up in.
            Dim oControl1 As Control
            Dim oControl2 As Control
            ' Typed holders for the single list-view pair, which is copied with
            ' CopyListViewSettings instead of being passed to ReplaceControl.
            Dim lvwOld As ListView
            Dim nlvNew As NewListView
            Dim nudOld As NumericUpDown
            Dim nudNew As NewNumericUpDown
            ' Holds the file-list column titles for the current format. It is assigned and read
            ' only inside the files-section branch, so formats that hide that section never touch
            ' it.
            Dim columnTitles As String()

            InitializeComponent()

            ' Each block below follows one shape: fetch an old control and its restyled
            ' counterpart, call ReplaceControl, then store both back. The first ReplaceControl
            ' argument is always the one later cast to the plain WinForms type, and the second is
            ' always the one cast to a New* type. Which of oControl1/oControl2 plays which role
            ' changes from block to block, so follow the casts, not the variable names. A getter
            ' that returns the wrong type makes the DirectCast throw InvalidCastException.
            oControl1 = CType(GetStoreCredentialsCheck3(Me), Control)
            ' GetStoreCredentialsCheck3 reads StoreCredentialsGloballyCheckBox and
            ' GetStoreCredentialsCheck2 reads nlchkStoreCredentialsGlobally, so in this block
            ' oControl1 is the plain check and oControl2 the restyled one.
            oControl2 = CType(GetStoreCredentialsCheck2(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            ' The restyled side goes into nlchkStoreCredentialsGlobally, the check that the
            ' credentials format list makes visible and that the RECKON_ONE credential case hides
            ' again later.
            SetStoreCredentialsGloballyCheck(Me, DirectCast(oControl2, NewCheckBox))
            SetStoreCredentialsCheck(Me, DirectCast(oControl1, CheckBox))

            oControl2 = CType(GetMyobEmailLabel2(Me), Control)
            oControl1 = CType(GetMyobEmailLabel3(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            nlbMyMYOBEmail = DirectCast(oControl1, NewLabel)
            SetMyobEmailLabel(Me, DirectCast(oControl2, Label))

            oControl1 = CType(GetMyobEmailText(Me), Control)
            ' ntbMyMYOBEmail is read straight from its field rather than through a getter, while
            ' the plain side comes from MyobEmailTextBox through GetMyobEmailText.
            oControl2 = ntbMyMYOBEmail
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            ' After this pair, ntbMyMYOBEmail is the text box whose Top the Case Else branch of
            ' the credential block copies onto ntbUserID.
            SetMyobEmailTextBox(Me, DirectCast(oControl2, NewTextBox))
            SetMyobEmailText(Me, DirectCast(oControl1, TextBox))

            oControl2 = lblMyMYOBPassword
            ' Here lblMyMYOBPassword is the side cast back to Label, and the value read through
            ' GetMyobPasswordLabel from MyobPasswordLabel is the side cast to NewLabel and stored
            ' into nlbMyMYOBPassword.
            oControl1 = CType(GetMyobPasswordLabel(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            SetMyobPasswordLabel(Me, DirectCast(oControl1, NewLabel))
            lblMyMYOBPassword = DirectCast(oControl2, Label)

            oControl1 = CType(GetMyobPasswordText(Me), Control)
            ' GetMyobPasswordText reads MyobPasswordTextBox and GetMyobPasswordTextBox reads
            ' ntbMyMYOBPassword, so the restyled box lands in ntbMyMYOBPassword.
            oControl2 = CType(GetMyobPasswordTextBox(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetMyobPasswordTextBox(Me, DirectCast(oControl2, NewTextBox))
            SetMyobPasswordText(Me, DirectCast(oControl1, TextBox))

            oControl2 = lblUserId
            oControl1 = CType(GetUserIdLabel(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            SetUserIdLabel(Me, DirectCast(oControl1, NewLabel))
            lblUserId = DirectCast(oControl2, Label)

            oControl1 = CType(GetUserIdText(Me), Control)
            ' ntbUserID is taken from its field; the Case Else credential branch later aligns its
            ' Top with ntbMyMYOBEmail, and the MYOB legacy layout reads its Top when placing the
            ' password box.
            oControl2 = ntbUserID
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetUserIdTextBox(Me, DirectCast(oControl2, NewTextBox))
            txtUserID = DirectCast(oControl1, TextBox)

            oControl2 = CType(GetPasswordLabel3(Me), Control)
            oControl1 = CType(GetPasswordLabel2(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            SetPasswordLabel(Me, DirectCast(oControl1, NewLabel))
            lblPassword = DirectCast(oControl2, Label)

            oControl1 = txtPassword
            ' Both sides of this pair are read from fields directly instead of through getters,
            ' and both are written back to the same two fields.
            oControl2 = ntbPassword
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetPasswordTextBox(Me, DirectCast(oControl2, NewTextBox))
            txtPassword = DirectCast(oControl1, TextBox)

            oControl2 = CType(GetMyobIpCheck(Me), Control)
            ' GetMyobIpCheck reads MyobIpCheck and GetMyobHostedCheck reads nckMYOBHosted. The
            ' restyled nckMYOBHosted is the check that the MYOB_CLOUD, MYOB_WEB_AUTH_ONCE and HR3
            ' credential cases show later.
            oControl1 = CType(GetMyobHostedCheck(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            SetMyobHostedGroup(Me, DirectCast(oControl1, NewGroupCheck))
            SetMyobIpGroupCheck(Me, DirectCast(oControl2, uctGroupCheck))

            oControl1 = CType(GetMyobIpText(Me), Control)
            oControl2 = ntbMYOBHosted
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetMyobHostedTextBox(Me, DirectCast(oControl2, NewTextBox))
            SetMyobIpText(Me, DirectCast(oControl1, TextBox))

            oControl2 = CType(GetPromptCheck2(Me), Control)
            ' PromptCheckBox is the plain side and nckPromptForCredentials the restyled one, which
            ' QUICKBOOKS and the two RECKON_HOSTED formats caption and show later, and several
            ' other formats hide.
            oControl1 = CType(GetPromptForCredentialsCheck(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            nckPromptForCredentials = DirectCast(oControl1, NewCheckBox)
            chkPrompt = DirectCast(oControl2, CheckBox)

            oControl1 = CType(GetXeroManualCheck(Me), Control)
            ' GetXeroManualCheck reads XeroManualCheck and GetManualAuthCheck reads nckManualAuth,
            ' the group check that the manual-auth block hides and then shows again for four
            ' formats.
            oControl2 = CType(GetManualAuthCheck(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            nckManualAuth = DirectCast(oControl2, NewGroupCheck)
            chkXeroManual = DirectCast(oControl1, uctGroupCheck)

            oControl2 = CType(GetXeroFullManualCheck2(Me), Control)
            ' nlchkFullManualAuth is the restyled side here. Later, only XERO_API shows it and
            ' only KEYPAY hides it; every other format leaves its visibility alone.
            oControl1 = CType(GetFullManualAuthCheck(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            nlchkFullManualAuth = DirectCast(oControl1, NewCheckBox)
            chkXeroFullManual = DirectCast(oControl2, CheckBox)

            oControl1 = CType(GetMyobCheck(Me), Control)
            ' GetMyobCheck reads chkMYOB and GetPlusRadio reads nraPlus. chkMYOB's value is cast
            ' to RadioButton and stored into MyobRadioButton, so it must be a RadioButton at run
            ' time.
            oControl2 = CType(GetPlusRadio(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetPlusRadio(Me, DirectCast(oControl2, NewRadioButton))
            SetMyobRadio(Me, DirectCast(oControl1, RadioButton))

            oControl2 = chkPremier
            ' chkPremier is read from its field and cast back to RadioButton, and GetPremierRadio2
            ' reads nraPremier for the restyled side.
            oControl1 = CType(GetPremierRadio2(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            nraPremier = DirectCast(oControl1, NewRadioButton)
            chkPremier = DirectCast(oControl2, RadioButton)

            oControl1 = CType(GetEnterpriseRadio2(Me), Control)
            oControl2 = CType(GetEnterpriseRadio3(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            nraEnterprise = DirectCast(oControl2, NewRadioButton)
            SetEnterpriseRadio(Me, DirectCast(oControl1, RadioButton))

            oControl2 = lblConnect
            oControl1 = nlbConnectType
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            nlbConnectType = DirectCast(oControl1, NewLabel)
            lblConnect = DirectCast(oControl2, Label)

            oControl1 = CType(GetConnectCombo(Me), Control)
            ' GetConnectCombo reads ConnectComboBox and GetConnectTypeCombo reads ncoConnectType,
            ' so the plain and restyled connection combos are stored back into those same two
            ' fields.
            oControl2 = CType(GetConnectTypeCombo(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetConnectTypeCombo(Me, DirectCast(oControl2, NewCombo))
            SetConnectCombo(Me, DirectCast(oControl1, ComboBox))

            oControl2 = CType(GetDriverLabel2(Me), Control)
            ' GetDriverLabel2 reads DriverLabel. DriverLabel's Left and Top later anchor the
            ' user-id label in the MYOB legacy layout.
            oControl1 = nlbDriver
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            nlbDriver = DirectCast(oControl1, NewLabel)
            lblDriver = DirectCast(oControl2, Label)

            oControl1 = CType(GetDriverCombo2(Me), Control)
            ' GetDriverCombo2 reads DriverComboBox and GetDriverCombo3 reads ncoDriver.
            ' ncoDriver's Left and Top later anchor the user-id text box in the MYOB legacy
            ' layout, 79 pixels below it.
            oControl2 = CType(GetDriverCombo3(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetDriverCombo(Me, DirectCast(oControl2, NewCombo))
            cboDriver = DirectCast(oControl1, ComboBox)

            oControl2 = CType(GetRegFixButton2(Me), Control)
            ' GetRegFixButton2 reads RegFixButton and GetRegFixButton3 reads nbtRegFix, the button
            ' whose visibility bShowRegFix decides later.
            oControl1 = CType(GetRegFixButton3(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            SetRegFixButton(Me, DirectCast(oControl1, NewButton))
            btnRegFix = DirectCast(oControl2, Button)

            ' List views and numeric up-downs are not passed through ReplaceControl. Their
            ' settings are copied onto the restyled control instead, and both references are then
            ' stored back.
            lvwOld = CType(GetFilesListView(Me), ListView)
            ' GetFilesListView reads FilesListView and GetCoFiles reads nlvCoFiles, the list whose
            ' column headers 1 to 3 receive the format's titles later.
            nlvNew = CType(GetCoFiles(Me), NewListView)
            ' Settings are copied from lvwOld into nlvNew, so the restyled list picks up the
            ' designer list's settings before either field is reassigned.
            AppSettings.ControlHelpers.CopyListViewSettings(lvwOld, nlvNew, True)
            nlvCoFiles = nlvNew
            lvwFiles = lvwOld

            oControl1 = btnEdit
            ' btnEdit is the plain side and ends up in EditButton through SetEditButton, while
            ' GetEditButton reads nbtEdit for the restyled side.
            oControl2 = CType(GetEditButton(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            nbtEdit = DirectCast(oControl2, NewButton)
            SetEditButton(Me, DirectCast(oControl1, Button))

            oControl2 = CType(GetXeroIndividuallyCheck(Me), Control)
            ' GetXeroIndividuallyCheck reads XeroIndividuallyCheckBox and GetProcessOneAtATime
            ' reads nckProcessOneAtATime, the check that the UsingXero block shows and loads and
            ' several credential cases recaption.
            oControl1 = CType(GetProcessOneAtATime(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            SetProcessOneAtATimeCheck(Me, DirectCast(oControl1, NewCheckBox))
            chkXeroIndividually = DirectCast(oControl2, CheckBox)

            oControl1 = CType(GetAllocStartPeriodCheckBox(Me), Control)
            oControl2 = CType(GetAllocStartPeriodCheck(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            nckAllocStartPeriod = DirectCast(oControl2, NewCheckBox)
            SetAllocMyobStartPeriodCheck(Me, DirectCast(oControl1, CheckBox))

            oControl2 = CType(GetTimesheetStatusLabel(Me), Control)
            ' GetTimesheetStatusLabel reads TimesheetStatusLabel for the plain side and
            ' GetMarkAsLabel reads nlbMarkAs for the restyled side.
            oControl1 = CType(GetMarkAsLabel(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            nlbMarkAs = DirectCast(oControl1, NewLabel)
            SetTimesheetStatusLabel(Me, DirectCast(oControl2, Label))

            oControl1 = cbTimesheetStatus
            ' ncoMarkAs is read from its field as the restyled side. cbTimesheetStatus is the
            ' plain combo that the MYOB_ADVANCED_API case later fills and positions.
            oControl2 = ncoMarkAs
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetMarkAsCombo(Me, DirectCast(oControl2, NewCombo))
            cbTimesheetStatus = DirectCast(oControl1, ComboBox)

            oControl2 = CType(GetDefaultTrackLabel2(Me), Control)
            ' GetDefaultTrackLabel2 reads DefaultTrackLabel and GetDefaultTrackLabel4 reads
            ' nlbDefaultTrack.
            oControl1 = CType(GetDefaultTrackLabel4(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            nlbDefaultTrack = DirectCast(oControl1, NewLabel)
            lblDefaultTrack = DirectCast(oControl2, Label)

            oControl1 = CType(GetDefaultTrackTextBox(Me), Control)
            oControl2 = ntbDefaultTrack
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetDefaultTrackText(Me, DirectCast(oControl2, NewTextBox))
            txtDefaultTrack = DirectCast(oControl1, TextBox)

            oControl2 = CType(GetJobCostingCheck2(Me), Control)
            ' GetJobCostingCheck2 reads JobCostingCheck and GetJobCostingOption reads
            ' nckJobCosting, the group check whose caption and visibility the job-costing block
            ' sets.
            oControl1 = CType(GetJobCostingOption(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            SetJobCostingCheck(Me, DirectCast(oControl1, NewGroupCheck))
            chkJobCosting = DirectCast(oControl2, uctGroupCheck)

            oControl1 = radByDepartment
            oControl2 = CType(GetByDeptOption(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetByDeptRadio(Me, DirectCast(oControl2, NewRadioButton))
            SetByDepartmentRadio(Me, DirectCast(oControl1, RadioButton))

            oControl2 = CType(GetByRoleRadioButton(Me), Control)
            ' GetByRoleRadioButton reads ByRoleRadioButton and GetByRoleOption reads nraByRole,
            ' and each is stored back into its own field through the two setters.
            oControl1 = CType(GetByRoleOption(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            SetByRoleRadio2(Me, DirectCast(oControl1, NewRadioButton))
            SetByRoleRadio3(Me, DirectCast(oControl2, RadioButton))

            oControl1 = radUpdateHourly
            ' radUpdateHourly is the plain option, stored through SetUpdateHourlyOption into
            ' UpdateHourlyOption. nraUpdateRates is read and written directly and is reached again
            ' later through GetUpdateRatesRadio.
            oControl2 = nraUpdateRates
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            nraUpdateRates = DirectCast(oControl2, NewGroupOption)
            SetUpdateHourlyOption(Me, DirectCast(oControl1, uctGroupOption))

            oControl2 = CType(GetHourlyOnlyRadio(Me), Control)
            ' GetHourlyOnlyRadio reads OnlyCheckHourlyOption, but its pair's plain side is written
            ' into radOnlyCheckHourly. nraCheckRates is the restyled option that shows only when
            ' both rate flags are True.
            oControl1 = nraCheckRates
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            SetCheckRatesOption(Me, DirectCast(oControl1, NewGroupOption))
            radOnlyCheckHourly = DirectCast(oControl2, uctGroupOption)

            oControl1 = CType(GetNoNegOneCheck2(Me), Control)
            ' GetNoNegOneCheck2 reads NoNegOneCheckBox and GetNoNegOneCheck3 reads nckNoNegOne,
            ' the check shown only for enmPayrollFormat.MYOB.
            oControl2 = CType(GetNoNegOneCheck3(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetNoNegOneCheck2(Me, DirectCast(oControl2, NewCheckBox))
            SetNoNegOneCheck(Me, DirectCast(oControl1, CheckBox))

            oControl2 = CType(GetNoUpdateOrCheckHourly(Me), Control)
            ' GetNoUpdateOrCheckHourly reads radNoUpdateOrCheckHourly and GetNoRateUpdateRadio
            ' reads nraNoRateUpdate, whose visibility always matches the update-rates option.
            oControl1 = CType(GetNoRateUpdateRadio(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            SetNoRateUpdateOption(Me, DirectCast(oControl1, NewGroupOption))
            SetNoUpdateOrCheckHourly(Me, DirectCast(oControl2, uctGroupOption))

            oControl1 = CType(GetMaxTimeoutMyobCheck(Me), Control)
            ' GetMaxTimeoutMyobCheck reads MaxTimeoutMyobCheck and GetMyobTimeoutCheck reads
            ' nckMYOBTimeout, which the MYOB_CLOUD and MYOB_WEB_AUTH_ONCE credential case shows.
            oControl2 = CType(GetMyobTimeoutCheck(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetMyobTimeoutCheck(Me, DirectCast(oControl2, NewGroupCheck))
            SetMaxTimeoutMyobCheck(Me, DirectCast(oControl1, uctGroupCheck))

            ' nudOld and nudNew are reused for the second numeric pair further down, so each pair
            ' must be stored before they are reassigned.
            nudOld = updMaxTimeoutMYOB
            ' GetMyobTimeoutNumeric reads nudMYOBTimeout, and the copy runs from updMaxTimeoutMYOB
            ' into it.
            nudNew = CType(GetMyobTimeoutNumeric(Me), NewNumericUpDown)
            AppSettings.ControlHelpers.CopyNumericUpDownSettings(nudOld, nudNew)
            SetMyobTimeoutUpDown(Me, nudNew)
            SetMaxTimeoutMyobUpDown(Me, nudOld)

            oControl2 = CType(GetSplitTimesheetBatchesCheck(Me), Control)
            ' GetSplitTimesheetBatchesCheck reads SplitTimesheetBatchesCheck and
            ' GetSplitTimesheetBatchesCheck2 reads nckSplitTimesheetBatches, which only the
            ' MYOB_ADVANCED_API case shows.
            oControl1 = CType(GetSplitTimesheetBatchesCheck2(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            nckSplitTimesheetBatches = DirectCast(oControl1, NewGroupCheck)
            SetSplitTimesheetBatchesCheck(Me, DirectCast(oControl2, uctGroupCheck))

            nudOld = CType(GetUpdateSplitTimesheetBatches(Me), NumericUpDown)
            ' For this second pair the copy runs from SplitTimesheetBatchesUpDown, read through
            ' GetUpdateSplitTimesheetBatches, into nudSplitTimesheetBatches.
            nudNew = nudSplitTimesheetBatches
            AppSettings.ControlHelpers.CopyNumericUpDownSettings(nudOld, nudNew)
            SetSplitTimesheetBatchesUpDown(Me, nudNew)
            SetSplitTimesheetBatchesUpDown2(Me, nudOld)

            oControl1 = CType(GetUnlinkApiButton2(Me), Control)
            ' GetUnlinkApiButton2 reads UnlinkApiButton, and the plain side is written back there
            ' through SetUnlinkApiButton. That field is the one the API-format block captions and
            ' shows through GetUnlinkApiButton3.
            oControl2 = nbtUnlinkAPI
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            nbtUnlinkAPI = DirectCast(oControl2, NewButton)
            SetUnlinkApiButton(Me, DirectCast(oControl1, Button))

            oControl2 = CType(GetTimesheetColOrderButton2(Me), Control)
            ' GetTimesheetColOrderButton2 reads btnTimesheetColOrder. nbtColumnOrder is the
            ' restyled button that is shown only for MICROSOFT_NAV and MICROPAY_DRALATOR.
            oControl1 = nbtColumnOrder
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            nbtColumnOrder = DirectCast(oControl1, NewButton)
            SetTimesheetColOrderButton(Me, DirectCast(oControl2, Button))

            oControl1 = CType(GetDepartmentCheckBox(Me), Control)
            ' GetDepartmentCheckBox reads ByDepartmentCheckBox and GetByDepartmentCheck reads
            ' nckByDepartment.
            oControl2 = CType(GetByDepartmentCheck(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetByDepartmentCheck(Me, DirectCast(oControl2, NewCheckBox))
            chkByDepartment = DirectCast(oControl1, CheckBox)

            oControl2 = CType(GetByRoleCheckBox(Me), Control)
            oControl1 = CType(GetByRoleCheck(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            ncklByRole = DirectCast(oControl1, NewCheckBox)
            SetByRoleCheckBox(Me, DirectCast(oControl2, CheckBox))

            oControl1 = CType(GetJobTypeCombo2(Me), Control)
            ' GetJobTypeCombo2 reads JobTypeComboBox and GetJobTypeCombo reads ncbJobType, the
            ' combo later cleared and refilled per format.
            oControl2 = CType(GetJobTypeCombo(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetJobTypeCombo3(Me, DirectCast(oControl2, NewCombo))
            SetJobTypeCombo2(Me, DirectCast(oControl1, ComboBox))

            oControl2 = btnOK
            ' btnOK and nbtDone are both read from fields, and the restyled button is stored back
            ' through SetDoneButton.
            oControl1 = nbtDone
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            SetDoneButton(Me, DirectCast(oControl1, NewButton))
            btnOK = DirectCast(oControl2, Button)

            oControl1 = CType(GetCancelButton31(Me), Control)
            ' GetCancelButton31 reads this form type's CancelButton member, and
            ' SetFormCancelButton writes the plain side back to it as a Button; GetCancelButton2
            ' reads nbtCancel.
            oControl2 = CType(GetCancelButton2(Me), Control)
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            SetCancelButton(Me, DirectCast(oControl2, NewButton))
            SetFormCancelButton(Me, DirectCast(oControl1, Button))

            oControl2 = CType(GetEnableServiceItemsCheck3(Me), Control)
            ' nckEnableServiceItems is the restyled side. Together with nckEnableSuppliers it is
            ' shown at the end only for the two RECKON_HOSTED formats.
            oControl1 = nckEnableServiceItems
            AppSettings.ControlHelpers.ReplaceControl(oControl2, oControl1)
            nckEnableServiceItems = DirectCast(oControl1, NewCheckBox)
            SetEnableServiceItemsCheck(Me, DirectCast(oControl2, CheckBox))

            oControl1 = CType(GetEnableSuppliersCheck3(Me), Control)
            oControl2 = nckEnableSuppliers
            AppSettings.ControlHelpers.ReplaceControl(oControl1, oControl2)
            nckEnableSuppliers = DirectCast(oControl2, NewCheckBox)
            chkEnableSuppliers = DirectCast(oControl1, CheckBox)

            ' The arguments are kept in fields. Later code reads mMappings for the job mapping and
            ' the Mappings argument for the auth and individual-entry settings; both refer to the
            ' same object.
            mRunningParallel = RunningParallel
            mPayrollFormat = PayrollFormat
            mMappings = Mappings

            ' Only the API formats below set the unlink button and the site name used for API
            ' auth. XERO_WEB_AUTH_ONCE leaves the site name unset and hides the button when
            ' CentralisedPayrollBureau is set.
            Select Case PayrollFormat
                ' For these API formats the unlink control and the auth site name are set
                ' together, and the site name is the current session's user name.
                Case modEnums.enmPayrollFormat.RECKON_ONE, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    SetButtonText52(GetUnlinkApiButton3(Me), ResolveString(935796))
                    SetControlVisible24(GetUnlinkApiButton3(Me), True)
                    msSiteNameToUseForAuthThroughAPI = WelroDex.Cloud.Session.modSession.Username
                Case modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE
                    SetButtonText52(GetUnlinkApiButton3(Me), ResolveString(935760))
                    ' The button is shown unless CentralisedPayrollBureau is True, and this case
                    ' leaves msSiteNameToUseForAuthThroughAPI untouched.
                    SetControlVisible24(GetUnlinkApiButton3(Me), Not _comodFiles.GarviDex.CentralisedPayrollBureau)
                Case modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                    ' This case sets Text through a ButtonBase cast instead of SetButtonText52, so
                    ' the control read through GetUnlinkApiButton3 must derive from ButtonBase at
                    ' run time.
                    CType(GetUnlinkApiButton3(Me), ButtonBase).Text = StringResources2.StringTable.GetMessageText(935724)
                    SetControlVisible24(GetUnlinkApiButton3(Me), True)
                    msSiteNameToUseForAuthThroughAPI = WelroDex.Cloud.Session.modSession.Username
                ' IPAYROLL is the only case that also widens the button, to 300 pixels.
                Case modEnums.enmPayrollFormat.IPAYROLL
                    SetButtonText52(btnUnlinkAPI, StringResources2.StringTable.GetMessageText(388338))
                    CType(GetUnlinkApiButton2(Me), Control).Visible = True
                    SetControlWidth(GetUnlinkApiButton2(Me), 300)
                    msSiteNameToUseForAuthThroughAPI = WelroDex.Cloud.Session.modSession.Username
            End Select

            ' A format with no case here leaves msPayFormat unchanged. The rate-option captions
            ' further down append msPayFormat, so a format's name only appears there if it has a
            ' case in this list.
            Select Case PayrollFormat
                ' msPayFormat is the format name spliced into the rate captions further down.
                ' Several identifiers share one case, and the ATTACHE group and
                ' ATTACHE_SINGLE_FILE resolve the same resource id.
                Case modEnums.enmPayrollFormat.MYOB, modEnums.enmPayrollFormat.MYOB_CLOUD, modEnums.enmPayrollFormat.MYOB_TEXT_FILE, modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                    ' ResolveString returns Object, so its result is wrapped in CStr. The
                    ' GetMessageText calls in other cases are assigned without any conversion.
                    msPayFormat = CStr(ResolveString(149172))
                Case modEnums.enmPayrollFormat.QUICKBOOKS, modEnums.enmPayrollFormat.RECKON, modEnums.enmPayrollFormat.RECKON_IIF_FILE, modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.RECKON_ONE, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    msPayFormat = StringResources2.StringTable.GetMessageText(129706)
                Case modEnums.enmPayrollFormat.ATTACHE, modEnums.enmPayrollFormat.ATTACHE_BI
                    msPayFormat = CStr(ResolveString(135540))
                Case modEnums.enmPayrollFormat.MICROPAY_MERIDIAN, modEnums.enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                    msPayFormat = StringResources2.StringTable.GetMessageText(147938)
                Case modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE
                    msPayFormat = CStr(ResolveString(135540))
                Case modEnums.enmPayrollFormat.XERO_API, modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE
                    msPayFormat = StringResources2.StringTable.GetMessageText(176074)
                Case modEnums.enmPayrollFormat.WAGEEASY
                    msPayFormat = CStr(ResolveString(388414))
                Case modEnums.enmPayrollFormat.TALDETEC, modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING
                    msPayFormat = StringResources2.StringTable.GetMessageText(141802)
                Case modEnums.enmPayrollFormat.SYBIZ
                    msPayFormat = StringResources2.StringTable.GetMessageText(170928)
                Case modEnums.enmPayrollFormat.ROCKFAST
                    msPayFormat = CStr(ResolveString(168372))
                Case modEnums.enmPayrollFormat.ADP_PAYFORCE
                    msPayFormat = CStr(ResolveString(132556))
                Case modEnums.enmPayrollFormat.PAYS_ONLINE
                    msPayFormat = StringResources2.StringTable.GetMessageText(161576)
                Case modEnums.enmPayrollFormat.MYOB_EXO
                    msPayFormat = CStr(ResolveString(158712))
                Case modEnums.enmPayrollFormat.DATAPAY
                    msPayFormat = CStr(ResolveString(138882))
                Case modEnums.enmPayrollFormat.E_PAYDAY_CSV
                    msPayFormat = CStr(ResolveString(140300))
                Case modEnums.enmPayrollFormat.ACCRIVIA
                    msPayFormat = StringResources2.StringTable.GetMessageText(131020)
                Case modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                    msPayFormat = CStr(ResolveString(259470))
                Case modEnums.enmPayrollFormat.PRECEDA
                    msPayFormat = CStr(ResolveString(163102))
                Case modEnums.enmPayrollFormat.KEYPAY, modEnums.enmPayrollFormat.KEYPAY_TIMES
                    msPayFormat = CStr(ResolveString(146052))
                Case modEnums.enmPayrollFormat.SYMPAC
                    msPayFormat = CStr(ResolveString(171456))
                Case modEnums.enmPayrollFormat.PAYTEK
                    msPayFormat = StringResources2.StringTable.GetMessageText(161944)
                Case modEnums.enmPayrollFormat.MICROSOFT_NAV
                    msPayFormat = CStr(ResolveString(40184))
                Case modEnums.enmPayrollFormat.FLAREHR
                    msPayFormat = CStr(ResolveString(140890))
                Case modEnums.enmPayrollFormat.SAPPHIRE_ONE
                    msPayFormat = CStr(ResolveString(169494))
                Case modEnums.enmPayrollFormat.SMOOTHPAY
                    msPayFormat = CStr(ResolveString(170590))
                Case modEnums.enmPayrollFormat.INFINET_CLOUD
                    msPayFormat = CStr(ResolveString(144252))
                Case modEnums.enmPayrollFormat.PAY_PACK
                    msPayFormat = StringResources2.StringTable.GetMessageText(162470)
                Case modEnums.enmPayrollFormat.MYOB_ADVANCED_CSV
                    msPayFormat = CStr(ResolveString(156932))
                Case modEnums.enmPayrollFormat.CLOCK_ON
                    msPayFormat = CStr(ResolveString(137146))
                Case modEnums.enmPayrollFormat.HR3
                    msPayFormat = StringResources2.StringTable.GetMessageText(142402)
                Case modEnums.enmPayrollFormat.NORVOTOR
                    msPayFormat = CStr(ResolveString(172004))
                Case modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV
                    msPayFormat = CStr(ResolveString(138490))
                Case modEnums.enmPayrollFormat.PAY_SAUCE_CSV
                    msPayFormat = CStr(ResolveString(161224))
                Case modEnums.enmPayrollFormat.IPAYROLL
                    msPayFormat = CStr(ResolveString(144984))
                Case modEnums.enmPayrollFormat.SAASU
                    msPayFormat = StringResources2.StringTable.GetMessageText(168972)
                Case modEnums.enmPayrollFormat.VIEWPOINT
                    msPayFormat = CStr(ResolveString(348450))
            End Select

            ' The credentials section also shows the store-globally check. QUICKBOOKS turns that
            ' check off again in the per-format block further down, so that block must stay after
            ' this one.
            bShowCredentialsSection = False
            Select Case PayrollFormat
                ' Formats in this list show the store-globally check and flag the credentials
                ' section. Formats outside it leave that check at its designer visibility, and no
                ' entry for credentials is added at the end.
                Case modEnums.enmPayrollFormat.MYOB, modEnums.enmPayrollFormat.QUICKBOOKS, modEnums.enmPayrollFormat.XERO_API, modEnums.enmPayrollFormat.MYOB_CLOUD, modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.KEYPAY, modEnums.enmPayrollFormat.RECKON_ONE, modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE, modEnums.enmPayrollFormat.HR3, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, modEnums.enmPayrollFormat.IPAYROLL, modEnums.enmPayrollFormat.KEYPAY_TIMES, modEnums.enmPayrollFormat.SAASU, modEnums.enmPayrollFormat.VIEWPOINT
                    SetControlVisible24(nlchkStoreCredentialsGlobally, True)
                    bShowCredentialsSection = True
            End Select

            bAllowRateUpdate = False
            Select Case PayrollFormat
                Case modEnums.enmPayrollFormat.MYOB, modEnums.enmPayrollFormat.QUICKBOOKS, modEnums.enmPayrollFormat.XERO_API, modEnums.enmPayrollFormat.MYOB_CLOUD, modEnums.enmPayrollFormat.ATTACHE_BI, modEnums.enmPayrollFormat.E_PAYDAY_CSV, modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.KEYPAY, modEnums.enmPayrollFormat.RECKON_ONE, modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE, modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE, modEnums.enmPayrollFormat.HR3, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, modEnums.enmPayrollFormat.ACCENTIS, modEnums.enmPayrollFormat.HR3_TEXT_FILE, modEnums.enmPayrollFormat.IPAYROLL, modEnums.enmPayrollFormat.MYOB_ADVANCED_API, modEnums.enmPayrollFormat.MYOB_ACE, modEnums.enmPayrollFormat.KEYPAY_TIMES
                    bAllowRateUpdate = True
            End Select

            bAllowRateCheck = True
            Select Case PayrollFormat
                ' Every format here except VIEWPOINT is also in the update list, so for those
                ' formats the update and no-update options show while check-rates stays hidden.
                Case modEnums.enmPayrollFormat.XERO_API, modEnums.enmPayrollFormat.ATTACHE_BI, modEnums.enmPayrollFormat.E_PAYDAY_CSV, modEnums.enmPayrollFormat.KEYPAY, modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE, modEnums.enmPayrollFormat.HR3, modEnums.enmPayrollFormat.MYOB_ADVANCED_API, modEnums.enmPayrollFormat.MYOB_ACE, modEnums.enmPayrollFormat.KEYPAY_TIMES, modEnums.enmPayrollFormat.VIEWPOINT
                    bAllowRateCheck = False
            End Select

            bHideRateNote = False
            Select Case PayrollFormat
                ' Every format here is also in the update list, so the note is removed only from
                ' captions that are actually written below.
                Case modEnums.enmPayrollFormat.QUICKBOOKS, modEnums.enmPayrollFormat.XERO_API, modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    bHideRateNote = True
            End Select

            ' The update and no-update options always share visibility, and both follow
            ' bAllowRateUpdate alone.
            SetControlVisible24(GetUpdateRatesRadio(Me), bAllowRateUpdate)
            SetControlVisible24(GetNoRateUpdateRadio(Me), bAllowRateUpdate)
            ' The check-rates option needs both flags. Example: XERO_API allows updates but not
            ' checks, so update and no-update show while check-rates stays hidden. VIEWPOINT is in
            ' the no-check list but not the update list, so all three rate options stay hidden for
            ' it.
            SetControlVisible24(nraCheckRates, bAllowRateUpdate AndAlso bAllowRateCheck)

            ' Nothing in this branch runs when updates are not allowed, so those formats keep the
            ' designer captions on all three rate options while they stay hidden.
            If bAllowRateUpdate Then
                ' ACCENTIS passes the rate-check filter above (it is not in the no-check list) but
                ' still hides check-rates here. This line must stay after the visibility line
                ' above or it would be overwritten.
                If PayrollFormat = modEnums.enmPayrollFormat.ACCENTIS Then
                    ' ACCENTIS has no case in the msPayFormat list, and its two fixed captions
                    ' here do not use msPayFormat.
                    CType(GetUpdateRatesRadio(Me), uctGroupOption).Text = StringResources2.StringTable.GetMessageText(388436)
                    SetGroupOptionText(GetNoRateUpdateRadio(Me), StringResources2.StringTable.GetMessageText(388528))
                    nraCheckRates.Visible = False
                Else
                    ' The update caption is five parts joined in order. When bHideRateNote is
                    ' True, the second part becomes an empty string. Example: for QUICKBOOKS the
                    ' caption is part 1, nothing, part 3, the format name from msPayFormat, then
                    ' part 5.
                    SetGroupOptionText(GetUpdateRatesRadio(Me), ConcatStringArray(New String() {CStr(ResolveString(44832)), If(bHideRateNote, "", StringResources2.StringTable.GetMessageText(388604)), StringResources2.StringTable.GetMessageText(388618), msPayFormat, CStr(ResolveString(388640))}))
                    ' Example: QUICKBOOKS has bAllowRateCheck True, so both the no-update and
                    ' check-rates captions get the generic wording. KEYPAY has it False, so only
                    ' the short no-update caption is written.
                    If bAllowRateCheck Then
                        ' The no-update caption reuses the update caption's middle parts with a
                        ' different first part and no closing part. Example: for MYOB it is its
                        ' own first part, the note, the shared part, then msPayFormat.
                        SetGroupOptionText(GetNoRateUpdateRadio(Me), ConcatFourStrings(ResolveString(388672), If(bHideRateNote, "", ResolveString(388604)), ResolveString(388618), msPayFormat))
                        ' The check-rates caption follows the same pattern with its own first and
                        ' closing parts, joined with the & operator instead of a helper; & on
                        ' Object operands concatenates them as strings.
                        SetGroupOptionText(nraCheckRates, StringResources2.StringTable.GetMessageText(388722) & If(bHideRateNote, "", StringResources2.StringTable.GetMessageText(388604)) & CStr(ResolveString(388618)) & msPayFormat & CStr(ResolveString(388748)))
                    Else
                        ' Without rate checks, only the no-update caption changes here. The update
                        ' caption keeps the text set just above.
                        SetGroupOptionText(nraNoRateUpdate, CStr(ResolveString(388786)) & msPayFormat)
                    End If
                End If
            End If

            ' The no-negative-one check is shown for enmPayrollFormat.MYOB alone and hidden for
            ' every other format.
            nckNoNegOne.Visible = PayrollFormat = modEnums.enmPayrollFormat.MYOB
            ' This looks at UsingMYOBCloud(RunningParallel), not at the PayrollFormat argument. It
            ' only ever sets the check to True and never clears it.
            If _comodMain.UsingMYOBCloud(RunningParallel) Then
                SetCheckBoxChecked14(chkNoNegOne, True)
            End If

            bShowRegFix = False
            Select Case PayrollFormat
                Case modEnums.enmPayrollFormat.XERO_API, modEnums.enmPayrollFormat.MYOB_CLOUD, modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.KEYPAY
                    ' The reg-fix button appears for these four formats only, and even then only
                    ' when logged in as system engineer.
                    bShowRegFix = IsLoggedInAsSystemEngineer(_comodFiles.Access)
            End Select
            ' For formats outside the four reg-fix cases bShowRegFix is still False, so this hides
            ' the button outright.
            SetControlVisible24(GetRegFixButton3(Me), bShowRegFix)

            ' mbAllowJobCosting is only ever set to True here and is never reset in this
            ' constructor. A format with no case keeps whatever value the field already holds when
            ' the visibility is applied below.
            Select Case PayrollFormat
                ' Each case both enables job costing and sets its caption, either through a
                ' uctGroupCheck cast or through SetGroupCheckText. nckJobCosting and
                ' GetJobCostingOption(Me) name the same field, so every case reaches one control.
                Case modEnums.enmPayrollFormat.MYOB, modEnums.enmPayrollFormat.MYOB_CLOUD, modEnums.enmPayrollFormat.MYOB_TEXT_FILE, modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE, modEnums.enmPayrollFormat.MYOB_ADVANCED_API
                    mbAllowJobCosting = True
                    CType(GetJobCostingOption(Me), uctGroupCheck).Text = StringResources2.StringTable.GetMessageText(387318)
                Case modEnums.enmPayrollFormat.QUICKBOOKS, modEnums.enmPayrollFormat.RECKON_IIF_FILE
                    mbAllowJobCosting = True
                    CType(GetJobCostingOption(Me), uctGroupCheck).Text = CStr(ResolveString(390922))
                Case modEnums.enmPayrollFormat.MICROPAY_MERIDIAN
                    mbAllowJobCosting = True
                    CType(GetJobCostingOption(Me), uctGroupCheck).Text = CStr(ResolveString(935966))
                Case modEnums.enmPayrollFormat.XERO_API, modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE
                    mbAllowJobCosting = True
                    SetGroupCheckText(nckJobCosting, StringResources2.StringTable.GetMessageText(390968))
                Case modEnums.enmPayrollFormat.WAGEEASY
                    mbAllowJobCosting = True
                    CType(GetJobCostingOption(Me), uctGroupCheck).Text = CStr(ResolveString(391204))
                Case modEnums.enmPayrollFormat.SYBIZ
                    mbAllowJobCosting = True
                    CType(GetJobCostingOption(Me), uctGroupCheck).Text = CStr(ResolveString(391090))
                Case modEnums.enmPayrollFormat.MYOB_EXO
                    mbAllowJobCosting = True
                    SetGroupCheckText(GetJobCostingOption(Me), StringResources2.StringTable.GetMessageText(391144))
                Case modEnums.enmPayrollFormat.E_PAYDAY_CSV
                    mbAllowJobCosting = True
                    SetGroupCheckText(nckJobCosting, ResolveString(391424))
                Case modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    mbAllowJobCosting = True
                    SetGroupCheckText(GetJobCostingOption(Me), StringResources2.StringTable.GetMessageText(935888))
                Case modEnums.enmPayrollFormat.KEYPAY, modEnums.enmPayrollFormat.KEYPAY_TIMES
                    mbAllowJobCosting = True
                    SetGroupCheckText(GetJobCostingOption(Me), ResolveString(935836))
                Case modEnums.enmPayrollFormat.HR3
                    mbAllowJobCosting = True
                    CType(GetJobCostingOption(Me), uctGroupCheck).Text = CStr(ResolveString(936010))
                Case modEnums.enmPayrollFormat.NORVOTOR
                    mbAllowJobCosting = True
                    SetGroupCheckText(nckJobCosting, ResolveString(936044))
                Case modEnums.enmPayrollFormat.PAY_FOCUS
                    mbAllowJobCosting = True
                    SetGroupCheckText(GetJobCostingOption(Me), ResolveString(391670))
                Case modEnums.enmPayrollFormat.COMPANION_SOFTWARE
                    mbAllowJobCosting = True
                    SetGroupCheckText(nckJobCosting, StringResources2.StringTable.GetMessageText(391484))
                Case modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV
                    mbAllowJobCosting = True
                    SetGroupCheckText(GetJobCostingOption(Me), ResolveString(391520))
                Case modEnums.enmPayrollFormat.IPAYROLL
                    mbAllowJobCosting = True
                    SetGroupCheckText(nckJobCosting, ResolveString(391578))
                Case modEnums.enmPayrollFormat.MYOB_ACE
                    mbAllowJobCosting = True
                    SetGroupCheckText(GetJobCostingOption(Me), ResolveString(391716))
                Case modEnums.enmPayrollFormat.SMARTLY
                    mbAllowJobCosting = True
                    CType(GetJobCostingOption(Me), uctGroupCheck).Text = CStr(ResolveString(391766))
                Case modEnums.enmPayrollFormat.VIEWPOINT
                    mbAllowJobCosting = True
                    SetGroupCheckText(GetJobCostingOption(Me), StringResources2.StringTable.GetMessageText(391838))
            End Select
            SetControlVisible24(GetJobCostingOption(Me), mbAllowJobCosting)

            ' The files section shows by default. The formats listed here hide it, which also
            ' drops its entry from the section list at the end.
            bShowFilesSection = True
            Select Case PayrollFormat
                Case modEnums.enmPayrollFormat.WAGEEASY, modEnums.enmPayrollFormat.TALDETEC, modEnums.enmPayrollFormat.SYBIZ, modEnums.enmPayrollFormat.MYOB_EXO, modEnums.enmPayrollFormat.ACCRIVIA, modEnums.enmPayrollFormat.MICROSOFT_NAV, modEnums.enmPayrollFormat.SMOOTHPAY, modEnums.enmPayrollFormat.ACCENTIS, modEnums.enmPayrollFormat.PAY_FOCUS, modEnums.enmPayrollFormat.HR3_TEXT_FILE, modEnums.enmPayrollFormat.MYOB_IMS, modEnums.enmPayrollFormat.PAY_SAUCE_CSV, modEnums.enmPayrollFormat.MYOB_ACE, modEnums.enmPayrollFormat.SMARTLY
                    bShowFilesSection = False
            End Select

            ' Everything up to the matching End If, including the header writes and the column
            ' changes, runs only for formats that show the files section.
            If bShowFilesSection Then
                ' These three default titles apply to any format with no case below. Every array
                ' has at least three entries for the header assignments that follow.
                ' MYOB_ADVANCED_API has five, and entries 3 and 4 are used only for its extra
                ' columns.
                columnTitles = New String() {CStr(ResolveString(388902)), CStr(ResolveString(384762)), CStr(ResolveString(388940))}
                Select Case PayrollFormat
                    Case modEnums.enmPayrollFormat.QUICKBOOKS
                        ' Formats with a case replace the whole array. Many of them reuse the same
                        ' second-title resource as the default array, so only their first and
                        ' third titles differ from it.
                        columnTitles = New String() {CStr(ResolveString(388974)), CStr(ResolveString(384762)), CStr(ResolveString(389016))}
                    Case modEnums.enmPayrollFormat.ATTACHE, modEnums.enmPayrollFormat.ATTACHE_BI
                        columnTitles = New String() {CStr(ResolveString(389162)), CStr(ResolveString(384762)), CStr(ResolveString(389206))}
                    Case modEnums.enmPayrollFormat.MICROPAY_MERIDIAN, modEnums.enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                        columnTitles = New String() {StringResources2.StringTable.GetMessageText(389328), CStr(ResolveString(384762)), CStr(ResolveString(389366))}
                    Case modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE
                        columnTitles = New String() {CStr(ResolveString(389252)), CStr(ResolveString(384762)), CStr(ResolveString(389288))}
                    Case modEnums.enmPayrollFormat.XERO_API, modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE
                        ' An empty entry writes a blank header text. It does not remove the
                        ' column, so XERO_API and XERO_WEB_AUTH_ONCE still show a third, untitled
                        ' header.
                        columnTitles = New String() {StringResources2.StringTable.GetMessageText(389408), StringResources2.StringTable.GetMessageText(177812), ""}
                    Case modEnums.enmPayrollFormat.RECKON
                        ' RECKON and several later cases set only the first title, so columns 2
                        ' and 3 of the co-files list end up with blank headers.
                        columnTitles = New String() {CStr(ResolveString(389542)), "", ""}
                    Case modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING
                        columnTitles = New String() {StringResources2.StringTable.GetMessageText(389618), CStr(ResolveString(389660)), ""}
                    Case modEnums.enmPayrollFormat.ROCKFAST
                        columnTitles = New String() {StringResources2.StringTable.GetMessageText(389712), CStr(ResolveString(389742)), CStr(ResolveString(389756))}
                    Case modEnums.enmPayrollFormat.ADP_PAYFORCE
                        columnTitles = New String() {CStr(ResolveString(389772)), "", ""}
                    Case modEnums.enmPayrollFormat.MYOB_TEXT_FILE
                        columnTitles = New String() {CStr(ResolveString(389882)), CStr(ResolveString(384762)), CStr(ResolveString(388940))}
                    Case modEnums.enmPayrollFormat.RECKON_IIF_FILE
                        ' RECKON_IIF_FILE shares RECKON's first title but also sets a third,
                        ' leaving only the middle header blank.
                        columnTitles = New String() {CStr(ResolveString(389542)), "", StringResources2.StringTable.GetMessageText(389016)}
                    Case modEnums.enmPayrollFormat.PAYS_ONLINE
                        columnTitles = New String() {CStr(ResolveString(390074)), "", ""}
                    Case modEnums.enmPayrollFormat.DATAPAY
                        columnTitles = New String() {CStr(ResolveString(390026)), "", ""}
                    Case modEnums.enmPayrollFormat.E_PAYDAY_CSV, modEnums.enmPayrollFormat.PAYTEK, modEnums.enmPayrollFormat.SAPPHIRE_ONE
                        columnTitles = New String() {CStr(ResolveString(389882)), "", ""}
                    Case modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                        columnTitles = New String() {CStr(ResolveString(390000)), "", ""}
                    Case modEnums.enmPayrollFormat.RECKON_HOSTED
                        ' RECKON_HOSTED and RECKON_HOSTED_AUTH_ONCE use the same three resource
                        ' ids, read through StringResources2 here and through ResolveString in the
                        ' other case.
                        columnTitles = New String() {StringResources2.StringTable.GetMessageText(388974), StringResources2.StringTable.GetMessageText(384762), CStr(ResolveString(389102))}
                    Case modEnums.enmPayrollFormat.PRECEDA
                        columnTitles = New String() {CStr(ResolveString(389814)), "", CStr(ResolveString(159914))}
                    Case modEnums.enmPayrollFormat.KEYPAY, modEnums.enmPayrollFormat.KEYPAY_TIMES
                        columnTitles = New String() {CStr(ResolveString(389490)), "", ""}
                    Case modEnums.enmPayrollFormat.SYMPAC
                        columnTitles = New String() {CStr(ResolveString(389962)), "", ""}
                    Case modEnums.enmPayrollFormat.MICROSOFT_NAV
                        columnTitles = New String() {"", "", ""}
                    Case modEnums.enmPayrollFormat.FLAREHR
                        columnTitles = New String() {CStr(ResolveString(389922)), "", ""}
                    Case modEnums.enmPayrollFormat.RECKON_ONE
                        columnTitles = New String() {CStr(ResolveString(389584)), "", ""}
                    Case modEnums.enmPayrollFormat.ASCENDER
                        columnTitles = New String() {CStr(ResolveString(390126)), CStr(ResolveString(384762)), ""}
                    Case modEnums.enmPayrollFormat.INFINET_CLOUD, modEnums.enmPayrollFormat.PAY_PACK, modEnums.enmPayrollFormat.NORVOTOR
                        columnTitles = New String() {CStr(ResolveString(371008)), "", ""}
                    Case modEnums.enmPayrollFormat.MICROPAY_DRALATOR
                        columnTitles = New String() {CStr(ResolveString(936086)), "", ""}
                    Case modEnums.enmPayrollFormat.MYOB_ADVANCED_CSV
                        columnTitles = New String() {StringResources2.StringTable.GetMessageText(371008), "", ""}
                    Case modEnums.enmPayrollFormat.CLOCK_ON
                        columnTitles = New String() {CStr(ResolveString(390174)), "", ""}
                    Case modEnums.enmPayrollFormat.HR3
                        columnTitles = New String() {StringResources2.StringTable.GetMessageText(390226), StringResources2.StringTable.GetMessageText(319514), CStr(ResolveString(390254))}
                    Case modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                        columnTitles = New String() {CStr(ResolveString(388974)), CStr(ResolveString(384762)), CStr(ResolveString(389102))}
                    Case modEnums.enmPayrollFormat.COMPANION_SOFTWARE
                        columnTitles = New String() {CStr(ResolveString(319514)), CStr(ResolveString(138186)), ""}
                    Case modEnums.enmPayrollFormat.IPAYROLL
                        columnTitles = New String() {CStr(ResolveString(390276)), CStr(ResolveString(319514)), ""}
                    Case modEnums.enmPayrollFormat.MYOB_ADVANCED_API
                        columnTitles = New String() {CStr(ResolveString(390276)), CStr(ResolveString(390300)), CStr(ResolveString(390318)), StringResources2.StringTable.GetMessageText(390348), CStr(ResolveString(319514))}
                    Case modEnums.enmPayrollFormat.SAASU
                        columnTitles = New String() {StringResources2.StringTable.GetMessageText(390374), "", ""}
                    Case modEnums.enmPayrollFormat.VIEWPOINT
                        ' VIEWPOINT fills all three titles, but its files-section caption comes
                        ' from a fixed resource rather than from its first title.
                        columnTitles = New String() {StringResources2.StringTable.GetMessageText(390392), StringResources2.StringTable.GetMessageText(390418), CStr(ResolveString(390452))}
                End Select

                ' The files-section caption is the first column title followed by a fixed suffix,
                ' except for SAASU and VIEWPOINT. For MICROSOFT_NAV the first title is empty, so
                ' the caption is the suffix alone.
                Select Case PayrollFormat
                    Case modEnums.enmPayrollFormat.SAASU, modEnums.enmPayrollFormat.VIEWPOINT
                        ' SAASU and VIEWPOINT use one fixed caption.
                        ' ConnectionStateStore.ResourceText is what the section list reads when
                        ' the files entry is added at the end.
                        ConnectionStateStore.ResourceText = CStr(ResolveString(936128))
                    Case Else
                        ' Example: for QUICKBOOKS the caption is its own first column title
                        ' followed by the fixed suffix resource; for a format with no title case
                        ' it is the default first title plus that suffix.
                        ConnectionStateStore.ResourceText = columnTitles(0) & CStr(ResolveString(29670))
                End Select

                ' The header indexer throws ArgumentOutOfRangeException unless the co-files list
                ' already has at least four columns. Column 0 keeps its existing title, and titles
                ' 0 to 2 go to columns 1 to 3.
                CType(GetListViewColumns(GetCoFiles(Me)), ListView.ColumnHeaderCollection)(1).Text = columnTitles(0)
                ' GetCoFiles(Me) reads nlvCoFiles, so this line and the two around it write
                ' headers of the same list.
                CType(GetListViewColumns(nlvCoFiles), ListView.ColumnHeaderCollection)(2).Text = columnTitles(1)
                CType(GetListViewColumns(GetCoFiles(Me)), ListView.ColumnHeaderCollection)(3).Text = columnTitles(2)

                ' Only the files list view (lvwFiles / GetFilesListView) gets extra columns here,
                ' not the co-files list whose columns 1 to 3 were titled above. A count below 5
                ' adds two columns and a count of exactly 5 adds one. A list that starts with 4 or
                ' 5 columns therefore ends with 6, and indexes 4 and 5 below exist. A list that
                ' starts with 3 or fewer still has no index 5 afterwards, and the Text assignments
                ' would throw ArgumentOutOfRangeException.
                If PayrollFormat = modEnums.enmPayrollFormat.MYOB_ADVANCED_API Then
                    If CType(GetFilesListView(Me), ListView).Columns.Count < 5 Then
                        CType(GetListViewColumns(lvwFiles), ListView.ColumnHeaderCollection).Add("")
                        lvwFiles.Columns.Add("")
                    ElseIf CType(GetFilesListView(Me), ListView).Columns.Count < 6 Then
                        CType(GetListViewColumns(GetFilesListView(Me)), ListView.ColumnHeaderCollection).Add("")
                    End If
                    CType(GetListViewColumns(GetFilesListView(Me)), ListView.ColumnHeaderCollection)(4).Text = columnTitles(3)
                    CType(GetListViewColumns(GetFilesListView(Me)), ListView.ColumnHeaderCollection)(5).Text = columnTitles(4)
                End If

                ' Column 3 is removed before column 2 on purpose. Removing index 2 first would
                ' shift the old column 3 down to index 2, and the second RemoveAt would then hit a
                ' different column.
                If PayrollFormat = modEnums.enmPayrollFormat.SAASU Then
                    If CType(GetListViewColumns(GetCoFiles(Me)), ListView.ColumnHeaderCollection).Count >= 3 Then
                        CType(GetListViewColumns(GetCoFiles(Me)), ListView.ColumnHeaderCollection).RemoveAt(3)
                    End If
                    If CType(GetListViewColumns(GetCoFiles(Me)), ListView.ColumnHeaderCollection).Count >= 2 Then
                        CType(GetListViewColumns(nlvCoFiles), ListView.ColumnHeaderCollection).RemoveAt(2)
                    End If
                End If
            End If

            ' Exactly one of the two panels is visible: the legacy panel for enmPayrollFormat.MYOB
            ' and the new panel for every other format. The IPAYROLL credential case later narrows
            ' the new panel further.
            SetControlVisible24(nlpMYOBLegacy, PayrollFormat = modEnums.enmPayrollFormat.MYOB)
            SetControlVisible24(nlpMYOBNew, Not (PayrollFormat = modEnums.enmPayrollFormat.MYOB))

            ' The MYOB legacy layout moves the user-id and password controls into the legacy
            ' panel, each row 79 pixels below the one above it. Example: driver label Top 20 puts
            ' user id at 99 and password at 178. Password is placed from user-id's new position,
            ' so user-id must be moved first. BoundsSpecified.Location makes SetBounds ignore the
            ' 0 width and height.
            If PayrollFormat = modEnums.enmPayrollFormat.MYOB Then
                ' The labels are parented to the panel from GetCredentialsPanel while the text
                ' boxes go into nlpMYOBLegacy, and the SetBounds positions below are measured
                ' inside those parents.
                nlbUserID.Parent = CType(GetCredentialsPanel(Me), Control)
                CType(GetUserIdTextBox(Me), Control).Parent = nlpMYOBLegacy
                CType(GetUserIdLabel(Me), Control).SetBounds(CType(GetDriverLabel3(Me), Control).Left, CType(GetDriverLabel3(Me), Control).Top + 79, 0, 0, BoundsSpecified.Location)
                ' ncoDriver's Left and Top anchor the user-id text box in the same way that
                ' DriverLabel anchors the user-id label.
                CType(GetUserIdTextBox(Me), Control).SetBounds(ncoDriver.Left, ncoDriver.Top + 79, 0, 0, BoundsSpecified.Location)
                nlbPassword.Parent = CType(GetCredentialsPanel(Me), Control)
                CType(GetPasswordTextBox(Me), Control).Parent = nlpMYOBLegacy
                nlbPassword.SetBounds(CType(GetUserIdLabel(Me), Control).Left, nlbUserID.Top + 79, 0, 0, BoundsSpecified.Location)
                CType(GetPasswordTextBox(Me), Control).SetBounds(CType(GetUserIdTextBox(Me), Control).Left, ntbUserID.Top + 79, 0, 0, BoundsSpecified.Location)
                ' Only the legacy layout fixes the password box's tab position; every other format
                ' keeps the designer TabIndex.
                ntbPassword.TabIndex = 11
            End If

            ' Formats with no case here keep the designer's visibility and caption for the
            ' allocate-start-period check. HR3 and IPAYROLL show it explicitly.
            Select Case PayrollFormat
                Case modEnums.enmPayrollFormat.WAGEEASY, modEnums.enmPayrollFormat.ROCKFAST, modEnums.enmPayrollFormat.PAYS_ONLINE, modEnums.enmPayrollFormat.MYOB_EXO, modEnums.enmPayrollFormat.DATAPAY, modEnums.enmPayrollFormat.E_PAYDAY_CSV, modEnums.enmPayrollFormat.ACCRIVIA, modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS, modEnums.enmPayrollFormat.PRECEDA, modEnums.enmPayrollFormat.PAYTEK, modEnums.enmPayrollFormat.MICROSOFT_NAV, modEnums.enmPayrollFormat.FLAREHR, modEnums.enmPayrollFormat.SAPPHIRE_ONE, modEnums.enmPayrollFormat.RECKON_ONE, modEnums.enmPayrollFormat.INFINET_CLOUD, modEnums.enmPayrollFormat.PAY_PACK, modEnums.enmPayrollFormat.MYOB_ADVANCED_CSV, modEnums.enmPayrollFormat.NORVOTOR, modEnums.enmPayrollFormat.ACCENTIS, modEnums.enmPayrollFormat.PAY_SAUCE_CSV, modEnums.enmPayrollFormat.SMARTLY, modEnums.enmPayrollFormat.VIEWPOINT
                    nckAllocStartPeriod.Visible = False
                Case modEnums.enmPayrollFormat.ADP_PAYFORCE
                    ' nckAllocStartPeriod and GetAllocStartPeriodCheck(Me) read the same field, so
                    ' the caption cases and the hide and show lines in this block all act on one
                    ' control.
                    SetButtonText52(nckAllocStartPeriod, ResolveString(936158))
                Case modEnums.enmPayrollFormat.RECKON_IIF_FILE
                    ' RECKON_IIF_FILE sets the caption through a ButtonBase cast instead of
                    ' SetButtonText52, so the check must derive from ButtonBase at run time.
                    CType(GetAllocStartPeriodCheck(Me), ButtonBase).Text = CStr(ResolveString(392172))
                Case modEnums.enmPayrollFormat.KEYPAY, modEnums.enmPayrollFormat.KEYPAY_TIMES
                    SetButtonText52(nckAllocStartPeriod, ResolveString(391884))
                Case modEnums.enmPayrollFormat.SYMPAC
                    SetButtonText52(GetAllocStartPeriodCheck(Me), ResolveString(392088))
                Case modEnums.enmPayrollFormat.HR3
                    SetButtonText52(GetAllocStartPeriodCheck(Me), ResolveString(392288))
                    nckAllocStartPeriod.Visible = True
                Case modEnums.enmPayrollFormat.IPAYROLL
                    SetButtonText52(GetAllocStartPeriodCheck(Me), ResolveString(392394))
                    SetControlVisible24(GetAllocStartPeriodCheck(Me), True)
            End Select

            ' Manual auth is hidden first and then shown only for the four formats below. All four
            ' read the same UseManualXeroAuth setting, including MYOB_CLOUD, KEYPAY and
            ' RECKON_ONE.
            SetControlVisible24(GetManualAuthCheck(Me), False)
            Select Case PayrollFormat
                Case modEnums.enmPayrollFormat.XERO_API
                    SetGroupCheckText(GetManualAuthCheck(Me), StringResources2.StringTable.GetMessageText(936266))
                    SetControlVisible24(GetManualAuthCheck(Me), True)
                    ' The stored UseManualXeroAuth value goes in through the check's default
                    ' property with the argument False. MYOB_CLOUD, KEYPAY and RECKON_ONE use the
                    ' same indexed form through a uctGroupCheck cast.
                    nckManualAuth(False) = Mappings.MYOB.UseManualXeroAuth
                    SetControlVisible24(nlchkFullManualAuth, True)
                    ' Only XERO_API shows the full-manual check and loads UseFullManualXeroAuth
                    ' into it. KEYPAY hides it, and every other format leaves its visibility and
                    ' value as they were.
                    SetCheckBoxChecked14(GetFullManualAuthCheck(Me), Mappings.MYOB.UseFullManualXeroAuth)
                Case modEnums.enmPayrollFormat.MYOB_CLOUD
                    ' MYOB_CLOUD shows the manual-auth check but keeps its designer caption.
                    SetControlVisible24(GetManualAuthCheck(Me), True)
                    CType(GetManualAuthCheck(Me), uctGroupCheck)(False) = Mappings.MYOB.UseManualXeroAuth
                Case modEnums.enmPayrollFormat.KEYPAY
                    SetGroupCheckText(GetManualAuthCheck(Me), ResolveString(936466))
                    ' KEYPAY shows the check through nckManualAuth, the same field
                    ' GetManualAuthCheck reads. KEYPAY_TIMES has no case here, so its manual-auth
                    ' check stays hidden.
                    SetControlVisible24(nckManualAuth, True)
                    CType(GetManualAuthCheck(Me), uctGroupCheck)(False) = Mappings.MYOB.UseManualXeroAuth
                    CType(GetFullManualAuthCheck(Me), Control).Visible = False
                ' RECKON_ONE shows manual auth here, but the per-format credential block further
                ' down hides nckManualAuth again. The later block wins as long as this order is
                ' kept.
                Case modEnums.enmPayrollFormat.RECKON_ONE
                    SetGroupCheckText(nckManualAuth, StringResources2.StringTable.GetMessageText(936360))
                    ' The stored value is still loaded into the check, even though the RECKON_ONE
                    ' credential case hides it again later.
                    SetControlVisible24(nckManualAuth, True)
                    CType(GetManualAuthCheck(Me), uctGroupCheck)(False) = Mappings.MYOB.UseManualXeroAuth
            End Select

            ' Visibility depends on UsingXero(RunningParallel) as well as the format list, so it
            ' can apply even when PayrollFormat is not a Xero format. The check starts from
            ' CreateXeroEntriesIndividually. Its caption is replaced further down for
            ' RECKON_HOSTED, RECKON_HOSTED_AUTH_ONCE, HR3, KEYPAY and KEYPAY_TIMES.
            If _comodMain.UsingXero(RunningParallel) OrElse PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED OrElse PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE OrElse PayrollFormat = modEnums.enmPayrollFormat.KEYPAY OrElse PayrollFormat = modEnums.enmPayrollFormat.HR3 OrElse PayrollFormat = modEnums.enmPayrollFormat.KEYPAY_TIMES Then
                ' This only ever shows the check. Formats that fail the condition keep the
                ' designer visibility, and their checked state is not loaded from the mappings.
                CType(GetProcessOneAtATime(Me), Control).Visible = True
                SetCheckBoxChecked14(GetProcessOneAtATime(Me), Mappings.MYOB.CreateXeroEntriesIndividually)
            End If

            ' MYOB has an empty case so that it skips Case Else. Case Else moves the user-id and
            ' password rows up to the email/password row tops, and that would undo the MYOB layout
            ' set above with SetBounds.
            Select Case PayrollFormat
                Case modEnums.enmPayrollFormat.MYOB

                Case modEnums.enmPayrollFormat.QUICKBOOKS
                    ' QUICKBOOKS hides both credential pairs and the store-globally check, yet
                    ' bShowCredentialsSection stays True, so the credentials entry is still added
                    ' to the section list.
                    SetControlVisible24(nlbMyMYOBEmail, False)
                    SetControlVisible24(GetMyobEmailTextBox(Me), False)
                    SetControlVisible24(GetMyobPasswordLabel(Me), False)
                    SetControlVisible24(GetMyobPasswordTextBox(Me), False)
                    CType(GetUserIdTextBox(Me), Control).Visible = False
                    SetControlVisible24(GetPasswordTextBox(Me), False)
                    CType(GetUserIdLabel(Me), Control).Visible = False
                    SetControlVisible24(GetPasswordLabel2(Me), False)
                    SetControlVisible24(nlchkStoreCredentialsGlobally, False)
                Case modEnums.enmPayrollFormat.MYOB_CLOUD, modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                    ' Both formats show the hosted and timeout checks and relabel the user-id and
                    ' password rows; only MYOB_CLOUD also shows the email and password pair.
                    SetControlVisible24(GetMyobHostedCheck(Me), True)
                    CType(GetMyobTimeoutCheck(Me), Control).Visible = True
                    If PayrollFormat <> modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE Then
                        CType(GetMyobEmailLabel3(Me), Control).Visible = True
                        SetControlVisible24(GetMyobEmailTextBox(Me), True)
                        SetControlVisible24(nlbMyMYOBPassword, True)
                        SetControlVisible24(ntbMyMYOBPassword, True)
                    End If
                    ' These two captions are set for both formats after the inner If, through
                    ' Label casts of UserIdLabel and PasswordLabel.
                    CType(GetUserIdLabel(Me), Label).Text = StringResources2.StringTable.GetMessageText(936516)
                    CType(GetPasswordLabel2(Me), Label).Text = StringResources2.StringTable.GetMessageText(936562)
                Case modEnums.enmPayrollFormat.RECKON_HOSTED
                    ' RECKON_HOSTED relabels all four credential labels and shows the email pair.
                    ' It also recaptions the process-one-at-a-time check, which the UsingXero
                    ' block already showed for this format.
                    SetLabelText32(nlbMyMYOBEmail, ResolveString(936610))
                    SetLabelText32(GetMyobPasswordLabel(Me), ResolveString(936680))
                    SetLabelText32(GetUserIdLabel(Me), ResolveString(936728))
                    SetLabelText32(GetPasswordLabel2(Me), StringResources2.StringTable.GetMessageText(936780))
                    nlbMyMYOBEmail.Visible = True
                    CType(GetMyobEmailTextBox(Me), Control).Visible = True
                    SetControlVisible24(GetMyobPasswordLabel(Me), True)
                    ntbMyMYOBPassword.Visible = True
                    CType(GetProcessOneAtATime(Me), ButtonBase).Text = CStr(ResolveString(392674))
                Case modEnums.enmPayrollFormat.RECKON_ONE
                    ' RECKON_ONE hides both credential pairs, the store-globally check that the
                    ' credentials list showed, the prompt check and the manual-auth check that the
                    ' earlier block showed. Each hide wins because this block runs later.
                    SetControlVisible24(GetMyobEmailLabel3(Me), False)
                    CType(GetMyobEmailTextBox(Me), Control).Visible = False
                    nlbMyMYOBPassword.Visible = False
                    SetControlVisible24(ntbMyMYOBPassword, False)
                    nlbUserID.Visible = False
                    CType(GetUserIdTextBox(Me), Control).Visible = False
                    SetControlVisible24(GetPasswordLabel2(Me), False)
                    SetControlVisible24(ntbPassword, False)
                    SetControlVisible24(GetStoreCredentialsCheck2(Me), False)
                    SetControlVisible24(GetPromptForCredentialsCheck(Me), False)
                    nckManualAuth.Visible = False
                Case modEnums.enmPayrollFormat.HR3
                    ' HR3 reuses the hosted check with its own caption, shows the email and
                    ' password pair with HR3 captions, and hides the user-id and password pair.
                    SetControlVisible24(GetMyobHostedCheck(Me), True)
                    SetGroupCheckText(GetMyobHostedCheck(Me), ResolveString(393034))
                    SetLabelText32(nlbMyMYOBEmail, ResolveString(936832))
                    CType(GetMyobPasswordLabel(Me), Label).Text = CStr(ResolveString(936860))
                    SetControlVisible24(GetMyobEmailLabel3(Me), True)
                    SetControlVisible24(GetMyobEmailTextBox(Me), True)
                    SetControlVisible24(GetMyobPasswordLabel(Me), True)
                    SetControlVisible24(GetMyobPasswordTextBox(Me), True)
                    SetControlVisible24(GetUserIdTextBox(Me), False)
                    SetControlVisible24(GetPasswordTextBox(Me), False)
                    SetControlVisible24(GetUserIdLabel(Me), False)
                    nlbPassword.Visible = False
                    SetButtonText52(GetProcessOneAtATime(Me), ResolveString(393146))
                Case modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    ' RECKON_HOSTED_AUTH_ONCE changes captions only and has its own case, so it
                    ' skips the Case Else moves and its user-id and password rows stay where the
                    ' designer placed them.
                    nlbUserID.Text = StringResources2.StringTable.GetMessageText(936728)
                    SetLabelText32(GetPasswordLabel2(Me), StringResources2.StringTable.GetMessageText(936780))
                    SetButtonText52(GetProcessOneAtATime(Me), StringResources2.StringTable.GetMessageText(392674))
                Case modEnums.enmPayrollFormat.ACCENTIS
                    ' ACCENTIS is also in the files-hide list, and this line hides the co-files
                    ' list control itself.
                    CType(GetCoFiles(Me), Control).Visible = False
                Case modEnums.enmPayrollFormat.IPAYROLL
                    ' IPAYROLL hides the prompt check here, and its user-id and password captions
                    ' are replaced by the block that follows.
                    CType(GetPromptForCredentialsCheck(Me), Control).Visible = False
                    ' The new MYOB panel for IPAYROLL shows only when the session username equals
                    ' or contains one of these resource strings.
                    SetControlVisible24(GetMyobNewPanel(Me), WelroDex.Cloud.Session.modSession.Username.Equals(ResolveString(178244)) OrElse WelroDex.Cloud.Session.modSession.Username.Contains(CStr(ResolveString(178256))) OrElse WelroDex.Cloud.Session.modSession.Username = CStr(ResolveString(178268)) OrElse WelroDex.Cloud.Session.modSession.Username = StringResources2.StringTable.GetMessageText(178288))
                Case modEnums.enmPayrollFormat.SAASU
                    ' SAASU keeps only the user-id row visible, with its own caption, and hides
                    ' the password row and the prompt check.
                    SetLabelText32(nlbUserID, ResolveString(936888))
                    nlbUserID.Visible = True
                    ntbUserID.Visible = True
                    nlbPassword.Visible = False
                    SetControlVisible24(GetPasswordTextBox(Me), False)
                    SetControlVisible24(GetPromptForCredentialsCheck(Me), False)
                Case modEnums.enmPayrollFormat.VIEWPOINT
                    ' VIEWPOINT captions all four labels, shows the email and password pair, and
                    ' keeps its user-id rows at their designer positions.
                    CType(GetMyobEmailLabel3(Me), Label).Text = StringResources2.StringTable.GetMessageText(919814)
                    SetLabelText32(GetMyobPasswordLabel(Me), ResolveString(936938))
                    nlbUserID.Text = StringResources2.StringTable.GetMessageText(936968)
                    nlbPassword.Text = CStr(ResolveString(937006))
                    CType(GetMyobEmailLabel3(Me), Control).Visible = True
                    SetControlVisible24(GetMyobEmailTextBox(Me), True)
                    SetControlVisible24(GetMyobPasswordLabel(Me), True)
                    SetControlVisible24(GetMyobPasswordTextBox(Me), True)
                    ' VIEWPOINT passes False to SetTextBoxUsePasswordChar for the MYOB password
                    ' box; no other format changes that setting in this constructor.
                    SetTextBoxUsePasswordChar(GetMyobPasswordTextBox(Me), False)
                ' Any format without its own case moves its user-id and password rows to the same
                ' Top as the email and password rows. Only Top changes; Left and size stay as
                ' designed.
                Case Else
                    ' Example: if the email label's Top is 40 and the password label's Top is 70,
                    ' the user-id label moves to 40 and the password label to 70, level with the
                    ' email rows.
                    CType(GetUserIdLabel(Me), Control).Top = CType(GetMyobEmailLabel3(Me), Control).Top
                    ntbUserID.Top = ntbMyMYOBEmail.Top
                    CType(GetPasswordLabel2(Me), Control).Top = CType(GetMyobPasswordLabel(Me), Control).Top
                    ntbPassword.Top = ntbMyMYOBPassword.Top
            End Select

            ' This runs after the per-format credential block, so these captions and the hidden
            ' KEYPAY password override anything set there.
            Select Case PayrollFormat
                Case modEnums.enmPayrollFormat.XERO_API
                    ' XERO_API falls into Case Else above, so its user-id and password rows have
                    ' already moved; only their captions change here.
                    CType(GetUserIdLabel(Me), Label).Text = StringResources2.StringTable.GetMessageText(937044)
                    SetLabelText32(GetPasswordLabel2(Me), StringResources2.StringTable.GetMessageText(937074))
                Case modEnums.enmPayrollFormat.KEYPAY, modEnums.enmPayrollFormat.KEYPAY_TIMES
                    ' KEYPAY_TIMES shares this case, so it also hides the password row and
                    ' recaptions the user-id label and the process-one-at-a-time check.
                    SetLabelText32(GetUserIdLabel(Me), ResolveString(937104))
                    SetControlVisible24(nlbPassword, False)
                    ntbPassword.Visible = False
                    SetButtonText52(GetProcessOneAtATime(Me), ResolveString(937136))
                Case modEnums.enmPayrollFormat.IPAYROLL
                    SetLabelText32(GetUserIdLabel(Me), ResolveString(101256))
                    CType(GetPasswordLabel2(Me), Label).Text = CStr(ResolveString(232406))
            End Select

            ' The job-type combo is emptied first so it only ever holds the entries added for the
            ' current format. Formats with no case below leave it empty.
            CType(GetJobTypeCombo(Me), ComboBox).Items.Clear()
            Select Case PayrollFormat
                Case modEnums.enmPayrollFormat.QUICKBOOKS
                    ' QUICKBOOKS only captions and shows the prompt check. It adds no job-type
                    ' items, so the combo stays empty after the clear.
                    SetButtonText52(nckPromptForCredentials, ResolveString(393438))
                    SetControlVisible24(nckPromptForCredentials, True)
                Case modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    SetButtonText52(nckPromptForCredentials, ResolveString(393438))
                    SetControlVisible24(nckPromptForCredentials, True)
                    ' Items are added in a fixed order, so a stored job mapping of 0 selects the
                    ' first added entry and 1 the second.
                    CType(GetJobTypeCombo(Me), ComboBox).Items.Add(ResolveString(393498))
                    CType(GetJobTypeCombo(Me), ComboBox).Items.Add(StringResources2.StringTable.GetMessageText(393594))
                    ' SelectedIndex is taken straight from the stored job mapping. Exactly two
                    ' items were just added, so the mapping must convert to 0 or 1. Any other
                    ' value throws ArgumentOutOfRangeException here.
                    ncbJobType.SelectedIndex = CInt(mMappings.MYOB.JobMapping)
                Case modEnums.enmPayrollFormat.KEYPAY, modEnums.enmPayrollFormat.KEYPAY_TIMES
                    ' KEYPAY and KEYPAY_TIMES only recaption the prompt check and leave its
                    ' visibility as it was.
                    CType(GetPromptForCredentialsCheck(Me), ButtonBase).Text = CStr(ResolveString(393886))
                Case modEnums.enmPayrollFormat.MYOB_ADVANCED_API
                    ' The timesheet status combo is cleared before its four items are added, so
                    ' repeat entries never build up.
                    SetLabelText32(GetTimesheetStatusLabel(Me), StringResources2.StringTable.GetMessageText(393300))
                    CType(GetTimesheetStatusCombo(Me), ComboBox).Items.Clear()
                    cbTimesheetStatus.Items.Add(StringResources2.StringTable.GetMessageText(393326))
                    cbTimesheetStatus.Items.Add(StringResources2.StringTable.GetMessageText(156184))
                    CType(GetTimesheetStatusCombo(Me), ComboBox).Items.Add(ResolveString(156204))
                    CType(GetTimesheetStatusCombo(Me), ComboBox).Items.Add(ResolveString(156234))
                    ' The timesheet status combo starts 5 pixels to the right of its label.
                    ' Example: label Left 10 and Width 80 put the combo at Left 95.
                    cbTimesheetStatus.Left = lblTimesheetStatus.Left + CType(GetTimesheetStatusLabel(Me), Control).Width + 5
                    ' This format gets its own two job-type entries, so the 0-or-1 rule on the
                    ' stored job mapping also applies to the SelectedIndex line below.
                    CType(GetJobTypeCombo(Me), ComboBox).Items.Add(StringResources2.StringTable.GetMessageText(393690))
                    CType(GetJobTypeCombo(Me), ComboBox).Items.Add(StringResources2.StringTable.GetMessageText(393788))
                    ' The split-batches check is shown only in this case.
                    SetControlVisible24(GetSplitTimesheetBatchesCheck2(Me), True)
                    ncbJobType.SelectedIndex = CInt(mMappings.MYOB.JobMapping)
                Case modEnums.enmPayrollFormat.VIEWPOINT
                    SetControlVisible24(GetPromptForCredentialsCheck(Me), False)
                    ' VIEWPOINT is the only case that explicitly shows the job-type combo; the
                    ' other cases that fill it leave its visibility unchanged.
                    CType(GetJobTypeCombo(Me), Control).Visible = True
                    CType(GetJobTypeCombo(Me), ComboBox).Items.Add(ResolveString(393964))
                    CType(GetJobTypeCombo(Me), ComboBox).Items.Add(ResolveString(394048))
                    ' The same two-item rule applies: CInt of the stored job mapping must be 0 or
                    ' 1, or SelectedIndex throws.
                    CType(GetJobTypeCombo(Me), ComboBox).SelectedIndex = CInt(mMappings.MYOB.JobMapping)
            End Select

            Select Case PayrollFormat
                Case modEnums.enmPayrollFormat.MICROSOFT_NAV, modEnums.enmPayrollFormat.MICROPAY_DRALATOR
                    ' Every other format keeps the column-order button at its designer visibility.
                    SetControlVisible24(nbtColumnOrder, True)
            End Select

            ' Service items and suppliers are shown only for the two hosted Reckon formats and
            ' hidden for every other format.
            SetControlVisible24(nckEnableServiceItems, PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED OrElse PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE)
            SetControlVisible24(nckEnableSuppliers, PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED OrElse PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE)

            ' Section order is credentials, files, then the final section, and SetItems receives
            ' them in that order. Example: QUICKBOOKS gets all three, WAGEEASY gets only the final
            ' one, and SAASU never gets the final one.
            sections = New List(Of String)
            If bShowCredentialsSection Then
                ' The credentials entry is one fixed resource string, unlike the files entry,
                ' whose text depends on the format.
                sections.Add(StringResources2.StringTable.GetMessageText(937224))
            End If
            If bShowFilesSection Then
                ' ResourceText was set above under the same bShowFilesSection condition, so it
                ' always holds this format's caption when it is added here.
                sections.Add(ConnectionStateStore.ResourceText)
            End If
            ' Example: SAASU is in the credentials list and shows the files section, so it ends
            ' with two entries, credentials then its fixed files caption.
            If PayrollFormat <> modEnums.enmPayrollFormat.SAASU Then
                sections.Add(CStr(ResolveString(289208)))
            End If
            ' GetMainSection reads nssMain, and the CType requires it to be a
            ' ClientControls.ButtonListPanel at run time.
            CType(GetMainSection(Me), ClientControls.ButtonListPanel).SetItems(sections)

            ' This runs last so it sees every visibility and caption set above.
            UpdateControlVisibility()

        End Sub

        ''' <summary>
        ''' Shared lookup used throughout the constructor. It returns the Object from
        ''' StringTable.GetMessageText, so callers wrap it in CStr where a String is needed.
        ''' </summary>
        Friend Shared Function ResolveString(ByVal id As Integer) As Object
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function

        ''' <summary>
        ''' Passes all four parts to modXero.ConcatFourStrings and returns its result as Object; the
        ''' no-update rate caption is its only caller here.
        ''' </summary>
        Friend Shared Function ConcatFourStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object, ByVal fourth As Object) As Object
            Return Global.WelroDex.Xero.modXero.ConcatFourStrings(first, second, third, fourth)
        End Function

        ''' <summary>
        ''' Receives a String array boxed as Object and returns whatever
        ''' frmSMSSend.ConcatStringArray returns; the update-rates caption is built through it.
        ''' </summary>
        Friend Shared Function ConcatStringArray(ByVal values As Object) As Object
            Return Global.WelroDex.frmSMSSend.ConcatStringArray(values)
        End Function

        ''' <summary>
        ''' Callers cast the returned Object to ListView.ColumnHeaderCollection, so the delegated
        ''' helper must return that type or the CType throws InvalidCastException.
        ''' </summary>
        Friend Shared Function GetListViewColumns(ByVal a As Object) As Object
            Return Global.RosterPrinting2.RosterPrintHelper.GetListViewColumns(a)
        End Function

        ''' <summary>
        ''' Forwards to frmLorvoNoConfig.SetTextBoxUsePasswordChar; the VIEWPOINT credential case is
        ''' its only caller here.
        ''' </summary>
        Friend Shared Sub SetTextBoxUsePasswordChar(ByVal target As Object, ByVal value As Boolean)
            Global.WelroDex.frmLorvoNoConfig.SetTextBoxUsePasswordChar(target, value)
        End Sub

        ''' <summary>
        ''' Each Get helper casts its argument to this form and returns one field as Object, so any
        ''' other argument throws InvalidCastException. This one reads nckAllocStartPeriod, as
        ''' GetAllocStartPeriodCheckBox does.
        ''' </summary>
        Friend Shared Function GetAllocStartPeriodCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nckAllocStartPeriod
        End Function

        Friend Shared Function GetAllocStartPeriodCheckBox(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nckAllocStartPeriod
        End Function

        Friend Shared Function GetByDepartmentCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nckByDepartment
        End Function

        Friend Shared Function GetByDeptOption(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nraByDept
        End Function

        Friend Shared Function GetByRoleCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).ncklByRole
        End Function

        Friend Shared Function GetByRoleCheckBox(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).ByRoleCheckBox
        End Function

        Friend Shared Function GetByRoleOption(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nraByRole
        End Function

        Friend Shared Function GetByRoleRadioButton(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).ByRoleRadioButton
        End Function

        Friend Shared Function GetCancelButton2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nbtCancel
        End Function

        ''' <summary>
        ''' Reads this form type's CancelButton member, which SetFormCancelButton writes back.
        ''' </summary>
        Friend Shared Function GetCancelButton31(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).CancelButton
        End Function

        ''' <summary>
        ''' Reads nlvCoFiles, the list whose headers receive the format's column titles.
        ''' </summary>
        Friend Shared Function GetCoFiles(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nlvCoFiles
        End Function

        Friend Shared Function GetConnectCombo(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).ConnectComboBox
        End Function

        Friend Shared Function GetConnectTypeCombo(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).ncoConnectType
        End Function

        Friend Shared Function GetCredentialsPanel(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).CredentialsPanel
        End Function

        Friend Shared Function GetDefaultTrackLabel2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).DefaultTrackLabel
        End Function

        Friend Shared Function GetDefaultTrackLabel4(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nlbDefaultTrack
        End Function

        Friend Shared Function GetDefaultTrackTextBox(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).DefaultTrackTextBox
        End Function

        Friend Shared Function GetDriverCombo2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).DriverComboBox
        End Function

        Friend Shared Function GetDriverCombo3(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).ncoDriver
        End Function

        Friend Shared Function GetDriverLabel2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).DriverLabel
        End Function

        ''' <summary>
        ''' Reads DriverLabel, as GetDriverLabel2 does; the MYOB legacy layout reads this label's
        ''' Left and Top.
        ''' </summary>
        Friend Shared Function GetDriverLabel3(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).DriverLabel
        End Function

        Friend Shared Function GetEditButton(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nbtEdit
        End Function

        Friend Shared Function GetEnableServiceItemsCheck3(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).EnableServiceItemsCheckBox
        End Function

        Friend Shared Function GetEnableSuppliersCheck3(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).chkEnableSuppliers
        End Function

        Friend Shared Function GetEnterpriseRadio2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).EnterpriseRadioButton
        End Function

        Friend Shared Function GetEnterpriseRadio3(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nraEnterprise
        End Function

        ''' <summary>
        ''' Reads FilesListView, the list that gets extra columns for MYOB_ADVANCED_API.
        ''' </summary>
        Friend Shared Function GetFilesListView(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).FilesListView
        End Function

        Friend Shared Function GetFullManualAuthCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nlchkFullManualAuth
        End Function

        Friend Shared Function GetJobCostingCheck2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).JobCostingCheck
        End Function

        ''' <summary>
        ''' Reads nckJobCosting, so job-costing cases that use either this getter or the field reach
        ''' the same control.
        ''' </summary>
        Friend Shared Function GetJobCostingOption(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nckJobCosting
        End Function

        Friend Shared Function GetJobTypeCombo(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).ncbJobType
        End Function

        Friend Shared Function GetJobTypeCombo2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).JobTypeComboBox
        End Function

        ''' <summary>
        ''' Reads nckManualAuth; the manual-auth block mixes this getter and the field when working
        ''' on the same control.
        ''' </summary>
        Friend Shared Function GetManualAuthCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nckManualAuth
        End Function

        Friend Shared Function GetMarkAsLabel(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nlbMarkAs
        End Function

        Friend Shared Function GetMaxTimeoutMyobCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).MaxTimeoutMyobCheck
        End Function

        Friend Shared Function GetMyobEmailLabel2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).MyobEmailLabel
        End Function

        Friend Shared Function GetMyobEmailLabel3(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).MyobEmailLabel
        End Function

        ''' <summary>
        ''' Reads MyobEmailTextBox, the same field GetMyobEmailText reads.
        ''' </summary>
        Friend Shared Function GetMyobEmailTextBox(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).MyobEmailTextBox
        End Function

        Friend Shared Function GetMyobHostedCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nckMYOBHosted
        End Function

        Friend Shared Function GetMyobIpCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).MyobIpCheck
        End Function

        Friend Shared Function GetMyobNewPanel(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nlpMYOBNew
        End Function

        Friend Shared Function GetMyobPasswordLabel(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).MyobPasswordLabel
        End Function

        Friend Shared Function GetMyobPasswordTextBox(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).ntbMyMYOBPassword
        End Function

        Friend Shared Function GetMyobTimeoutCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nckMYOBTimeout
        End Function

        Friend Shared Function GetMyobTimeoutNumeric(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nudMYOBTimeout
        End Function

        Friend Shared Function GetNoNegOneCheck2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).NoNegOneCheckBox
        End Function

        Friend Shared Function GetNoNegOneCheck3(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nckNoNegOne
        End Function

        Friend Shared Function GetNoUpdateOrCheckHourly(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).radNoUpdateOrCheckHourly
        End Function

        Friend Shared Function GetPasswordLabel2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).PasswordLabel
        End Function

        Friend Shared Function GetPasswordLabel3(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).PasswordLabel
        End Function

        ''' <summary>
        ''' Reads PasswordTextBox, the box the MYOB legacy layout reparents and places under the
        ''' user-id text box.
        ''' </summary>
        Friend Shared Function GetPasswordTextBox(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).PasswordTextBox
        End Function

        Friend Shared Function GetPlusRadio(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nraPlus
        End Function

        Friend Shared Function GetPremierRadio2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nraPremier
        End Function

        ''' <summary>
        ''' Reads nckProcessOneAtATime; the UsingXero block shows and loads it, and several
        ''' credential cases recaption it.
        ''' </summary>
        Friend Shared Function GetProcessOneAtATime(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nckProcessOneAtATime
        End Function

        Friend Shared Function GetPromptCheck2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).PromptCheckBox
        End Function

        Friend Shared Function GetPromptForCredentialsCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nckPromptForCredentials
        End Function

        Friend Shared Function GetRegFixButton2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).RegFixButton
        End Function

        Friend Shared Function GetRegFixButton3(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nbtRegFix
        End Function

        Friend Shared Function GetSplitTimesheetBatchesCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).SplitTimesheetBatchesCheck
        End Function

        Friend Shared Function GetSplitTimesheetBatchesCheck2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nckSplitTimesheetBatches
        End Function

        ''' <summary>
        ''' Reads nlchkStoreCredentialsGlobally, so the RECKON_ONE hide through this getter and the
        ''' credentials list's show act on one control.
        ''' </summary>
        Friend Shared Function GetStoreCredentialsCheck2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nlchkStoreCredentialsGlobally
        End Function

        Friend Shared Function GetTimesheetColOrderButton2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).btnTimesheetColOrder
        End Function

        Friend Shared Function GetTimesheetStatusCombo(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).TimesheetStatusComboBox
        End Function

        Friend Shared Function GetTimesheetStatusLabel(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).TimesheetStatusLabel
        End Function

        Friend Shared Function GetUnlinkApiButton2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).UnlinkApiButton
        End Function

        ''' <summary>
        ''' Reads UnlinkApiButton, as GetUnlinkApiButton2 does.
        ''' </summary>
        Friend Shared Function GetUnlinkApiButton3(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).UnlinkApiButton
        End Function

        Friend Shared Function GetUserIdLabel(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).UserIdLabel
        End Function

        ''' <summary>
        ''' Reads UserIdTextBox, as GetUserIdText does; the MYOB legacy layout reparents and moves
        ''' the control it returns.
        ''' </summary>
        Friend Shared Function GetUserIdTextBox(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).UserIdTextBox
        End Function

        Friend Shared Function GetXeroFullManualCheck2(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).XeroFullManualCheckBox
        End Function

        Friend Shared Function GetXeroIndividuallyCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).XeroIndividuallyCheckBox
        End Function

        Friend Shared Function GetXeroManualCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).XeroManualCheck
        End Function

        ''' <summary>
        ''' Each Set helper casts the form, then casts the value to the field's declared type before
        ''' assigning, so a value of another type throws InvalidCastException.
        ''' </summary>
        Friend Shared Sub SetAllocMyobStartPeriodCheck(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).chkAllocMYOBStartPeriod = DirectCast(value, CheckBox)
        End Sub

        ''' <summary>
        ''' Forwards caption changes to frmLorvoNoConfig.SetButtonText; the constructor uses it for
        ''' check boxes as well as buttons.
        ''' </summary>
        Friend Shared Sub SetButtonText52(ByVal target As Object, ByVal value As Object)
            Global.WelroDex.frmLorvoNoConfig.SetButtonText(target, value)
        End Sub

        Friend Shared Sub SetByDepartmentCheck(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nckByDepartment = DirectCast(value, NewCheckBox)
        End Sub

        Friend Shared Sub SetByDepartmentRadio(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).ByDepartmentRadioButton = DirectCast(value, RadioButton)
        End Sub

        Friend Shared Sub SetByDeptRadio(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nraByDept = DirectCast(value, NewRadioButton)
        End Sub

        Friend Shared Sub SetByRoleCheckBox(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).ByRoleCheckBox = DirectCast(value, CheckBox)
        End Sub

        Friend Shared Sub SetByRoleRadio2(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nraByRole = DirectCast(value, NewRadioButton)
        End Sub

        Friend Shared Sub SetByRoleRadio3(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).ByRoleRadioButton = DirectCast(value, RadioButton)
        End Sub

        Friend Shared Sub SetCancelButton(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nbtCancel = DirectCast(value, NewButton)
        End Sub

        ''' <summary>
        ''' Forwards to DayGroupForm.SetCheckBoxChecked; the constructor uses it to load stored
        ''' flags into checks.
        ''' </summary>
        Friend Shared Sub SetCheckBoxChecked14(ByVal target As Object, ByVal value As Boolean)
            Global.App.RosterSelection.DayGroupForm.SetCheckBoxChecked(target, value)
        End Sub

        Friend Shared Sub SetCheckRatesOption(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nraCheckRates = DirectCast(value, NewGroupOption)
        End Sub

        Friend Shared Sub SetConnectCombo(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).ConnectComboBox = DirectCast(value, ComboBox)
        End Sub

        Friend Shared Sub SetConnectTypeCombo(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).ncoConnectType = DirectCast(value, NewCombo)
        End Sub

        ''' <summary>
        ''' Forwards to AvailabilityForm.SetControlVisible; some lines in the constructor set
        ''' Visible directly instead of calling this.
        ''' </summary>
        Friend Shared Sub SetControlVisible24(ByVal control As Object, ByVal visible As Boolean)
            Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
        End Sub

        ''' <summary>
        ''' Casts to Control and sets Width in pixels; the IPAYROLL unlink button is set to 300
        ''' through it.
        ''' </summary>
        Friend Shared Sub SetControlWidth(ByVal target As Object, ByVal value As Integer)
            DirectCast(target, Control).Width = value
        End Sub

        Friend Shared Sub SetDoneButton(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nbtDone = DirectCast(value, NewButton)
        End Sub

        Friend Shared Sub SetDriverCombo(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).ncoDriver = DirectCast(value, NewCombo)
        End Sub

        Friend Shared Sub SetEditButton(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).EditButton = DirectCast(value, Button)
        End Sub

        Friend Shared Sub SetEnableServiceItemsCheck(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).EnableServiceItemsCheckBox = DirectCast(value, CheckBox)
        End Sub

        Friend Shared Sub SetEnterpriseRadio(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).EnterpriseRadioButton = DirectCast(value, RadioButton)
        End Sub

        Friend Shared Sub SetJobCostingCheck(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nckJobCosting = DirectCast(value, NewGroupCheck)
        End Sub

        Friend Shared Sub SetJobTypeCombo2(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).JobTypeComboBox = DirectCast(value, ComboBox)
        End Sub

        Friend Shared Sub SetJobTypeCombo3(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).ncbJobType = DirectCast(value, NewCombo)
        End Sub

        ''' <summary>
        ''' Forwards label captions to frmLorvoNoConfig.SetLabelText.
        ''' </summary>
        Friend Shared Sub SetLabelText32(ByVal target As Object, ByVal value As Object)
            Global.WelroDex.frmLorvoNoConfig.SetLabelText(target, value)
        End Sub

        Friend Shared Sub SetMarkAsCombo(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).ncoMarkAs = DirectCast(value, NewCombo)
        End Sub

        Friend Shared Sub SetMaxTimeoutMyobCheck(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).MaxTimeoutMyobCheck = DirectCast(value, uctGroupCheck)
        End Sub

        Friend Shared Sub SetMaxTimeoutMyobUpDown(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).updMaxTimeoutMYOB = DirectCast(value, NumericUpDown)
        End Sub

        Friend Shared Sub SetMyobEmailLabel(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).MyobEmailLabel = DirectCast(value, Label)
        End Sub

        Friend Shared Sub SetMyobEmailTextBox(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).ntbMyMYOBEmail = DirectCast(value, NewTextBox)
        End Sub

        Friend Shared Sub SetMyobHostedGroup(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nckMYOBHosted = DirectCast(value, NewGroupCheck)
        End Sub

        Friend Shared Sub SetMyobHostedTextBox(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).ntbMYOBHosted = DirectCast(value, NewTextBox)
        End Sub

        Friend Shared Sub SetMyobPasswordLabel(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nlbMyMYOBPassword = DirectCast(value, NewLabel)
        End Sub

        Friend Shared Sub SetMyobPasswordTextBox(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).ntbMyMYOBPassword = DirectCast(value, NewTextBox)
        End Sub

        Friend Shared Sub SetMyobRadio(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).MyobRadioButton = DirectCast(value, RadioButton)
        End Sub

        Friend Shared Sub SetMyobTimeoutCheck(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nckMYOBTimeout = DirectCast(value, NewGroupCheck)
        End Sub

        Friend Shared Sub SetMyobTimeoutUpDown(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nudMYOBTimeout = DirectCast(value, NewNumericUpDown)
        End Sub

        Friend Shared Sub SetNoNegOneCheck(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).NoNegOneCheckBox = DirectCast(value, CheckBox)
        End Sub

        Friend Shared Sub SetNoNegOneCheck2(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nckNoNegOne = DirectCast(value, NewCheckBox)
        End Sub

        Friend Shared Sub SetNoRateUpdateOption(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nraNoRateUpdate = DirectCast(value, NewGroupOption)
        End Sub

        Friend Shared Sub SetNoUpdateOrCheckHourly(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).radNoUpdateOrCheckHourly = DirectCast(value, uctGroupOption)
        End Sub

        Friend Shared Sub SetPasswordLabel(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nlbPassword = DirectCast(value, NewLabel)
        End Sub

        Friend Shared Sub SetPasswordTextBox(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).ntbPassword = DirectCast(value, NewTextBox)
        End Sub

        Friend Shared Sub SetPlusRadio(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nraPlus = DirectCast(value, NewRadioButton)
        End Sub

        Friend Shared Sub SetProcessOneAtATimeCheck(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nckProcessOneAtATime = DirectCast(value, NewCheckBox)
        End Sub

        Friend Shared Sub SetRegFixButton(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nbtRegFix = DirectCast(value, NewButton)
        End Sub

        Friend Shared Sub SetSplitTimesheetBatchesCheck(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).SplitTimesheetBatchesCheck = DirectCast(value, uctGroupCheck)
        End Sub

        Friend Shared Sub SetSplitTimesheetBatchesUpDown(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nudSplitTimesheetBatches = DirectCast(value, NewNumericUpDown)
        End Sub

        Friend Shared Sub SetSplitTimesheetBatchesUpDown2(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).SplitTimesheetBatchesUpDown = DirectCast(value, NumericUpDown)
        End Sub

        Friend Shared Sub SetStoreCredentialsGloballyCheck(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nlchkStoreCredentialsGlobally = DirectCast(value, NewCheckBox)
        End Sub

        Friend Shared Sub SetTimesheetColOrderButton(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).btnTimesheetColOrder = DirectCast(value, Button)
        End Sub

        Friend Shared Sub SetTimesheetStatusLabel(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).TimesheetStatusLabel = DirectCast(value, Label)
        End Sub

        Friend Shared Sub SetUnlinkApiButton(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).UnlinkApiButton = DirectCast(value, Button)
        End Sub

        Friend Shared Sub SetUpdateHourlyOption(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).UpdateHourlyOption = DirectCast(value, uctGroupOption)
        End Sub

        Friend Shared Sub SetUserIdLabel(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).nlbUserID = DirectCast(value, NewLabel)
        End Sub

        Friend Shared Sub SetUserIdTextBox(ByVal target As Object, ByVal value As Object)
            DirectCast(target, frmNewLookSettingsPayrollConnection).ntbUserID = DirectCast(value, NewTextBox)
        End Sub

        Friend Shared Function GetMyobCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).chkMYOB
        End Function

        ''' <summary>
        ''' Reads nraNoRateUpdate, whose visibility always follows bAllowRateUpdate.
        ''' </summary>
        Friend Shared Function GetNoRateUpdateRadio(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nraNoRateUpdate
        End Function

        ''' <summary>
        ''' Reads nraUpdateRates, whose caption is built from five parts unless the format is
        ''' ACCENTIS.
        ''' </summary>
        Friend Shared Function GetUpdateRatesRadio(ByVal target As Object) As Object
            Return DirectCast(target, frmNewLookSettingsPayrollConnection).nraUpdateRates
        End Function

        ''' <summary>
        ''' DirectCast to String requires the boxed value to already be a String, while Nothing
        ''' passes through unchanged. The target must be a uctGroupCheck at run time.
        ''' </summary>
        Friend Shared Sub SetGroupCheckText(ByVal target As Object, ByVal value As Object)
            DirectCast(target, uctGroupCheck).Text = DirectCast(value, String)
        End Sub

        ''' <summary>
        ''' Same casts as SetGroupCheckText, for uctGroupOption; the rate captions arrive here
        ''' already joined into one value.
        ''' </summary>
        Friend Shared Sub SetGroupOptionText(ByVal target As Object, ByVal value As Object)
            DirectCast(target, uctGroupOption).Text = DirectCast(value, String)
        End Sub

        ''' <summary>
        ''' Casts the access object to clAccess and returns its IsSystemEngineer flag; the reg-fix
        ''' block passes _comodFiles.Access.
        ''' </summary>
        Friend Shared Function IsLoggedInAsSystemEngineer(ByVal access As Object) As Boolean
            Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
        End Function

    ''' <summary>
    ''' Reads StoreCredentialsGloballyCheckBox, the plain side of the first pair the constructor
    ''' replaces.
    ''' </summary>
    Friend Shared Function GetStoreCredentialsCheck3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsPayrollConnection).StoreCredentialsGloballyCheckBox
    End Function

    Friend Shared Sub SetStoreCredentialsCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookSettingsPayrollConnection).StoreCredentialsGloballyCheckBox = DirectCast(value, CheckBox)
    End Sub

    Friend Shared Function GetMyobEmailText(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsPayrollConnection).MyobEmailTextBox
    End Function

    Friend Shared Sub SetMyobEmailText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookSettingsPayrollConnection).MyobEmailTextBox = DirectCast(value, TextBox)
    End Sub

    Friend Shared Function GetMyobPasswordText(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsPayrollConnection).MyobPasswordTextBox
    End Function

    Friend Shared Sub SetMyobPasswordText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookSettingsPayrollConnection).MyobPasswordTextBox = DirectCast(value, TextBox)
    End Sub

    Friend Shared Function GetUserIdText(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsPayrollConnection).UserIdTextBox
    End Function

    Friend Shared Sub SetMyobIpGroupCheck(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookSettingsPayrollConnection).MyobIpCheck = DirectCast(value, uctGroupCheck)
    End Sub

    Friend Shared Function GetMyobIpText(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsPayrollConnection).MyobIpTextBox
    End Function

    Friend Shared Sub SetMyobIpText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookSettingsPayrollConnection).MyobIpTextBox = DirectCast(value, TextBox)
    End Sub

    Friend Shared Sub SetDefaultTrackText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookSettingsPayrollConnection).ntbDefaultTrack = DirectCast(value, NewTextBox)
    End Sub

    ''' <summary>
    ''' Reads OnlyCheckHourlyOption; the constructor stores its pair's plain side into
    ''' radOnlyCheckHourly rather than back into this field.
    ''' </summary>
    Friend Shared Function GetHourlyOnlyRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsPayrollConnection).OnlyCheckHourlyOption
    End Function

    ''' <summary>
    ''' Reads SplitTimesheetBatchesUpDown, the source of the second numeric copy, which
    ''' SetSplitTimesheetBatchesUpDown2 writes back.
    ''' </summary>
    Friend Shared Function GetUpdateSplitTimesheetBatches(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsPayrollConnection).SplitTimesheetBatchesUpDown
    End Function

    Friend Shared Function GetDepartmentCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsPayrollConnection).ByDepartmentCheckBox
    End Function

    ''' <summary>
    ''' Writes the CancelButton member as a Button, so the value must be a Button at run time.
    ''' </summary>
    Friend Shared Sub SetFormCancelButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookSettingsPayrollConnection).CancelButton = DirectCast(value, Button)
    End Sub

    ''' <summary>
    ''' Reads nssMain, the panel that receives the section list at the end of the constructor.
    ''' </summary>
    Friend Shared Function GetMainSection(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsPayrollConnection).nssMain
    End Function
    End Class

End Namespace
