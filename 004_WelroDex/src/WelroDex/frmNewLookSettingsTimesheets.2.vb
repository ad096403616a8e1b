' Sets up a timesheet settings form for the current payroll configuration, choosing which export
' options are visible and what their labels say. The constructor builds the designer controls
' first, then reads the shared _comodFiles.GarviDex settings. In centralised payroll bureau mode
' it hides the email, file and database options. Otherwise it runs five Select Case blocks on
' PayrollFormat in sequence, and later blocks may override what earlier ones set. Last, it fills
' nssMain with two message strings and calls LoadPayOptionChecks once visibility has been decided.
Imports System.Windows.Forms

Namespace WelroDex
Partial Public Class frmNewLookSettingsTimesheets
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Everything below depends on the controls that InitializeComponent creates, so the visibility
    ''' and text changes must stay after that call.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim items As New List(Of String)
        ' These two message texts are collected before the branch so that both the bureau and the
        ' non-bureau paths hand nssMain the same items at the end of the constructor.
        items.Add(StringTable.StringTable.GetMessageText(401842))
        items.Add(StringTable.StringTable.GetMessageText(953724))

        ' In bureau mode none of the per-format blocks run, so the head-office option keeps
        ' whatever visibility the designer gave it. That option is hidden only in the Else branch.
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            SetControlVisible(nraEmail, False)
            SetControlVisible(GetNraFile(Me), False)
            CType(GetNraDB(Me), Control).Visible = False
        Else
            ' The first block decides only the email option. Formats outside this list fall to
            ' Case Else and lose it, for example ADP and CSV_FILES.
            Select Case _comodFiles.GarviDex.PayrollFormat
                Case modEnums.enmPayrollFormat.WAGELINK,
                     modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS,
                     modEnums.enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS,
                     modEnums.enmPayrollFormat.PAYPAC,
                     modEnums.enmPayrollFormat.ATTACHE,
                     modEnums.enmPayrollFormat.RECKON,
                     modEnums.enmPayrollFormat.TALDETEC,
                     modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING,
                     modEnums.enmPayrollFormat.MYOB_TEXT_FILE,
                     modEnums.enmPayrollFormat.DATAPAY,
                     modEnums.enmPayrollFormat.ATTACHE_BI,
                     modEnums.enmPayrollFormat.XML,
                     modEnums.enmPayrollFormat.XML_DEPARTMENTS,
                     modEnums.enmPayrollFormat.ASCENDER,
                     modEnums.enmPayrollFormat.E_PAYROLL_CSV
                    nraEmail.Visible = True
                Case Else
                    ' The hide call here goes through GetNraEmail(Me), while the show call above
                    ' sets nraEmail.Visible directly.
                    SetControlVisible(GetNraEmail(Me), False)
            End Select

            ' The second block gives a default visibility for the file option. The fifth block can
            ' still change it for formats such as TABS, SYBIZ, ROCKFAST, DATAPAY, VIEWPOINT and
            ' PAY_SAUCE_CSV.
            Select Case _comodFiles.GarviDex.PayrollFormat
                Case modEnums.enmPayrollFormat.ADP,
                     modEnums.enmPayrollFormat.WAGELINK,
                     modEnums.enmPayrollFormat.CSV_FILES,
                     modEnums.enmPayrollFormat.LANDMARK,
                     modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS,
                     modEnums.enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS,
                     modEnums.enmPayrollFormat.PAYPAC,
                     modEnums.enmPayrollFormat.ATTACHE,
                     modEnums.enmPayrollFormat.RECKON,
                     modEnums.enmPayrollFormat.WAGEEASY,
                     modEnums.enmPayrollFormat.TALDETEC,
                     modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING,
                     modEnums.enmPayrollFormat.ADP_PAYFORCE,
                     modEnums.enmPayrollFormat.RECKON_IIF_FILE,
                     modEnums.enmPayrollFormat.PAYS_ONLINE,
                     modEnums.enmPayrollFormat.MYOB_EXO,
                     modEnums.enmPayrollFormat.DATAPAY,
                     modEnums.enmPayrollFormat.ATTACHE_BI,
                     modEnums.enmPayrollFormat.ACCRIVIA,
                     modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS,
                     modEnums.enmPayrollFormat.XML,
                     modEnums.enmPayrollFormat.XML_DEPARTMENTS,
                     modEnums.enmPayrollFormat.SYMPAC,
                     modEnums.enmPayrollFormat.SMOOTHPAY,
                     modEnums.enmPayrollFormat.ASCENDER,
                     modEnums.enmPayrollFormat.INFINET_CLOUD,
                     modEnums.enmPayrollFormat.PAY_PACK,
                     modEnums.enmPayrollFormat.MYOB_ADVANCED_CSV,
                     modEnums.enmPayrollFormat.CLOCK_ON,
                     modEnums.enmPayrollFormat.NORVOTOR,
                     modEnums.enmPayrollFormat.ACCENTIS,
                     modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV,
                     modEnums.enmPayrollFormat.PAY_SAUCE_CSV
                    SetControlVisible(GetNraFile(Me), True)
                Case Else
                    ' Hiding here is not final, because a later Case in the fifth block can make
                    ' the file option visible again.
                    SetControlVisible(GetNraFile(Me), False)
            End Select

            ' The third and fourth blocks list exactly the same seven formats. The paid-times
            ' check box and the dollar-figures check box therefore appear or disappear together.
            Select Case _comodFiles.GarviDex.PayrollFormat
                Case modEnums.enmPayrollFormat.WAGELINK,
                     modEnums.enmPayrollFormat.CSV_FILES,
                     modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS,
                     modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS,
                     modEnums.enmPayrollFormat.XML,
                     modEnums.enmPayrollFormat.XML_DEPARTMENTS,
                     modEnums.enmPayrollFormat.E_PAYROLL_CSV
                    SetControlVisible(GetNckListPaidTimes(Me), True)
                Case Else
                    ' The hide path uses the nckListPaidTimes field directly, while the show path
                    ' goes through GetNckListPaidTimes(Me).
                    SetControlVisible(nckListPaidTimes, False)
            End Select

            ' This block shares its format list with the block above, so a format added to one
            ' list without the other would show only one of the two check boxes.
            Select Case _comodFiles.GarviDex.PayrollFormat
                Case modEnums.enmPayrollFormat.WAGELINK,
                     modEnums.enmPayrollFormat.CSV_FILES,
                     modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS,
                     modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS,
                     modEnums.enmPayrollFormat.XML,
                     modEnums.enmPayrollFormat.XML_DEPARTMENTS,
                     modEnums.enmPayrollFormat.E_PAYROLL_CSV
                    SetControlVisible(GetNckShowDollarFigures(Me), True)
                Case Else
                    SetControlVisible(nckShowDollarFigures, False)
            End Select

            ' The fifth block relabels and shows whichever option a format uses, usually the
            ' database option. The label comes either from StringTable.StringTable.GetMessageText
            ' or from GetLookupValue by a numeric id. Because this block runs last, its settings
            ' win over the earlier blocks.
            Select Case _comodFiles.GarviDex.PayrollFormat
                Case modEnums.enmPayrollFormat.MYOB,
                     modEnums.enmPayrollFormat.MYOB_CLOUD,
                     modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE,
                     modEnums.enmPayrollFormat.MYOB_ADVANCED_API
                    SetGroupOptionText(GetNraDB(Me), StringTable.StringTable.GetMessageText(953756))
                    SetControlVisible(GetNraDB(Me), True)
                Case modEnums.enmPayrollFormat.QUICKBOOKS,
                     modEnums.enmPayrollFormat.RECKON_HOSTED,
                     modEnums.enmPayrollFormat.RECKON_ONE,
                     modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    ' Some cases set the label by casting DbOption to uctGroupOption and others
                    ' through SetGroupOptionText on GetNraDB(Me). The result for the label is the
                    ' same kind of change either way.
                    CType(DbOption, uctGroupOption).Text = StringTable.StringTable.GetMessageText(953806)
                    SetControlVisible(GetNraDB(Me), True)
                ' Example for TABS. The first four blocks all hit Case Else, which hides email,
                ' file and both check boxes. This case then hides DbOption, relabels the file
                ' option, makes it visible again and shows nbtFile. TABS ends with only the file
                ' option and its button.
                Case modEnums.enmPayrollFormat.TABS
                    SetControlVisible(DbOption, False)
                    SetGroupOptionText(GetNraFile(Me), GetLookupValue(954484))
                    CType(GetNraFile(Me), Control).Visible = True
                    SetControlVisible(nbtFile, True)
                Case modEnums.enmPayrollFormat.MICROPAY_MERIDIAN
                    SetGroupOptionText(GetNraDB(Me), StringTable.StringTable.GetMessageText(148436))
                    SetControlVisible(DbOption, True)
                Case modEnums.enmPayrollFormat.XERO_API,
                     modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE
                    CType(GetNraDB(Me), uctGroupOption).Text = CStr(GetLookupValue(953908))
                    SetControlVisible(DbOption, True)
                Case modEnums.enmPayrollFormat.SYBIZ
                    SetControlVisible(DbOption, False)
                    SetGroupOptionText(GetNraFile(Me), StringTable.StringTable.GetMessageText(954446))
                    CType(GetNraFile(Me), Control).Visible = True
                    SetControlVisible(GetNbtFile(Me), True)
                ' ROCKFAST shows the file option but hides nbtFile, unlike TABS, SYBIZ and
                ' DATAPAY, which show the button too.
                Case modEnums.enmPayrollFormat.ROCKFAST
                    CType(GetNraDB(Me), Control).Visible = False
                    CType(GetNraFile(Me), uctGroupOption).Text = CStr(GetLookupValue(954058))
                    SetControlVisible(GetNraFile(Me), True)
                    CType(GetNbtFile(Me), Control).Visible = False
                Case modEnums.enmPayrollFormat.MYOB_TEXT_FILE
                    SetGroupOptionText(GetNraDB(Me), GetLookupValue(954012))
                    CType(GetNraDB(Me), Control).Visible = True
                ' DATAPAY is already in the first two lists, so email and file were shown earlier.
                ' Here the database option is hidden, the file option gets a new label and stays
                ' visible, and nbtFile is shown.
                Case modEnums.enmPayrollFormat.DATAPAY
                    CType(GetNraDB(Me), Control).Visible = False
                    CType(nraFile, uctGroupOption).Text = CStr(GetLookupValue(954102))
                    SetControlVisible(GetNraFile(Me), True)
                    SetControlVisible(GetNbtFile(Me), True)
                Case modEnums.enmPayrollFormat.E_PAYDAY_CSV
                    CType(GetNraDB(Me), Control).Visible = True
                    SetGroupOptionText(DbOption, GetLookupValue(954144))
                Case modEnums.enmPayrollFormat.PRECEDA,
                     modEnums.enmPayrollFormat.MICROSOFT_NAV
                    SetControlVisible(GetNraDB(Me), True)
                    SetGroupOptionText(DbOption, StringTable.StringTable.GetMessageText(950954))
                Case modEnums.enmPayrollFormat.KEYPAY,
                     modEnums.enmPayrollFormat.KEYPAY_TIMES
                    CType(GetNraDB(Me), uctGroupOption).Text = CStr(GetLookupValue(953958))
                    DbOption.Visible = True
                Case modEnums.enmPayrollFormat.PAYTEK
                    DbOption.Visible = True
                    SetGroupOptionText(GetNraDB(Me), StringTable.StringTable.GetMessageText(954186))
                Case modEnums.enmPayrollFormat.FLAREHR
                    SetControlVisible(GetNraDB(Me), True)
                    CType(DbOption, uctGroupOption).Text = CStr(GetLookupValue(954224))
                Case modEnums.enmPayrollFormat.SAPPHIRE_ONE
                    SetControlVisible(GetNraDB(Me), True)
                    SetGroupOptionText(GetNraDB(Me), GetLookupValue(954264))
                Case modEnums.enmPayrollFormat.SMOOTHPAY
                    CType(DbOption, uctGroupOption).Text = CStr(GetLookupValue(955012))
                    SetControlVisible(GetNraDB(Me), True)
                Case modEnums.enmPayrollFormat.INFINET_CLOUD
                    SetControlVisible(DbOption, True)
                    SetGroupOptionText(GetNraDB(Me), StringTable.StringTable.GetMessageText(954314))
                Case modEnums.enmPayrollFormat.PAY_PACK
                    SetControlVisible(GetNraDB(Me), True)
                    CType(DbOption, uctGroupOption).Text = StringTable.StringTable.GetMessageText(954366)
                ' This case follows the TABS pattern: the database option is hidden, and the file
                ' option is relabelled and shown together with nbtFile.
                Case modEnums.enmPayrollFormat.MICROPAY_DRALATOR
                    SetControlVisible(DbOption, False)
                    SetGroupOptionText(GetNraFile(Me), GetLookupValue(148436))
                    CType(GetNraFile(Me), Control).Visible = True
                    SetControlVisible(nbtFile, True)
                ' MYOB_ADVANCED_CSV changes no label here. It only makes sure the file option and
                ' nbtFile are visible, on top of the file visibility from the second block.
                Case modEnums.enmPayrollFormat.MYOB_ADVANCED_CSV
                    CType(GetNraFile(Me), Control).Visible = True
                    SetControlVisible(nbtFile, True)
                Case modEnums.enmPayrollFormat.HR3
                    CType(GetNraDB(Me), uctGroupOption).Text = StringTable.StringTable.GetMessageText(953860)
                    SetControlVisible(GetNraDB(Me), True)
                Case modEnums.enmPayrollFormat.NORVOTOR
                    SetControlVisible(GetNraDB(Me), True)
                    SetGroupOptionText(GetNraDB(Me), GetLookupValue(954408))
                Case modEnums.enmPayrollFormat.PAY_FOCUS
                    SetGroupOptionText(DbOption, GetLookupValue(954520))
                    CType(GetNraDB(Me), Control).Visible = True
                Case modEnums.enmPayrollFormat.COMPANION_SOFTWARE
                    SetGroupOptionText(DbOption, GetLookupValue(954566))
                    SetControlVisible(GetNraDB(Me), True)
                Case modEnums.enmPayrollFormat.HR3_TEXT_FILE
                    SetGroupOptionText(GetNraDB(Me), StringTable.StringTable.GetMessageText(954630))
                    CType(GetNraDB(Me), Control).Visible = True
                Case modEnums.enmPayrollFormat.MYOB_IMS
                    SetGroupOptionText(DbOption, StringTable.StringTable.GetMessageText(954664))
                    SetControlVisible(DbOption, True)
                ' PAY_SAUCE_CSV is in the second list, so the file option is already visible. This
                ' case relabels it, hides the database option and shows nbtFile.
                Case modEnums.enmPayrollFormat.PAY_SAUCE_CSV
                    SetControlVisible(GetNraDB(Me), False)
                    SetGroupOptionText(nraFile, GetLookupValue(954708))
                    SetControlVisible(nraFile, True)
                    nbtFile.Visible = True
                Case modEnums.enmPayrollFormat.IPAYROLL
                    CType(GetNraDB(Me), uctGroupOption).Text = CStr(GetLookupValue(954752))
                    CType(GetNraDB(Me), Control).Visible = True
                Case modEnums.enmPayrollFormat.MYOB_ACE
                    CType(DbOption, uctGroupOption).Text = StringTable.StringTable.GetMessageText(954842)
                    SetControlVisible(DbOption, True)
                Case modEnums.enmPayrollFormat.SMARTLY
                    SetGroupOptionText(DbOption, GetLookupValue(954886))
                    DbOption.Visible = True
                Case modEnums.enmPayrollFormat.SAASU
                    SetGroupOptionText(GetNraDB(Me), GetLookupValue(954944))
                    CType(GetNraDB(Me), Control).Visible = True
                ' VIEWPOINT shows ntbFilePath and the relabelled file option, but hides the file
                ' label and nbtFile. The path box is the only file control left visible besides
                ' the option itself.
                Case modEnums.enmPayrollFormat.VIEWPOINT
                    SetControlVisible(GetNraDB(Me), False)
                    SetGroupOptionText(GetNraFile(Me), GetLookupValue(955056))
                    ntbFilePath.Visible = True
                    SetControlVisible(GetNraFile(Me), True)
                    SetControlVisible(GetNlbFile(Me), False)
                    SetControlVisible(nbtFile, False)
                ' Formats not matched in this block lose only the database option. Whatever the
                ' first four blocks set for email, file and the check boxes stays as it was.
                Case Else
                    DbOption.Visible = False
            End Select

            ' The head-office option is hidden for every payroll format, after all five blocks, so
            ' no Case above can bring it back.
            CType(GetNraHeadOffice(Me), Control).Visible = False
        End If

        ' This runs on both paths, so nssMain always gets the two items gathered at the top.
        nssMain.SetItems(items)
        ' LoadPayOptionChecks runs last, after every visibility and label change is in place,
        ' whichever path was taken.
        LoadPayOptionChecks()
    End Sub

End Class
End Namespace
