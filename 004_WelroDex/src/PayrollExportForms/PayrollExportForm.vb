' Runs a payroll export for one timesheet period as soon as the form is shown, then reports the
' outcome to the user. The constructor only stores its inputs and sets the caption from the
' payroll format. The Shown handler builds a submitted item from the first site's settings, may
' prompt for credentials, and passes everything to a PayrollExporter whose progress events drive
' the progress bar. After a successful export it shows a message for the format. For the PRECEDA
' and MICROSOFT_NAV formats it also builds a timesheet summary file and emails it together with
' the exported file. Callers read ExportSucceeded once the form has closed.
Imports ObsaTo.Core
Imports WelroDex
Imports WelroDex.modEnums

Namespace PayrollExportForms
''' <summary>
''' Callers build it with every input, show it, and read ExportSucceeded afterwards; the form closes
''' itself on every path through the export.
''' </summary>
Friend Class PayrollExportForm


    ''' <summary>
    ''' Set only after PerformExport returns, so it stays False when the user cancels the credential
    ''' prompt and the form closes early.
    ''' </summary>
    Public ExportSucceeded As Boolean = False
    Dim periodEnding As Date
    Dim submittedTimesheet As clSubmitted
    ''' <summary>
    ''' Kept as given, not passed through Clone like the submitted timesheet, and handed to the
    ''' award lookup and the submitted item in Shown.
    ''' </summary>
    Dim currentTimesheet As Timesheet
    Dim newVersionAvailable As Boolean = False
    Dim payrollSettings As clGarviDexSettings
    Dim myobConfig As clGlobalSettings.MyobSettings
    ''' <summary>
    ''' Nothing is exported here; the work waits for the Shown event so that the form and its
    ''' progress bar are on screen while the export runs.
    ''' </summary>
    Sub New(ByVal myNewVersionAvail As Boolean, ByVal settings As clGarviDexSettings, ByVal MyMYOB As clGlobalSettings.MyobSettings,
            ByVal NewPeriodEndingDate As Date, ByVal OldTimesheet As clSubmitted, ByVal NewTimesheet As Timesheet)

        ' This call is required by the designer.
        InitializeComponent()
        Dim PayrollFormat As enmPayrollFormat
        ' Add any initialization after the InitializeComponent() call.
        newVersionAvailable = myNewVersionAvail

        payrollSettings = settings

        myobConfig = MyMYOB

        PayrollFormat = settings.PayrollFormat

        ' Several formats share one caption, and any format not listed falls to the generic
        ' caption in Case Else.
        Select Case PayrollFormat
            Case enmPayrollFormat.MICROPAY_DALSALIO, enmPayrollFormat.MICROPAY_MERIDIAN, enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                Text = StringTable.StringTable.GetMessageText(627340)
            Case enmPayrollFormat.MYOB, enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.MYOB_ADVANCED_API, enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                Text = "MYOB"
            Case enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, enmPayrollFormat.RECKON_ONE
                Text = "Reckon"
            Case enmPayrollFormat.HR3
                Text = "HR3"
            Case enmPayrollFormat.IPAYROLL
                Text = "iPayroll"
            Case enmPayrollFormat.MYOB_ACE
                Text = "MYOB ACE"
            Case enmPayrollFormat.SMARTLY
                Text = StringTable.StringTable.GetMessageText(627632)
            Case enmPayrollFormat.KEYPAY_TIMES, enmPayrollFormat.KEYPAY
                Text = "KeyPay"
            Case enmPayrollFormat.SAASU
                Text = "SAASU"
            Case enmPayrollFormat.VIEWPOINT
                Text = "Viewpoint"
            Case enmPayrollFormat.XERO_API, enmPayrollFormat.XERO_WEB_AUTH_ONCE
                Text = "Xero"
            Case enmPayrollFormat.SYBIZ
                Text = StringTable.StringTable.GetMessageText(627442)
            Case enmPayrollFormat.MYOB_TEXT_FILE
                Text = StringTable.StringTable.GetMessageText(627066)
            Case enmPayrollFormat.E_PAYDAY_CSV
                Text = StringTable.StringTable.GetMessageText(627122)
            Case enmPayrollFormat.PRECEDA, enmPayrollFormat.MICROSOFT_NAV
                Text = "CSV File Export"
            Case enmPayrollFormat.PAYTEK
                Text = StringTable.StringTable.GetMessageText(627176)
            Case enmPayrollFormat.FLAREHR
                Text = "FlareHR"
            Case enmPayrollFormat.SAPPHIRE_ONE
                Text = "Sapphire.One"
            Case Else
                Text = "Exporting"
        End Select

        ' Stored through _comodMain.Clone; Shown passes this stored value through Clone again when
        ' it builds the submitted item.
        submittedTimesheet = _comodMain.Clone(Of clSubmitted)(OldTimesheet)
        currentTimesheet = NewTimesheet
        periodEnding = NewPeriodEndingDate

    End Sub

    ''' <summary>
    ''' The message text is ignored and only the bar moves. The value is assigned directly, so the
    ''' exporter must report values within the bar's Minimum to Maximum range, or WinForms throws.
    ''' Both Refresh calls force a repaint, because the export runs synchronously on the UI thread
    ''' and no paint messages are processed until it returns.
    ''' </summary>
    Private Sub OnProgressChanged(ByVal message As String, ByVal progressValue As Integer)
        StatusProgressBar.Value = progressValue
        StatusProgressBar.Refresh()
        Refresh()
    End Sub

    Private Sub PayrollExportForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Skinning happens on Load, before Shown starts the export, so the export runs on the
        ' skinned, screen-fitted form.
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

