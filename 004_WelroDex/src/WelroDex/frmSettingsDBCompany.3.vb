' Sets up the company-database settings dialog for one payroll format. Initialise first saves the
' session flag, payroll format, mappings and server-edition flag in fields. A Select Case on the
' format then shows or hides panels, labels and buttons, sets the caption and sometimes the file
' filter, and fills the location, company-number and cloud-file controls from the arguments. After
' that, a second pass reads _payrollFormat and the session helpers to decide whether the
' job-number grouping checkbox is shown, what it says and whether it starts checked. The
' Xero-style branch of that pass relies on _authIdValue, which the switch fills from Store for
' only some formats.
Namespace WelroDex
Partial Public Class frmSettingsDBCompany
    Inherits Form

    ''' <summary>
    ''' FileName and JobNumber mean different things per format. FileName may be a file path, a
    ''' cloud file Id or name, a tenant ID or a company code. JobNumber may be a database name, a
    ''' company number, a tenant ID or the grouping value. Store is shown in lblStore and, for some
    ''' formats, becomes the auth id. MYOBCloudDBList is read only by the MYOB_CLOUD,
    ''' MYOB_WEB_AUTH_ONCE, KEYPAY, KEYPAY_TIMES and RECKON_ONE cases.
    ''' </summary>
    Protected Sub Initialise(ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat,
               ByVal Mappings As clGlobalSettings.MyobSettings, ByVal Store As String, ByVal FileName As String, ByVal JobNumber As String, ByVal URL As String,
               ByVal authStoreID As String, ByVal authSecret As String, ByVal ReckonLinkedText As String,
               ByVal MYOBCloudDBList As List(Of MYOB._CompanyFileList.Item), ByVal UsingServerEdition As Boolean,
               ByVal SiteName As String)
        ' SiteName is kept in _companyUrlValue so the MYOB_ADVANCED_API case can pass it to
        ' GetMYOBAdvancedToken below.
        _companyUrlValue = SiteName

        ' The same RunningParallel value is stored here and also passed straight to UsingXero and
        ' UsingMYOBCloud later, so the field and those calls always agree within one Initialise
        ' call.
        IsCloudSession = RunningParallel
        _payrollFormat = PayrollFormat
        MYOB = Mappings
        ' UseCloudFile decides below whether a cloud file is matched by its Id or by its Name.
        UseCloudFile = UsingServerEdition


        ' The tracking-category combo depends only on the session type, not the format, so it is
        ' set once before the switch, and no case changes it.
        Me.cbTrackingCats.Visible = _comodMain.UsingXero(IsCloudSession)
        ' Each case touches only the controls it needs, and every other control keeps its designer
        ' default. When adding or editing a case, check which panels and labels the designer
        ' leaves visible.
        Select Case PayrollFormat
            Case modEnums.enmPayrollFormat.MYOB
                ' OpenFileDialog filters use "description|pattern" pairs. Only the MYOB,
                ' QUICKBOOKS and ATTACHE cases set a filter; every other format keeps the
                ' designer's filter.
                Me.ofdFile.Filter = "(*.MYO)|*.MYO"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.lblTitle.Visible = False
            Case modEnums.enmPayrollFormat.MYOB_CLOUD, modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                Me.pnlMYOBCloud.Visible = True
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                ' Count is read directly, so the list must not be Nothing for these formats. An
                ' empty list leaves the combo empty with nothing selected.
                For i As Integer = 0 To MYOBCloudDBList.Count - 1
                    ' Items.Add returns the index where the item landed, which is then used as the
                    ' selection index. These cases add the whole item object, while the KEYPAY and
                    ' RECKON_ONE cases add only the Name string.
                    Dim x As Integer = Me.cboCloudFile.Items.Add(MYOBCloudDBList(i))
                    ' With the server edition, FileName holds the file's Id, compared through
                    ' ToString; otherwise it holds the file's Name. Each match overwrites
                    ' SelectedIndex, so the last match wins: names [A, B, A] with FileName "A"
                    ' select index 2.
                    If UseCloudFile Then
                        If MYOBCloudDBList.Item(i).Id.ToString = FileName Then
                            Me.cboCloudFile.SelectedIndex = x
                        End If
                    Else
                        If MYOBCloudDBList.Item(i).Name = FileName Then
                            Me.cboCloudFile.SelectedIndex = x
                        End If
                    End If
                Next
            Case modEnums.enmPayrollFormat.KEYPAY, modEnums.enmPayrollFormat.KEYPAY_TIMES
                Me.Text = "KeyPPay DB Connection"
                Me.pnlMYOBCloud.Visible = True
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                For i As Integer = 0 To MYOBCloudDBList.Count - 1
                    ' Only the Name string goes into the combo, so for these formats the combo's
                    ' items are strings rather than list items, and selection matches on Name
                    ' alone.
                    Dim x As Integer = Me.cboCloudFile.Items.Add(MYOBCloudDBList.Item(i).Name)
                    If MYOBCloudDBList.Item(i).Name = FileName Then
                        Me.cboCloudFile.SelectedIndex = x
                    End If
                Next
            Case modEnums.enmPayrollFormat.RECKON_ONE
                Me.Text = "Reckon One DB Connection"
                Me.pnlMYOBCloud.Visible = True
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                For i As Integer = 0 To MYOBCloudDBList.Count - 1
                    ' Same name-only fill and last-match selection as the KEYPAY case.
                    Dim x As Integer = Me.cboCloudFile.Items.Add(MYOBCloudDBList.Item(i).Name)
                    If MYOBCloudDBList.Item(i).Name = FileName Then
                        Me.cboCloudFile.SelectedIndex = x
                    End If
                Next
            Case modEnums.enmPayrollFormat.HR3
                Me.Text = "TaldeTec DB Connection"
                ' HR3 reuses the TaldeTec panel. The database name comes from JobNumber and the
                ' file path from FileName.
                Me.pnlTaldeTec.Visible = True
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.pnlFileLocation.Visible = True
                Me.lblTitle.Visible = True
                Me.lblTitle.AutoSize = True
                ' The shift is relative to the label's current position, so it assumes the
                ' designer layout and a single Initialise call on this form instance.
                Me.lblTitle.Left -= 5
                Me.lblTitle.Text = "TaldeTec File"
                Me.lblTaldetecCoNo.Visible = True
                Me.txtTaldetecCoNo.Visible = True
                Me.lblTaldetecCoNo.Text = "TaldeTec DB"
                ' These three lines line up the database row under the title label and the
                ' location box.
                Me.lblTaldetecCoNo.Left = Me.lblTitle.Left
                Me.txtTaldetecCoNo.Width = Me.txtLocation.Width
                Me.txtTaldetecCoNo.Left = Me.txtLocation.Left
                Me.txtTaldetecCoNo.Text = JobNumber
                Me.txtLocation.Text = FileName
            Case modEnums.enmPayrollFormat.QUICKBOOKS
                Me.Text = "QuickBooks CSV File"
                Me.ofdFile.Filter = "CSV File | *.CSV"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.lblTitle.Visible = False
            Case modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                Me.Text = "QuickBooks CSV File"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.btnCoFile.Visible = False
                Me.lblTitle.Visible = True
                Me.lblTitle.AutoSize = True
                Me.lblTitle.Left -= 5
                ' The caller supplies the title text, so this label reflects whatever link state
                ' the caller has worked out.
                Me.lblTitle.Text = ReckonLinkedText
            Case modEnums.enmPayrollFormat.PRECEDA
                Me.Text = "Connect"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.btnCoFile.Visible = False
                Me.lblTitle.Visible = True
                Me.lblTitle.AutoSize = True
                Me.lblTitle.Text = "Connect File"
                ' AutoSize is on and Text is set first, so Width already fits the new text, and
                ' the label ends 5 pixels left of the box. For example, txtLocation.Left 120 and
                ' width 70 give Left 45. Reading Width before setting Text would measure the old
                ' caption.
                Me.lblTitle.Left = Me.txtLocation.Left - Me.lblTitle.Width - 5
                Me.pnlTaldeTec.Visible = True
                Me.lblTaldetecCoNo.Visible = True
                Me.txtTaldetecCoNo.Visible = True
                Me.lblTaldetecCoNo.Text = "Connect CoNo"
                Me.txtTaldetecCoNo.Text = JobNumber
            Case modEnums.enmPayrollFormat.ATTACHE
                Me.Text = "Attache"
                Me.ofdFile.Filter = "(*.ATD)|*.ATD"
                Me.pnlFileLocation.Visible = True
                Me.lblTitle.Visible = False
                Me.lblCoFile.Visible = True
                ' The location box is hidden, so the path is shown only through lblCoFile, whose
                ' text is set from FileName after the switch.
                Me.txtLocation.Visible = False
            Case modEnums.enmPayrollFormat.ATTACHE_BI
                Me.pnlFileLocation.Visible = True
                Me.Text = "Connect to Attache Database"
                Me.btnCoFile.Visible = True
                Me.lblCoFile.Visible = True
                Me.txtLocation.Visible = False
                Me.lblTitle.Visible = False
            Case modEnums.enmPayrollFormat.XERO_API
                Me.pnlFileLocation.Visible = True
                Me.Text = "Xero"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.chkJobNumber.Text = "Use Tracking Categories to group transactions"
                Me.txtJobNumber.Visible = False
                Me.lblTitle.Text = "Tenant ID"
                Me.txtLocation.Text = FileName
                ' For Xero the tenant goes in the location box. Store becomes the auth id used by
                ' LoadTrackingCategories below, and JobNumber is kept in _fileNameValue.
                _authIdValue = Store
                DefaultFileName = FileName
                _fileNameValue = JobNumber

            Case modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE
                Me.pnlFileLocation.Visible = True
                Me.Text = "Xero"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.chkJobNumber.Text = "Use Tracking Categories to group transactions"
                Me.txtJobNumber.Visible = False
                Me.lblTitle.Text = "Tenant ID"
                Me.txtLocation.Visible = False
                Me.btnXeroSingleAuth.Visible = True
                ' In VB a Nothing string equals "", so a missing or empty FileName both show the
                ' prior _jobNumberValue text. Any other value shows _xeroUnlinkText.
                Me.btnXeroSingleAuth.Text = If(FileName = "", _jobNumberValue, _xeroUnlinkText)
                _authIdValue = Store
                DefaultFileName = FileName
                _fileNameValue = JobNumber

            Case modEnums.enmPayrollFormat.RECKON
                Me.pnlFileLocation.Visible = True
                Me.Text = "Reckon CSV File"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.lblTitle.Text = "Reckon File"
                Me.txtLocation.Text = FileName
            Case modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE
                Me.Text = "Connect to Attache Database"
                Me.pnlFileLocation.Visible = True
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.lblTitle.Text = "Attache File"
                Me.txtLocation.Text = FileName
            Case modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING
                Me.pnlTaldeTec.Visible = True
                Me.pnlFileLocation.Visible = True
                Me.Text = "Connect to TaldeTec GCC Database"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                ' This format swaps the usual roles: FileName goes to the company-number box, and
                ' JobNumber goes to the location box captioned "Co No".
                Me.txtTaldetecCoNo.Text = FileName
                Me.lblTitle.Text = "Co No"
                Me.txtLocation.Text = JobNumber
                Me.lblTaldetecCoNo.Visible = True
                Me.txtTaldetecCoNo.Visible = True
            Case modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                Me.pnlFileLocation.Visible = True
                Me.pnlTaldeTec.Visible = True
                Me.Text = "Connect to Employment Innovations Database"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.txtLocation.Visible = True
                Me.lblTitle.Visible = True
                Me.lblTitle.Text = "CO No."
                ' The TaldeTec panel is shown, but its company-number row is hidden, so only the
                ' location row labelled as the company number is used.
                Me.lblTaldetecCoNo.Visible = False
                Me.txtTaldetecCoNo.Visible = False
                Me.txtLocation.Text = FileName
            Case modEnums.enmPayrollFormat.ROCKFAST
                Me.pnlFileLocation.Visible = True
                Me.pnlTaldeTec.Visible = True
                Me.Text = "Connect to Rockfast Payroll"
                Me.btnCoFile.Visible = True
                Me.lblCoFile.Visible = True
                Me.txtLocation.Visible = False
                Me.lblTitle.Visible = False
                Me.lblTaldetecCoNo.Visible = True
                Me.txtTaldetecCoNo.Visible = True
                Me.lblTaldetecCoNo.Text = "Tenant ID"
                ' Rockfast keeps its tenant in JobNumber, and the file path appears through
                ' lblCoFile.
                Me.txtTaldetecCoNo.Text = JobNumber
            Case modEnums.enmPayrollFormat.ADP_PAYFORCE
                Me.pnlFileLocation.Visible = True
                Me.Text = "Connect to ADP Payforce"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.lblTitle.Text = "Unit Code"
                ' MaxLength limits only what the user types. Text assigned in code is not cut, so
                ' a FileName longer than 5 characters still shows in full until edited.
                Me.txtLocation.MaxLength = 5
                Me.txtLocation.Text = FileName
            Case modEnums.enmPayrollFormat.E_PAYDAY_CSV
                Me.Text = "E-Payday CSV File"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.lblTitle.Visible = False
            Case modEnums.enmPayrollFormat.PAYTEK
                Me.Text = "Payteck CSV File"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.lblTitle.Visible = False
            Case modEnums.enmPayrollFormat.FLAREHR
                Me.Text = "Flare HR CSV File"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.lblTitle.Visible = False
                Me.btnCoFile.Visible = False
            Case modEnums.enmPayrollFormat.SAPPHIRE_ONE
                Me.Text = "Sapphire One ZIP File"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.lblTitle.Visible = False
            Case modEnums.enmPayrollFormat.MYOB_EXO
                Me.pnlFileLocation.Visible = True
                Me.Text = "Export for MYOB ExO"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.lblTitle.Text = "Unit Code"
                Me.txtLocation.MaxLength = 5
                Me.txtLocation.Text = FileName

            Case modEnums.enmPayrollFormat.MYOB_TEXT_FILE
                Me.pnlFileLocation.Visible = True
                Me.lblTitle.Visible = False
                Me.Text = "Format to MYOB Text File"
                Me.btnCoFile.Visible = True
                Me.lblCoFile.Visible = False
                Me.txtLocation.Visible = True
                Me.txtLocation.Text = FileName
                Me.lblTitle.Text = "Textfile"
            Case modEnums.enmPayrollFormat.RECKON_IIF_FILE
                Me.pnlFileLocation.Visible = True
                Me.Text = "Reckon CSV File"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.lblTitle.Text = "Reckon File"
                Me.txtLocation.Text = FileName
            Case modEnums.enmPayrollFormat.DATAPAY
                Me.pnlFileLocation.Visible = True
                Me.Text = "Format to Datapay File"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.lblTitle.Text = "Company Code"
                Me.txtLocation.Text = FileName
                ' MaxLength is set after Text here. As above, it restricts only later typing, not
                ' the value loaded from FileName.
                Me.txtLocation.MaxLength = 4
            Case modEnums.enmPayrollFormat.PAYS_ONLINE
                Me.pnlFileLocation.Visible = True
                Me.Text = "Pays Online"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.lblTitle.Text = "Reckon File"
                Me.txtLocation.Text = FileName
            Case modEnums.enmPayrollFormat.SYMPAC
                Me.pnlFileLocation.Visible = True
                Me.Text = "Sympac"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.lblTitle.Text = "Reckon File"
                Me.txtLocation.Text = FileName
            Case modEnums.enmPayrollFormat.ASCENDER
                Me.Text = "Ascender"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.lblTitle.Visible = False
                Me.btnCoFile.Visible = False
            Case modEnums.enmPayrollFormat.INFINET_CLOUD
                Me.Text = "Infinet Cloud"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.lblTitle.Visible = True
                Me.btnCoFile.Visible = False
                Me.lblTitle.Text = "Reckon File"
            Case modEnums.enmPayrollFormat.PAY_PACK
                Me.Text = "PayPack"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.lblTitle.Visible = True
                Me.btnCoFile.Visible = False
                Me.lblTitle.Text = "Reckon File"
            Case modEnums.enmPayrollFormat.NORVOTOR
                Me.Text = "Norvotor"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.lblTitle.Visible = True
                Me.btnCoFile.Visible = False
                Me.lblTitle.Text = "Reckon File"
            Case modEnums.enmPayrollFormat.MICROPAY_DRALATOR
                Me.Text = "Micropay, Meridian, Stepping Stones"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.lblTitle.Visible = True
                Me.btnCoFile.Visible = False
                Me.lblTitle.Text = "Export Format"
            Case modEnums.enmPayrollFormat.MYOB_ADVANCED_CSV
                Me.pnlFileLocation.Visible = True
                Me.Text = "Export for MYOB Advanced"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.lblTitle.Text = "Unit Code"
                Me.txtLocation.Text = FileName
            Case modEnums.enmPayrollFormat.E_PAYROLL_CSV
                Me.Text = "E-Payroll CSV File"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.lblTitle.Visible = False
            Case modEnums.enmPayrollFormat.CLOCK_ON
                Me.Text = "Clock On"
                Me.pnlFileLocation.Visible = True
                Me.lblTitle.Text = "Clock On Pay Code"
                ' The label's width is read at this point, before any AutoSize change in this
                ' case, so the gap to the box depends on the designer sizing of the label.
                Me.lblTitle.Left = Me.txtLocation.Left - Me.lblTitle.Width - 2
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.txtLocation.Text = FileName
            Case modEnums.enmPayrollFormat.COMPANION_SOFTWARE
                Me.pnlFileLocation.Visible = False
                Me.Text = "Companion"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                ' The file panel is hidden. The grouping text box is shown because the grouping
                ' pass below uses it for page allocations.
                Me.txtJobNumber.Visible = True
                _authIdValue = Store
                _fileNameValue = JobNumber

            Case modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV
                Me.Text = "Crystal"
                Me.pnlFileLocation.Visible = True
                Me.btnCoFile.Visible = True
                Me.lblCoFile.Visible = True
                ' A later line sets lblCoFile.Text to FileName again, so this value stays the
                ' same.
                Me.lblCoFile.Text = FileName
                Me.txtLocation.Visible = False
                Me.lblTitle.Visible = False
            Case modEnums.enmPayrollFormat.PAY_SAUCE_CSV
                Me.Text = "Pay Sauce"
                Me.pnlFileLocation.Visible = True
                Me.btnCoFile.Visible = True
                Me.lblCoFile.Visible = True
                Me.lblCoFile.Text = FileName
                Me.txtLocation.Visible = False
                Me.lblTitle.Visible = False
            Case modEnums.enmPayrollFormat.IPAYROLL
                Me.pnlFileLocation.Visible = True
                Me.Text = "iPayroll"
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.chkJobNumber.Text = "Use Cost Centers to group transactions"
                Me.txtJobNumber.Visible = False
                Me.lblTitle.Text = "Tenant ID"
                Me.txtLocation.Text = FileName
                _authIdValue = Store
                DefaultFileName = FileName
                _fileNameValue = JobNumber
                ' The location button appears only at a payroll bureau. DefaultFileName was just
                ' set to FileName, so the suffix is the same value the condition tests: FileName
                ' "T1" gives "Change Location: T1".
                Me.btnXeroSingleAuth.Visible = _comodFiles.GarviDex.ThisLocationIsPayrollBureau
                Me.btnXeroSingleAuth.Text = If(FileName = "", "Add Location: " & DefaultFileName, "Change Location: " & DefaultFileName)
                Me.btnXeroSingleAuth.Top = Me.txtLocation.Bottom + 10
                ' The panel grows to make room for the button placed 10 pixels below the location
                ' box. It grows 60 pixels while a capture is in progress and 30 otherwise.
                Me.pnlFileLocation.Height += If(AppSettings.ControlHelpers.CaptureInProgress, 60, 30)

            Case modEnums.enmPayrollFormat.MYOB_ADVANCED_API
                Me.Text = "Export for MYOB Advanced"
                Me.lblTitle.Visible = True
                Me.txtLocation.Visible = True
                Me.btnCoFile.Visible = False
                Me.lblTitle.Text = "Tenant ID"
                Me.lblTitle.Left -= 4
                Me.txtLocation.Text = FileName
                Me.pnlMYOBCloud.Visible = False
                Me.pnlTaldeTec.Visible = False
                Me.pnlFileLocation.Visible = True
                Me.pnlMYOBAdvanced.Visible = True
                Me.lblStore.Visible = False
                Me.lblTaldetecCoNo.Visible = False
                Me.lblCoFile.Visible = False
                Me.lblCompanyURL.Visible = True
                Me.txtCompanyURL.Visible = True
                ' The location panel takes the MYOB Advanced panel's position and width, and the
                ' tenant box is lined up with the URL box, 5 pixels narrower.
                Me.pnlFileLocation.Left = Me.pnlMYOBAdvanced.Left
                Me.pnlFileLocation.Width = Me.pnlMYOBAdvanced.Width
                Me.txtLocation.Left = Me.txtCompanyURL.Left
                Me.txtLocation.Width = Me.txtCompanyURL.Width - 5
                Me.txtCompanyURL.Text = URL
                Me.lblAuthStoreID.Visible = True
                Me.txtAuthStoreID.Visible = True
                Me.txtAuthStoreID.Text = authStoreID
                Me.lblAuthSecret.Visible = True
                Me.txtAuthSecret.Visible = True
                Me.txtAuthSecret.Text = authSecret
                Dim tokenText As String = ""
                ' A token is requested only when URL, store id and secret are all filled in.
                ' Otherwise tokenText stays empty, and the button offers to authorise.
                If Me.txtCompanyURL.Text <> "" AndAlso Me.txtAuthStoreID.Text <> "" AndAlso Me.txtAuthSecret.Text <> "" Then
                    OAuthUtilsv2_0.modAPIOAuthv2_0.GetMYOBAdvancedToken(Me, _companyUrlValue, Me.txtCompanyURL.Text, Me.txtAuthStoreID.Text, Me.txtAuthSecret.Text, False, "", tokenText, True, False)
                End If
                ' The button text depends only on whether tokenText came back non-empty after the
                ' token call.
                Me.btnXeroSingleAuth.Text = If(tokenText = "", "Authorise to Access Data File", "Change Data File Access")
                Me.btnXeroSingleAuth.Visible = True
                ' The button moves from its panel to the form, so Top is now in form coordinates.
                ' A panel Bottom of 200 and a button Height of 23 give Top 213.
                Me.btnXeroSingleAuth.Parent = Me
                Me.btnXeroSingleAuth.Top = Me.pnlMYOBAdvanced.Bottom + Me.btnXeroSingleAuth.Height - 10
            Case modEnums.enmPayrollFormat.SAASU
                Me.Text = "To Saasu"
                Me.txtLocation.Text = FileName
                Me.pnlFileLocation.Visible = True
                Me.lblCoFile.Visible = False
                Me.lblTitle.Text = "Clock ID"
                Me.lblTitle.Visible = True
                Me.btnCoFile.Visible = False
            Case modEnums.enmPayrollFormat.VIEWPOINT
                Me.Text = "Viewpoint"
                Me.pnlMYOBAdvanced.Visible = True
                Me.pnlFileLocation.Visible = False
                Me.lblCompanyURL.Text = "Namespace URL"
                Me.lblAuthStoreID.Text = "Username"
                Me.lblAuthSecret.Text = "Password"
                Me.txtCompanyURL.Text = URL
                ' The MYOB Advanced panel is reused for Viewpoint, with relabelled fields. The
                ' password box is masked.
                Me.txtAuthSecret.PasswordChar = "*"c
                Me.txtAuthStoreID.Text = authStoreID
                Me.txtAuthSecret.Text = authSecret
                ' Each text box gets 85 pixels narrower and moves 85 right, so its right edge
                ' stays put. With lblAuthSecret.Left at 40, the URL label ends at 10, the username
                ' label at 123 (it reads lblAuthSecret.Left before that label moves) and the
                ' password label at 125.
                If Not AppSettings.ControlHelpers.CaptureInProgress Then
                    Me.lblAuthStoreID.Left = Me.lblAuthSecret.Left - 2
                    Me.lblCompanyURL.Left = Me.lblAuthSecret.Left
                    Me.lblCompanyURL.Left -= 30
                    Me.lblAuthStoreID.Left -= 30
                    Me.txtCompanyURL.Width -= 85
                    Me.txtCompanyURL.Left += 85
                    Me.lblAuthStoreID.Left += 115
                    Me.txtAuthStoreID.Width -= 85
                    Me.txtAuthStoreID.Left += 85
                    Me.lblAuthSecret.Left += 85
                    Me.txtAuthSecret.Width -= 85
                    Me.txtAuthSecret.Left += 85
                End If
                Me.pnlTaldeTec.Visible = False

            ' Any format not listed falls here and gets a plain location-box layout filled from
            ' FileName.
            Case Else
                Me.Text = "Micropay, Meridian, Stepping Stones"
                Me.pnlFileLocation.Visible = True
                Me.btnCoFile.Visible = False
                Me.lblCoFile.Visible = False
                Me.txtLocation.Text = FileName
        End Select

        ' These two labels are set for every format after the switch, so lblCoFile shows FileName
        ' even where a case hid it or set it earlier.
        Me.lblStore.Text = Store
        Me.lblCoFile.Text = FileName
        ' The grouping checks are tried in order, and the first one that matches wins. This first
        ' branch keeps the designer's checkbox caption. A non-empty JobNumber pre-checks the box
        ' and fills the grouping text box.
        If _payrollFormat = enmPayrollFormat.MYOB OrElse _comodMain.UsingMYOBCloud(RunningParallel) OrElse _payrollFormat = enmPayrollFormat.MYOB_TEXT_FILE Then
            Me.chkJobNumber.Visible = True
            If JobNumber <> "" Then
                Me.chkJobNumber.Checked = True
                Me.txtJobNumber.Text = JobNumber
            End If
        ElseIf _payrollFormat = enmPayrollFormat.ATTACHE OrElse _payrollFormat = enmPayrollFormat.ATTACHE_BI Then
            Me.chkJobNumber.Visible = True
            Me.chkJobNumber.Text = "Use Job Number to group transactions"
            If JobNumber <> "" Then
                Me.chkJobNumber.Checked = True
                Me.txtJobNumber.Text = JobNumber
            End If
        ElseIf _payrollFormat = enmPayrollFormat.QUICKBOOKS OrElse _payrollFormat = enmPayrollFormat.RECKON_HOSTED OrElse _payrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE OrElse _payrollFormat = enmPayrollFormat.RECKON_IIF_FILE Then
            Me.chkJobNumber.Visible = True
            Me.chkJobNumber.Text = "Use Class to group transactions"
            If JobNumber <> "" Then
                Me.chkJobNumber.Checked = True
                Me.txtJobNumber.Text = JobNumber
            End If
        ElseIf _payrollFormat = enmPayrollFormat.COMPANION_SOFTWARE Then
            Me.chkJobNumber.Visible = True
            Me.chkJobNumber.Text = "Use Page Allocations to group transactions"
            If JobNumber <> "" Then
                Me.chkJobNumber.Checked = True
                Me.txtJobNumber.Text = JobNumber
            End If
        ElseIf _comodMain.UsingXero(RunningParallel) Then
            Me.chkJobNumber.Visible = True
            If JobNumber <> "" Then
                Me.chkJobNumber.Checked = True
                If FileName <> "" Then
                    LoadTrackingCategories(_authIdValue)
                End If
                ' Any exception from selecting the category is discarded. The box stays checked
                ' and the form still opens, with the combo left on whatever it showed.
                Try
                    Me.cbTrackingCats.SelectedItem = JobNumber
                Catch ex As Exception
                End Try
            End If
        Else
            ' Every other format hides the grouping option, including any caption a case gave it.
            Me.chkJobNumber.Visible = False
        End If
    End Sub
End Class
End Namespace
