' Submits a completed timesheet period to payroll by a route chosen from the local submitting
' option. The routes are save only, a payroll export dialog, files in a submit folder, a central
' save with a notice email, a local save, or an email carrying the report and format-specific
' files. ProcessSubmitted is the entry point. It first rolls due future pay rates into the
' previous pay details and rebuilds the submitted snapshot from objPrevTS, then branches by route
' and payroll format. Most routes end in SaveTimesheetAndStaff, which processes accruals, writes
' the timesheet, stamps each listed staff member's last rate and replaces
' App.RosterHelpers.CurrentStaff. Settings and paths come from the shared _comodFiles options and
' the cloud session.
Imports ObsaTo
Imports WelroDex
Imports TimesheetExport

Namespace PayrollExport
''' <summary>
''' The module has no fields of its own. Every member reads or writes shared state through
''' _comodFiles, _comodSerialise, the cloud session and App.RosterHelpers.CurrentStaff, so calls
''' made earlier in the same session affect the results of later ones.
''' </summary>
Module PayrollExporter

  ''' <summary>
  '''  Process per timesheet submission
  ''' </summary>
  Function ProcessSubmitted(ByVal objForm As Form, ByVal bParallelPayroll As Boolean, ByVal objGarviDexSettings As clGarviDexSettings,
                            ByVal objGlobalSettingsMYOB As clGlobalSettings.MyobSettings, ByVal bCreateReportData As Boolean,
                            ByVal sSiteName As String, ByVal sCompanyName As String, ByVal dFortnightStart As DateTime,
                            ByVal objSubmitted As clSubmitted,
                            ByRef objTS As ObsaTo.Core.Timesheet, ByRef objPrevTS As ObsaTo.Core.Timesheet,
                            ByRef objPD As ObsaTo.Core.PayDetails, ByRef objPrevPD As ObsaTo.Core.PayDetails,
                            ByVal bResubmit As Boolean, ByVal bSaveOnly As Boolean,
                            Optional ByVal bAllowSaveLockedLastTimesheet As Boolean = True) As Boolean

    ' Returns True when the chosen route finishes. Returns False when a format export, the
    ' non-payroll email or the central save fails, or when the payroll email dialog reports that
    ' nothing was sent. The objSubmitted argument is overwritten before it is read, and objPrevPD
    ' can be changed in place by ApplyFutureRates.
    Dim sName As String
    Dim sSubject As String
    Dim sReportFileName As String
    Dim sNotes As String
    Dim myPrintData As clPrintData
    Dim objClockPrintData As clPrintData
    Dim objPaidPrintData As clPrintData
    Dim sClockFileName As String
    Dim sPaidFileName As String
    Dim bExported As Boolean
    Dim lstAttachments As List(Of String)
    Dim sCompanyFile As String
    Dim sJob As String
    Dim sDeptName As String
    Dim sDeptSuffix As String
    Dim sTabsFile As String
    Dim sAddresses() As String
    Dim objEmail As ObsaTo.Core.EmailMessage
    Dim frmEmail As frmSendEmail
    Dim iDept As Integer
    Dim iAddress As Integer
    Dim iAttachment As Integer

    ' The caller's objSubmitted is replaced by a printable snapshot of objPrevTS, so every later
    ' step works from the previous timesheet rather than from whatever the caller passed in.
    objSubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(dFortnightStart, objPrevTS, False, Nothing)

    ' Future rates are promoted into objPrevPD before StoreStaffAndUpdateRates receives objPrevPD,
    ' so the stored rates include any rates that start on or before the period start. The snapshot
    ' is then rebuilt so that it reflects objPrevTS after that storage step. A resubmit skips all
    ' of this and keeps the first snapshot.
    If Not bResubmit Then
      ApplyFutureRates(objForm, dFortnightStart, objPD, objPrevPD)
      TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaffAndUpdateRates(objPrevTS, _comodFiles.StaffAPI, objPrevPD, dFortnightStart, Cloud.Session.modSession.Username)
      objSubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(dFortnightStart, objPrevTS, False, Nothing)
    End If

    ' In save-only mode nothing is exported or emailed. The function returns True whatever
    ' SaveTimesheetAndStaff reports, and the caller's bAllowSaveLockedLastTimesheet is passed
    ' through.
    If bSaveOnly Then
      SaveTimesheetAndStaff(objForm, objGarviDexSettings, dFortnightStart, objSubmitted, objTS, objPrevTS, bResubmit, True, bAllowSaveLockedLastTimesheet, True)
      Return True
    End If

    ' Database submission is handled entirely by the export dialog, including the save, and
    ' nothing below this point runs for it.
    If _comodFiles.LocOpts.Time.Submitting.Method = enmSubmittingMethod.SUBMIT_TO_DB Then
      Return SubmitViaPayrollExportForm(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objTS, objPrevTS, bResubmit)
    End If

    ' The display name prefers the site name and falls back to the company name when the site name
    ' is empty. For example, site "" and company "North" give "North". This name is used in the
    ' subject and in the central-route notice.
    sName = sSiteName
    If sName = "" Then
      sName = sCompanyName
    End If
    ' The subject is the name, a fixed text, the period start formatted with a string-table
    ' pattern and, for a resubmit only, an extra suffix. The report file name below is this
    ' subject plus a fixed suffix, so a resubmit gets a different report name from the first
    ' submission.
    sSubject = CStr(sName & StringTable.StringTable.GetMessageText(257216) & Format(dFortnightStart, StringTable.StringTable.GetMessageText(131546)) & IIf(bResubmit, StringTable.StringTable.GetMessageText(992650), ""))

    ' This builds the printable report that later goes to the submit folder or becomes the email
    ' attachment. The dollars option is passed both negated and as-is. The argument just before
    ' the constant flags is True when the route is email-to-payroll and the format is one of three
    ' listed formats, or whenever the user holds SEE_FINANCIALS.
    myPrintData = modConvertToPrintableData.ConvertSubmittedTimesheetData(objForm, App.RosterHelpers.CurrentStaff, dFortnightStart, objSubmitted,
                    Not (objGarviDexSettings.PayrollFormat = enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS),
                    Not _comodFiles.LocOpts.Time.Submitting.ShowDollarsIntimesheet, False, _comodFiles.LocOpts.Time.Submitting.ShowDollarsIntimesheet,
                    objGarviDexSettings.PayrollFormat = enmPayrollFormat.WAGELINK OrElse objGarviDexSettings.PayrollFormat = enmPayrollFormat.E_PAYROLL_CSV OrElse objGarviDexSettings.PayrollFormat = enmPayrollFormat.XML,
                    _comodFiles.LocOpts.ShowSurnameLast, sSiteName,
                    (_comodFiles.LocOpts.Time.Submitting.Method = enmSubmittingMethod.EMAIL_TO_PAYROLL AndAlso
                     (objGarviDexSettings.PayrollFormat = enmPayrollFormat.WAGELINK OrElse objGarviDexSettings.PayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse objGarviDexSettings.PayrollFormat = enmPayrollFormat.E_PAYROLL_CSV)) OrElse
                    _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS),
                    False, False, True, False, False, False, False, False)
    sReportFileName = sSubject & StringTable.StringTable.GetMessageText(26342)

    'Formats whose payroll export writes its own files
    bExported = False
    ' For the formats listed here, bExported starts True. On the file route this stops the
    ' printable report from being written to the submit folder, so these formats produce only
    ' their own export in the second Select. bExported has no effect on any other route.
    Select Case objGarviDexSettings.PayrollFormat
      Case enmPayrollFormat.ADP, enmPayrollFormat.LANDMARK, enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS, enmPayrollFormat.PAYPAC,
           enmPayrollFormat.ATTACHE, enmPayrollFormat.WAGEEASY, enmPayrollFormat.TALDETEC, enmPayrollFormat.TALDETEC_CROSS_CHARGING,
           enmPayrollFormat.ROCKFAST, enmPayrollFormat.ADP_PAYFORCE, enmPayrollFormat.PAYS_ONLINE, enmPayrollFormat.MYOB_EXO,
           enmPayrollFormat.ATTACHE_BI, enmPayrollFormat.E_PAYDAY_CSV, enmPayrollFormat.ACCRIVIA, enmPayrollFormat.EMPLOYMENT_INNOVATIONS,
           enmPayrollFormat.SYMPAC, enmPayrollFormat.MYOB_ADVANCED_CSV, enmPayrollFormat.SMARTLY, enmPayrollFormat.VIEWPOINT
        bExported = True
    End Select

    ' File route: write the files, then save. Every return inside this branch happens before the
    ' email section below.
    If _comodFiles.LocOpts.Time.Submitting.Method = enmSubmittingMethod.SUBMIT_TO_FILE Then

      If Not bExported Then
        ' For formats not in the list above, the printable report itself is the export. If the
        ' folder prompt is cancelled or the write fails, bExported stays False. The extra files,
        ' exports and save are then skipped, but the function still returns True further down.
        bExported = ExportToSubmitFolder(objForm, sReportFileName, myPrintData, StringTable.StringTable.GetMessageText(225988))
      End If

      If bExported Then

        ' The two extra files' results do not affect the outcome. Both take the fortnight flag
        ' from the global GarviDex settings, not from objGarviDexSettings. Their names use the
        ' company name, while the report uses the site name when one is set.
        If _comodFiles.LocOpts.Time.Submitting.CreateClockTimesFile Then
          ' The clock-times data holds the week starting at dFortnightStart and, when the global
          ' flag says fortnightly, a second section for the week seven days later.
          objClockPrintData = BuildClockTimesPrintData(objForm, dFortnightStart, _comodFiles.GarviDex.FortnightlyTimesheet)
          sClockFileName = sCompanyName & StringTable.StringTable.GetMessageText(992676) & Format(dFortnightStart, StringTable.StringTable.GetMessageText(131546)) & StringTable.StringTable.GetMessageText(26342)
          ExportToSubmitFolder(objForm, sClockFileName, objClockPrintData, StringTable.StringTable.GetMessageText(217624))
          objPaidPrintData = BuildPaidTimesPrintData(objForm, dFortnightStart, _comodFiles.GarviDex.FortnightlyTimesheet)
          sPaidFileName = sCompanyName & StringTable.StringTable.GetMessageText(992706) & Format(dFortnightStart, StringTable.StringTable.GetMessageText(131546)) & StringTable.StringTable.GetMessageText(26342)
          ExportToSubmitFolder(objForm, sPaidFileName, objPaidPrintData, StringTable.StringTable.GetMessageText(217556))
        End If

        ' The TABS files need SEE_FINANCIALS on this route. Without it, a message is shown and
        ' this step is skipped, but the submission carries on to the format export and the save.
        If objGarviDexSettings.CreateTABSXML Then
          If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
            ' For the two per-department formats, one export runs per department. The job is the
            ' text before the first tab of MYOBJob, or of ParallelMYOBJob when bParallelPayroll is
            ' set; for example "J100<tab>Dock" gives "J100". When the department list is empty,
            ' nothing is exported. Any failure returns False before the timesheet is saved.
            If objGarviDexSettings.PayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse objGarviDexSettings.PayrollFormat = enmPayrollFormat.XML_DEPARTMENTS Then
              For iDept = 0 To objGarviDexSettings.Departments.Count - 1
                If Not ExportHelpers.ExportTabsWithBatch(objForm, bParallelPayroll, objGarviDexSettings.PayrollFormat, dFortnightStart, objSubmitted, False,
                                                         objGarviDexSettings.Departments(iDept).Name,
                                                         If(Not bParallelPayroll, objGarviDexSettings.Departments(iDept).MYOBJob.Split(ControlChars.Tab)(0), objGarviDexSettings.Departments(iDept).ParallelMYOBJob.Split(ControlChars.Tab)(0)),
                                                         objGarviDexSettings.AssignHrsToMainDept, False) Then
                  Return False
                End If
              Next
            Else
              ' For other formats a single TABS export runs with no department or job.
              If Not ExportHelpers.ExportTabsWithBatch(objForm, bParallelPayroll, objGarviDexSettings.PayrollFormat, dFortnightStart, objSubmitted, False, "", "", False, False) Then
                Return False
              End If
            End If
          Else
            MessageDialogs.MessageBoxCompat.ShowMessage(objForm, StringTable.StringTable.GetMessageText(992734), MsgBoxStyle.OkOnly, Nothing)
          End If
        End If

        'Write the data to the payroll files
        Select Case objGarviDexSettings.PayrollFormat
          ' Each case that calls an export returns False on failure, so the save below does not
          ' happen and the submission can be retried. On this route each export helper gets False
          ' in the place where the email route passes True for the same helper.
          Case enmPayrollFormat.ADP
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(132060)) Then
              Return False
            End If

          ' The cases in this list have no body, so on the file route these formats write nothing
          ' beyond the printable report and the extra files above. A format that matches no case
          ' at all is handled the same way.
          Case enmPayrollFormat.WAGELINK, enmPayrollFormat.CSV_FILES, enmPayrollFormat.MYOB, enmPayrollFormat.QUICKBOOKS,
               enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.MICROPAY_MERIDIAN, enmPayrollFormat.ADP Or enmPayrollFormat.MYOB Or enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS,
               enmPayrollFormat.ATTACHE_SINGLE_FILE, enmPayrollFormat.XERO_API, enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES,
               enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.MYOB_TEXT_FILE, enmPayrollFormat.XML, enmPayrollFormat.XML_DEPARTMENTS,
               enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.PRECEDA, enmPayrollFormat.KEYPAY, enmPayrollFormat.MICROSOFT_NAV,
               enmPayrollFormat.RECKON_ONE, enmPayrollFormat.XERO_WEB_AUTH_ONCE, enmPayrollFormat.MYOB_WEB_AUTH_ONCE, enmPayrollFormat.ASCENDER,
               enmPayrollFormat.REDCAT, enmPayrollFormat.HR3, enmPayrollFormat.ADP Or enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS Or enmPayrollFormat.RECKON Or enmPayrollFormat.ACCRIVIA,
               enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, enmPayrollFormat.IPAYROLL, enmPayrollFormat.MYOB_ADVANCED_API,
               enmPayrollFormat.KEYPAY_TIMES, enmPayrollFormat.SAASU

          ' This format writes its TABS file through ExportTabsXml, separately from the optional
          ' CreateTABSXML step above.
          Case enmPayrollFormat.TABS
            If Not ExportHelpers.ExportTabsXml(objForm, bParallelPayroll, objGarviDexSettings.PayrollFormat, objSubmitted) Then
              Return False
            End If

          Case enmPayrollFormat.LANDMARK
            If Not ExportHelpers.ExportLandmark(objForm, dFortnightStart, objSubmitted, False) Then
              Return False
            End If

          Case enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS
            ' This format's output is a staff-hours report written under sReportFileName, the same
            ' name the printable report would have used. It is in the first list, so the printable
            ' report itself was not written.
            If Not ExportHelpers.BuildStaffHoursReport(objForm, App.RosterHelpers.CurrentStaff, dFortnightStart, objSubmitted, "", sReportFileName, False) Then
              Return False
            End If

          Case enmPayrollFormat.PAYPAC
            If Not ExportHelpers.ExportPaypac(objForm, dFortnightStart, objSubmitted, False) Then
              Return False
            End If

          Case enmPayrollFormat.ATTACHE, enmPayrollFormat.ATTACHE_BI
            ' The weekly flag is passed as the negation of
            ' objGarviDexSettings.FortnightlyTimesheet. The empty string is passed in the same
            ' position on both routes.
            If Not ExportHelpers.ExportAttache(objForm, bParallelPayroll, objGlobalSettingsMYOB, dFortnightStart, "", Not objGarviDexSettings.FortnightlyTimesheet, objSubmitted, False) Then
              Return False
            End If

          Case enmPayrollFormat.RECKON, enmPayrollFormat.RECKON_IIF_FILE
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(129706)) Then
              Return False
            End If

          Case enmPayrollFormat.WAGEEASY
            If Not ExportHelpers.ExportWageEasyTimesheets(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, objSubmitted) Then
              Return False
            End If

          Case enmPayrollFormat.TALDETEC, enmPayrollFormat.TALDETEC_CROSS_CHARGING
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(141802)) Then
              Return False
            End If

          ' This format and several cases below it, such as the ones passing texts 138882, 161944
          ' and 172004, are not in the first Select list. On the file route the printable report
          ' was therefore already written to the submit folder, and this export adds its own files
          ' beside it.
          Case enmPayrollFormat.SYBIZ
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(170928)) Then
              Return False
            End If

          Case enmPayrollFormat.ROCKFAST
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(168372)) Then
              Return False
            End If

          Case enmPayrollFormat.ADP_PAYFORCE
            ' This case passes the same string-table text as the first case in this Select, so
            ' both formats give RunPayrollExport the same final argument.
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(132060)) Then
              Return False
            End If

          Case enmPayrollFormat.PAYS_ONLINE
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(161576)) Then
              Return False
            End If

          Case enmPayrollFormat.MYOB_EXO
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(158712)) Then
              Return False
            End If

          Case enmPayrollFormat.DATAPAY
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(138882)) Then
              Return False
            End If

          Case enmPayrollFormat.E_PAYDAY_CSV
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(140300)) Then
              Return False
            End If

          Case enmPayrollFormat.ACCRIVIA
            If Not ExportHelpers.ExportAccriviaTimesheets(objForm, bParallelPayroll, objGlobalSettingsMYOB, objSubmitted) Then
              Return False
            End If

          Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
            If Not ExportHelpers.ExportEmploymentInnovations(objForm, bParallelPayroll, objGlobalSettingsMYOB, objSubmitted) Then
              Return False
            End If

          Case enmPayrollFormat.SYMPAC
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(992836)) Then
              Return False
            End If

          Case enmPayrollFormat.PAYTEK
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(161944)) Then
              Return False
            End If

          Case enmPayrollFormat.FLAREHR
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(140890)) Then
              Return False
            End If

          Case enmPayrollFormat.SAPPHIRE_ONE
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(169494)) Then
              Return False
            End If

          Case enmPayrollFormat.SMOOTHPAY
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(170590)) Then
              Return False
            End If

          Case enmPayrollFormat.INFINET_CLOUD
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(144252)) Then
              Return False
            End If

          Case enmPayrollFormat.PAY_PACK
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(162470)) Then
              Return False
            End If

          Case enmPayrollFormat.MICROPAY_DRALATOR
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(147938)) Then
              Return False
            End If

          Case enmPayrollFormat.MYOB_ADVANCED_CSV
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(156932)) Then
              Return False
            End If

          Case enmPayrollFormat.E_PAYROLL_CSV
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(139932)) Then
              Return False
            End If

          Case enmPayrollFormat.CLOCK_ON
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(137146)) Then
              Return False
            End If

          Case enmPayrollFormat.NORVOTOR
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(172004)) Then
              Return False
            End If

          Case enmPayrollFormat.ACCENTIS
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(130334)) Then
              Return False
            End If

          Case enmPayrollFormat.PAY_FOCUS
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(159788)) Then
              Return False
            End If

          Case enmPayrollFormat.COMPANION_SOFTWARE
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(137660)) Then
              Return False
            End If

          Case enmPayrollFormat.HR3_TEXT_FILE
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(142402)) Then
              Return False
            End If

          Case enmPayrollFormat.MYOB_IMS
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(159334)) Then
              Return False
            End If

          Case enmPayrollFormat.CRYSTAL_PAYROLL_CSV
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(138490)) Then
              Return False
            End If

          Case enmPayrollFormat.PAY_SAUCE_CSV
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(161224)) Then
              Return False
            End If

          Case enmPayrollFormat.MYOB_ACE
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(155712)) Then
              Return False
            End If

          Case enmPayrollFormat.SMARTLY
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(170156)) Then
              Return False
            End If

          Case enmPayrollFormat.VIEWPOINT
            If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, False, StringTable.StringTable.GetMessageText(348450)) Then
              Return False
            End If

        End Select

        ' The save is reached only after every export above has succeeded. The locked-timesheet
        ' flag is passed as True here, not the caller's bAllowSaveLockedLastTimesheet, and the
        ' save result does not change the True returned below.
        SaveTimesheetAndStaff(objForm, objGarviDexSettings, dFortnightStart, objSubmitted, objTS, objPrevTS, bResubmit, True, True, True)

        ' For these two formats the user is shown a message that ends with the trimmed name of the
        ' first company file in the MYOB settings.
        If objGarviDexSettings.PayrollFormat = enmPayrollFormat.ROCKFAST OrElse objGarviDexSettings.PayrollFormat = enmPayrollFormat.MYOB_ADVANCED_CSV Then
          WelroDex.MessageBox.modMessageBox.Show(objForm, StringTable.StringTable.GetMessageText(992852) & objGlobalSettingsMYOB.CompanyFiles(0).CompanyFile.Trim())
        End If
      End If

      ' This True is returned whether or not bExported was set, so a cancelled folder prompt still
      ' reads as success to the caller.
      Return True

    ElseIf _comodFiles.LocOpts.Time.Submitting.Method = enmSubmittingMethod.SUBMIT_TO_CENTRAL Then

      ' Central route. The non-payroll email must succeed first; if it fails, the same failure
      ' message is shown and nothing is saved.
      If objGarviDexSettings.EmailNonPayrollTS Then
        If Not SendNonPayrollEmails(objGarviDexSettings, sSiteName, sCompanyName, objSubmitted, objForm, dFortnightStart) Then
          WelroDex.MessageBox.modMessageBox.Show(objForm, StringTable.StringTable.GetMessageText(992928), CStr(MsgBoxStyle.Exclamation))
          Return False
        End If
      End If

      ' The save must succeed before the payroll notice is sent, so a notice never goes out for a
      ' timesheet that failed to save.
      If Not SaveTimesheetAndStaff(objForm, objGarviDexSettings, dFortnightStart, objSubmitted, objTS, objPrevTS, bResubmit, True, bAllowSaveLockedLastTimesheet, True) Then
        WelroDex.MessageBox.modMessageBox.Show(objForm, StringTable.StringTable.GetMessageText(992928), CStr(MsgBoxStyle.Exclamation))
        Return False
      End If

      ' The start date is formatted with the subject's date pattern and converted back with CDate
      ' before it is passed on. The status text is chosen by bResubmit. Whether the notice was
      ' actually sent is not checked.
      SendPayrollEmail(objForm, sName, CDate(Format(dFortnightStart, StringTable.StringTable.GetMessageText(131546))),
                       If(bResubmit, StringTable.StringTable.GetMessageText(993020), StringTable.StringTable.GetMessageText(992998)))
      WelroDex.MessageBox.modMessageBox.Show(objForm, StringTable.StringTable.GetMessageText(993046))
      Return True

    ElseIf _comodFiles.LocOpts.Time.Submitting.Method = enmSubmittingMethod.SUBMIT_LOCAL Then

      ' Local route: save and confirm. The save result is ignored and True is returned.
      SaveTimesheetAndStaff(objForm, objGarviDexSettings, dFortnightStart, objSubmitted, objTS, objPrevTS, bResubmit, True, bAllowSaveLockedLastTimesheet, True)
      WelroDex.MessageBox.modMessageBox.Show(objForm, StringTable.StringTable.GetMessageText(993046))
      Return True

    End If

    'Email the payroll files
    sNotes = objSubmitted.Notes(dFortnightStart, True, StringTable.StringTable.GetMessageText(370528))
    ' This point is reached only by submitting methods that none of the branches above handled,
    ' such as email to payroll. Each case adds the path its export will write under the user's
    ' timesheet folder, then runs that export; a failed export returns False before any email is
    ' built.
    lstAttachments = New List(Of String)

    Select Case objGarviDexSettings.PayrollFormat
      Case enmPayrollFormat.ADP
        ' The file name carries the period's last day, which is the start plus 13 days when
        ' fortnightly or plus 6 when weekly. For example, a period starting on day 1 gives day 14,
        ' or day 7 for a weekly period.
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) &
                           Format(dFortnightStart.AddDays(CDbl(IIf(objGarviDexSettings.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(132170)) &
                           StringTable.StringTable.GetMessageText(181028))
        If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, True, StringTable.StringTable.GetMessageText(132060)) Then
          Return False
        End If

      Case enmPayrollFormat.LANDMARK
        ' Local options are read again first so that LastPayrunNumber is current. The three
        ' attachment names use LastPayrunNumber + 1 and differ only in their middle text. CInt on
        ' TABSClientID throws InvalidCastException when the client id is not numeric.
        _comodSerialise.ReadLocOpts(objForm, "", "")
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(993142) &
                           Format(_comodFiles.LocOpts.LastPayrunNumber + 1, StringTable.StringTable.GetMessageText(133038)) & StringTable.StringTable.GetMessageText(147246) &
                           Format(CInt(objGarviDexSettings.TABSClientID), StringTable.StringTable.GetMessageText(147254)))
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(993142) &
                           Format(_comodFiles.LocOpts.LastPayrunNumber + 1, StringTable.StringTable.GetMessageText(133038)) & StringTable.StringTable.GetMessageText(147276) &
                           Format(CInt(objGarviDexSettings.TABSClientID), StringTable.StringTable.GetMessageText(147254)))
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(993142) &
                           Format(_comodFiles.LocOpts.LastPayrunNumber + 1, StringTable.StringTable.GetMessageText(133038)) & StringTable.StringTable.GetMessageText(147284) &
                           Format(CInt(objGarviDexSettings.TABSClientID), StringTable.StringTable.GetMessageText(147254)))
        If Not ExportHelpers.ExportLandmark(objForm, dFortnightStart, objSubmitted, True) Then
          Return False
        End If

      Case enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS
        ' The attachment path reuses sReportFileName, which is the name the staff-hours report is
        ' written under.
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) & sReportFileName)
        If Not ExportHelpers.BuildStaffHoursReport(objForm, App.RosterHelpers.CurrentStaff, dFortnightStart, objSubmitted, "", sReportFileName, True) Then
          Return False
        End If

      Case enmPayrollFormat.PAYPAC
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(993116))
        If Not ExportHelpers.ExportPaypac(objForm, dFortnightStart, objSubmitted, True) Then
          Return False
        End If

      Case enmPayrollFormat.ATTACHE, enmPayrollFormat.ATTACHE_BI
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(136778))
        If Not ExportHelpers.ExportAttache(objForm, bParallelPayroll, objGlobalSettingsMYOB, dFortnightStart, "", Not objGarviDexSettings.FortnightlyTimesheet, objSubmitted, True) Then
          Return False
        End If

      Case enmPayrollFormat.RECKON, enmPayrollFormat.RECKON_IIF_FILE
        ' The company file name defaults to "" when no company files are configured. It is passed
        ' through RemoveInvalidFileNameChars so that it can form part of the attachment file name.
        sCompanyFile = ""
        If objGlobalSettingsMYOB.CompanyFiles.Count > 0 Then
          sCompanyFile = objGlobalSettingsMYOB.CompanyFiles(0).CompanyFile
        End If
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) &
                           _comodMain.RemoveInvalidFileNameChars(sCompanyFile) & StringTable.StringTable.GetMessageText(4832) &
                           Format(dFortnightStart.AddDays(CDbl(IIf(objGarviDexSettings.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(12760)) &
                           StringTable.StringTable.GetMessageText(26154))
        If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, True, StringTable.StringTable.GetMessageText(129706)) Then
          Return False
        End If

      Case enmPayrollFormat.TALDETEC, enmPayrollFormat.TALDETEC_CROSS_CHARGING
        ' This case builds the name from the cleaned site name rather than from a company file,
        ' with a different date pattern and suffix from the company-file cases.
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) &
                           _comodMain.RemoveInvalidFileNameChars(sSiteName) & StringTable.StringTable.GetMessageText(4832) &
                           Format(dFortnightStart.AddDays(CDbl(IIf(objGarviDexSettings.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(132170)) &
                           StringTable.StringTable.GetMessageText(26342))
        If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, True, StringTable.StringTable.GetMessageText(141802)) Then
          Return False
        End If

      Case enmPayrollFormat.MYOB_TEXT_FILE
        ' On the file route this format is in the list with no body, but on the email route it
        ' runs an export and attaches its file.
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(128178))
        If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, True, StringTable.StringTable.GetMessageText(993152)) Then
          Return False
        End If

      Case enmPayrollFormat.PAYS_ONLINE
        sCompanyFile = ""
        If objGlobalSettingsMYOB.CompanyFiles.Count > 0 Then
          sCompanyFile = objGlobalSettingsMYOB.CompanyFiles(0).CompanyFile
        End If
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) &
                           _comodMain.RemoveInvalidFileNameChars(sCompanyFile) & StringTable.StringTable.GetMessageText(4832) &
                           Format(dFortnightStart.AddDays(CDbl(IIf(objGarviDexSettings.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(12760)) &
                           StringTable.StringTable.GetMessageText(26154))
        If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, True, StringTable.StringTable.GetMessageText(161576)) Then
          Return False
        End If

      Case enmPayrollFormat.DATAPAY
        sCompanyFile = ""
        If objGlobalSettingsMYOB.CompanyFiles.Count > 0 Then
          sCompanyFile = objGlobalSettingsMYOB.CompanyFiles(0).CompanyFile
        End If
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) &
                           _comodMain.RemoveInvalidFileNameChars(sCompanyFile) & StringTable.StringTable.GetMessageText(25222) &
                           Format(dFortnightStart.AddDays(CDbl(IIf(objGarviDexSettings.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(139054)) &
                           StringTable.StringTable.GetMessageText(139070))
        If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, True, StringTable.StringTable.GetMessageText(138882)) Then
          Return False
        End If

      Case enmPayrollFormat.INFINET_CLOUD
        sCompanyFile = ""
        If objGlobalSettingsMYOB.CompanyFiles.Count > 0 Then
          sCompanyFile = objGlobalSettingsMYOB.CompanyFiles(0).CompanyFile
        End If
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) &
                           _comodMain.RemoveInvalidFileNameChars(sCompanyFile) & StringTable.StringTable.GetMessageText(4832) &
                           Format(dFortnightStart.AddDays(CDbl(IIf(objGarviDexSettings.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(131546)) &
                           StringTable.StringTable.GetMessageText(26342))
        If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, True, StringTable.StringTable.GetMessageText(144252)) Then
          Return False
        End If

      Case enmPayrollFormat.PAY_PACK
        sCompanyFile = ""
        If objGlobalSettingsMYOB.CompanyFiles.Count > 0 Then
          sCompanyFile = objGlobalSettingsMYOB.CompanyFiles(0).CompanyFile
        End If
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) &
                           _comodMain.RemoveInvalidFileNameChars(sCompanyFile) & StringTable.StringTable.GetMessageText(4832) &
                           Format(dFortnightStart.AddDays(CDbl(IIf(objGarviDexSettings.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(131546)) &
                           StringTable.StringTable.GetMessageText(26342))
        If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, True, StringTable.StringTable.GetMessageText(162470)) Then
          Return False
        End If

      Case enmPayrollFormat.E_PAYROLL_CSV
        ' Only this case creates the timesheet folder when it is missing before its path is added.
        ' Its file name uses a prefix of its own and the site name.
        If Not My.Computer.FileSystem.DirectoryExists(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username)) Then
          My.Computer.FileSystem.CreateDirectory(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username))
        End If
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(138524) &
                           sSiteName & StringTable.StringTable.GetMessageText(4832) &
                           Format(dFortnightStart.AddDays(CDbl(IIf(objGarviDexSettings.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(132170)) &
                           StringTable.StringTable.GetMessageText(26342))
        If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, True, StringTable.StringTable.GetMessageText(139932)) Then
          Return False
        End If

      Case enmPayrollFormat.NORVOTOR
        sCompanyFile = ""
        If objGlobalSettingsMYOB.CompanyFiles.Count > 0 Then
          sCompanyFile = objGlobalSettingsMYOB.CompanyFiles(0).CompanyFile
        End If
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) &
                           _comodMain.RemoveInvalidFileNameChars(sCompanyFile) & StringTable.StringTable.GetMessageText(4832) &
                           Format(dFortnightStart.AddDays(CDbl(IIf(objGarviDexSettings.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(131546)) &
                           StringTable.StringTable.GetMessageText(26342))
        If Not ExportHelpers.RunPayrollExport(objForm, bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS, objPrevPD, True, StringTable.StringTable.GetMessageText(172004)) Then
          Return False
        End If

    End Select

    ' On the email route the TABS files are attached as well as written. For the per-department
    ' formats, each department adds one attachment, and any export failure returns False before
    ' the email is built.
    If objGarviDexSettings.CreateTABSXML Then
      If objGarviDexSettings.PayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse objGarviDexSettings.PayrollFormat = enmPayrollFormat.XML_DEPARTMENTS Then
        For iDept = 0 To objGarviDexSettings.Departments.Count - 1
          sJob = objGarviDexSettings.Departments(iDept).MYOBJob
          If bParallelPayroll Then
            sJob = objGarviDexSettings.Departments(iDept).ParallelMYOBJob
          End If
          sDeptName = objGarviDexSettings.Departments(iDept).Name
          ' A department with an empty name gets no suffix, so its file name matches the
          ' single-file name built in the Else branch.
          sDeptSuffix = ""
          If sDeptName <> "" Then
            If objGarviDexSettings.PayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse objGarviDexSettings.PayrollFormat = enmPayrollFormat.XML_DEPARTMENTS Then
              sDeptSuffix = StringTable.StringTable.GetMessageText(25248) & sDeptName
            End If
          End If
          ' The path is the timesheet folder, a fixed prefix, the lower-cased TABSClientID, the
          ' period's last day in a string-table pattern, the department suffix and a fixed ending.
          sTabsFile = _comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(367578) &
                      objGarviDexSettings.TABSClientID.ToLower() &
                      Format(dFortnightStart.AddDays(CDbl(IIf(objGarviDexSettings.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(182076)) &
                      sDeptSuffix & StringTable.StringTable.GetMessageText(182104)
          lstAttachments.Add(sTabsFile)
          ' The job is cut at its first tab only when its lower-cased text contains a particular
          ' string-table text; otherwise the whole job is passed. The per-department call passes
          ' False as its last argument, while the single-file call below passes True.
          If Not ExportHelpers.ExportTabsWithBatch(objForm, bParallelPayroll, objGarviDexSettings.PayrollFormat, dFortnightStart, objSubmitted, True,
                                                   objGarviDexSettings.Departments(iDept).Name,
                                                   If(sJob.ToLower().Contains(StringTable.StringTable.GetMessageText(12144)), sJob.Split(ControlChars.Tab)(0), sJob),
                                                   objGarviDexSettings.AssignHrsToMainDept, False) Then
            Return False
          End If
        Next
      Else
        lstAttachments.Add(_comodFiles.Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(367578) &
                           objGarviDexSettings.TABSClientID.ToLower() &
                           Format(dFortnightStart.AddDays(CDbl(IIf(objGarviDexSettings.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(182076)) &
                           StringTable.StringTable.GetMessageText(182104))
        If Not ExportHelpers.ExportTabsWithBatch(objForm, bParallelPayroll, objGarviDexSettings.PayrollFormat, dFortnightStart, objSubmitted, True, "", "", False, True) Then
          Return False
        End If
      End If
    End If

    With _comodFiles.LocOpts.Time.Submitting
      ' Recipients are separated by semicolons, with the first as the main recipient and the rest
      ' added to SendTo. Parts are not trimmed, so "a;b" and "a; b" give "b" and " b". An empty
      ' setting gives one empty address.
      sAddresses = objGarviDexSettings.TimesheetToEmailAddress.Split(";"c)
      ' The notes become the email body. A read receipt goes to the user's own address only when
      ' the RequestReadReceipt option is on.
      objEmail = New ObsaTo.Core.EmailMessage(_comodFiles.LocOpts.MyEmailAddress, sAddresses(0), sSubject, sNotes, "", "",
                                                       CStr(IIf(.RequestReadReceipt, _comodFiles.LocOpts.MyEmailAddress, "")), False)
      For iAddress = 1 To sAddresses.Length - 1
        objEmail.SendTo.Add(sAddresses(iAddress))
      Next

      ' The printable report is attached from memory under sReportFileName; every other attachment
      ' is read from the path built above.
      If myPrintData IsNot Nothing Then
        objEmail.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment(sReportFileName, myPrintData.GetMemoryStream()))
      End If

      For iAttachment = 0 To lstAttachments.Count - 1
        objEmail.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment(lstAttachments(iAttachment)))
      Next

      ' The timesheet is saved only after the dialog reports at least one sent message, so a
      ' cancelled or failed send leaves it unsaved and returns False. The save result itself is
      ' not checked.
      frmEmail = New frmSendEmail(objEmail)
      frmEmail.ShowDialog(objForm)
      If frmEmail.retMessagesSent <> 0 Then
        WelroDex.MessageBox.modMessageBox.Show(objForm, StringTable.StringTable.GetMessageText(993262))
        SaveTimesheetAndStaff(objForm, objGarviDexSettings, dFortnightStart, objSubmitted, objTS, objPrevTS, bResubmit, True, bAllowSaveLockedLastTimesheet, True)
        Return True
      End If

      WelroDex.MessageBox.modMessageBox.Show(objForm, StringTable.StringTable.GetMessageText(993184))
    End With

    Return False

  End Function

  ''' <summary>
  ''' Emails a report of non-payroll staff only. Returns False when the user has no sender address,
  ''' when no print data is produced, or when the send dialog reports that nothing was sent.
  ''' </summary>
  Function SendNonPayrollEmails(ByVal objGarviDexSettings As clGarviDexSettings, ByVal sSiteName As String, ByVal sCompanyName As String,
                                ByVal objSubmitted As clSubmitted, ByVal objForm As Form, ByVal dFortnightStart As DateTime) As Boolean

    Dim sName As String
    Dim sSubject As String
    Dim sFileStem As String
    Dim sBody As String
    Dim objNonPayrollStaff As clStaff
    Dim sAttachmentName As String
    Dim sAddresses() As String
    Dim objEmail As ObsaTo.Core.EmailMessage
    Dim iAddress As Integer
    Dim objPrintData As clPrintData
    Dim frmEmail As frmSendEmail

    ' A sender address is required; a blank or all-space address stops here with a message before
    ' any report is built.
    If _comodFiles.LocOpts.MyEmailAddress.Trim() Is Nothing OrElse _comodFiles.LocOpts.MyEmailAddress.Trim() = "" Then
      WelroDex.MessageBox.modMessageBox.Show(objForm, StringTable.StringTable.GetMessageText(993406))
      Return False
    End If

    sName = sSiteName
    If sName = "" Then
      sName = sCompanyName
    End If

    sSubject = sName & StringTable.StringTable.GetMessageText(993522) & Format(dFortnightStart, StringTable.StringTable.GetMessageText(131546))
    sFileStem = sName & StringTable.StringTable.GetMessageText(993632) & Format(dFortnightStart, StringTable.StringTable.GetMessageText(131546))
    sBody = StringTable.StringTable.GetMessageText(993686) & sName & StringTable.StringTable.GetMessageText(993798) & Format(dFortnightStart, StringTable.StringTable.GetMessageText(131546))

    ' The new list holds only the entries marked as non-payroll from the current staff. When none
    ' are marked, the empty list is still passed to the conversion below.
    objNonPayrollStaff = New clStaff
    For Each objEntry As clStaff.Entry In App.RosterHelpers.CurrentStaff
      If objEntry.IsNonPayrollEntry Then
        objNonPayrollStaff.Add(objEntry)
      End If
    Next

    objPrintData = modConvertToPrintableData.ConvertSubmittedTimesheetSplitRole(objNonPayrollStaff, dFortnightStart, objSubmitted,
                     Not (objGarviDexSettings.PayrollFormat = enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS),
                     Not _comodFiles.LocOpts.Time.Submitting.ShowDollarsIntimesheet, False, _comodFiles.LocOpts.Time.Submitting.ShowDollarsIntimesheet,
                     objGarviDexSettings.PayrollFormat = enmPayrollFormat.WAGELINK OrElse objGarviDexSettings.PayrollFormat = enmPayrollFormat.E_PAYROLL_CSV OrElse objGarviDexSettings.PayrollFormat = enmPayrollFormat.XML,
                     _comodFiles.LocOpts.ShowSurnameLast, sSiteName, _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), False, False, False)
    sAttachmentName = sFileStem & StringTable.StringTable.GetMessageText(26342)

    ' The recipients come from EmailsForTSNonPayroll and are split on semicolons the same way as
    ' in the payroll email, without trimming.
    sAddresses = objGarviDexSettings.EmailsForTSNonPayroll.Split(";"c)
    objEmail = New ObsaTo.Core.EmailMessage(_comodFiles.LocOpts.MyEmailAddress, sAddresses(0), sSubject, sBody, "", "",
                                                     CStr(IIf(_comodFiles.LocOpts.Time.Submitting.RequestReadReceipt, _comodFiles.LocOpts.MyEmailAddress, "")), False)
    For iAddress = 1 To sAddresses.Length - 1
      objEmail.SendTo.Add(sAddresses(iAddress))
    Next

    ' The email object is already built at this point, but it is dropped without being sent when
    ' the conversion returned Nothing.
    If objPrintData Is Nothing Then
      Return False
    End If
    objEmail.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment(sAttachmentName, objPrintData.GetMemoryStream()))

    frmEmail = New frmSendEmail(objEmail)
    frmEmail.ShowDialog(objForm)
    If frmEmail.retMessagesSent <> 0 Then
      Return True
    End If
    Return False

  End Function

  ''' <summary>
  ''' Builds one section from the local clock file for the week at dWeekStart. When bFortnightly is
  ''' set it adds a second section for the week starting seven days later, so a fortnight gives two
  ''' sections in week order.
  ''' </summary>
  Private Function BuildClockTimesPrintData(ByVal objForm As Form, ByVal dWeekStart As DateTime, ByVal bFortnightly As Boolean) As clPrintData

    Dim objPrintData As clPrintData
    Dim objSection As clPrintData.SectionDetail
    Dim objClockTimes As clClockTimes

    objPrintData = New clPrintData
    objClockTimes = _comodSerialise.ReadLocalClockFile(Cloud.Session.modSession.Username, dWeekStart, False, -1, False, False)
    objSection = modConvertToPrintableData.CreateClockTimesPrintSection(App.RosterHelpers.CurrentStaff, dWeekStart, objClockTimes)
    objPrintData.Sections.Add(objSection)

    If bFortnightly Then
      objClockTimes = _comodSerialise.ReadLocalClockFile(Cloud.Session.modSession.Username, dWeekStart.AddDays(7), False, -1, False, False)
      objSection = modConvertToPrintableData.CreateClockTimesPrintSection(App.RosterHelpers.CurrentStaff, dWeekStart.AddDays(7), objClockTimes)
      objPrintData.Sections.Add(objSection)
    End If

    Return objPrintData

  End Function

  ''' <summary>
  ''' The timesheet is read once, for dWeekStart, and converted to a printable snapshot. The object
  ''' filled in by the read is replaced by that snapshot. When fortnightly, the second section is
  ''' built from the same snapshot for the date seven days later, with the fortnight flag set.
  ''' </summary>
  Private Function BuildPaidTimesPrintData(ByVal objForm As Form, ByVal dWeekStart As DateTime, ByVal bFortnightly As Boolean) As clPrintData

    Dim objPrintData As clPrintData
    Dim objSubmitted As clSubmitted
    Dim objTimesheet As ObsaTo.Core.Timesheet
    Dim objSection As clPrintData.SectionDetail

    objPrintData = New clPrintData
    objSubmitted = Nothing
    objTimesheet = Nothing
    _comodSerialise.ReadSubmittedOrTimesheet(objForm, Cloud.Session.modSession.Username, dWeekStart, objTimesheet, objSubmitted, False, True, False, False)
    objSubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(dWeekStart, objTimesheet, False, Nothing)

    objSection = modConvertToPrintableData.CreatePaidTimesPrintSection(App.RosterHelpers.CurrentStaff, dWeekStart, objSubmitted, False)
    objPrintData.Sections.Add(objSection)

    If bFortnightly Then
      objSection = modConvertToPrintableData.CreatePaidTimesPrintSection(App.RosterHelpers.CurrentStaff, dWeekStart.AddDays(7), objSubmitted, bFortnightly)
      objPrintData.Sections.Add(objSection)
    End If

    Return objPrintData

  End Function

  ''' <summary>
  ''' Promotes due future rates in objPrevPayDetails: any level whose future start date, compared by
  ''' date only, is on or before objDateTo gets its future rates as current ones. For example, a
  ''' future start equal to the period start is promoted, while one a day later is not. Despite its
  ''' name, sError collects the promoted level names for the message.
  ''' </summary>
  Sub ApplyFutureRates(ByVal objForm As Form, ByVal objDateTo As Date,
              ByRef objPayDetails As ObsaTo.Core.PayDetails, ByRef objPrevPayDetails As ObsaTo.Core.PayDetails)

    Dim objPayDetailsItemKey As ObsaTo.Core.PayLevelItemKey
    Dim objPayDetailsItem As ObsaTo.Core.PayLevelItem
    Dim iItem As Integer
    Dim sError As String = ""

    For iItem = 0 To objPrevPayDetails.Levels.Count - 1

      objPayDetailsItemKey = objPrevPayDetails.Levels.Keys(iItem)
      objPayDetailsItem = objPrevPayDetails.Levels.Item(objPayDetailsItemKey)

      If objPayDetailsItem.FutureRatesStartDate.Set Then

        If objPayDetailsItem.FutureRatesStartDate.Value.Date <= objDateTo.Date Then
          ' The future rates are cloned into RatesBySplit, and the future list is then replaced
          ' with a new empty one and its start date unset, so a level is never promoted twice.
          objPayDetailsItem.RatesBySplit = _comodMain.Clone(objPayDetailsItem.FutureRatesBySplit)
          objPayDetailsItem.FutureRatesBySplit = New ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.PayLevelItemSplit)
          objPayDetailsItem.FutureRatesStartDate.Set = False
          sError = sError & objPayDetailsItemKey.Name & StringTable.StringTable.GetMessageText(4824)
        End If
      End If

      objPayDetailsItem = Nothing
    Next

    'Save the new pay details file for the new pay rates.
    If sError <> "" Then
      ' The pay details are written only when at least one level was promoted. Both the current
      ' and previous pay details are passed to the write.
      _comodSerialise.WritePayDetailsAPI2_0(objForm, Cloud.Session.modSession.Username, objPayDetails, objPrevPayDetails, True, False)
      ' The message text around the promoted names depends on whether a capture is in progress.
      If AppSettings.ControlHelpers.CaptureInProgress Then
        MessageDialogs.MessageBoxCompat.ShowMessage(objForm, StringTable.StringTable.GetMessageText(364542) & sError & StringTable.StringTable.GetMessageText(993834), MsgBoxStyle.Information, Nothing)
      Else
        MessageDialogs.MessageBoxCompat.ShowMessage(objForm, StringTable.StringTable.GetMessageText(364542) & sError & StringTable.StringTable.GetMessageText(993988), MsgBoxStyle.Information, Nothing)
      End If
    End If

  End Sub

  ''' <summary>
  ''' Saves the submitted timesheet and stamps staff rates. A resubmit returns True at once with
  ''' nothing written. Every caller in this module passes True for bStandAlone and bProcessAccruals.
  ''' It returns False when accruals or the timesheet write fail, and True after a failed staff
  ''' read, because the timesheet is already saved by then.
  ''' </summary>
  Function SaveTimesheetAndStaff(ByVal objForm As Form, ByVal objGarviDexSettings As clGarviDexSettings, ByVal dFortnightStart As DateTime,
                                 ByVal objSubmitted As clSubmitted, ByVal objTS As ObsaTo.Core.Timesheet,
                                 ByVal objPrevTS As ObsaTo.Core.Timesheet, ByVal bResubmit As Boolean,
                                 ByVal bStandAlone As Boolean, ByVal bAllowSaveLockedLastTimesheet As Boolean,
                                 ByVal bProcessAccruals As Boolean) As Boolean

    Dim objStaffListOld As ObsaTo.Core.StaffList
    Dim objStaffList As ObsaTo.Core.StaffList
    Dim iStaff As Integer
    Dim sngRate As Single

    If bResubmit Then
      Return True
    End If

    ' The objSubmitted argument is rebuilt from objPrevTS, so the rows checked below always match
    ' the timesheet being saved.
    objSubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(dFortnightStart, objPrevTS, False, Nothing)

    If bStandAlone Then
      If bProcessAccruals Then
        ' Accruals are processed and recorded before the write, with the weekly flag passed as the
        ' negation of FortnightlyTimesheet. If this fails, nothing is written.
        If Not modAccruals.ProcessAccrualsAndRecordOnLockedTimesheet(objForm, Nothing, objTS, objPrevTS, dFortnightStart, Not objGarviDexSettings.FortnightlyTimesheet,
                                                                     Cloud.Session.modSession.Username, "", Cloud.Session.modSession.Username, "", "", False) Then
          Return False
        End If
      End If
      ' IsSubmitted is set before the write so that the saved copy is marked as submitted. If the
      ' write fails, the flag stays set in memory.
      objPrevTS.IsSubmitted = True
      If Not _comodSerialise.StandAloneWriteTimesheet(objForm, Cloud.Session.modSession.Username, dFortnightStart, App.RosterHelpers.CurrentStaff, Nothing, False,
                                                      objTS, objPrevTS, True, True, bAllowSaveLockedLastTimesheet, False) Then
        Return False
      End If
    Else
      If Not _comodSerialise.WriteSubmitted(objForm, Cloud.Session.modSession.Username, dFortnightStart, App.RosterHelpers.CurrentStaff, Nothing, False,
                                            objTS, objPrevTS, True, True, bAllowSaveLockedLastTimesheet) Then
        Return False
      End If
    End If

    'Update the staff rates for the staff on this timesheet
    objStaffListOld = New ObsaTo.Core.StaffList
    objStaffList = New ObsaTo.Core.StaffList
    ' If the staff cannot be read, the timesheet stays saved and rate stamping is skipped, with
    ' True returned.
    If Not _comodSerialise.ReadStaff(objForm, _comodMain.gbUsingSiteLevelDepartments, False, Cloud.Session.modSession.Username, Nothing,
                                     objStaffListOld, objStaffList, False, False, False, False, True, False, True, Nothing, False) Then
      Return True
    End If

    ' Only staff who are not terminated and whose code appears in the submitted rows are updated;
    ' an IndexOf result of -1 means the code is absent from the timesheet.
    For iStaff = 0 To objStaffList.Items.Count - 1
      If Not StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsTerminated(objStaffList.Items(iStaff)) Then
        If objSubmitted.Rows.IndexOf(objStaffList.Items(iStaff).Code) <> -1 Then
          ' The base hourly rate is taken at the period's last day, the start plus 13 days when
          ' fortnightly or plus 6 when weekly. It is computed before PayLevel is changed on the
          ' next line, so it uses the level as read.
          sngRate = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetBaseHourlyRate(objStaffList.Items(iStaff),
                      dFortnightStart.AddDays(If(objGarviDexSettings.FortnightlyTimesheet, 13, 6)),
                      _comodFiles.PayLevels, objGarviDexSettings, _comodFiles.PayLevelAutoAdjust, False, "")
          objStaffList.Items(iStaff).PayLevel = _comodMain.GetPayLevel(objStaffList.Items(iStaff).PayLevelAdjust, objStaffList.Items(iStaff).PayLevelAdjustDate, objStaffList.Items(iStaff).PayLevel)
          objStaffList.Items(iStaff).RateLastTS = sngRate
        End If
      End If
    Next

    ' CurrentStaff is replaced with the updated list before the write, so later steps in this
    ' session see the new rates even if the write below fails.
    App.RosterHelpers.CurrentStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(objStaffList)
    _comodSerialise.WriteStaffAPI2_0(objForm, Cloud.Session.modSession.Username, False, objStaffListOld, objStaffList, bAllowSaveLockedLastTimesheet, False)

    Return True

  End Function

  ''' <summary>
  ''' Runs the payroll export dialog. If the form is already disposed right after construction, it
  ''' returns False without showing anything. On success it saves with the locked-timesheet flag set
  ''' to True, and the save result is not checked. The dialog's ExportSucceeded is what is returned.
  ''' </summary>
  Private Function SubmitViaPayrollExportForm(ByVal objForm As Form, ByVal bParallelPayroll As Boolean, ByVal objGarviDexSettings As clGarviDexSettings,
                                              ByVal objGlobalSettingsMYOB As clGlobalSettings.MyobSettings, ByVal dFortnightStart As DateTime,
                                              ByVal objSubmitted As clSubmitted, ByRef objTS As ObsaTo.Core.Timesheet,
                                              ByRef objPrevTS As ObsaTo.Core.Timesheet, ByVal bResubmit As Boolean) As Boolean

    Dim frmExport As PayrollExportForms.PayrollExportForm
    Dim bExported As Boolean

    frmExport = New PayrollExportForms.PayrollExportForm(bParallelPayroll, objGarviDexSettings, objGlobalSettingsMYOB, dFortnightStart, objSubmitted, objPrevTS)
    If frmExport.IsDisposed Then
      Return False
    End If

    frmExport.ShowDialog(objForm)
    bExported = frmExport.ExportSucceeded
    If bExported Then
      SaveTimesheetAndStaff(objForm, objGarviDexSettings, dFortnightStart, objSubmitted, objTS, objPrevTS, bResubmit, True, True, True)
    End If
    Return bExported

  End Function

  Private Function ExportToSubmitFolder(ByVal objForm As Form, ByVal sFileName As String, ByVal objPrintData As clPrintData, ByVal sDescription As String) As Boolean

    Dim sFolder As String
    Dim frmStick As frmMemoryStick

    ' When the configured folder does not exist, the user is asked for a location. Cancelling
    ' returns False. A new location, when given, replaces the option value; an empty one leaves
    ' the missing path in place.
    If Not My.Computer.FileSystem.DirectoryExists(_comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation) Then
      frmStick = New frmMemoryStick(StringTable.StringTable.GetMessageText(626494), _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation)
      frmStick.ShowDialog(objForm)
      If frmStick.Cancelled Then
        Return False
      End If
      If frmStick.NewFileLocation <> "" Then
        _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation = frmStick.NewFileLocation
      End If
    End If

    sFolder = _comodFiles.LocOpts.Time.Submitting.SubmitToFileLocation
    ' The same string-table text used elsewhere between the timesheet folder and file names is
    ' appended unless the path already ends with it. An empty location makes Substring throw
    ' ArgumentOutOfRangeException, because the start index would be -1.
    If sFolder.Substring(sFolder.Length - 1) <> StringTable.StringTable.GetMessageText(17466) Then
      sFolder = sFolder & StringTable.StringTable.GetMessageText(17466)
    End If

    Return objPrintData.ExportToFile(objForm, sDescription, sFileName, sFolder, False, True)

  End Function

  Private Sub EmailWagePercentages(ByVal objForm As Form, ByVal dFortnightStart As DateTime)

    Dim sAddresses() As String
    Dim sSubject As String
    Dim sBody As String
    Dim objEmail As ObsaTo.Core.EmailMessage
    Dim iAddress As Integer

    ' The email is sent only when the wage-percentage option is on and the first address is not
    ' empty. It has no attachments, and the dialog's result is not checked.
    If _comodFiles.LocOpts.Time.EmailWagePercentages Then
      sAddresses = _comodFiles.LocOpts.Time.WagePercentageEmails.Split(";"c)
      If sAddresses(0) <> "" AndAlso sAddresses(0) IsNot Nothing Then
        ' CStr on the date uses the current culture and leaves out the time part when it is
        ' midnight.
        sSubject = StringTable.StringTable.GetMessageText(994186) & CStr(dFortnightStart) & StringTable.StringTable.GetMessageText(17374)
        sBody = StringTable.StringTable.GetMessageText(994272)
        objEmail = New ObsaTo.Core.EmailMessage(_comodFiles.LocOpts.MyEmailAddress, sAddresses(0), sSubject, sBody, "", "",
                                                         CStr(IIf(_comodFiles.LocOpts.Time.Submitting.RequestReadReceipt, _comodFiles.LocOpts.MyEmailAddress, "")), False)
        For iAddress = 1 To sAddresses.Length - 1
          objEmail.SendTo.Add(sAddresses(iAddress))
        Next
        Dim frmEmail As New frmSendEmail(objEmail)
        frmEmail.ShowDialog(objForm)
      End If
    End If

  End Sub

  ''' <summary>
  ''' Sends a plain submitted or resubmitted notice with no attachments. It uses the global GarviDex
  ''' settings, not the settings the caller is using, and does not check whether anything was sent.
  ''' </summary>
  Private Sub SendPayrollEmail(ByVal objForm As Form, ByVal sName As String, ByVal dFortnightStart As DateTime, ByVal sStatus As String)

    Dim sAddresses() As String
    Dim sSubject As String
    Dim sBody As String
    Dim objEmail As ObsaTo.Core.EmailMessage
    Dim iAddress As Integer

    ' The flag, the recipients and the weekly-or-fortnightly wording all come from the global
    ' GarviDex settings. A blank first address stops the email even when later addresses are
    ' present.
    If _comodFiles.GarviDex.EmailPayrollWhenSubmitted Then
      sAddresses = _comodFiles.GarviDex.TimesheetToEmailAddress.Split(";"c)
      If sAddresses(0) <> "" AndAlso sAddresses(0) IsNot Nothing Then
        sSubject = StringTable.StringTable.GetMessageText(994468) & sName & StringTable.StringTable.GetMessageText(994500) & sStatus & StringTable.StringTable.GetMessageText(17374)
        ' The body repeats the name and status, then uses the global fortnight flag to choose
        ' between two period texts, and ends with the start date rendered by CStr in the current
        ' culture.
        sBody = StringTable.StringTable.GetMessageText(994524) & sName & StringTable.StringTable.GetMessageText(994500) & sStatus &
                StringTable.StringTable.GetMessageText(125860) &
                If(_comodFiles.GarviDex.FortnightlyTimesheet, StringTable.StringTable.GetMessageText(125882), StringTable.StringTable.GetMessageText(125904)) &
                StringTable.StringTable.GetMessageText(237334) & CStr(dFortnightStart) & StringTable.StringTable.GetMessageText(994564)
        objEmail = New ObsaTo.Core.EmailMessage(_comodFiles.LocOpts.MyEmailAddress, sAddresses(0), sSubject, sBody, "", "",
                                                         CStr(IIf(_comodFiles.LocOpts.Time.Submitting.RequestReadReceipt, _comodFiles.LocOpts.MyEmailAddress, "")), False)
        For iAddress = 1 To sAddresses.Length - 1
          objEmail.SendTo.Add(sAddresses(iAddress))
        Next
        Dim frmEmail As New frmSendEmail(objEmail)
        frmEmail.ShowDialog(objForm)
      End If
    End If

  End Sub

End Module
End Namespace