#Region "Export"
    ''' <summary>
    ''' The whole export flow runs synchronously inside this handler. Every path ends in Close,
    ''' whether the user cancels, the export fails, validation fails or the export completes.
    ''' </summary>
    Private Sub PayrollExportForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim companyFile As String = ""
        Dim jobNumber As String = ""
        Dim myobAdvanced As clGlobalSettings.MyobSettings.clMYOBAdvanced
        Dim employeePayDetails As PayDetails
        Dim payGroupBatch As String
        Dim submittedItem As clSubmittedItem
        Dim printData As clPrintData
        Dim exportResult As Boolean
        Dim exporter As PayrollExporter
        Dim myobForExport As clGlobalSettings.MyobSettings
        Dim payrollUserId, payrollPassword As String
        Dim credentialsForm As frmPromptCred
        Dim printTitle, emailSubject, emailBody As String
        Dim attachmentNames As List(Of String)
        Dim isWeekly As Boolean
        Dim siteIndex As Integer
        Dim summaryPrintData, departmentPrintData As clPrintData
        Dim printDeductions, printOnCosts As Boolean
        Dim emailAddresses() As String
        Dim email As EmailMessage
        Dim timesheetFile As String
        Dim missingCodes As List(Of String)
        Dim rowIndex, staffIndex, addressIndex, nameIndex, attachmentIndex As Integer
        Dim missingNames As String
        Dim fileName, exportName As String
        Dim fileStream As System.IO.MemoryStream
        Dim award As CustomisedAward

        ' Starts empty and is filled only from the first company file below; the other branches
        ' leave it blank for the submitted item.
        myobAdvanced = New clGlobalSettings.MyobSettings.clMYOBAdvanced

        ' The order of these checks matters. HR3 always gets a blank job number, even when company
        ' files exist. Otherwise the first company file supplies the company file, job number and
        ' advanced credentials. Only when there are no company files and the format is
        ' E_PAYROLL_CSV does the job number come from the first site's location ID. Any other case
        ' leaves both strings empty.
        If payrollSettings.PayrollFormat = enmPayrollFormat.HR3 Then
            jobNumber = ""
        ElseIf myobConfig.CompanyFiles.Count > 0 Then
            companyFile = myobConfig.CompanyFiles(0).CompanyFile
            jobNumber = myobConfig.CompanyFiles(0).JobNumber
            myobAdvanced.URL = myobConfig.CompanyFiles(0).MYOBAdvanced.URL
            myobAdvanced.ClientId = myobConfig.CompanyFiles(0).MYOBAdvanced.ClientId
            myobAdvanced.ClientSecret = myobConfig.CompanyFiles(0).MYOBAdvanced.ClientSecret
        ElseIf payrollSettings.PayrollFormat = enmPayrollFormat.E_PAYROLL_CSV Then
            jobNumber = _comodFiles.GarviDex.Sites(0).TABSLocationID
        End If

        employeePayDetails = New PayDetails
        ' Pay details are read for the current session user into employeePayDetails, which is
        ' later handed to the exporter.
        PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.Read(Me, WelroDex.Cloud.Session.modSession.Username, Nothing, employeePayDetails, True, False)

        payGroupBatch = _comodFiles.GarviDex.Sites(0).PayGroupBatch
        ' The pay group batch of the first site selects which customised award the helper weighs
        ' against the timesheet's own. The chosen award goes to the submitted item and to the
        ' print options dialog.
        award = _comodMain.UseCustomisedAwardFromTimesheetOrServer(currentTimesheet, _comodFiles.CustomisedAwardBatches.Items(payGroupBatch).CustomisedAward)

        ' Everything site-specific comes from the first site. The weekly argument is the inverse
        ' of FortnightlyTimesheet, and a clone of the stored timesheet is passed rather than the
        ' field itself.
        submittedItem = New clSubmittedItem(_comodFiles.GarviDex.Sites(0).Server, _comodFiles.GarviDex.Sites(0).Password, companyFile, myobAdvanced, _comodMain.Clone(Of clSubmitted)(submittedTimesheet),
            currentTimesheet, WelroDex.Cloud.Session.modSession.Username, _comodFiles.GarviDex.Sites(0).FullSiteName, periodEnding, Not _comodFiles.GarviDex.FortnightlyTimesheet,
            payGroupBatch, jobNumber, _comodFiles.GarviDex.Sites(0).TABSLocationID, _comodFiles.GarviDex.Sites(0).SeparatePayrollForMainSite, award)

        printData = New clPrintData
        exportResult = False

        exporter = New PayrollExporter
        ' Attached only for the length of PerformExport and detached right after it.
        AddHandler exporter.Progress_Changed, AddressOf OnProgressChanged

        myobForExport = myobConfig
        ' The stored user ID and password are the defaults; they are replaced below only when the
        ' settings ask for a prompt.
        payrollUserId = _comodMain.GetUserIdForPayrollSystem(myobConfig)
        payrollPassword = _comodMain.GetPasswordForPayrollSystem(myobConfig)
        _comodMain.GetMyMYOBEmailForPayrollSystem(myobConfig)
        _comodMain.GetMyMYOBPasswordForPayrollSystem(myobConfig)

        ' The prompt appears only when PromptCred is set and the format is not one of the three
        ' excluded here; for those three, the stored credentials from above are used.
        If myobForExport.PromptCred Then
            If payrollSettings.PayrollFormat <> enmPayrollFormat.RECKON_HOSTED AndAlso payrollSettings.PayrollFormat <> enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE AndAlso payrollSettings.PayrollFormat <> enmPayrollFormat.QUICKBOOKS Then
                credentialsForm = New frmPromptCred(payrollSettings.PayrollFormat)
                credentialsForm.ShowDialog(Me)

                ' Cancelling closes the form before any export takes place, so ExportSucceeded
                ' keeps its initial False.
                If credentialsForm.retCancelled Then
                    Close()
                    Exit Sub
                End If

                payrollUserId = credentialsForm.retUserID
                payrollPassword = credentialsForm.retPassword
            End If
        End If

        ' exportResult starts False and is read afterwards as the outcome. Only PRECEDA and
        ' MICROSOFT_NAV get the timesheet folder as an output path; every other format gets an
        ' empty string. The site name is the first site's full name when a site exists, otherwise
        ' the default site name for MICROSOFT_NAV, otherwise empty.
        exporter.PerformExport(Me, newVersionAvailable, payrollSettings, myobConfig,
                               If(payrollSettings.PayrollFormat = enmPayrollFormat.PRECEDA OrElse payrollSettings.PayrollFormat = enmPayrollFormat.MICROSOFT_NAV, _comodFiles.Paths.Timesheet(WelroDex.Cloud.Session.modSession.Host, WelroDex.Cloud.Session.modSession.Username), ""),
                               employeePayDetails, _comodFiles.StaffAPI, submittedItem, exportResult, payrollUserId, payrollPassword,
                               _comodMain.GetMYOBJobSplitType(payrollSettings.PayrollFormat, myobConfig),
                               App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, myobForExport.DoNotUpdateHourlyRates, periodEnding,
                               CStr(IIf(_comodFiles.GarviDex.Sites.Count > 0, _comodFiles.GarviDex.Sites(0).FullSiteName, If(_comodFiles.GarviDex.PayrollFormat = enmPayrollFormat.MICROSOFT_NAV, App.RosterHelpers.DefaultSiteName, ""))),
                               printData, False, myobForExport.AllocTSToDay, myobForExport.NoNegOneTS, myobForExport.OnlyCheckHourlyRates)

        ' The local reference is dropped once its flags have been passed to the exporter.
        myobForExport = Nothing
        RemoveHandler exporter.Progress_Changed, AddressOf OnProgressChanged

        ' Any sections the exporter added to printData are offered for printing before the result
        ' is checked, so this dialog can appear even after a failed export.
        If printData.Sections.Count > 0 Then
            ' The title joins a string-table caption with the period ending date, formatted with a
            ' pattern that also comes from the string table.
            printTitle = StringTable.StringTable.GetMessageText(365998) & Format(periodEnding, StringTable.StringTable.GetMessageText(12760))
            Dim printOptions As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(366026), StringTable.StringTable.GetMessageText(366052), printTitle, printData, award, False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
            printOptions.ShowDialog(Me)
        End If

        ' Assigned before the failure exit so the caller sees False when the export failed.
        ExportSucceeded = exportResult

        If Not exportResult Then
            Close()
            Exit Sub
        End If

        ' Each format maps to its own message text under a shared caption. Only PRECEDA and
        ' MICROSOFT_NAV do more work, and any format not listed falls through to a generic
        ' message.
        Select Case payrollSettings.PayrollFormat
            Case enmPayrollFormat.HR3
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(627964), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_ONE
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(627914), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.IPAYROLL
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(629002), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.MYOB, enmPayrollFormat.MYOB_ADVANCED_API, enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.MYOB_TEXT_FILE, enmPayrollFormat.MYOB_EXO, enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(627868), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.KEYPAY_TIMES, enmPayrollFormat.KEYPAY
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(628054), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.SAASU
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(629088), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.VIEWPOINT
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(629152), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.XERO_API, enmPayrollFormat.XERO_WEB_AUTH_ONCE
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(628008), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.SYBIZ
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(628372), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.E_PAYDAY_CSV
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(628104), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.SYMPAC
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(628322), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.PAYTEK
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(628272), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.FLAREHR
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(628158), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.SAPPHIRE_ONE
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(628210), StringTable.StringTable.GetMessageText(143256))

            Case enmPayrollFormat.PRECEDA, enmPayrollFormat.MICROSOFT_NAV
                ' A sender address is required to send the summary. Without it the form closes
                ' with ExportSucceeded already True and no email is sent.
                If _comodFiles.LocOpts.MyEmailAddress = "" Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(628420), MsgBoxStyle.OkOnly, Nothing)
                    Close()
                    Exit Sub
                End If

                ' The subject and body use the submitted item's start date and the timesheet notes
                ' for that date; the default site name leads the body.
                emailSubject = StringTable.StringTable.GetMessageText(370486) & Format(submittedItem.StartDate, StringTable.StringTable.GetMessageText(131546))
                emailBody = ""
                attachmentNames = New List(Of String)
                emailBody = emailBody & App.RosterHelpers.DefaultSiteName & StringTable.StringTable.GetMessageText(72780) & submittedItem.Sheet.Notes(submittedItem.StartDate, True, StringTable.StringTable.GetMessageText(370528)) & StringTable.StringTable.GetMessageText(4824)

                ' The summary is weekly when the global setting is not fortnightly, or when the
                ' site that matches the item's name has ProcessWeekly set. If no site matches
                ' (index -1), the global choice stands.
                isWeekly = Not _comodFiles.GarviDex.FortnightlyTimesheet
                siteIndex = _comodFiles.GarviDex.Sites.IndexOf(submittedItem.SiteName)
                If siteIndex <> -1 Then
                    If _comodFiles.GarviDex.Sites(siteIndex).ProcessWeekly Then
                        isWeekly = True
                    End If
                End If

                ' MICROSOFT_NAV needs an external payroll code for each listed staff member. Rows
                ' whose staff code is not found, or whose staff member is hidden from the
                ' timesheet, are skipped. For example, rows for A (no code), B (has a code) and C
                ' (hidden, no code) give a missing list of just A.
                If payrollSettings.PayrollFormat = enmPayrollFormat.MICROSOFT_NAV Then
                    missingCodes = New List(Of String)
                    For rowIndex = 0 To submittedItem.Sheet.Rows.Count - 1
                        staffIndex = submittedItem.Sheet.Staff.IndexOf(submittedItem.Sheet.Rows(rowIndex).StaffCode, True)
                        If staffIndex <> -1 Then
                            If Not submittedItem.Sheet.Staff(staffIndex).DoNotShowOnTimesheet Then
                                If submittedItem.Sheet.Staff(staffIndex).ExternalPayrollCode = "" Then
                                    missingCodes.Add(submittedItem.Sheet.Staff(staffIndex).FullName(False, False, False, False))
                                End If
                            End If
                        End If
                    Next

                    ' Names are joined with the string-table separator placed only between
                    ' entries, so [A, B] becomes A, separator, B, with no trailing separator.
                    If missingCodes.Count > 0 Then
                        missingNames = ""
                        For nameIndex = 0 To missingCodes.Count - 1
                            If missingNames <> "" Then
                                missingNames = missingNames & StringTable.StringTable.GetMessageText(4824)
                            End If
                            missingNames &= missingCodes(nameIndex)
                        Next
                        ' Stops before any summary file is written or email is built, so the user
                        ' must fix the codes and export again.
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(628576) & missingNames, MsgBoxStyle.OkOnly, Nothing)
                        Close()
                        Exit Sub
                    End If
                End If

                ' Both print data objects start empty; only the summary data is later written to a
                ' file, while the department sections are filled but not attached.
                summaryPrintData = New clPrintData
                departmentPrintData = New clPrintData
                printDeductions = False
                printOnCosts = False
                ' Dollars depend on the user's financial permission and the global summary
                ' setting. Deductions, allowances and on-costs are all passed as False here.
                AddTimesheetSummarySections(submittedItem.FullSiteName, False, submittedItem.Sheet.Staff, submittedItem.Sheet, submittedItem.StartDate, summaryPrintData, isWeekly,
                                            _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), _comodFiles.GlobalSettings.DollarsOnTSSummary, printDeductions, printDeductions, printOnCosts, departmentPrintData, WelroDex.Cloud.Session.modSession.Username)

                ' exportName carries no extension. ExportToFile writes it with the extension text
                ' into the timesheet folder, and the bare name is kept so the attachment loop
                ' below can rebuild that same path.
                exportName = StringTable.StringTable.GetMessageText(369884) & App.RosterHelpers.DefaultSiteName & StringTable.StringTable.GetMessageText(4832) & submittedItem.StartDate.ToString(StringTable.StringTable.GetMessageText(131546))
                summaryPrintData.ExportToFile(Me, "", exportName & StringTable.StringTable.GetMessageText(26342), _comodFiles.Paths.Timesheet(WelroDex.Cloud.Session.modSession.Host, WelroDex.Cloud.Session.modSession.Username), True, True)
                attachmentNames.Add(exportName)

                ' String.Split always returns at least one element, so element 0 exists even for
                ' an empty setting. For "a;b;c", a is the first recipient and b and c are added in
                ' the loop.
                emailAddresses = _comodFiles.GarviDex.TimesheetToEmailAddress.Split(New Char() {";"c})
                email = New EmailMessage(_comodFiles.LocOpts.MyEmailAddress, emailAddresses(0), emailSubject, emailBody, "", "", "", False)
                For addressIndex = 1 To emailAddresses.Length - 1
                    email.SendTo.Add(emailAddresses(addressIndex))
                Next

                ' The exported payroll file is attached only if it exists; a missing file is
                ' skipped silently. For MICROSOFT_NAV the file name is built from the site name
                ' and start date. Other formats use a fixed name, attached under a fixed display
                ' name.
                timesheetFile = ""
                If payrollSettings.PayrollFormat = enmPayrollFormat.MICROSOFT_NAV Then
                    fileName = StringTable.StringTable.GetMessageText(170306) & App.RosterHelpers.DefaultSiteName & StringTable.StringTable.GetMessageText(5448) & submittedItem.StartDate.ToString(StringTable.StringTable.GetMessageText(148510)) & StringTable.StringTable.GetMessageText(26342)
                    timesheetFile = _comodFiles.Paths.Timesheet(WelroDex.Cloud.Session.modSession.Host, WelroDex.Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) & fileName
                    If System.IO.File.Exists(timesheetFile) Then
                        ' The file is read fully into memory before the attachment is created, and
                        ' the stream is closed straight after it is added.
                        fileStream = New System.IO.MemoryStream(System.IO.File.ReadAllBytes(timesheetFile), False)
                        email.Attachments.Add(New EmailMessage.Attachment(fileName, fileStream))
                        fileStream.Close()
                    End If
                Else
                    timesheetFile = _comodFiles.Paths.Timesheet(WelroDex.Cloud.Session.modSession.Host, WelroDex.Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(163274)
                    If System.IO.File.Exists(timesheetFile) Then
                        fileStream = New System.IO.MemoryStream(System.IO.File.ReadAllBytes(timesheetFile), False)
                        email.Attachments.Add(New EmailMessage.Attachment(StringTable.StringTable.GetMessageText(369912), fileStream))
                        fileStream.Close()
                    End If
                End If

                ' Each summary path is rebuilt exactly as ExportToFile wrote it. Here the full
                ' path is used as the attachment name, unlike the payroll file above.
                For attachmentIndex = 0 To attachmentNames.Count - 1
                    If System.IO.File.Exists(_comodFiles.Paths.Timesheet(WelroDex.Cloud.Session.modSession.Host, WelroDex.Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) & attachmentNames(attachmentIndex) & StringTable.StringTable.GetMessageText(26342)) Then
                        fileStream = New System.IO.MemoryStream(System.IO.File.ReadAllBytes(_comodFiles.Paths.Timesheet(WelroDex.Cloud.Session.modSession.Host, WelroDex.Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) & attachmentNames(attachmentIndex) & StringTable.StringTable.GetMessageText(26342)), False)
                        email.Attachments.Add(New EmailMessage.Attachment(_comodFiles.Paths.Timesheet(WelroDex.Cloud.Session.modSession.Host, WelroDex.Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) & attachmentNames(attachmentIndex) & StringTable.StringTable.GetMessageText(26342), fileStream))
                        fileStream.Close()
                    End If
                Next

                ' Success is judged only by at least one message being reported as sent by the
                ' send dialog.
                Dim sendForm As New frmSendEmail(email)
                sendForm.ShowDialog(Me)
                If sendForm.retMessagesSent >= 1 Then
                    If payrollSettings.PayrollFormat = enmPayrollFormat.MICROSOFT_NAV Then
                        Try
                            ' The new name drops the last four characters of fileName and appends
                            ' a suffix, so "abc.csv" becomes "abc" plus the suffix text. Any
                            ' rename error is swallowed, so the success message still appears.
                            My.Computer.FileSystem.RenameFile(timesheetFile, fileName.Substring(0, fileName.Length - 4) & StringTable.StringTable.GetMessageText(139070))
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            ' For the other format, the new name is built from a fixed prefix, the
                            ' formatted start date and the same suffix; rename errors are ignored
                            ' here too.
                            My.Computer.FileSystem.RenameFile(timesheetFile, StringTable.StringTable.GetMessageText(369936) & Format(submittedItem.StartDate, StringTable.StringTable.GetMessageText(131546)) & StringTable.StringTable.GetMessageText(139070))
                        Catch ex As Exception
                        End Try
                    End If
                    ' Marks the local submitted item only; ExportSucceeded was already set from
                    ' the export result.
                    submittedItem.Success = True
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(628904), MsgBoxStyle.OkOnly, Nothing)
                Else
                    ' The export itself still counts as successful; only the email step is
                    ' reported as not sent, naming the site.
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(367644) & submittedItem.FullSiteName & StringTable.StringTable.GetMessageText(17374), MsgBoxStyle.OkOnly, Nothing)
                End If

            Case Else
                ' Formats with no dedicated success text share this generic message.
                WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(629208), StringTable.StringTable.GetMessageText(143256))
        End Select

        Close()
    End Sub

    ''' <summary>
    ''' Adds one overall summary section to summaryPrintData and, when any paid split has a
    ''' department, one extra section per distinct department to departmentPrintData.
    ''' </summary>
    Private Sub AddTimesheetSummarySections(ByVal siteFullName As String, ByVal printForCompany As Boolean, ByVal staff As clStaff, ByVal timesheet As clSubmitted, ByVal periodEndingDate As Date,
                                            ByRef summaryPrintData As clPrintData, ByVal weeklyTimesheet As Boolean, ByVal canSeeFinancials As Boolean, ByVal showDollars As Boolean,
                                            ByVal printDeductions As Boolean, ByVal printAllowances As Boolean, ByVal printOnCosts As Boolean,
                                            ByRef departmentPrintData As clPrintData, ByVal userName As String)

        Dim payGroup As clGroups.clPayGroup
        Dim hasDepartments As Boolean
        Dim rowIndex, dayIndex, splitIndex, departmentIndex As Integer
        Dim departments As List(Of String)

        ' The pay group is looked up by the period ending date and shared by every section built
        ' below.
        payGroup = _comodFiles.Groups.At(periodEndingDate)
        hasDepartments = False

        ' Without financial permission dollars are hidden, whatever the caller passed in for
        ' showDollars.
        If Not canSeeFinancials Then
            showDollars = False
        End If

        ' Sorting and refreshing wage rates and terminations change the timesheet passed in, and
        ' must happen before the summaries read its rows and rates.
        timesheet.Rows.Sort(staff, False, False, False, False)
        timesheet.UpdateWageRatesAndTerminations(staff, "", timesheet.TimeSheetStartDate)

        departments = New List(Of String)
        ' Collects distinct non-blank departments in the order they are first seen across all
        ' rows, days and paid splits. For example, splits "A", "", "B", "A" give [A, B].
        For rowIndex = 0 To timesheet.Rows.Count - 1
            For dayIndex = 0 To timesheet.Rows(rowIndex).Days.Count - 1
                For splitIndex = 0 To timesheet.Rows(rowIndex).Days(dayIndex).PaidSplits.Count - 1
                    If timesheet.Rows(rowIndex).Days(dayIndex).PaidSplits(splitIndex).Department <> "" Then
                        hasDepartments = True
                        If Not departments.Contains(timesheet.Rows(rowIndex).Days(dayIndex).PaidSplits(splitIndex).Department) Then
                            departments.Add(timesheet.Rows(rowIndex).Days(dayIndex).PaidSplits(splitIndex).Department)
                        End If
                    End If
                Next
            Next
        Next

        ' Department sections are built only when at least one split named a department; otherwise
        ' departmentPrintData is left unchanged.
        If hasDepartments Then
            For departmentIndex = 0 To departments.Count - 1
                departmentPrintData.Sections.Add(_comodMain.SummaryData(userName, periodEndingDate, staff, siteFullName, printForCompany, timesheet, payGroup, departments(departmentIndex), weeklyTimesheet,
                                                                        canSeeFinancials, showDollars, printDeductions, printAllowances, printOnCosts, False))
            Next
        End If

        ' The overall section uses a blank department and is always added, whether or not
        ' departments were found.
        summaryPrintData.Sections.Add(_comodMain.SummaryData(userName, periodEndingDate, staff, siteFullName, printForCompany, timesheet, payGroup, "", weeklyTimesheet,
                                                             canSeeFinancials, showDollars, printDeductions, printAllowances, printOnCosts, False))

    End Sub

#End Region


End Class
End Namespace
