' Builds the local setup wizard form and decides, once, which of its submission and export groups
' are shown. The constructor first sets state defaults and may move the start page to 2 for the
' submit screen. It then calls SetupWizardPages and applies the taskbar flag. Next it sets group
' visibility from _comodFiles.GarviDex: one flag hides whole groups, otherwise three Select Case
' blocks on PayrollFormat run in order and later ones can undo earlier ones. Finally it disables
' password controls when no user index is logged in.
Namespace ElraVia
Partial Public Class frmLocalSetupWizard
    Inherits Form


    ''' <summary>
    ''' ShowInTaskBar is applied to the form property after setup. ShowSubmitScreen picks the start
    ''' page and the submit-button state. All visibility work happens here, so a format change after
    ''' construction is not reflected until a new form is built.
    ''' </summary>
    Sub New(ShowInTaskBar As Boolean, Optional ByVal ShowSubmitScreen As Boolean = False)

        ' The form starts in the cancelled state, and nothing in this constructor clears it.
        Me.Cancelled = True
        ' Default start page, set before InitializeComponent; it may be replaced by 2 just below.
        Me.nWizardPage = 1
        cLoword = -1
        nCountdownSeconds = 75

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        If ShowSubmitScreen = True Then     'SHOWN
            ' This overrides the nWizardPage of 1 set above, but only when the submit screen is
            ' requested.
            Me.nWizardPage = 2
            ' Only the submit-screen path enables this button and replaces the Next caption;
            ' otherwise both keep the state they had after InitializeComponent.
            btnSubmitNow.Enabled = True
            btnNext.Text = ""
        End If

        ' SetupWizardPages runs after nWizardPage and the submit buttons have their final values, so
        ' whatever it reads from them already reflects ShowSubmitScreen.
        SetupWizardPages()

        ' VB names are case-insensitive, so the parameter ShowInTaskBar hides the form property
        ' inside this Sub. The Me. qualifier is what reaches the property, and without it the line
        ' would assign the parameter to itself.
        Me.ShowInTaskbar = ShowInTaskBar

        ' With this flag set, only the database, export-folder and payroll groups are hidden.
        ' grpEmail, grpSubmitToFile, grpSubmitToHeadOffice and the file-option controls are left
        ' as they were after InitializeComponent.
        If _comodFiles.GarviDex.CentralisedPayrollBureau = True Then
            grpSubmitToDB.Visible = False
            grpExportToFolder.Visible = False
            grpSubmitToPayroll.Visible = False
        Else

            ' Shows grpEmail for these 13 formats and leaves grpSubmitToDB untouched for them. Any
            ' other format hides grpSubmitToDB, and grpEmail is never hidden here. The third
            ' Select Case below can show grpSubmitToDB again, as it does for FLAREHR and
            ' SMOOTHPAY.
            Select Case _comodFiles.GarviDex.PayrollFormat
                Case modEnums.enmPayrollFormat.WAGELINK, _
                        modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, _
                        modEnums.enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS, _
                        modEnums.enmPayrollFormat.PAYPAC, _
                        modEnums.enmPayrollFormat.ATTACHE, _
                        modEnums.enmPayrollFormat.RECKON, _
                        modEnums.enmPayrollFormat.TALDETEC, _
                        modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING, _
                        modEnums.enmPayrollFormat.MYOB_TEXT_FILE, _
                        modEnums.enmPayrollFormat.DATAPAY, _
                        modEnums.enmPayrollFormat.ATTACHE_BI, _
                        modEnums.enmPayrollFormat.XML, _
                        modEnums.enmPayrollFormat.XML_DEPARTMENTS

                    grpEmail.Visible = True
                Case Else
                    grpSubmitToDB.Visible = False
            End Select

            ' Unlike the first block, this one sets grpSubmitToFile on both branches, so its
            ' visibility depends only on the format. The third block can still change its caption,
            ' but not its visibility.
            Select Case _comodFiles.GarviDex.PayrollFormat
                Case modEnums.enmPayrollFormat.ADP, _
                        modEnums.enmPayrollFormat.WAGELINK, _
                        modEnums.enmPayrollFormat.CSV_FILES, _
                        modEnums.enmPayrollFormat.LANDMARK, _
                        modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, _
                        modEnums.enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS, _
                        modEnums.enmPayrollFormat.PAYPAC, _
                        modEnums.enmPayrollFormat.ATTACHE, _
                        modEnums.enmPayrollFormat.RECKON, _
                        modEnums.enmPayrollFormat.WAGEEASY, _
                        modEnums.enmPayrollFormat.TALDETEC, _
                        modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING, _
                        modEnums.enmPayrollFormat.ADP_PAYFORCE, _
                        modEnums.enmPayrollFormat.RECKON_IIF_FILE, _
                        modEnums.enmPayrollFormat.PAYS_ONLINE, _
                        modEnums.enmPayrollFormat.MYOB_EXO, _
                        modEnums.enmPayrollFormat.DATAPAY, _
                        modEnums.enmPayrollFormat.ATTACHE_BI, _
                        modEnums.enmPayrollFormat.ACCRIVIA, _
                        modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS, _
                        modEnums.enmPayrollFormat.XML, _
                        modEnums.enmPayrollFormat.XML_DEPARTMENTS, _
                        modEnums.enmPayrollFormat.SYMPAC, _
                        modEnums.enmPayrollFormat.SMOOTHPAY, _
                        modEnums.enmPayrollFormat.INFINET_CLOUD, _
                        modEnums.enmPayrollFormat.PAY_PACK, _
                        modEnums.enmPayrollFormat.CLOCK_ON, _
                        modEnums.enmPayrollFormat.NORVOTOR, _
                        modEnums.enmPayrollFormat.ACCENTIS, _
                        modEnums.enmPayrollFormat.PAY_FOCUS, _
                        modEnums.enmPayrollFormat.COMPANION_SOFTWARE, _
                        modEnums.enmPayrollFormat.HR3_TEXT_FILE, _
                        modEnums.enmPayrollFormat.MYOB_IMS, _
                        modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV, _
                        modEnums.enmPayrollFormat.PAY_SAUCE_CSV, _
                        modEnums.enmPayrollFormat.MYOB_ACE, _
                        modEnums.enmPayrollFormat.SMARTLY

                    grpSubmitToFile.Visible = True
                Case Else
                    grpSubmitToFile.Visible = False
            End Select

            ' The panel and the checkbox below use the same six formats in a different order, so
            ' they are always visible together. For example, CSV_FILES shows grpSubmitToFile and
            ' both file-option controls, while ADP shows grpSubmitToFile with the file options
            ' hidden.
            pnlFileOptions.Visible = _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.WAGELINK OrElse _
                                     _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.CSV_FILES OrElse _
                                     _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse _
                                     _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XML OrElse _
                                     _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XML_DEPARTMENTS OrElse _
                                     _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS

            chkFileOptions.Visible = _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.CSV_FILES OrElse _
                                     _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.WAGELINK OrElse _
                                     _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse _
                                     _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XML OrElse _
                                     _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XML_DEPARTMENTS OrElse _
                                     _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS

            ' Per-format adjustments that run last and override the two blocks above. Formats not
            ' listed fall to Case Else and lose grpSubmitToPayroll. FLAREHR, MICROPAY_DRALATOR and
            ' MYOB_ADVANCED_CSV are listed but never set grpSubmitToPayroll, so it keeps its state
            ' from InitializeComponent.
            Select Case _comodFiles.GarviDex.PayrollFormat
                Case modEnums.enmPayrollFormat.MYOB, _
                        modEnums.enmPayrollFormat.MYOB_CLOUD, _
                        modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE, _
                        modEnums.enmPayrollFormat.MYOB_ADVANCED_API
                    grpSubmitToDB.Text = ""
                    grpSubmitToPayroll.Visible = True

                Case modEnums.enmPayrollFormat.QUICKBOOKS, _
                        modEnums.enmPayrollFormat.RECKON_HOSTED, _
                        modEnums.enmPayrollFormat.RECKON_ONE
                    grpSubmitToDB.Text = ""
                    grpSubmitToPayroll.Visible = True

                Case modEnums.enmPayrollFormat.MICROPAY_MERIDIAN
                    grpSubmitToPayroll.Text = ""
                    grpSubmitToPayroll.Visible = True

                Case modEnums.enmPayrollFormat.XERO_API, _
                        modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE
                    grpSubmitToPayroll.Text = ""
                    grpSubmitToPayroll.Visible = True

                ' SYBIZ changes the caption of grpSubmitToFile rather than the export group. It
                ' shows both the export-folder group and its folder panel.
                Case modEnums.enmPayrollFormat.SYBIZ
                    grpSubmitToPayroll.Visible = False
                    grpSubmitToFile.Text = ""
                    grpExportToFolder.Visible = True
                    pnlExportFolder.Visible = True

                ' ROCKFAST shows the export group but hides the folder panel inside it, unlike
                ' SYBIZ and DATAPAY.
                Case modEnums.enmPayrollFormat.ROCKFAST
                    grpSubmitToPayroll.Visible = False
                    grpExportToFolder.Text = ""
                    grpExportToFolder.Visible = True
                    pnlExportFolder.Visible = False

                Case modEnums.enmPayrollFormat.MYOB_TEXT_FILE
                    grpSubmitToPayroll.Text = ""
                    grpSubmitToPayroll.Visible = True

                ' DATAPAY is also in both earlier lists. It therefore ends with grpEmail,
                ' grpSubmitToFile and the export-folder group with its panel all visible, and
                ' grpSubmitToPayroll hidden.
                Case modEnums.enmPayrollFormat.DATAPAY
                    grpSubmitToPayroll.Visible = False
                    grpSubmitToFile.Text = ""
                    grpExportToFolder.Visible = True
                    pnlExportFolder.Visible = True

                Case modEnums.enmPayrollFormat.E_PAYDAY_CSV
                    grpSubmitToPayroll.Visible = True
                    grpSubmitToPayroll.Text = ""

                Case modEnums.enmPayrollFormat.PRECEDA, _
                        modEnums.enmPayrollFormat.MICROSOFT_NAV
                    grpSubmitToPayroll.Visible = True
                    grpSubmitToPayroll.Text = ""

                Case modEnums.enmPayrollFormat.KEYPAY, _
                        modEnums.enmPayrollFormat.KEYPAY_TIMES
                    grpSubmitToDB.Text = ""
                    grpSubmitToPayroll.Visible = True

                Case modEnums.enmPayrollFormat.PAYTEK
                    grpSubmitToPayroll.Visible = True
                    grpSubmitToDB.Text = ""

                ' FLAREHR is not in the first list, so grpSubmitToDB was hidden there; this line
                ' shows it again.
                Case modEnums.enmPayrollFormat.FLAREHR
                    grpSubmitToDB.Visible = True
                    grpSubmitToDB.Text = ""

                Case modEnums.enmPayrollFormat.SAPPHIRE_ONE
                    grpSubmitToPayroll.Visible = True
                    grpSubmitToDB.Text = ""

                ' SMOOTHPAY had grpSubmitToDB hidden by the first block and grpSubmitToFile shown
                ' by the second. Here grpSubmitToDB is made visible again.
                Case modEnums.enmPayrollFormat.SMOOTHPAY
                    grpSubmitToDB.Visible = True
                    grpSubmitToPayroll.Text = ""

                Case modEnums.enmPayrollFormat.INFINET_CLOUD
                    grpSubmitToPayroll.Visible = True
                    grpSubmitToPayroll.Text = ""

                Case modEnums.enmPayrollFormat.PAY_PACK
                    grpSubmitToPayroll.Visible = True
                    grpSubmitToPayroll.Text = ""

                ' Only this format makes btnSubmitToLoc visible. pnlExportFolder is left as it was
                ' after InitializeComponent.
                Case modEnums.enmPayrollFormat.MICROPAY_DRALATOR
                    grpSubmitToDB.Visible = False
                    grpExportToFolder.Text = ""
                    grpExportToFolder.Visible = True
                    btnSubmitToLoc.Visible = True

                Case modEnums.enmPayrollFormat.MYOB_ADVANCED_CSV
                    grpSubmitToDB.Visible = False
                    grpExportToFolder.Visible = True
                    pnlExportFolder.Visible = True

                Case modEnums.enmPayrollFormat.CLOCK_ON
                    grpSubmitToPayroll.Visible = True
                    grpSubmitToPayroll.Text = ""

                Case modEnums.enmPayrollFormat.HR3
                    grpSubmitToPayroll.Text = ""
                    grpSubmitToPayroll.Visible = True

                Case modEnums.enmPayrollFormat.PAY_FOCUS
                    grpSubmitToPayroll.Visible = True
                    grpSubmitToPayroll.Text = ""

                Case modEnums.enmPayrollFormat.COMPANION_SOFTWARE
                    grpSubmitToPayroll.Visible = True
                    grpSubmitToDB.Text = ""

                Case modEnums.enmPayrollFormat.HR3_TEXT_FILE
                    grpSubmitToPayroll.Visible = True
                    grpSubmitToPayroll.Text = ""

                Case modEnums.enmPayrollFormat.MYOB_IMS
                    grpSubmitToPayroll.Visible = True
                    grpSubmitToPayroll.Text = ""

                ' Same visibility pattern as SYBIZ, but the caption change goes to the export
                ' group itself.
                Case modEnums.enmPayrollFormat.PAY_SAUCE_CSV
                    grpSubmitToPayroll.Visible = False
                    grpExportToFolder.Text = ""
                    grpExportToFolder.Visible = True
                    pnlExportFolder.Visible = True

                Case modEnums.enmPayrollFormat.IPAYROLL
                    grpSubmitToDB.Text = ""
                    grpSubmitToPayroll.Visible = True

                Case modEnums.enmPayrollFormat.MYOB_ACE
                    grpSubmitToPayroll.Visible = True
                    grpSubmitToDB.Text = ""

                Case modEnums.enmPayrollFormat.SMARTLY
                    grpSubmitToPayroll.Visible = True
                    grpSubmitToPayroll.Text = ""

                Case Else
                    grpSubmitToPayroll.Visible = False
            End Select

            ' The head-office group is hidden only on the non-bureau path; under the bureau flag
            ' it keeps its InitializeComponent state.
            grpSubmitToHeadOffice.Visible = False

        End If

        ' A negative index disables the password option, both password boxes and the set button.
        ' Any index of 0 or more leaves them in their InitializeComponent state.
        If _comodFiles.Access.LoggedInUserIndex < 0 Then
            radPassword.Enabled = False
            txtPassword.Enabled = False
            txtConfirmPassword.Enabled = False
            btnSetPassword.Enabled = False
        End If

    End Sub

End Class
End Namespace
