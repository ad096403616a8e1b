' Configures the database settings form for one payroll export format, so that only the controls
' and captions that fit that format are shown. The constructor first sets defaults, then returns
' early when no file context exists or a capture is running. Otherwise it stores the format and
' mappings and runs a chain of Select Case blocks on the format. Those blocks choose a display
' name, which synchronisation radios appear, the store-column headings, job costing, credential
' fields and extra buttons. The display name in msPayFormat must be settled before the radio
' captions and the window title are built from it. Saved choices come from mMappings.MYOB, so
' Mappings must be non-Nothing for every format that reads it.
Imports WelroDex.modEnums
Imports WelroDex.modGeneral

Namespace WelroDex
Partial Public Class frmSettingsDB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' RunningParallel is only passed to _comodMain.UsingMYOBCloud, PayrollFormat drives every
    ''' layout decision, and Mappings supplies the saved check and combo values. After the
    ''' assignments below, mPayrollFormat and the PayrollFormat parameter hold the same value, so
    ''' the body reads them interchangeably.
    ''' </summary>
    Public Sub New(ByVal RunningParallel As Boolean, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings)
        MyBase.New()
        InitializeSettingsControls()

        ' The Boolean flags are decided by separate Select Case blocks and only then applied to
        ' controls, so each visibility rule sits in one place. sTempCols holds the list view
        ' headings, and the four Top values keep original positions while two control pairs swap
        ' places.
        Dim bShowRegFix As Boolean
        Dim bShowSynch As Boolean
        Dim bShowOnlyCheck As Boolean
        Dim bSkipPrefix As Boolean
        Dim bShowStores As Boolean
        Dim bShowCredentials As Boolean
        Dim sJobCostingText As String
        Dim sTempCols() As String
        Dim sStoresText As String
        Dim iUserIdLabelTop As Integer
        Dim iUserIdTop As Integer
        Dim iPasswordLabelTop As Integer
        Dim iPasswordTop As Integer

        ' This is set before the early exits, so msPayFormat holds a caption even on a form that
        ' returns at once. The first case group below picks the same id again.
        msPayFormat = CStr(LookUpById(149172))
        ' Only the job-costing Select further down turns this on, so any format it does not list
        ' keeps job costing hidden.
        mbAllowJobCosting = False
        ' This stays empty unless the first format Select stores the session user name for one of
        ' the three cloud formats there.
        msSiteNameToUseForAuthThroughAPI = ""
        ' This is cleared here and given the real argument only after the early exits, so a form
        ' that returns early keeps False.
        mRunningParallel = False
        IsInitializing = False
        ' A fresh, empty list is made on each construction. SortedList keeps its keys in order and
        ' throws on Add with a key it already holds.
        SettingValues = New SortedList(Of String, String)

        'This call is required by the designer.
        InitializeSettingsControls()

        'Add any initialization after the InitializeSettingsControls() call.
        If _comodFiles.GarviDex Is Nothing Then Exit Sub
        ' Returning here skips everything below: the format, the mappings and every visibility
        ' rule stay at their defaults.
        If AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub

        ' The default synchronisation choice is checked before any visibility is decided. It stays
        ' checked even when the format later hides the synchronisation group.
        GetUpdateHourlyRadio(Me).Checked = True

        ' These fields are assigned only after the early exits, so a form that returned early
        ' never holds the caller's format or mappings.
        Me.mRunningParallel = RunningParallel
        Me.mPayrollFormat = PayrollFormat
        Me.mMappings = Mappings

        ' Sets up the unlink button for the four API formats only. Any other format leaves
        ' btnUnlinkAPI as it was. Three of the four also record the session user name for later
        ' authentication.
        Select Case mPayrollFormat
            Case enmPayrollFormat.RECKON_ONE, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                btnUnlinkAPI.Text = CStr(LookUpById(388298))
                btnUnlinkAPI.Visible = True
                msSiteNameToUseForAuthThroughAPI = Cloud.Session.modSession.Username
            ' This case shows the button only when the bureau flag is off, and it leaves
            ' msSiteNameToUseForAuthThroughAPI empty.
            Case enmPayrollFormat.XERO_WEB_AUTH_ONCE
                btnUnlinkAPI.Text = CStr(LookUpById(388262))
                ' GarviDex cannot be Nothing here because of the exit check before the format
                ' setup.
                btnUnlinkAPI.Visible = Not _comodFiles.GarviDex.CentralisedPayrollBureau
            Case enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                btnUnlinkAPI.Text = StringTable.StringTable.GetMessageText(382636)
                btnUnlinkAPI.Visible = True
                msSiteNameToUseForAuthThroughAPI = Cloud.Session.modSession.Username
            Case enmPayrollFormat.IPAYROLL
                btnUnlinkAPI.Text = CStr(LookUpById(388338))
                btnUnlinkAPI.Visible = True
                msSiteNameToUseForAuthThroughAPI = Cloud.Session.modSession.Username
        End Select

        ' Several formats share one label, and MICROPAY_DRALATOR reuses the
        ' Meridian text. Formats absent here, such as ACCENTIS and MYOB_ADVANCED_API, keep the
        ' default set at the start.
        Select Case mPayrollFormat
            Case enmPayrollFormat.MYOB, enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.MYOB_TEXT_FILE, enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                msPayFormat = CStr(LookUpById(149172))
            Case enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.RECKON, enmPayrollFormat.RECKON_IIF_FILE, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_ONE, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                msPayFormat = CStr(LookUpById(129706))
            Case enmPayrollFormat.ATTACHE, enmPayrollFormat.ATTACHE_BI
                msPayFormat = StringTable.StringTable.GetMessageText(135540)
            Case enmPayrollFormat.MICROPAY_MERIDIAN, enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                msPayFormat = CStr(LookUpById(147938))
            ' This uses the same id as the ATTACHE group, but fetches it through LookUpById rather
            ' than GetMessageText.
            Case enmPayrollFormat.ATTACHE_SINGLE_FILE
                msPayFormat = CStr(LookUpById(135540))
            Case enmPayrollFormat.XERO_API, enmPayrollFormat.XERO_WEB_AUTH_ONCE
                msPayFormat = CStr(LookUpById(176074))
            Case enmPayrollFormat.WAGEEASY
                msPayFormat = CStr(LookUpById(388414))
            Case enmPayrollFormat.TALDETEC, enmPayrollFormat.TALDETEC_CROSS_CHARGING
                msPayFormat = CStr(LookUpById(141802))
            Case enmPayrollFormat.SYBIZ
                msPayFormat = StringTable.StringTable.GetMessageText(170928)
            Case enmPayrollFormat.ROCKFAST
                msPayFormat = CStr(LookUpById(168372))
            Case enmPayrollFormat.ADP_PAYFORCE
                msPayFormat = CStr(LookUpById(132556))
            Case enmPayrollFormat.PAYS_ONLINE
                msPayFormat = CStr(LookUpById(161576))
            Case enmPayrollFormat.MYOB_EXO
                msPayFormat = StringTable.StringTable.GetMessageText(158712)
            Case enmPayrollFormat.DATAPAY
                msPayFormat = StringTable.StringTable.GetMessageText(138882)
            Case enmPayrollFormat.E_PAYDAY_CSV
                msPayFormat = CStr(LookUpById(140300))
            Case enmPayrollFormat.ACCRIVIA
                msPayFormat = CStr(LookUpById(131020))
            Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                msPayFormat = CStr(LookUpById(139272))
            Case enmPayrollFormat.PRECEDA
                msPayFormat = CStr(LookUpById(163102))
            Case enmPayrollFormat.KEYPAY, enmPayrollFormat.KEYPAY_TIMES
                msPayFormat = CStr(LookUpById(146052))
            Case enmPayrollFormat.SYMPAC
                msPayFormat = StringTable.StringTable.GetMessageText(171456)
            Case enmPayrollFormat.PAYTEK
                msPayFormat = CStr(LookUpById(161944))
            Case enmPayrollFormat.MICROSOFT_NAV
                msPayFormat = CStr(LookUpById(40184))
            Case enmPayrollFormat.FLAREHR
                msPayFormat = StringTable.StringTable.GetMessageText(140890)
            Case enmPayrollFormat.SAPPHIRE_ONE
                msPayFormat = CStr(LookUpById(169494))
            Case enmPayrollFormat.SMOOTHPAY
                msPayFormat = StringTable.StringTable.GetMessageText(170590)
            Case enmPayrollFormat.ASCENDER
                msPayFormat = StringTable.StringTable.GetMessageText(133298)
            Case enmPayrollFormat.INFINET_CLOUD
                msPayFormat = CStr(LookUpById(144252))
            Case enmPayrollFormat.PAY_PACK
                msPayFormat = CStr(LookUpById(162470))
            Case enmPayrollFormat.MICROPAY_DRALATOR
                msPayFormat = CStr(LookUpById(147938))
            Case enmPayrollFormat.MYOB_ADVANCED_CSV
                msPayFormat = StringTable.StringTable.GetMessageText(156932)
            Case enmPayrollFormat.E_PAYROLL_CSV
                msPayFormat = StringTable.StringTable.GetMessageText(139932)
            Case enmPayrollFormat.CLOCK_ON
                msPayFormat = CStr(LookUpById(137146))
            Case enmPayrollFormat.HR3, enmPayrollFormat.HR3_TEXT_FILE
                msPayFormat = StringTable.StringTable.GetMessageText(142402)
            Case enmPayrollFormat.NORVOTOR
                msPayFormat = CStr(LookUpById(172004))
            Case enmPayrollFormat.PAY_FOCUS
                msPayFormat = StringTable.StringTable.GetMessageText(159788)
            Case enmPayrollFormat.COMPANION_SOFTWARE
                msPayFormat = CStr(LookUpById(137660))
            Case enmPayrollFormat.MYOB_IMS
                msPayFormat = CStr(LookUpById(159334))
            Case enmPayrollFormat.CRYSTAL_PAYROLL_CSV
                msPayFormat = CStr(LookUpById(138490))
            Case enmPayrollFormat.PAY_SAUCE_CSV
                msPayFormat = StringTable.StringTable.GetMessageText(161548)
            ' IPAYROLL is also handled in the first Select, which set the unlink text and user
            ' name. This case only sets its display name.
            Case enmPayrollFormat.IPAYROLL
                msPayFormat = CStr(LookUpById(144984))
            Case enmPayrollFormat.MYOB_ACE
                msPayFormat = CStr(LookUpById(155712))
            Case enmPayrollFormat.SMARTLY
                msPayFormat = CStr(LookUpById(170156))
            Case enmPayrollFormat.SAASU
                msPayFormat = StringTable.StringTable.GetMessageText(168972)
            Case enmPayrollFormat.VIEWPOINT
                msPayFormat = CStr(LookUpById(348450))
        End Select

        ' The reg-fix button needs two things: one of five formats, and a true result from
        ' IsSystemEngineerLoggedIn. For example, KEYPAY with any other user leaves it hidden.
        bShowRegFix = False
        Select Case mPayrollFormat
            Case enmPayrollFormat.XERO_API, enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.KEYPAY, enmPayrollFormat.RECKON_ONE
                bShowRegFix = IsSystemEngineerLoggedIn(_comodFiles.Access)
        End Select
        GetRegFixButton(Me).Visible = bShowRegFix

        ' Hidden first, then shown for three formats only. The credential block further down hides
        ' it again for several formats.
        chkXeroManual.Visible = False
        GetXeroFullManualCheck(Me).Visible = (mPayrollFormat = enmPayrollFormat.XERO_API)

        Select Case mPayrollFormat
            Case enmPayrollFormat.XERO_API, enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.KEYPAY
                chkXeroManual.Visible = True
        End Select
        ' The box is checked only when it is visible and the saved flag is set, so a hidden box
        ' always comes out unchecked.
        chkXeroManual(False) = chkXeroManual.Visible AndAlso mMappings.MYOB.UseManualXeroAuth
        ' This tests chkXeroManual.Visible, not its own visibility. For MYOB_CLOUD and KEYPAY, the
        ' hidden full-manual box still takes the saved flag.
        GetXeroFullManualCheck(Me).Checked = chkXeroManual.Visible AndAlso mMappings.MYOB.UseFullManualXeroAuth

        ' Synchronisation options appear only for the formats listed here. All others hide the
        ' group and all three radios below.
        bShowSynch = False
        Select Case mPayrollFormat
            Case enmPayrollFormat.MYOB, enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.XERO_API, enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.ATTACHE_BI, enmPayrollFormat.E_PAYDAY_CSV, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.KEYPAY, enmPayrollFormat.RECKON_ONE, enmPayrollFormat.XERO_WEB_AUTH_ONCE, enmPayrollFormat.MYOB_WEB_AUTH_ONCE, enmPayrollFormat.HR3, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, enmPayrollFormat.ACCENTIS, enmPayrollFormat.HR3_TEXT_FILE, enmPayrollFormat.IPAYROLL, enmPayrollFormat.MYOB_ADVANCED_API, enmPayrollFormat.MYOB_ACE, enmPayrollFormat.KEYPAY_TIMES
                bShowSynch = True
        End Select

        ' The only-check radio is on by default and switched off for the listed formats. The flag
        ' matters only when bShowSynch is also True.
        bShowOnlyCheck = True
        Select Case mPayrollFormat
            Case enmPayrollFormat.XERO_API, enmPayrollFormat.E_PAYDAY_CSV, enmPayrollFormat.KEYPAY, enmPayrollFormat.XERO_WEB_AUTH_ONCE, enmPayrollFormat.HR3, enmPayrollFormat.MYOB_ADVANCED_API, enmPayrollFormat.MYOB_ACE, enmPayrollFormat.KEYPAY_TIMES, enmPayrollFormat.VIEWPOINT
                bShowOnlyCheck = False
        End Select

        ' When True, the LookUpById(388604) fragment is left out of all three radio captions
        ' below.
        bSkipPrefix = False
        Select Case mPayrollFormat
            Case enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.XERO_WEB_AUTH_ONCE, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.XERO_API
                bSkipPrefix = True
        End Select

        grpSynch.Visible = bShowSynch
        GetUpdateHourlyRadio(Me).Visible = bShowSynch
        GetNoUpdateRadio(Me).Visible = bShowSynch
        ' This radio needs both flags. XERO_API, for example, has bShowSynch True and
        ' bShowOnlyCheck False, so the radio is hidden.
        GetOnlyCheckRadio(Me).Visible = bShowSynch AndAlso bShowOnlyCheck

        If bShowSynch Then
            Select Case mPayrollFormat
                ' These two formats get fixed captions and always lose the only-check radio,
                ' whatever bShowOnlyCheck says.
                Case enmPayrollFormat.ACCENTIS, enmPayrollFormat.IPAYROLL
                    GetUpdateHourlyRadio(Me).Text = CStr(LookUpById(388436))
                    radNoUpdateOrCheckHourly.Text = CStr(LookUpById(388528))
                    GetOnlyCheckRadio(Me).Visible = False
                Case Else
                    ' The caption is joined from up to five pieces: a fixed lead, the optional
                    ' 388604 prefix, a fixed joiner, msPayFormat and a fixed tail. For QUICKBOOKS,
                    ' bSkipPrefix is True, so only four pieces are used. For MYOB all five are
                    ' used.
                    GetUpdateHourlyRadio(Me).Text = CStr(LookUpById(44832)) & If(bSkipPrefix, "", CStr(LookUpById(388604))) & StringTable.StringTable.GetMessageText(388618) & msPayFormat & CStr(LookUpById(388640))
                    If bShowOnlyCheck Then
                        GetNoUpdateRadio(Me).Text = StringTable.StringTable.GetMessageText(388672) & If(bSkipPrefix, "", CStr(LookUpById(388604))) & CStr(LookUpById(388618)) & msPayFormat
                        GetOnlyCheckRadio(Me).Text = CStr(LookUpById(388722)) & If(bSkipPrefix, "", CStr(LookUpById(388604))) & CStr(LookUpById(388618)) & msPayFormat & StringTable.StringTable.GetMessageText(388748)
                    Else
                        ' Without an only-check option, the no-update caption is one fixed
                        ' fragment followed by msPayFormat, with no prefix.
                        GetNoUpdateRadio(Me).Text = CStr(LookUpById(388786)) & msPayFormat
                    End If
            End Select
        End If

        ' The box is visible only for MYOB, but the cloud test below can still check it while it
        ' is hidden.
        chkNoNegOne.Visible = (mPayrollFormat = enmPayrollFormat.MYOB)
        GetOnlyCheckRadio(Me).HideContainer = Not (mPayrollFormat = enmPayrollFormat.MYOB)
        ' This test comes from _comodMain using mRunningParallel, not from mPayrollFormat, so it
        ' can differ from the format-based choices around it.
        If _comodMain.UsingMYOBCloud(mRunningParallel) Then
            chkNoNegOne.Checked = True
        End If

        ' Hidden by default and shown under the same cloud test as the check above.
        GetMaxTimeoutCheck(Me).Visible = False
        If _comodMain.UsingMYOBCloud(mRunningParallel) Then
            GetMaxTimeoutCheck(Me).Visible = True
        End If

        ' This is never set to False here, so other formats leave the split-timesheet group as it
        ' already was.
        If mPayrollFormat = enmPayrollFormat.MYOB_ADVANCED_API Then
            GetSplitTimesheetGroup(Me).Visible = True
        End If

        ' Store columns are on by default and turned off for the listed formats. The group itself
        ' is hidden until bShowStores confirms it.
        bShowStores = True
        GetStoresGroup(Me).Visible = False
        Select Case mPayrollFormat
            Case enmPayrollFormat.WAGEEASY, enmPayrollFormat.TALDETEC, enmPayrollFormat.SYBIZ, enmPayrollFormat.MYOB_EXO, enmPayrollFormat.ACCRIVIA, enmPayrollFormat.MICROSOFT_NAV, enmPayrollFormat.SMOOTHPAY, enmPayrollFormat.ACCENTIS, enmPayrollFormat.PAY_FOCUS, enmPayrollFormat.HR3_TEXT_FILE, enmPayrollFormat.MYOB_IMS, enmPayrollFormat.PAY_SAUCE_CSV
                bShowStores = False
        End Select

        If bShowStores Then
            ' These are the default headings for formats with no case below. Most arrays have
            ' three entries. MYOB_ADVANCED_API, SAASU and VIEWPOINT have five, but only
            ' MYOB_ADVANCED_API uses entries 3 and 4. An empty string gives a blank heading.
            sTempCols = {StringTable.StringTable.GetMessageText(388850), CStr(LookUpById(384762)), CStr(LookUpById(388878))}

            Select Case mPayrollFormat
                Case enmPayrollFormat.MYOB, enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.MYOB_TEXT_FILE, enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                    sTempCols = {StringTable.StringTable.GetMessageText(388902), CStr(LookUpById(384762)), StringTable.StringTable.GetMessageText(388940)}
                Case enmPayrollFormat.QUICKBOOKS
                    sTempCols = {CStr(LookUpById(388974)), CStr(LookUpById(384762)), StringTable.StringTable.GetMessageText(389016)}
                Case enmPayrollFormat.ATTACHE, enmPayrollFormat.ATTACHE_BI
                    sTempCols = {StringTable.StringTable.GetMessageText(389162), CStr(LookUpById(384762)), CStr(LookUpById(389206))}
                Case enmPayrollFormat.MICROPAY_MERIDIAN, enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                    sTempCols = {StringTable.StringTable.GetMessageText(389328), StringTable.StringTable.GetMessageText(384762), StringTable.StringTable.GetMessageText(389366)}
                Case enmPayrollFormat.ATTACHE_SINGLE_FILE
                    sTempCols = {StringTable.StringTable.GetMessageText(389252), CStr(LookUpById(384762)), StringTable.StringTable.GetMessageText(389288)}
                Case enmPayrollFormat.XERO_API
                    sTempCols = {CStr(LookUpById(389408)), CStr(LookUpById(177812)), ""}
                Case enmPayrollFormat.RECKON
                    sTempCols = {CStr(LookUpById(389542)), "", ""}
                Case enmPayrollFormat.TALDETEC_CROSS_CHARGING
                    sTempCols = {StringTable.StringTable.GetMessageText(389618), CStr(LookUpById(389660)), ""}
                Case enmPayrollFormat.ROCKFAST
                    sTempCols = {CStr(LookUpById(389712)), CStr(LookUpById(389742)), CStr(LookUpById(389756))}
                Case enmPayrollFormat.ADP_PAYFORCE
                    sTempCols = {StringTable.StringTable.GetMessageText(389772), "", ""}
                Case enmPayrollFormat.RECKON_IIF_FILE
                    sTempCols = {StringTable.StringTable.GetMessageText(389542), "", CStr(LookUpById(389016))}
                Case enmPayrollFormat.PAYS_ONLINE
                    sTempCols = {CStr(LookUpById(390074)), "", ""}
                Case enmPayrollFormat.DATAPAY
                    sTempCols = {StringTable.StringTable.GetMessageText(390026), "", ""}
                Case enmPayrollFormat.E_PAYDAY_CSV, enmPayrollFormat.PAYTEK, enmPayrollFormat.SAPPHIRE_ONE, enmPayrollFormat.E_PAYROLL_CSV
                    sTempCols = {CStr(LookUpById(389882)), "", ""}
                Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                    sTempCols = {CStr(LookUpById(390000)), "", ""}
                Case enmPayrollFormat.RECKON_HOSTED
                    sTempCols = {StringTable.StringTable.GetMessageText(388974), CStr(LookUpById(384762)), StringTable.StringTable.GetMessageText(389044)}
                Case enmPayrollFormat.PRECEDA
                    sTempCols = {CStr(LookUpById(389814)), "", CStr(LookUpById(159914))}
                Case enmPayrollFormat.KEYPAY, enmPayrollFormat.KEYPAY_TIMES
                    sTempCols = {StringTable.StringTable.GetMessageText(389490), "", ""}
                Case enmPayrollFormat.SYMPAC
                    sTempCols = {CStr(LookUpById(389962)), "", ""}
                Case enmPayrollFormat.MICROSOFT_NAV
                    sTempCols = {"", "", ""}
                Case enmPayrollFormat.FLAREHR
                    sTempCols = {CStr(LookUpById(389922)), "", ""}
                Case enmPayrollFormat.RECKON_ONE
                    sTempCols = {CStr(LookUpById(389584)), "", ""}
                Case enmPayrollFormat.XERO_WEB_AUTH_ONCE
                    sTempCols = {StringTable.StringTable.GetMessageText(389456), StringTable.StringTable.GetMessageText(177812), ""}
                Case enmPayrollFormat.ASCENDER
                    sTempCols = {CStr(LookUpById(390126)), StringTable.StringTable.GetMessageText(319514), ""}
                Case enmPayrollFormat.INFINET_CLOUD, enmPayrollFormat.PAY_PACK, enmPayrollFormat.MYOB_ADVANCED_CSV, enmPayrollFormat.NORVOTOR
                    sTempCols = {CStr(LookUpById(371008)), "", ""}
                Case enmPayrollFormat.MICROPAY_DRALATOR
                    sTempCols = {StringTable.StringTable.GetMessageText(389858), "", ""}
                Case enmPayrollFormat.CLOCK_ON
                    sTempCols = {CStr(LookUpById(390174)), "", ""}
                Case enmPayrollFormat.HR3
                    sTempCols = {StringTable.StringTable.GetMessageText(390226), CStr(LookUpById(319514)), CStr(LookUpById(390254))}
                Case enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    sTempCols = {CStr(LookUpById(388974)), CStr(LookUpById(384762)), CStr(LookUpById(389102))}
                Case enmPayrollFormat.COMPANION_SOFTWARE
                    sTempCols = {"", StringTable.StringTable.GetMessageText(319514), StringTable.StringTable.GetMessageText(138186)}
                Case enmPayrollFormat.CRYSTAL_PAYROLL_CSV
                    sTempCols = {CStr(LookUpById(389882)), CStr(LookUpById(319514)), ""}
                Case enmPayrollFormat.IPAYROLL
                    sTempCols = {CStr(LookUpById(390276)), CStr(LookUpById(319514)), ""}
                Case enmPayrollFormat.MYOB_ADVANCED_API
                    sTempCols = {CStr(LookUpById(390276)), CStr(LookUpById(390300)), StringTable.StringTable.GetMessageText(390318), StringTable.StringTable.GetMessageText(390348), CStr(LookUpById(319514))}
                Case enmPayrollFormat.SAASU
                    sTempCols = {StringTable.StringTable.GetMessageText(390374), "", "", "", ""}
                Case enmPayrollFormat.VIEWPOINT
                    sTempCols = {CStr(LookUpById(390392)), CStr(LookUpById(390418)), StringTable.StringTable.GetMessageText(390452), "", ""}
            End Select

            ' Formats not listed keep an empty string, so their stores group is shown with no
            ' caption.
            sStoresText = ""
            Select Case mPayrollFormat
                Case enmPayrollFormat.ATTACHE
                    sStoresText = CStr(LookUpById(390486))
                Case enmPayrollFormat.MICROPAY_MERIDIAN, enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                    sStoresText = StringTable.StringTable.GetMessageText(390574)
                Case enmPayrollFormat.XERO_API, enmPayrollFormat.KEYPAY, enmPayrollFormat.XERO_WEB_AUTH_ONCE, enmPayrollFormat.IPAYROLL, enmPayrollFormat.KEYPAY_TIMES
                    sStoresText = CStr(LookUpById(390664))
                Case enmPayrollFormat.RECKON, enmPayrollFormat.RECKON_IIF_FILE, enmPayrollFormat.PAYS_ONLINE, enmPayrollFormat.DATAPAY, enmPayrollFormat.INFINET_CLOUD, enmPayrollFormat.PAY_PACK, enmPayrollFormat.NORVOTOR
                    sStoresText = CStr(LookUpById(390754))
                Case enmPayrollFormat.TALDETEC_CROSS_CHARGING
                    sStoresText = StringTable.StringTable.GetMessageText(390834)
            End Select

            GetStoresGroup(Me).Visible = True
            GetStoresGroup(Me).Text = sStoresText

            ' Column 0 is never renamed. Setting columns 1 to 3 requires the list view to have at
            ' least four columns already.
            Me.lvwFiles.Columns(1).Text = sTempCols(0)
            Me.lvwFiles.Columns(2).Text = sTempCols(1)
            Me.lvwFiles.Columns(3).Text = sTempCols(2)

            ' MYOB_ADVANCED_API needs columns 4 and 5. With four columns, two are added, giving
            ' six. With exactly five, one is added. With six or more, nothing is added. In each
            ' case indexes 4 and 5 then exist.
            If PayrollFormat = enmPayrollFormat.MYOB_ADVANCED_API Then
                If Me.lvwFiles.Columns.Count < 5 Then
                    Me.lvwFiles.Columns.Add("")
                    Me.lvwFiles.Columns.Add("")
                ElseIf Me.lvwFiles.Columns.Count < 6 Then
                    Me.lvwFiles.Columns.Add("")
                End If
                Me.lvwFiles.Columns(4).Text = sTempCols(3)
                Me.lvwFiles.Columns(5).Text = sTempCols(4)
            End If
        End If

        ' SAASU drops columns 3 and 2, so the headings just set at those indexes disappear.
        ' Removing the higher index first keeps index 2 pointing at the original column: four
        ' columns 0,1,2,3 become 0,1,2 and then 0,1.
        If PayrollFormat = enmPayrollFormat.SAASU Then
            If Me.lvwFiles.Columns.Count >= 3 Then
                Me.lvwFiles.Columns.RemoveAt(3)
            End If
            If Me.lvwFiles.Columns.Count >= 2 Then
                Me.lvwFiles.Columns.RemoveAt(2)
            End If
        End If

        ' Each listed case turns job costing on and gives its caption. Any other format keeps the
        ' False default, so the check below is hidden and captioned with an empty string.
        sJobCostingText = ""
        Select Case mPayrollFormat
            Case enmPayrollFormat.MYOB, enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.MYOB_TEXT_FILE, enmPayrollFormat.MYOB_WEB_AUTH_ONCE, enmPayrollFormat.MYOB_ADVANCED_API
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(387318))
            Case enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.RECKON_IIF_FILE, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(390922))
            ' Only the plain Meridian format shows radByRole. The non-numeric-staff-code variant
            ' is not listed, so it gets no job costing at all.
            Case enmPayrollFormat.MICROPAY_MERIDIAN
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(391262))
                radByRole.Visible = True
            Case enmPayrollFormat.XERO_API, enmPayrollFormat.XERO_WEB_AUTH_ONCE
                mbAllowJobCosting = True
                sJobCostingText = StringTable.StringTable.GetMessageText(390968)
            ' WAGEEASY allows job costing but hides the by-role radio.
            Case enmPayrollFormat.WAGEEASY
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(391204))
                GetByRoleRadio(Me).Visible = False
            Case enmPayrollFormat.SYBIZ
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(391090))
            Case enmPayrollFormat.MYOB_EXO
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(391144))
            Case enmPayrollFormat.E_PAYDAY_CSV
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(391424))
            Case enmPayrollFormat.KEYPAY, enmPayrollFormat.KEYPAY_TIMES
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(391034))
            Case enmPayrollFormat.HR3
                mbAllowJobCosting = True
                sJobCostingText = StringTable.StringTable.GetMessageText(391320)
            Case enmPayrollFormat.NORVOTOR
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(391368))
            Case enmPayrollFormat.PAY_FOCUS
                mbAllowJobCosting = True
                sJobCostingText = StringTable.StringTable.GetMessageText(391670)
            Case enmPayrollFormat.COMPANION_SOFTWARE
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(391484))
            Case enmPayrollFormat.CRYSTAL_PAYROLL_CSV
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(391520))
            Case enmPayrollFormat.IPAYROLL
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(391578))
            Case enmPayrollFormat.MYOB_ACE
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(391716))
            Case enmPayrollFormat.SMARTLY
                mbAllowJobCosting = True
                sJobCostingText = StringTable.StringTable.GetMessageText(391766)
            Case enmPayrollFormat.VIEWPOINT
                mbAllowJobCosting = True
                sJobCostingText = CStr(LookUpById(391838))
        End Select

        GetJobCostingCheck(Me).Text = sJobCostingText
        GetJobCostingCheck(Me).Visible = mbAllowJobCosting
        ' Service items and suppliers are offered only for the two hosted formats, and both checks
        ' use the same test.
        GetEnableServiceItemsCheck(Me).Visible = mPayrollFormat = enmPayrollFormat.RECKON_HOSTED OrElse mPayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
        GetEnableSuppliersCheck(Me).Visible = mPayrollFormat = enmPayrollFormat.RECKON_HOSTED OrElse mPayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE

        ' The translate button is hidden by default and shown only for the three formats listed.
        GetTranslateButton(Me).Visible = False
        Select Case mPayrollFormat
            Case enmPayrollFormat.MICROPAY_MERIDIAN, enmPayrollFormat.ATTACHE_SINGLE_FILE, enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                GetTranslateButton(Me).Visible = True
        End Select

        ' The first case group keeps the check's existing caption. The other groups replace it
        ' with a format-specific text.
        chkAllocMYOBStartPeriod.Visible = False
        Select Case mPayrollFormat
            Case enmPayrollFormat.MYOB, enmPayrollFormat.RECKON, enmPayrollFormat.MYOB_TEXT_FILE, enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                chkAllocMYOBStartPeriod.Visible = True
            Case enmPayrollFormat.ADP_PAYFORCE
                chkAllocMYOBStartPeriod.Visible = True
                chkAllocMYOBStartPeriod.Text = CStr(LookUpById(391984))
            Case enmPayrollFormat.RECKON_IIF_FILE
                chkAllocMYOBStartPeriod.Visible = True
                chkAllocMYOBStartPeriod.Text = CStr(LookUpById(392172))
            Case enmPayrollFormat.KEYPAY, enmPayrollFormat.KEYPAY_TIMES
                chkAllocMYOBStartPeriod.Visible = True
                chkAllocMYOBStartPeriod.Text = CStr(LookUpById(391884))
            Case enmPayrollFormat.SYMPAC
                chkAllocMYOBStartPeriod.Visible = True
                chkAllocMYOBStartPeriod.Text = StringTable.StringTable.GetMessageText(392088)
            Case enmPayrollFormat.HR3
                chkAllocMYOBStartPeriod.Visible = True
                chkAllocMYOBStartPeriod.Text = StringTable.StringTable.GetMessageText(392288)
            Case enmPayrollFormat.IPAYROLL
                chkAllocMYOBStartPeriod.Visible = True
                chkAllocMYOBStartPeriod.Text = CStr(LookUpById(392394))
        End Select

        ' The edition radios, driver and connection controls all belong to plain MYOB. They are
        ' hidden together and shown together only for that format.
        chkMYOB.Visible = False
        GetPremierRadio(Me).Visible = False
        GetEnterpriseRadio(Me).Visible = False
        lblDriver.Visible = False
        cboDriver.Visible = False
        lblConnect.Visible = False
        cboConnect.Visible = False
        If mPayrollFormat = enmPayrollFormat.MYOB Then
            chkMYOB.Visible = True
            GetPremierRadio(Me).Visible = True
            GetEnterpriseRadio(Me).Visible = True
            lblDriver.Visible = True
            cboDriver.Visible = True
            lblConnect.Visible = True
            cboConnect.Visible = True
        End If

        ' Only the listed formats show the credential panel. The per-format field layout below
        ' runs only when it is shown.
        pnlCredentials.Visible = False
        bShowCredentials = False
        Select Case mPayrollFormat
            Case enmPayrollFormat.MYOB, enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.XERO_API, enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.KEYPAY, enmPayrollFormat.MYOB_WEB_AUTH_ONCE, enmPayrollFormat.HR3, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, enmPayrollFormat.KEYPAY_TIMES, enmPayrollFormat.SAASU, enmPayrollFormat.VIEWPOINT, enmPayrollFormat.RECKON_ONE, enmPayrollFormat.MYOB_ADVANCED_API
                bShowCredentials = True
        End Select
        pnlCredentials.Visible = bShowCredentials

        ' Both checks are hidden by default. XERO_WEB_AUTH_ONCE is not in the credentials list, so
        ' it shows and loads chkXeroIndividually here instead.
        chkStoreCredentialsGlobally.Visible = False
        chkXeroIndividually.Visible = False
        If mPayrollFormat = enmPayrollFormat.XERO_WEB_AUTH_ONCE Then
            chkXeroIndividually.Visible = True
            chkXeroIndividually.Checked = mMappings.MYOB.CreateXeroEntriesIndividually
        End If

        If bShowCredentials Then
            Select Case mPayrollFormat
                ' This case keeps only the user id field, under a new label. The password label
                ' and box are hidden.
                Case enmPayrollFormat.KEYPAY, enmPayrollFormat.KEYPAY_TIMES
                    lblUserId.Text = CStr(LookUpById(392922))
                    lblPassword.Visible = False
                    txtPassword.Visible = False
                    chkStoreCredentialsGlobally.Visible = True
                    chkXeroIndividually.Visible = True
                ' The user id and password controls get new captions but are then hidden. The
                ' MyMYOB email and password fields take their place.
                Case enmPayrollFormat.RECKON_ONE
                    lblUserId.Text = CStr(LookUpById(392762))
                    lblPassword.Text = CStr(LookUpById(392806))
                    lblUserId.Visible = False
                    lblPassword.Visible = False
                    txtUserID.Visible = False
                    txtPassword.Visible = False
                    lblMyMYOBEmail.Text = StringTable.StringTable.GetMessageText(392850)
                    lblMyMYOBPassword.Text = CStr(LookUpById(392886))
                    chkStoreCredentialsGlobally.Visible = True
                    lblMyMYOBEmail.Visible = True
                    txtMyMYOBEmail.Visible = True
                    lblMyMYOBPassword.Visible = True
                    txtMyMYOBPassword.Visible = True
                Case enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                    lblUserId.Text = CStr(LookUpById(392956))
                    lblPassword.Text = StringTable.StringTable.GetMessageText(392994)
                    ' MYOB_CLOUD swaps the vertical positions of the user-id/password pair and the
                    ' MyMYOB pair, using the saved tops so neither value is lost. For example,
                    ' tops of 20 and 60 become 60 and 20. MYOB_WEB_AUTH_ONCE keeps the original
                    ' layout and does not show the MyMYOB fields here.
                    If mPayrollFormat <> enmPayrollFormat.MYOB_WEB_AUTH_ONCE Then
                        iUserIdLabelTop = lblUserId.Top
                        iUserIdTop = txtUserID.Top
                        iPasswordLabelTop = lblPassword.Top
                        iPasswordTop = txtPassword.Top
                        lblUserId.Top = lblMyMYOBEmail.Top
                        txtUserID.Top = txtMyMYOBEmail.Top
                        lblPassword.Top = lblMyMYOBPassword.Top
                        txtPassword.Top = txtMyMYOBPassword.Top
                        lblMyMYOBEmail.Top = iUserIdLabelTop
                        txtMyMYOBEmail.Top = iUserIdTop
                        lblMyMYOBPassword.Top = iPasswordLabelTop
                        txtMyMYOBPassword.Top = iPasswordTop
                        lblMyMYOBEmail.Visible = True
                        txtMyMYOBEmail.Visible = True
                        lblMyMYOBPassword.Visible = True
                        txtMyMYOBPassword.Visible = True
                    End If
                    chkStoreCredentialsGlobally.Visible = True
                Case enmPayrollFormat.MYOB
                    ' MaxLength limits only what the user types or pastes. It does not shorten
                    ' text already in the box.
                    txtPassword.MaxLength = 11
                    chkStoreCredentialsGlobally.Visible = True
                Case enmPayrollFormat.QUICKBOOKS
                    lblUserId.Visible = False
                    lblPassword.Visible = False
                    txtUserID.Visible = False
                    txtPassword.Visible = False
                    txtMyMYOBEmail.Visible = False
                    txtMyMYOBPassword.Visible = False
                    lblMyMYOBEmail.Visible = False
                    lblMyMYOBPassword.Visible = False
                    chkStoreCredentialsGlobally.Visible = False
                Case enmPayrollFormat.XERO_API
                    lblUserId.Text = CStr(LookUpById(392436))
                    lblPassword.Text = CStr(LookUpById(392468))
                    chkXeroIndividually.Visible = True
                    chkXeroIndividually.Checked = mMappings.MYOB.CreateXeroEntriesIndividually
                    chkStoreCredentialsGlobally.Visible = True
                Case enmPayrollFormat.RECKON_HOSTED
                    lblMyMYOBEmail.Visible = True
                    lblMyMYOBEmail.Text = StringTable.StringTable.GetMessageText(392500)
                    ' Moving the label 18 pixels left and widening it by 20 moves its right edge 2
                    ' pixels to the right.
                    lblMyMYOBEmail.Left -= 18
                    lblMyMYOBEmail.Width += 20
                    chkStoreCredentialsGlobally.Visible = True
                    txtMyMYOBEmail.Visible = True
                    txtMyMYOBPassword.Visible = True
                    lblMyMYOBPassword.Visible = True
                    lblMyMYOBPassword.Text = StringTable.StringTable.GetMessageText(392546)
                    lblUserId.Text = CStr(LookUpById(392598))
                    lblPassword.Text = StringTable.StringTable.GetMessageText(392636)
                    chkXeroIndividually.Text = CStr(LookUpById(392674))
                    chkXeroIndividually.Visible = True
                    chkXeroIndividually.Checked = mMappings.MYOB.CreateXeroEntriesIndividually
                Case enmPayrollFormat.HR3
                    ' HR3 replaces the user id and password fields with the MyMYOB pair, under HR3
                    ' captions, and retitles the IP group. That group is made visible for HR3
                    ' further down.
                    GetMyobIpGroup(Me).Text = StringTable.StringTable.GetMessageText(393034)
                    lblMyMYOBEmail.Text = StringTable.StringTable.GetMessageText(393086)
                    lblMyMYOBPassword.Text = CStr(LookUpById(393116))
                    lblUserId.Visible = False
                    lblPassword.Visible = False
                    txtUserID.Visible = False
                    txtPassword.Visible = False
                    txtMyMYOBEmail.Visible = True
                    txtMyMYOBPassword.Visible = True
                    lblMyMYOBEmail.Visible = True
                    lblMyMYOBPassword.Visible = True
                    chkStoreCredentialsGlobally.Visible = True
                    chkXeroIndividually.Text = CStr(LookUpById(393146))
                    chkXeroIndividually.Visible = True
                    chkXeroIndividually.Checked = mMappings.MYOB.CreateXeroEntriesIndividually
                ' This uses the same label ids as RECKON_HOSTED, but through GetMessageText. It
                ' hides the MyMYOB fields that RECKON_HOSTED shows.
                Case enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    lblMyMYOBEmail.Visible = False
                    chkStoreCredentialsGlobally.Visible = True
                    txtMyMYOBEmail.Visible = False
                    txtMyMYOBPassword.Visible = False
                    lblMyMYOBPassword.Visible = False
                    lblUserId.Text = StringTable.StringTable.GetMessageText(392598)
                    lblPassword.Text = StringTable.StringTable.GetMessageText(392636)
                    chkXeroIndividually.Text = StringTable.StringTable.GetMessageText(392674)
                    chkXeroIndividually.Visible = True
                    chkXeroIndividually.Checked = mMappings.MYOB.CreateXeroEntriesIndividually
                ' SAASU keeps only the user id field and hides every password and MyMYOB control,
                ' along with the store-globally option.
                Case enmPayrollFormat.SAASU
                    lblUserId.Visible = True
                    lblPassword.Visible = False
                    txtUserID.Visible = True
                    txtPassword.Visible = False
                    txtMyMYOBEmail.Visible = False
                    txtMyMYOBPassword.Visible = False
                    lblMyMYOBEmail.Visible = False
                    lblMyMYOBPassword.Visible = False
                    chkStoreCredentialsGlobally.Visible = False
                Case enmPayrollFormat.VIEWPOINT
                    ' Only the label tops are saved and swapped here. The text boxes keep their
                    ' positions, so the labels move to sit beside the other pair of boxes.
                    iUserIdLabelTop = lblUserId.Top
                    iPasswordLabelTop = lblPassword.Top
                    lblUserId.Text = CStr(LookUpById(380528))
                    lblPassword.Text = CStr(LookUpById(393228))
                    lblPassword.Left += 3
                    lblMyMYOBEmail.Text = StringTable.StringTable.GetMessageText(393260)
                    lblMyMYOBEmail.AutoSize = True
                    lblMyMYOBEmail.Left -= 8
                    lblMyMYOBPassword.Text = StringTable.StringTable.GetMessageText(392994)
                    lblMyMYOBPassword.Left -= 4
                    ' Both settings must be cleared. A PasswordChar of ControlChars.NullChar means no mask, but
                    ' UseSystemPasswordChar would still mask the text if left on. Afterwards this
                    ' field shows what is typed.
                    txtMyMYOBPassword.PasswordChar = ControlChars.NullChar
                    txtMyMYOBPassword.UseSystemPasswordChar = False
                    txtMyMYOBPassword.Visible = True
                    lblUserId.Top = lblMyMYOBEmail.Top
                    lblMyMYOBEmail.Top = iUserIdLabelTop
                    lblPassword.Top = lblMyMYOBPassword.Top
                    lblMyMYOBPassword.Top = iPasswordLabelTop
                    lblMyMYOBEmail.Visible = True
                    txtMyMYOBEmail.Visible = True
                    lblMyMYOBPassword.Visible = True
            End Select

            ' MYOB_ADVANCED_API is in the credentials list but has no case above. This block fills
            ' the timesheet status combo with four entries but selects none of them.
            If PayrollFormat = enmPayrollFormat.MYOB_ADVANCED_API Then
                lblTimesheetStatus.Text = StringTable.StringTable.GetMessageText(393300)
                cbTimesheetStatus.Items.Clear()
                cbTimesheetStatus.Items.Add(LookUpById(393326))
                cbTimesheetStatus.Items.Add(StringTable.StringTable.GetMessageText(156184))
                cbTimesheetStatus.Items.Add(LookUpById(156204))
                cbTimesheetStatus.Items.Add(LookUpById(156234))
                chkXeroIndividually.Text = StringTable.StringTable.GetMessageText(393354)
                chkXeroIndividually.Visible = True
                chkXeroIndividually.Checked = mMappings.MYOB.CreateXeroEntriesIndividually
            End If

            ' The job type list is cleared for every format, and only three branches refill it
            ' with two items. For those, CInt(JobMapping) must be 0 or 1, or -1 for no selection.
            ' Any other value makes the SelectedIndex setter throw.
            cboJobType.Items.Clear()
            Select Case PayrollFormat
                Case enmPayrollFormat.KEYPAY, enmPayrollFormat.KEYPAY_TIMES
                    chkPrompt.Text = CStr(LookUpById(393886))
                Case enmPayrollFormat.RECKON_ONE
                    ' chkXeroManual is already hidden for RECKON_ONE, so only the prompt check
                    ' really changes here.
                    chkPrompt.Visible = False
                    chkXeroManual.Visible = False
                Case enmPayrollFormat.QUICKBOOKS
                    chkPrompt.Text = CStr(LookUpById(393438))
                    chkPrompt.Visible = True
                Case enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    chkPrompt.Text = StringTable.StringTable.GetMessageText(393438)
                    chkPrompt.Visible = True
                    chkXeroManual.Visible = False
                    cboJobType.Items.Add(StringTable.StringTable.GetMessageText(393498))
                    cboJobType.Items.Add(StringTable.StringTable.GetMessageText(393594))
                    cboJobType.SelectedIndex = CInt(mMappings.MYOB.JobMapping)
                Case enmPayrollFormat.MYOB_ADVANCED_API
                    cboJobType.Items.Add(LookUpById(393690))
                    cboJobType.Items.Add(LookUpById(393788))
                    cboJobType.SelectedIndex = CInt(mMappings.MYOB.JobMapping)
                Case enmPayrollFormat.VIEWPOINT
                    chkPrompt.Visible = False
                    chkXeroManual.Visible = False
                    cboJobType.Visible = True
                    cboJobType.Items.Add(LookUpById(393964))
                    cboJobType.Items.Add(LookUpById(394048))
                    cboJobType.SelectedIndex = CInt(mMappings.MYOB.JobMapping)
            End Select

            ' The saved prompt choice is loaded for every format that shows credentials, even
            ' where chkPrompt was just hidden.
            chkPrompt.Checked = mMappings.MYOB.PromptCred
        End If

        ' The IP group is shown for cloud use or HR3, and never hidden in this constructor.
        If _comodMain.UsingMYOBCloud(mRunningParallel) OrElse mPayrollFormat = enmPayrollFormat.HR3 Then
            GetMyobIpGroup(Me).Visible = True
        End If

        ' The mappings button is shown by default and hidden only for the two formats listed.
        btnMappings.Visible = True
        Select Case mPayrollFormat
            Case enmPayrollFormat.MICROSOFT_NAV, enmPayrollFormat.SAASU
                btnMappings.Visible = False
        End Select

        ' The column order button is hidden by default and shown only for the two formats listed.
        GetTimesheetColOrderButton(Me).Visible = False
        If mPayrollFormat = enmPayrollFormat.MICROSOFT_NAV OrElse mPayrollFormat = enmPayrollFormat.MICROPAY_DRALATOR Then
            GetTimesheetColOrderButton(Me).Visible = True
        End If

        ' The title is the display name chosen above plus a fixed suffix. Formats no case matched
        ' use the default caption set at the start.
        Me.Text = msPayFormat & CStr(LookUpById(394132))
    End Sub
End Class
End Namespace
