' Runs one payroll export and builds its printable detail and corrections reports. PerformExport
' creates a store for the chosen payroll format and initialises it over the pay period. It then
' sets up the two report sections in shared fields and hands the work to ExportPayroll, which
' fills those sections. Afterwards it sorts and styles the rows, copies the sections into the
' returned reports, turns ExportPayroll's message into outSuccess, and closes the store with
' FinaliseStore. For two hosted formats a failed export can be retried against a file-based store
' by jumping back to the site-name step.
Imports C1.C1Report
Imports WelroDex.Cloud
Imports WelroDex.Cloud.Session
Imports WelroDex.Cloud.Network
Imports C1.Win.C1FlexGrid
Imports SolriNia
Imports ObsaTo
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization
Imports Renci.SshNet.Sftp
Imports Renci.SshNet
Imports System.IO.Compression
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports WelroDex.clNetwork


Namespace WelroDex
Partial Public Class PayrollExporter

#Region "Variables"

#End Region

    ''' <summary>
    ''' Runs one export for the period starting StartDate and returns the detail report. outSuccess
    ''' reports the result, and outprnCorrections receives the corrections report. If DB.Initialise
    ''' fails, it returns at once with outSuccess False and FinaliseStore is not called.
    ''' </summary>
    Function PerformExport(ByRef Form As Form, ByVal RunningParallel As Boolean, ByVal GarvidexSettings As clGarviDexSettings, ByVal Mappings As clGlobalSettings.MyobSettings, _
                                        ByRef inoutParentFilePath As String, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal stfAPI As ObsaTo.Core.StaffList, ByVal subUse As clSubmittedItem, ByRef outSuccess As Boolean, UserID As String, Password As String, JobSplitType As _comodMain.enumJobSplitType, RegLine1 As String, _
                                        RegLine2 As String, DoNotUpdateHourlyRates As Boolean, StartDate As Date, FullSiteName As String, ByRef outprnCorrections As clPrintData, ComparisonOnly As Boolean, AllocTSToDay As Boolean, NoNegOneTS As Boolean, CheckForDifferencesInsteadOfUpdatingRates As Boolean) As clPrintData

        Dim DB As IAppInfo
        Dim prnDetail As clPrintData
        Dim hRow As clPrintData.HeadingRowDetail
        Dim siteName As String
        Dim sMessage As String
        Dim Gr_X As Integer
        Dim Gr_Y As Integer
        Dim Group As clGroups.clPayGroup
        Dim i As Integer
        Dim idx As Integer
        Dim JobNumber As String
        Dim SubmitFilePath As String
        Dim userNameAPI As String

Step1:
        ' For the auth-once web format, the session user name is stored globally as the site name
        ' used for authentication, before any store is created.
        If GarvidexSettings.PayrollFormat = enmPayrollFormat.MYOB_WEB_AUTH_ONCE Then
            _comodMain.gsSiteNameToUseForAuthThroughAPI = modSession.Username
        End If

        ' Round-tripping through the short date string drops the time part, so the period end
        ' computed later lands on a whole date: StartDate plus 6 days, or plus 13 when fortnightly
        ' timesheets are on. A start on day 1 ends on day 7 or day 14.
        StartDate = CDate(StartDate.ToShortDateString())
        ' These are stored in shared fields rather than passed as arguments, so other members of
        ' the class read them during the export.
        _registrationLine1 = RegLine1
        _registrationLine2 = RegLine2
Step2:
        prnDetail = New clPrintData
        ' Created early so that a failed initialisation still returns empty reports rather than
        ' Nothing. The corrections report is replaced again once the sections are built.
        outprnCorrections = New clPrintData

Step3:
        DB = CreateDB(Form, GarvidexSettings.PayrollFormat)

Step5:

Step8:
        ' For this format the mappings come from the pay groups for the start date rather than
        ' from settings. There is one mapping per group and column pair, so 2 groups with 3
        ' columns give 6 mappings. Any mappings already in the list are discarded.
        If GarvidexSettings.PayrollFormat = enmPayrollFormat.ADP Then

            Mappings.Mappings = New List(Of clGlobalSettings.MyobSettings.clMapping)
Step9:

            Group = Groups(StartDate)

            For Gr_X = 0 To Group.Groups.Count - 1

Step24:
                For Gr_Y = 0 To Group.Columns.Count - 1

                    Mappings.Mappings.Add(New clGlobalSettings.MyobSettings.clMapping("", Group.Groups.Item(Gr_X).Name, Group.Columns.Item(Gr_Y).Name, Group.Columns.Item(Gr_Y).PayrollCode))

                Next

            Next

        End If

        ' The period end uses the global fortnightly flag, the same flag used for the report
        ' titles and the submit file name below.
        If Not DB.Initialise(Form, Mappings, inoutParentFilePath, StartDate.AddDays(IIf(GarviDex.FortnightlyTimesheet, 13, 6))) Then
            outSuccess = False
            Return prnDetail
        End If

        ' The detail section is kept in a field so ExportPayroll can add rows to it. Its heading
        ' row has five columns.
        _detailSection = New clPrintData.SectionDetail(CStr(WrapIndex(125790) & GetAppTitle(DB) & WrapIndex(125860) & IIf(GarviDex.FortnightlyTimesheet, StringTable.StringTable.GetMessageText(125882), StringTable.StringTable.GetMessageText(125904)) & WrapIndex(125916) & Format(StartDate, CStr(WrapIndex(22826)))), 10, 28, 100, False)
        hRow = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        hRow.Cells.AddText(StringTable.StringTable.GetMessageText(25432))
        hRow.Cells.AddText(StringTable.StringTable.GetMessageText(125942))
        hRow.Cells.AddText(CStr(WrapIndex(125968)))
        hRow.Cells.AddText(CStr(GetAppTitle(DB) & WrapIndex(126004)))
        hRow.Cells.AddText(CStr(WrapIndex(126020)))
        _detailSection.HeadingRows.Add(hRow)

        ' The corrections section is built the same way, with three heading columns, and is also
        ' filled during the export.
        _correctionsSection = New clPrintData.SectionDetail(CStr(StringTable.StringTable.GetMessageText(126052) & GetAppTitle(DB) & WrapIndex(126102) & IIf(GarviDex.FortnightlyTimesheet, WrapIndex(125882), WrapIndex(125904)) & WrapIndex(125916) & Format(StartDate, CStr(WrapIndex(22826)))), 33, 20, 100, False)
        hRow = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        hRow.Cells.AddText(StringTable.StringTable.GetMessageText(25432), modPrint.enumTextAlignment.MiddleLeft)
        hRow.Cells.AddText(CStr(WrapIndex(125942)), modPrint.enumTextAlignment.MiddleLeft)
        hRow.Cells.AddText(StringTable.StringTable.GetMessageText(126176), modPrint.enumTextAlignment.MiddleLeft)
        _correctionsSection.HeadingRows.Add(hRow)

        outprnCorrections = New clPrintData

        siteName = ""
        ' siteName stays empty unless the format is one of those matched below.
        userNameAPI = modSession.Username

Step10:
        Select Case GarvidexSettings.PayrollFormat
            Case enmPayrollFormat.MICROSOFT_NAV, enmPayrollFormat.SMOOTHPAY, enmPayrollFormat.PAY_FOCUS, enmPayrollFormat.COMPANION_SOFTWARE, enmPayrollFormat.HR3_TEXT_FILE, enmPayrollFormat.MYOB_IMS
                siteName = App.RosterHelpers.DefaultSiteName
            Case enmPayrollFormat.E_PAYROLL_CSV
                siteName = GarvidexSettings.Sites(0).FullSiteName
            Case enmPayrollFormat.HR3
                ' This step runs only when a submit location is set. It builds the file name from
                ' the sanitised job number and the period end, then deletes any file already at
                ' that path before ExportPayroll runs.
                If LocOpts.Time.Submitting.SubmitToFileLocation <> "" Then
                    ' A blank job number falls back to the first site's full name. This means
                    ' Mappings.CompanyFiles and GarviDex.Sites must each hold at least one entry.
                    JobNumber = If(Mappings.CompanyFiles(0).JobNumber <> "", Mappings.CompanyFiles(0).JobNumber, GarviDex.Sites(0).FullSiteName)
                    SubmitFilePath = LocOpts.Time.Submitting.SubmitToFileLocation & CStr(WrapIndex(17466)) & SanitizeFileName(JobNumber) & CStr(WrapIndex(4832)) & Format(StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6)), CStr(WrapIndex(12760))) & StringTable.StringTable.GetMessageText(126218)
                    If My.Computer.FileSystem.FileExists(SubmitFilePath) Then
                        My.Computer.FileSystem.DeleteFile(SubmitFilePath)
                    End If
                End If
        End Select

        ' An empty return means success. Any other text is a message for the user and is
        ' interpreted below.
        sMessage = ExportPayroll(Form, DB, RunningParallel, GarvidexSettings, Mappings, stfAPI, payDetUse, siteName, userNameAPI, "", "", subUse.StartDate, subUse.Sheet, UserID, Password, subUse.CompanyFile, JobSplitType, False, DoNotUpdateHourlyRates, ComparisonOnly, CheckForDifferencesInsteadOfUpdatingRates, AllocTSToDay, subUse.MYOBJobNumber, NoNegOneTS, False, Not GarviDex.FortnightlyTimesheet, False, New List(Of clGarviDexSettings.clDepartment), False, New clSiteSettings.clAllowances, inoutParentFilePath)

        ' Sections are added only when they have rows, so an export that produced nothing returns
        ' a report with no sections.
        If _detailSection.Rows.Count > 0 Then
            _detailSection.SortByColumn(0)
            For i = 0 To _detailSection.Rows.Count - 1
                _detailSection.ApplyRowStyle(i, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
            Next
            prnDetail.Sections.Add(_detailSection)
        End If

        ' Corrections are reported only when rates are not being updated or the run is a
        ' comparison. Otherwise the collected rows are dropped.
        If DoNotUpdateHourlyRates OrElse ComparisonOnly Then
            If _correctionsSection.Rows.Count > 0 Then
                _correctionsSection.SortByColumn(0)
                For idx = 0 To _correctionsSection.Rows.Count - 1
                    _correctionsSection.ApplyRowStyle(idx, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
                Next
                outprnCorrections.Sections.Add(_correctionsSection)
            End If
        End If

        If sMessage = "" Then
            outSuccess = True
        ElseIf sMessage.StartsWith(CStr(WrapIndex(126250))) Then
            outSuccess = True
            sMessage = CStr(WrapIndex(126270)) & sMessage
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, sMessage, MsgBoxStyle.OkOnly, Nothing)
        Else
            Select Case GarvidexSettings.PayrollFormat
                ' For these two hosted formats the user may retry. A file-based store replaces DB
                ' and is initialised for the same period, then control returns to Step10 to pick
                ' the site name and export again. If that initialisation fails, the function
                ' returns without FinaliseStore.
                Case enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Form, CStr(sMessage & WrapIndex(126368)), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing) = DialogResult.Yes Then
                        sMessage = ""
                        DB = New clDB_Reckon_IIF_File
                        If Not DB.Initialise(Form, Mappings, inoutParentFilePath, StartDate.AddDays(IIf(GarviDex.FortnightlyTimesheet, 13, 6))) Then
                            outSuccess = False
                            Return prnDetail
                        End If
                        GoTo Step10
                    Else
                        outSuccess = False
                        sMessage = StringTable.StringTable.GetMessageText(126472) & sMessage
                        MessageDialogs.MessageBoxCompat.ShowMessage(Form, sMessage, MsgBoxStyle.OkOnly, Nothing)
                    End If
                Case Else
                    outSuccess = False
                    sMessage = CStr(WrapIndex(126472)) & sMessage
                    MessageDialogs.MessageBoxCompat.ShowMessage(Form, sMessage, MsgBoxStyle.OkOnly, Nothing)
            End Select
        End If

        ' This line is reached on success and on a declined or non-retryable failure, so the store
        ' is finalised in every case except a failed Initialise.
        FinaliseStore(DB, Mappings)
        Return prnDetail

    End Function

End Class
End Namespace
