' Exports payroll for each submitted site item through one payroll database object, and builds a
' print report of per-site detail rows plus an optional corrections report. The database is
' created for the configured payroll format and initialised once, then each item gets its pay
' group read, its staff loaded and cloned, two report sections set up, and ExportPayroll called.
' The status string that ExportPayroll returns decides whether the item succeeded, whether the
' user is asked to continue, or, for Reckon hosted formats, whether to retry on a file-based
' database. Finalise runs only when every item has been handled without an early return.
Option Explicit On

Imports System.IO
Imports Renci.SshNet

Namespace WelroDex
Partial Public Class PayrollExporter

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Public Function PerformCentralExport(ByRef Form As Form, ByVal RunningParallel As Boolean, ByVal GarvidexSettings As clGarviDexSettings, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal CentralSiteName As String,
                                         ByRef inoutParentFilePath As String, ByVal subColl As List(Of clSubmittedItem), ByVal PeriodEndDate As Date,
                                         ByVal UserID As String, ByVal Password As String, ByVal RegLine1 As String, ByVal RegLine2 As String,
                                         ByVal DoNotUpdateHourlyRates As Boolean, ByVal ComparisonOnly As Boolean, ByRef outprnCorrections As clPrintData, ByVal CheckForDifferencesInsteadOfUpdatingRates As Boolean,
                                         ByVal AllocTSToDay As Boolean, ByVal NoNegOneTS As Boolean, ByVal CreateUnreallocatedtimesheets As Boolean,
                                         ByVal ReadPayGroup As PayrollExporter.delReadPayGroup) As clPrintData
        ' The registration lines are stored in class fields before any export runs, so that later
        ' calls in this class can read them.
        _registrationLine1 = RegLine1
        _registrationLine2 = RegLine2

        Dim PayPeriodEnumDone As Boolean
        Dim prn As New clPrintData
        ' The corrections report is replaced with a fresh object before any early return, so the
        ' caller never gets back one from an earlier run.
        outprnCorrections = New clPrintData
        Dim db As IAppInfo = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Form, GarvidexSettings.PayrollFormat)
        Dim mRestartSession As Boolean

        ' Only two formats need adjusting before Initialise. ADP clears the mappings, and
        ' MYOB_WEB_AUTH_ONCE sets the global site name used for API authentication to the central
        ' site.
        Select Case GarvidexSettings.PayrollFormat
            Case enmPayrollFormat.ADP
                ' ADP uses Company file in Payroll Mappings
                Mappings.Mappings = Nothing
            Case enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                gsSiteNameToUseForAuthThroughAPI = CentralSiteName
        End Select

        Dim PayDetails As New ObsaTo.Core.PayDetails
        ' Pay details are read once for the central site, and that single object is passed to the
        ' export of every item.
        PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.Read(Form, CentralSiteName, Nothing, PayDetails, True, False)

        ' A null path becomes an empty string before Initialise, which may replace it through the
        ' ByRef parameter.
        If inoutParentFilePath Is Nothing Then inoutParentFilePath = ""
        ' If initialisation fails, the empty report is returned at once and Finalise is never
        ' called.
        If Not db.Initialise(Form, Mappings, inoutParentFilePath, PeriodEndDate) Then
            Return prn
        End If

        Dim SitesWithWarnings As New List(Of String)

        Dim StaffColl As New clStaff
        Dim StaffListColl As New ObsaTo.Core.StaffList

        ' Each submitted item is exported in turn, and its Success flag is set or cleared by the
        ' status handling below.
        For iCounter = 0 To subColl.Count - 1
            ReadPayGroup(subColl(iCounter).PayGroupBatchName)

            RaiseEvent GetStaffFile(subColl(iCounter).SiteName, StaffColl, StaffListColl, True)
            ' When running in parallel, each entry of the clone gets its parallel payroll code as
            ' its external payroll code.
            Dim StaffColleRef = Clone(StaffColl)
            If RunningParallel Then
                For iCounter3 = 0 To StaffColleRef.Count - 1
                    StaffColleRef(iCounter3).ExternalPayrollCode = StaffColleRef(iCounter3).ParallelPayrollCode
                Next
            End If


            ' The section title is built from message texts. The weekly text or the other one is
            ' chosen by IsWeekly, and the start date is formatted with a message-text pattern. The
            ' section is stored in a field so that it is shared with the rest of the class while
            ' ExportPayroll runs.
            _detailSection = New clPrintData.SectionDetail(StringTable.StringTable.GetMessageText(125790) & db.App_Title & StringTable.StringTable.GetMessageText(125860) & IIf(subColl(iCounter).IsWeekly, StringTable.StringTable.GetMessageText(125904), StringTable.StringTable.GetMessageText(125882)) & StringTable.StringTable.GetMessageText(125916) & Format(subColl(iCounter).StartDate, StringTable.StringTable.GetMessageText(22826)) & StringTable.StringTable.GetMessageText(126568) & subColl(iCounter).FullSiteName, 10, 28, 100, False)
            Dim rhd As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
            rhd.Cells.AddText(StringTable.StringTable.GetMessageText(25432))
            rhd.Cells.AddText(StringTable.StringTable.GetMessageText(125942))
            rhd.Cells.AddText(StringTable.StringTable.GetMessageText(125968))
            rhd.Cells.AddText(db.App_Title & StringTable.StringTable.GetMessageText(126004))
            rhd.Cells.AddText(StringTable.StringTable.GetMessageText(126020))
            _detailSection.HeadingRows.Add(rhd)

            ' The corrections section gets its own title and a three-column heading, aligned left,
            ' in place of the centred five-column detail heading.
            _correctionsSection = New clPrintData.SectionDetail(StringTable.StringTable.GetMessageText(126052) & db.App_Title & StringTable.StringTable.GetMessageText(126102) & IIf(subColl(iCounter).IsWeekly, StringTable.StringTable.GetMessageText(125904), StringTable.StringTable.GetMessageText(125882)) & StringTable.StringTable.GetMessageText(125916) & Format(subColl(iCounter).StartDate, StringTable.StringTable.GetMessageText(22826)) & StringTable.StringTable.GetMessageText(126568) & subColl(iCounter).FullSiteName, 33, 20, 100, False)
            rhd = New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
            rhd.Cells.AddText(StringTable.StringTable.GetMessageText(25432), enumTextAlignment.MiddleLeft)
            rhd.Cells.AddText(StringTable.StringTable.GetMessageText(125942), enumTextAlignment.MiddleLeft)
            rhd.Cells.AddText(StringTable.StringTable.GetMessageText(126176), enumTextAlignment.MiddleLeft)
            _correctionsSection.HeadingRows.Add(rhd)

            ' Reset for each item, so a site is only listed in the warnings if its own export sets
            ' this flag.
            PayPeriodEnumDone = False
            ' The department list is replaced with an empty one unless the item's departments are
            ' controlled centrally.
            If Not subColl(iCounter).DeptsControlledCentrally Then
                Depts = New clDepartments
            End If

            Dim sStatus As String
            Do
                sStatus = ExportPayroll(Form, db, RunningParallel, GarvidexSettings, Mappings, StaffListColl, PayDetails, subColl(iCounter).FullSiteName, subColl(iCounter).SiteName, subColl(iCounter).SeparatePayrollForMainSite, subColl(iCounter).PayGroupBatchName, subColl(iCounter).StartDate, subColl(iCounter).Sheet, UserID, Password, subColl(iCounter).CompanyFile, GetMYOBJobSplitType(GarvidexSettings.PayrollFormat, Mappings), PayPeriodEnumDone, DoNotUpdateHourlyRates, ComparisonOnly, CheckForDifferencesInsteadOfUpdatingRates, AllocTSToDay, subColl(iCounter).MYOBJobNumber, NoNegOneTS, CreateUnreallocatedtimesheets, subColl(iCounter).IsWeekly, subColl(iCounter).DeptsControlledCentrally, subColl(iCounter).Depts, subColl(iCounter).RolesControlledCentrally, subColl(iCounter).Roles, "")

                ' Once a Reckon retry has set this flag, it stays True for every later export, so
                ' after each of those exports the database is recreated from the factory and
                ' initialised again.
                If mRestartSession Then
                    db = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Form, GarvidexSettings.PayrollFormat)
                    db.Initialise(Form, Mappings, inoutParentFilePath, PeriodEndDate)
                End If

                ' Any detail rows present after the export are sorted by the first column, given a
                ' regular 12-point left style, and appended to the main report.
                If _detailSection.Rows.Count > 0 Then
                    _detailSection.SortByColumn(0)
                    For i = 0 To _detailSection.Rows.Count - 1
                        _detailSection.ApplyRowStyle(i, enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
                    Next
                    prn.Sections.Add(_detailSection)
                End If

                ' Corrections are only kept when one of the three flags means rates are being
                ' checked or compared instead of updated.
                If DoNotUpdateHourlyRates OrElse ComparisonOnly OrElse CheckForDifferencesInsteadOfUpdatingRates Then
                    If _correctionsSection.Rows.Count > 0 Then
                        _correctionsSection.SortByColumn(0)
                        For i = 0 To _correctionsSection.Rows.Count - 1
                            _correctionsSection.ApplyRowStyle(i, enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
                        Next
                        outprnCorrections.Sections.Add(_correctionsSection)
                    End If
                End If

                ' An empty status means the export succeeded, and the loop for this item ends.
                If sStatus = "" Then
                    subColl(iCounter).Success = True
                    Exit Do
                ElseIf sStatus.StartsWith(StringTable.StringTable.GetMessageText(126250)) Then

                    subColl(iCounter).Success = True
                    sStatus = StringTable.StringTable.GetMessageText(126582) & subColl(iCounter).FullSiteName & StringTable.StringTable.GetMessageText(126680) & sStatus
                    ' For the last item the message is only shown. For earlier items the user is
                    ' asked whether to continue, and No returns at once without calling Finalise.
                    If iCounter = subColl.Count - 1 Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Form, sStatus, MsgBoxStyle.OkOnly, Nothing)
                        Exit Do
                    Else
                        If MessageDialogs.MessageBoxCompat.ShowMessage(Form, sStatus & StringTable.StringTable.GetMessageText(126694), MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                            Return prn
                        End If
                        Exit Do
                    End If
                Else
                    ' Any other status is a failure, and the site name is added to it before it is
                    ' shown.
                    sStatus = StringTable.StringTable.GetMessageText(126824) & subColl(iCounter).FullSiteName & StringTable.StringTable.GetMessageText(126680) & sStatus
                    ' For both Micropay Meridian formats a failure stops the whole run. Every
                    ' earlier item is marked unsuccessful, the message is shown, and the function
                    ' returns without calling Finalise.
                    If GarvidexSettings.PayrollFormat = enmPayrollFormat.MICROPAY_MERIDIAN OrElse GarvidexSettings.PayrollFormat = enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES Then
                        For i = 0 To iCounter - 1
                            subColl(i).Success = False
                        Next
                        MessageDialogs.MessageBoxCompat.ShowMessage(Form, sStatus, MsgBoxStyle.OkOnly, Nothing)
                        Return prn
                    ElseIf iCounter = subColl.Count - 1 Then
                        Select Case GarvidexSettings.PayrollFormat
                            ' For Reckon hosted formats the user may choose a retry. The status is
                            ' cleared, the database is swapped for clDB_Reckon_IIF_File, and
                            ' because nothing exits the loop, ExportPayroll runs again for the
                            ' same item.
                            Case enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                                If MessageDialogs.MessageBoxCompat.ShowMessage(Form, sStatus & StringTable.StringTable.GetMessageText(126368), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing) = DialogResult.Yes Then
                                    sStatus = ""
                                    mRestartSession = True
                                    db = New clDB_Reckon_IIF_File
                                    If Not db.Initialise(Form, Mappings, inoutParentFilePath, PeriodEndDate) Then Return prn
                                Else
                                    Exit Do
                                End If

                            ' For other formats, a failure on the last item is shown and the loop
                            ' ends with the item's Success flag unchanged.
                            Case Else
                                MessageDialogs.MessageBoxCompat.ShowMessage(Form, sStatus, MsgBoxStyle.OkOnly, Nothing)
                                Exit Do
                        End Select

                    Else
                        Select Case GarvidexSettings.PayrollFormat
                            Case enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                                If MessageDialogs.MessageBoxCompat.ShowMessage(Form, sStatus & StringTable.StringTable.GetMessageText(126368), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing) = DialogResult.Yes Then
                                    sStatus = ""
                                    mRestartSession = True
                                    db = New clDB_Reckon_IIF_File
                                    If Not db.Initialise(Form, Mappings, inoutParentFilePath, PeriodEndDate) Then Return prn
                                Else
                                    ' If the user declines the Reckon retry on an item that is not
                                    ' the last, a second confirmation is shown, with No as the
                                    ' default, before moving on to the next item.
                                    If MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(126920), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                                        Return prn
                                    End If
                                    Exit Do
                                End If

                            Case Else
                                ' For other formats a failure on an item that is not the last asks
                                ' whether to continue, with No as the default button. No returns
                                ' the report built so far.
                                If MessageDialogs.MessageBoxCompat.ShowMessage(Form, sStatus & StringTable.StringTable.GetMessageText(126694), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                                    Return prn
                                End If
                                Exit Do
                        End Select

                    End If
                End If

            Loop

            ' A site is added at most once, even when several items share the same site name.
            If PayPeriodEnumDone AndAlso Not SitesWithWarnings.Contains(subColl(iCounter).SiteName) Then SitesWithWarnings.Add(subColl(iCounter).SiteName)
        Next

        ' Full site names are joined with a message-text separator. For example, three warned
        ' sites give the first name followed by two separator-and-name pairs, and all of them
        ' appear in one warning.
        If SitesWithWarnings.Count > 0 Then
            Dim s As String = GarviDex.GetFullSiteName(SitesWithWarnings(0))
            For iCounter = 1 To SitesWithWarnings.Count - 1
                s = s & StringTable.StringTable.GetMessageText(4824) & GarviDex.GetFullSiteName(SitesWithWarnings(iCounter))
            Next
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(127042) & s, MsgBoxStyle.Exclamation, Nothing)
        End If

        ' Reached only when every item's loop has ended through Exit Do, so the database is
        ' finalised once after all exports.
        db.Finalise(Mappings)
        Return prn
    End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
End Class
End Namespace
