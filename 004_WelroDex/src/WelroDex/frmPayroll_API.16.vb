' Runs one payroll export on the form, carrying each selected site as a PayrollItem that holds its
' timesheets, mapping data and a Success flag from the timesheet read through to the accrual pass.
' Much of the work goes through shared state that each step reloads in turn: the connected session
' site, Depts, SiteSettings, LocOpts and the loaded pay groups. Per-site values are therefore
' cloned into the item before the next site's read replaces them. The steps run in a fixed order:
' rates are applied, timesheets read, hours reallocated and restored, and only then does a format
' branch export. Accruals are processed only for items a branch marked successful. Many exits
' after the timesheets are read save the items with SavePayrollItems(…, True, True), while the
' normal end of the run passes False as the last argument.
Imports WelroDex.modEnums
Imports System.Xml
Imports System.Security.Permissions
Imports System.IO
Imports System.ServiceModel
Imports System.Collections.Generic
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.AccrualUtilsv2_0
Imports MessageDialogs

Namespace WelroDex
    Partial Public Class frmPayroll_API
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Exports the selected sites' payroll for the period ending on dtpEndingOn. It builds one
        ''' PayrollItem per selected site and reads each timesheet. For bureau locations it loads
        ''' central departments and roles. It warns about multi store staff, reallocates or restores
        ''' hours where the format needs it, then writes, uploads or emails per format. Successful
        ''' items then get accruals, the items are saved and all timesheet notes are shown.
        ''' AllGarviDexSiteIndicesInList is used only for the TABS entity check.
        ''' </summary>
        Protected Sub DoExport(ByVal GarviDexSiteIndices As List(Of Integer), ByVal RunningParallel As Boolean, ByVal GarvidexSettings As clGarviDexSettings, _
                               ByVal Mappings As clGlobalSettings.MyobSettings, ByVal AllGarviDexSiteIndicesInList As List(Of Integer), ByVal PromptForDays As Boolean, _
                               ByVal FormatType As String)
            ' Formatting the picker value to text and letting VB convert it back to Date drops any
            ' time of day, so the AddDays arithmetic below works on whole dates. Both week starts
            ' are counted back from the ending date. With an ending date on the 14th of a month,
            ' dtMonday1 is the 1st (13 days back) and dtTuesday2 is the 8th, seven days later,
            ' whatever weekday that happens to be.
            Dim dtSunday As Date = Format(dtpEndingOn.Value, "MMM dd, yyyy")
            Dim dtMonday1 As Date = dtSunday.AddDays(-13)
            Dim dtTuesday2 As Date = dtMonday1.AddDays(7)
            ' A fortnightly timesheet starts at the first of the two weeks and a weekly one at the
            ' second, so in the example above the period begins on the 1st or on the 8th. IIf
            ' evaluates both branches and returns Object, which is converted back to Date on
            ' assignment.
            Dim dtWeekCommencing As Date = IIf(GarviDex.FortnightlyTimesheet, dtMonday1, dtTuesday2)

            Dim PayrollItems As New List(Of PayrollItem)

            ' Fixed once here from the format and the session user name, and used only in the
            ' TaldeTec combine step at the end.
            Dim TaldeTecCSV As Boolean = (GarvidexSettings.PayrollFormat = enmPayrollFormat.TALDETEC AndAlso Cloud.Session.modSession.Username = "Principal")

            ' Future rates are applied once for the whole run, keyed on the period start, before
            ' any timesheet is read and before staff rates are refreshed per site further down.
            ApplyFutureRates(dtWeekCommencing)

            ' Builds PayrollItems in the same order as GarviDexSiteIndices. Several branches below
            ' copy Success between cloned lists and this list by position, so that order must be
            ' kept.
            For Counter As Integer = 0 To GarviDexSiteIndices.Count - 1
                Dim i As Integer = GarviDexSiteIndices.Item(Counter)
                ' Under the TABS format, a selected site that belongs to a TABS entity can only be
                ' exported together with the entity's other sites that appear in the list.
                ' Entities collects the full names of those listed sites for the message.
                ' WrongSite turns True when any of them is missing from GarviDexSiteIndices, and
                ' the whole export then stops before any timesheet is read or file written.
                If GarvidexSettings.PayrollFormat = enmPayrollFormat.TABS Then
                    Dim vTemp As String = ""
                    Dim TABSEntityName As String = GlobalSettings.GetTABSEntity(GarviDex.Sites.Item(i).SiteName, vTemp)

                    If TABSEntityName <> "" Then
                        Dim WrongSite As Boolean = False
                        Dim Entities As New List(Of String)

                        ' TemporaryList holds the site codes that share the entity. It is compared
                        ' against every site in AllGarviDexSiteIndicesInList, not only the
                        ' selected ones, which is what lets the check find entity sites the user
                        ' left unticked.
                        Dim TemporaryList As List(Of String) = GlobalSettings.GetAllSitesWithTABSEntity(TABSEntityName, False)

                        If TemporaryList.Count > 0 Then
                            For CounterX As Integer = 0 To AllGarviDexSiteIndicesInList.Count - 1
                                If TemporaryList.Contains(GarviDex.Sites.Item(AllGarviDexSiteIndicesInList(CounterX)).SiteName) Then
                                    Entities.Add(GarviDex.Sites.Item(AllGarviDexSiteIndicesInList(CounterX)).FullSiteName)

                                    If GarviDexSiteIndices.Contains(AllGarviDexSiteIndicesInList(CounterX)) = False Then
                                        WrongSite = True
                                    End If
                                End If
                            Next
                        End If

                        ' The error text lists every listed site of the entity, selected or not,
                        ' one per line, so the user can see which sites have to be ticked
                        ' together.
                        If WrongSite Then
                            Dim ResultingString As String = "USER ERROR: Unable to export due to wrong site selected." + vbNewLine
                            ResultingString += "The following sites have the same TABS Entity as the one selected."

                            For CounterX As Integer = 0 To Entities.Count - 1
                                ResultingString += vbNewLine + Entities.Item(CounterX)
                            Next

                            MessageBoxCompat.ShowMessage(Me, ResultingString, MsgBoxStyle.OkOnly, Nothing)
                            Exit Sub
                        End If
                    End If
                End If

                Dim NewDateWeekEnding As Date
                ' A site processed weekly gets the second week's start date even when the company
                ' timesheet is fortnightly, so in a fortnightly setup it covers only the last
                ' seven days. IsWeekly below follows the same rule: weekly when the timesheet is
                ' not fortnightly or when the site is set to process weekly.
                Dim dtWeeklyTimesheet As Boolean = GarviDex.Sites.Item(i).ProcessWeekly
                If dtWeeklyTimesheet Then
                    NewDateWeekEnding = dtTuesday2
                Else
                    NewDateWeekEnding = dtWeekCommencing
                End If

                Dim IsWeekly As Boolean = Not GarviDex.FortnightlyTimesheet
                If GarviDex.Sites.Item(i).ProcessWeekly = True Then IsWeekly = True

                Dim id As clGarviDexSettings.clSite = GarviDex.Sites.Item(i)

                ' Mappings is a ByVal parameter, so swapping Nothing for an empty settings object
                ' only affects this call. It lets IndexOfCompanyFile and the later branches that
                ' read Mappings, such as the credential lookups and PerformCentralExport, work on
                ' an object instead of Nothing.
                If Mappings Is Nothing Then Mappings = New clGlobalSettings.MyobSettings

                ' j is this site's position in the company file mappings, or -1 when the site has
                ' no mapping. That value decides which PayrollItem constructor arguments are used
                ' below.
                Dim j As Integer = Mappings.IndexOfCompanyFile(id.SiteName)

                Dim TABSLocationID As String = ""
                ' For the WAGELINK, WAGELINK_DEPARTMENT_XMLS, XML, XML_DEPARTMENTS and
                ' E_PAYROLL_CSV formats the location ID comes straight from the site record. For
                ' every other format TABSLocationID is handed to GetTABSEntity as its second
                ' argument, the same way vTemp is used above, and the entity name it returns is
                ' ignored here.
                Select Case GarvidexSettings.PayrollFormat
                    Case enmPayrollFormat.WAGELINK, enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, _
                        enmPayrollFormat.XML, enmPayrollFormat.XML_DEPARTMENTS, enmPayrollFormat.E_PAYROLL_CSV
                        TABSLocationID = id.TABSLocationID
                    Case Else
                        GlobalSettings.GetTABSEntity(id.SiteName, TABSLocationID)
                End Select

                ' The customised award is looked up by the site's own pay group batch name and
                ' stored on the item. Several format writers later receive it as customisedAward.
                Dim ca As CustomisedAward = CustomisedAwardBatches.Items(id.PayGroupBatch).CustomisedAward

                ' Without a mapping the item gets an empty company file and a new clMYOBAdvanced
                ' object. The E_PAYROLL_CSV variant differs only in putting the location ID into
                ' the job number slot as well as the location slot. With a mapping, the company
                ' file, its MYOBAdvanced settings and its job number are used, except that HR3
                ' gets an empty job number.
                If j = -1 Then
                    If GarvidexSettings.PayrollFormat <> enmPayrollFormat.E_PAYROLL_CSV Then
                        Dim p As New PayrollItem(id.Server, id.Password, "", New clGlobalSettings.MyobSettings.clMYOBAdvanced, New Timesheet, New Timesheet, id.SiteName, id.FullSiteName, _
                                                 NewDateWeekEnding, _
                                                 IsWeekly, id.PayGroupBatch, "", TABSLocationID, _
                                                 id.SeparatePayrollForMainSite, ca)
                        PayrollItems.Add(p)
                    Else
                        Dim p As New PayrollItem(id.Server, id.Password, "", New clGlobalSettings.MyobSettings.clMYOBAdvanced, New Timesheet, New Timesheet, id.SiteName, id.FullSiteName, _
                                                 NewDateWeekEnding, _
                                                 IsWeekly, id.PayGroupBatch, TABSLocationID, TABSLocationID, _
                                                 id.SeparatePayrollForMainSite, ca)
                        PayrollItems.Add(p)
                    End If
                Else
                    Dim p As New PayrollItem(id.Server, id.Password, Mappings.CompanyFiles(j).CompanyFile, Mappings.CompanyFiles(j).MYOBAdvanced, New Timesheet, New Timesheet, id.SiteName, id.FullSiteName, _
                                             NewDateWeekEnding, _
                                             IsWeekly, id.PayGroupBatch, If(GarvidexSettings.PayrollFormat = enmPayrollFormat.HR3, "", Mappings.CompanyFiles(j).JobNumber), TABSLocationID, _
                                             id.SeparatePayrollForMainSite, ca)
                    PayrollItems.Add(p)
                End If
                ' The pay group batch name defaults to the site's own batch. A site whose payroll
                ' runs under a main site takes the main site's batch when that main site is found
                ' in GarviDex.Sites. The branches that load pay groups by PayGroupBatchName then
                ' use the main site's groups.
                PayrollItems.Last.PayGroupBatchName = id.PayGroupBatch

                ' A main site code that is not found leaves the site's own batch name in place
                ' rather than failing the run.
                If id.SeparatePayrollForMainSite <> "" Then
                    Dim iTemp As Integer = GarviDex.Sites.IndexOf(id.SeparatePayrollForMainSite)
                    If iTemp <> -1 Then
                        PayrollItems.Last.PayGroupBatchName = GarviDex.Sites.Item(iTemp).PayGroupBatch
                    End If
                End If

                id = Nothing
            Next

            ' This second pass reads every item's timesheet before any format-specific work
            ' starts. A failed read ends the export at once.
            For Counter As Integer = 0 To PayrollItems.Count - 1
                Dim SiteInfo As PayrollItem = PayrollItems.Item(Counter)
                ' The item's NonPayrollShifts, TimesheetOrig and TimesheetToUpdate are passed in
                ' to receive the site's timesheet for the item's start date. TimesheetToUpdate is
                ' the one the format branches export from. TimesheetOrig is passed alongside it
                ' when the timesheet is written back and during the accrual pass.
                If _comodSerialise.CentralisedReadTimesheet(Me, False, False, SiteInfo.SiteName, SiteInfo.StartDate, Nothing, SiteInfo.NonPayrollShifts, Nothing, SiteInfo.TimesheetOrig, SiteInfo.TimesheetToUpdate, True, False, True, False) = False Then
                    Exit Sub
                End If

                ' At a centralised payroll bureau, departments and roles belong to the individual
                ' sites, but Depts and SiteSettings are shared globals that hold whatever was read
                ' last. The code connects to the site that stores the data, reads it, and clones
                ' the lists into the item so that reading the next site cannot overwrite them.
                ' When the item's site is paid under a main site that can be found, the main site
                ' is the one connected to.
                If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
                    ' Departments are fetched per site only under ALLOW_SETUP_AT_SITE. With any
                    ' other department option, the item's Depts and DeptsControlledCentrally keep
                    ' whatever values the PayrollItem constructor gave them.
                    If GarviDex.DepartmentOption = enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                        Dim idx As Integer = GarviDex.Sites.IndexOf(SiteInfo.SiteName)
                        Dim SiteToStoreAt As Integer
                        If idx <> -1 Then
                            SiteToStoreAt = idx
                            If GarviDex.Sites.Item(idx).SeparatePayrollForMainSite <> "" Then
                                Dim idxMain As Integer = GarviDex.Sites.IndexOf(GarviDex.Sites.Item(idx).SeparatePayrollForMainSite)
                                If idxMain <> -1 Then
                                    SiteToStoreAt = idxMain
                                End If
                            End If

                            If SiteToStoreAt <> -1 Then
                                Dim id As clGarviDexSettings.clSite = GarviDex.Sites.Item(SiteToStoreAt)
                                ' ConnectToSite receives the site's server joined with a
                                ' message-text suffix, both as the server and inside the
                                ' Paths.Root call, the same way as every other ConnectToSite call
                                ' in this method. A failed connection unlocks the form and stops
                                ' the run.
                                If StartupHelpers.StartupTasks.ConnectToSite(Me, id.Server + StringTable.StringTable.GetMessageText(210402), Paths.Root(id.Server + StringTable.StringTable.GetMessageText(210402), id.SiteName), id.SiteName, id.Password, False) = False Then
                                    UnlockForm(Me, True, False)
                                    Exit Sub
                                End If
                                id = Nothing

                                If _comodSerialise.ReadDepartments(Me, False, False, True) = False Then
                                    UnlockForm(Me, True, False)
                                    Exit Sub
                                End If

                                ' DeptsControlledCentrally is True only when departments are both
                                ' in use and centrally controlled, and only then is a clone of
                                ' Depts.Items taken. The PAYPAC branch later reads these item
                                ' fields instead of the global.
                                SiteInfo.DeptsControlledCentrally = (Depts.Use AndAlso Depts.CentralControl)
                                If SiteInfo.DeptsControlledCentrally Then SiteInfo.Depts = Clone(Depts.Items)
                            End If
                        End If
                    End If

                    ' Site settings are read for every bureau item, whatever the department
                    ' option. If that read fails, the timesheet files of items 0 to Counter-1 are
                    ' unlocked before the run stops. With Counter = 2, items 0 and 1 are unlocked.
                    If _comodSerialise.ReadSiteSettings(Me, False, False, True) = False Then
                        For ctr2 As Integer = 0 To Counter - 1
                            _comodSerialise.CentralisedUnlockTimesheetFile(Me, PayrollItems.Item(ctr2).SiteName, PayrollItems.Item(ctr2).StartDate, False)
                        Next
                        UnlockForm(Me, True, False)
                        Exit Sub
                    End If

                    ' Roles follow the same pattern as departments: SiteSettings.Allowances is
                    ' cloned into the item only when role control is central.
                    SiteInfo.RolesControlledCentrally = SiteSettings.CentralRoleControl
                    If SiteInfo.RolesControlledCentrally Then SiteInfo.Roles = Clone(SiteSettings.Allowances)
                End If
                SiteInfo = Nothing
            Next

            ' After FixStoreColours(False), the checked store rows with a blue background are
            ' counted. That count is shown as the number of multi store staff.
            Dim MultiStoreSite As Integer = 0
            FixStoreColours(False)
            For Counter As Integer = 0 To lvwStores.CheckedItems.Count - 1
                If lvwStores.CheckedItems.Item(Counter).BackColor = Color.Blue Then
                    MultiStoreSite += 1
                End If
            Next

            If MultiStoreSite > 0 Then
                ' No is the default button. Answering No restarts the startup task and leaves
                ' without saving the payroll items, even though their timesheets have already been
                ' read.
                If MessageBoxCompat.ShowMessage(Me, "User Warning: This timesheet is identified as multi store for " & MultiStoreSite & " staff.  If you export a processed payroll, these staff will not be processed.  The timesheet will be updated, but the accruals will not be processed.  Do you want to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = Windows.Forms.DialogResult.No Then
                    StartupHelpers.StartupTasks.RunStartupTask()
                    Exit Sub
                End If
            End If

            ' The formats listed here have their hours reallocated before export unless
            ' CreateUnreallocTS is set. The second argument is True for users who are not
            ' administrators. A failed reallocation restarts the startup task and stops the run
            ' without saving the items.
            Select Case GarvidexSettings.PayrollFormat
                Case enmPayrollFormat.MYOB, enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.TABS, enmPayrollFormat.PAYPAC, enmPayrollFormat.ATTACHE, _
                     enmPayrollFormat.XERO_API, enmPayrollFormat.RECKON, enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.RECKON_IIF_FILE, enmPayrollFormat.PAYS_ONLINE, enmPayrollFormat.DATAPAY, _
                     enmPayrollFormat.ATTACHE_BI, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.SMOOTHPAY, _
                     enmPayrollFormat.XERO_WEB_AUTH_ONCE, enmPayrollFormat.MYOB_WEB_AUTH_ONCE, enmPayrollFormat.HR3, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, _
                     enmPayrollFormat.NORVOTOR, enmPayrollFormat.PAY_FOCUS, enmPayrollFormat.COMPANION_SOFTWARE, enmPayrollFormat.HR3_TEXT_FILE, enmPayrollFormat.MYOB_IMS, enmPayrollFormat.CRYSTAL_PAYROLL_CSV, _
                     enmPayrollFormat.PAY_SAUCE_CSV, enmPayrollFormat.MYOB_ADVANCED_API, enmPayrollFormat.MYOB_ACE, enmPayrollFormat.SMARTLY
                    If GarviDex.CreateUnreallocTS = False Then
                        If ReallocatePayrollHours(PayrollItems, _isAdministrator = False) = False Then
                            StartupHelpers.StartupTasks.RunStartupTask()
                            Exit Sub
                        End If
                    End If
            End Select

            For Counter As Integer = 0 To PayrollItems.Count - 1
                Dim p As PayrollItem = PayrollItems.Item(Counter)

                ' Staff rates are refreshed per site as of the date the new rates should take
                ' effect. By default that date is the period start. When the first pay level's
                ' ActualRateChange is START_OF_THIS_PAY_PERIOD, the date moves to the period's
                ' last day: from a start on the 1st, a weekly item uses the 7th (6 days on) and a
                ' fortnightly item the 14th (13 days on). Only PayLevels.Item(0) is consulted.
                Dim ProcessWeek As Date = dtWeekCommencing
                If PayLevels.Count > 0 Then
                    Select Case PayLevels.Item(0).ActualRateChange
                        Case enmActualRateChange.START_OF_THIS_PAY_PERIOD
                            ProcessWeek = dtWeekCommencing.AddDays(If(p.IsWeekly, 6, 13))
                    End Select
                End If
                RefreshStaffRates(p.SiteName, ProcessWeek)

                ' When reallocation moved hours, the stored payroll timesheet is rewritten at the
                ' main site, while p.TimesheetToUpdate keeps the reallocated hours for the export.
                ' If the main site cannot be reached, the items are saved and the run stops before
                ' any file is written.
                If p.ReallocatedHours Then
                    ' update timesheet file with original timesheet
                    If StartupHelpers.StartupTasks.ConnectToSite(Me, p.MainServer + StringTable.StringTable.GetMessageText(210402), Paths.Root(p.MainServer + StringTable.StringTable.GetMessageText(210402), p.MainSiteName), p.MainSiteName, p.MainPassword, False) = False Then
                        'Timesheet has been saved, but payroll not exported.
                        SavePayrollItems(PayrollItems, True, True)
                        Exit Sub
                    End If
                    ' need to restore payroll shifts
                    Dim tsAdjusted As Timesheet
                    ' Core.FASTER chooses between Core.APIClone and a JSON serialise and
                    ' deserialise round trip. Either path gives a Timesheet object separate from
                    ' p.TimesheetToUpdate for FillDayShifts to change.
                    If Core.FASTER Then 'just do memberwise clone
                        tsAdjusted = Core.APIClone(Of Timesheet)(p.TimesheetToUpdate)
                    Else  'original way for testing
                        tsAdjusted = Core.JSONDeserialise(Of Timesheet)(Core.JSONSerialise(p.TimesheetToUpdate))
                    End If

                    ' FillDayShifts puts the item's NonPayrollShifts back into the copy for each
                    ' day of the week or fortnight, as set by p.IsWeekly. The copy is what gets
                    ' saved.
                    FillDayShifts(p.StartDate, p.IsWeekly, tsAdjusted, p.NonPayrollShifts)

                    ' The copy is written as the PAYROLL timesheet for the item's start date, with
                    ' TimesheetOrig passed alongside it.
                    TimesheetUtilsv2_0.modAPITimesheetv2_0.Write(Me, p.SiteName, TimesheetType.PAYROLL, p.StartDate, False, p.TimesheetOrig, tsAdjusted, False)
                End If
                p = Nothing
            Next

            ' The form is unlocked here, before the folder, day, credential and email dialogs that
            ' the format branches show.
            UnlockForm(Me, False, False)

            ' The folder browser starts at the last payroll folder if it still exists. The
            ' CSV_FILES, TABS, LANDMARK, PAYPAC and INTEGRATED_PAYROLL_SYSTEMS branches save the
            ' folder chosen there back into LocOpts.
            If My.Computer.FileSystem.DirectoryExists(LocOpts.Control.LastSelectedPayrollDir) Then
                fbdMain.SelectedPath = LocOpts.Control.LastSelectedPayrollDir
            End If

            ' Holds one flag per day of a fortnight, index 0 being the first day of the period.
            ' Starting with every flag True means a run without the prompt keeps every day. When
            ' PromptForDays is set, the dialog's array replaces it, and cancelling saves the items
            ' and stops.
            Dim DaysToProcess() As Boolean = {True, True, True, True, True, True, True, True, True, True, True, True, True, True}

            If PromptForDays Then
                ' show the dialog to choose days that are processed, unticked days are moved to the next week for hourly staff.
                Dim frmPart As New frmPayrollPart(dtpEndingOn.Value)
                frmPart.ShowDialog(Me)

                If frmPart.retCancelled Then
                    'Timesheet has been saved, but payroll not exported.
                    SavePayrollItems(PayrollItems, True, True)
                    Exit Sub
                End If
                DaysToProcess = frmPart.retDaysToProcess
            End If

            Select Case GarvidexSettings.PayrollFormat
                Case enmPayrollFormat.MICROPAY_DALSALIO
                    ' ExportPayrollItems works on clones cut down to DaysToProcess. Success is
                    ' copied back by position, which relies on ClonePayrollItems returning the
                    ' items in their original order.
                    Dim ExportItems As List(Of PayrollItem) = ClonePayrollItems(PayrollItems, DaysToProcess)
                    ExportPayrollItems(ExportItems)
                    For CounterX As Integer = 0 To ExportItems.Count - 1
                        PayrollItems.Item(CounterX).Success = ExportItems.Item(CounterX).Success
                    Next

                Case enmPayrollFormat.WAGELINK, _
                     enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.XML, enmPayrollFormat.XML_DEPARTMENTS
                    ' Files go to the session's timesheet folder by default. Only XML and
                    ' XML_DEPARTMENTS ask for a folder, and cancelling that dialog saves the items
                    ' and stops.
                    Dim xmlPath As String = Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username)
                    If (GarvidexSettings.PayrollFormat = enmPayrollFormat.XML OrElse GarvidexSettings.PayrollFormat = enmPayrollFormat.XML_DEPARTMENTS) Then
                        If fbdMain.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                            'Timesheet has been saved, but payroll not exported.
                            SavePayrollItems(PayrollItems, True, True)
                            Exit Sub
                        End If
                        xmlPath = fbdMain.SelectedPath
                    End If

                    Dim Staff1 As New clStaff
                    Dim NoSuccessfullyExported As Integer = 0
                    Dim EmailMessages As New List(Of ObsaTo.Core.EmailMessage)

                    ' Recipients come from TimesheetToEmailAddress split on semicolons: the first
                    ' entry is the main addressee of each message and the rest are added to
                    ' SendTo. Splitting an empty string still yields one empty element, so
                    ' xmlEmailList(0) always exists.
                    Dim xmlEmailList() As String = GarviDex.TimesheetToEmailAddress.Split(";"c)

                    ' Timesheets holds clones filtered by DaysToProcess, in the same order as
                    ' PayrollItems, so Counter indexes both lists in the loop below.
                    Dim Timesheets As List(Of PayrollItem) = ClonePayrollItems(PayrollItems, DaysToProcess)

                    For Counter As Integer = 0 To PayrollItems.Count - 1
                        Dim Timesheet As PayrollItem = Timesheets.Item(Counter)
                        ' Pay groups are a shared global. Each item loads its batch's groups
                        ' before its staff are read and printed, and items without a batch, or
                        ' runs without batches, load the default set. The default is loaded again
                        ' after the loop.
                        If GarviDex.UsePayGroupBatches AndAlso Timesheet.PayGroupBatchName <> "" Then
                            _comodSerialise.CentralisedReadPayGroups(Timesheet.PayGroupBatchName)
                        Else
                            _comodSerialise.CentralisedReadPayGroups("")
                        End If

                        Dim NewStaffList As New StaffList

                        ' ReadStaff fills NewStaffList for the item's site. The result is
                        ' converted into the printable clStaff used by both the print data and the
                        ' TABS XML writer.
                        _comodSerialise.ReadStaff(Me, gbUsingSiteLevelDepartments, False, Timesheet.SiteName, Staff1, Nothing, NewStaffList, False, False, False, False, True, False, True, Nothing, True)
                        Staff1 = ConvertToclStaffForPrinting(NewStaffList)
                        ' The file name uses the full site name, or the site code when the full
                        ' name is empty, then " Timesheet Allocations " and the start date as
                        ' MM-dd-yyyy. The extension text is added separately for the attachment
                        ' name.
                        Dim FileName = Timesheet.FullSiteName
                        If FileName = "" Then
                            FileName = Timesheet.SiteName
                        End If

                        FileName = FileName + " Timesheet Allocations " + Format(Timesheet.StartDate, "MM-dd-yyyy")

                        Dim PrintData As clPrintData = modConvertToPrintableData.ConvertSubmittedTimesheetData(Me, Staff1, Timesheet.StartDate, ConvertToclSubmittedForPrinting(Timesheet.StartDate, Timesheets(Counter).TimesheetToUpdate, False, Nothing), True, True, False, False, True, False, Timesheet.FullSiteName, Access.Allowed(enumUserPerm.SEE_FINANCIALS), False, False, True, False, False, False, False, False)
                        Dim FileNameWithExtension As String = FileName + StringTable.StringTable.GetMessageText(26342)
                        ' CollatedNotes gets 13 for fortnightly timesheets and 6 otherwise, the
                        ' day offset of the period's last day used elsewhere in this method. The
                        ' collated notes become the WageLink email body.
                        Dim TimesheetNotes As String = TimesheetUtilsv2_0.modAPITimesheetv2_0.CollatedNotes(Timesheets(Counter).TimesheetToUpdate, If(GarviDex.FortnightlyTimesheet, 13, 6))
                        Dim CreatedXMLfiles As New List(Of String)

                        ' With CreateTABSXML on, a single-batch TABS XML is written for the item,
                        ' and its expected path is recorded for attaching. The path is made of the
                        ' folder, a message-text separator, the lower-case location ID, the period
                        ' end date (start plus 13 or 6 days) as yyyyMMdd, and "Xml.xml". It is
                        ' built here rather than returned by WriteXML, so it has to stay in step
                        ' with the writer's file naming. A TABSError is shown but does not stop
                        ' the item.
                        If GarviDex.CreateTABSXML Then
                            CreatedXMLfiles.Add(xmlPath + StringTable.StringTable.GetMessageText(367578) + Timesheet.TABSLocationID.ToLower + Format(Timesheet.StartDate.AddDays(IIf(GarviDex.FortnightlyTimesheet, 13, 6)), "yyyyMMdd") + "Xml.xml")

                            Dim TheData As New List(Of clExportTABS.clTABSBatch)

                            TheData.Add(New clExportTABS.clTABSBatch(ConvertToclSubmittedForPrinting(Timesheet.StartDate, Timesheet.TimesheetToUpdate, False, Nothing), Timesheet.TABSLocationID, False))

                            Dim ctq As clExportTABS = New clExportTABS

                            Dim TABSError As String = ""
                            ctq.WriteXML(Me, Timesheet.SiteName, Groups.GetPayGroupAt(Timesheet.StartDate), Timesheet.IsWeekly, "", Staff1, xmlPath, Timesheet.StartDate, GarvidexSettings.PayrollFormat = enmPayrollFormat.XML OrElse GarvidexSettings.PayrollFormat = enmPayrollFormat.XML_DEPARTMENTS, True, Timesheet.TABSLocationID, TheData, GarvidexSettings.PayrollFormat, True, TABSError, RunningParallel, Timesheet.customisedAward, "", False, False, Nothing, False, False)

                            If TABSError <> "" Then
                                MessageBoxCompat.ShowMessage(Me, TABSError, MsgBoxStyle.OkOnly, Nothing)
                            End If
                        End If

                        ' The WageLink formats queue one email per item, with the printed
                        ' allocation attached from a memory stream and any TABS XML attached by
                        ' path. Counting here only records that the message was queued. The XML
                        ' formats write the print data into the chosen folder instead.
                        If GarvidexSettings.PayrollFormat = enmPayrollFormat.WAGELINK OrElse GarvidexSettings.PayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS Then
                            Dim Email As New ObsaTo.Core.EmailMessage("WageLink Import File", xmlEmailList(0), FileName, TimesheetNotes, "", "", "", False)

                            For CounterX As Integer = 1 To xmlEmailList.Length - 1
                                Email.SendTo.Add(xmlEmailList(CounterX))
                            Next

                            ' PrintData can be Nothing here, and then the email goes out with only
                            ' the XML attachments.
                            If PrintData IsNot Nothing Then
                                Email.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment(FileNameWithExtension, PrintData.GetMemoryStream))
                            End If
                            For CounterX As Integer = 0 To CreatedXMLfiles.Count - 1
                                Email.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment(CreatedXMLfiles(CounterX)))
                            Next
                            EmailMessages.Add(Email)

                            NoSuccessfullyExported += 1
                        Else
                            NoSuccessfullyExported = NoSuccessfullyExported + 1
                            PrintData.ExportToFile(Me, StringTable.StringTable.GetMessageText(225988), FileNameWithExtension, xmlPath, False, True)
                        End If

                        Timesheet = Nothing
                    Next

                    ' frmSendEmail reports how many of the queued messages were sent.
                    If GarvidexSettings.PayrollFormat = enmPayrollFormat.WAGELINK OrElse GarvidexSettings.PayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS Then
                        Dim frmMessages As New frmSendEmail(EmailMessages)
                        frmMessages.ShowDialog(Me)

                        ' Messages were queued in item order, so when fewer than all were sent,
                        ' the first retMessagesSent items are marked successful and the message
                        ' names the first unsent site. With 5 items and 3 sent, items 0 to 2
                        ' succeed and item 3 is named.
                        If frmMessages.retMessagesSent < PayrollItems.Count Then
                            NoSuccessfullyExported = frmMessages.retMessagesSent

                            For xCounter As Integer = 0 To NoSuccessfullyExported - 1
                                PayrollItems.Item(xCounter).Success = True
                            Next

                            MessageBoxCompat.ShowMessage(Me, "No messages were sent starting at " + PayrollItems.Item(frmMessages.retMessagesSent).FullSiteName + ".", MsgBoxStyle.OkOnly, Nothing)
                        Else
                            For xCounter As Integer = 0 To PayrollItems.Count - 1
                                PayrollItems.Item(xCounter).Success = True
                            Next

                            MessageBoxCompat.ShowMessage(Me, "A total of " & NoSuccessfullyExported & IIf(NoSuccessfullyExported = 1, StringTable.StringTable.GetMessageText(367832), StringTable.StringTable.GetMessageText(367850)), MsgBoxStyle.OkOnly, Nothing)
                        End If
                    Else
                        ' For the XML formats every item is marked successful once the loop ends,
                        ' and the closing message uses the number of items processed in the loop.
                        For xCounter As Integer = 0 To PayrollItems.Count - 1
                            PayrollItems.Item(xCounter).Success = True
                        Next

                        MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(367870) & NoSuccessfullyExported & IIf(NoSuccessfullyExported = 1, StringTable.StringTable.GetMessageText(367832), StringTable.StringTable.GetMessageText(367850)), MsgBoxStyle.OkOnly, Nothing)
                    End If

                    ' Loads the default pay groups again so that later code does not keep the last
                    ' item's batch.
                    _comodSerialise.CentralisedReadPayGroups("")

                Case enmPayrollFormat.CSV_FILES
                    fbdMain.Description = "Select the Directory to Save the Payroll Data file for each site to."
                    ' Cancelling the folder choice saves the items, with their timesheets and any
                    ' reallocation already written, and stops without exporting.
                    If fbdMain.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                        'Timesheet has been saved, but payroll not exported.
                        SavePayrollItems(PayrollItems, True, True)
                        Exit Sub
                    End If

                    ' LocOpts is read just before the folder is stored and written back, so the
                    ' saved options are current apart from the new folder.
                    _comodSerialise.ReadLocOpts(Me, "", "")
                    LocOpts.Control.LastSelectedPayrollDir = fbdMain.SelectedPath
                    _comodSerialise.WriteLocOpts(Me)

                    Dim Staff1 As New clStaff
                    For Counter As Integer = 0 To PayrollItems.Count - 1
                        If GarviDex.UsePayGroupBatches AndAlso PayrollItems.Item(Counter).PayGroupBatchName <> "" Then
                            _comodSerialise.CentralisedReadPayGroups(PayrollItems.Item(Counter).PayGroupBatchName)
                        Else
                            _comodSerialise.CentralisedReadPayGroups("")
                        End If

                        Dim NewStaffList As New StaffList

                        _comodSerialise.ReadStaff(Me, gbUsingSiteLevelDepartments, False, PayrollItems.Item(Counter).SiteName, Staff1, Nothing, NewStaffList, False, False, False, False, True, False, True, Nothing, True)
                        Staff1 = ConvertToclStaffForPrinting(NewStaffList)
                        ' An item counts as successful only when ExportToFile returns True. The
                        ' file is named from the site code plus the message-text extension, and
                        ' the timesheet passed in is filtered by DaysToProcess.
                        If modConvertToPrintableData.ConvertSubmittedTimesheetData(Me, Staff1, PayrollItems.Item(Counter).StartDate, ConvertToclSubmittedForPrinting(PayrollItems.Item(Counter).StartDate, CloneTimesheetDays(PayrollItems.Item(Counter).TimesheetToUpdate, DaysToProcess), False, Nothing), True, True, False, False, True, LocOpts.ShowSurnameLast, PayrollItems.Item(Counter).FullSiteName, Access.Allowed(enumUserPerm.SEE_FINANCIALS), False, False, True, False, False, False, False, False).ExportToFile(Me, StringTable.StringTable.GetMessageText(225988), PayrollItems.Item(Counter).SiteName + StringTable.StringTable.GetMessageText(26342), fbdMain.SelectedPath, False, True) Then
                            PayrollItems.Item(Counter).Success = True
                        End If
                    Next

                    _comodSerialise.CentralisedReadPayGroups("")

                Case enmPayrollFormat.TABS
                    fbdMain.Description = "Select the Parent Directory to Save the Payroll Data file for each site to. If the site belongs to an Entity then it creates a multi batch XMLs. When processing fortnightly staff per location you will need to do this twice - once for week 1 and once for week 2 - to create two xml files. (TABS will generate an error with XML if you try to include two weeks of data for staff in the same location.)"
                    If fbdMain.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                        'Timesheet has been saved, but payroll not exported.
                        SavePayrollItems(PayrollItems, True, True)
                        Exit Sub
                    End If

                    _comodSerialise.ReadLocOpts(Me, "", "")
                    LocOpts.Control.LastSelectedPayrollDir = fbdMain.SelectedPath
                    _comodSerialise.WriteLocOpts(Me)

                    Dim Staff1 As New clStaff

                    Dim AllErrorsMessage As String = ""

                    For Counter As Integer = 0 To PayrollItems.Count - 1
                        ' Items whose site code is not in GarviDex.Sites are skipped without a
                        ' message and stay unsuccessful.
                        Dim ToLookAt As Integer = GarviDex.Sites.IndexOf(PayrollItems.Item(Counter).SiteName)

                        If ToLookAt <> -1 Then
                            Dim ErrorMessage As String = ""

                            ' With batches in use, pay groups come from the site's own batch, or
                            ' from its main site's batch when it is paid under one. If that main
                            ' site is not found, the site's own batch is used. With batches off,
                            ' the pay groups already loaded stay in place.
                            If GarviDex.UsePayGroupBatches Then
                                If GarviDex.Sites.Item(ToLookAt).SeparatePayrollForMainSite = "" Then
                                    If GarviDex.Sites.Item(ToLookAt).PayGroupBatch <> "" Then
                                        _comodSerialise.CentralisedReadPayGroups(GarviDex.Sites.Item(ToLookAt).PayGroupBatch)
                                    End If
                                Else
                                    Dim ii As Integer = GarviDex.Sites.IndexOf(GarviDex.Sites.Item(ToLookAt).SeparatePayrollForMainSite)
                                    If ii = -1 Then
                                        _comodSerialise.CentralisedReadPayGroups(GarviDex.Sites.Item(ToLookAt).PayGroupBatch)
                                    Else
                                        _comodSerialise.CentralisedReadPayGroups(GarviDex.Sites.Item(ii).PayGroupBatch)
                                    End If
                                End If
                            End If

                            Dim vTemp As String = ""
                            Dim TABSEntityName As String = GlobalSettings.GetTABSEntity(PayrollItems.Item(Counter).SiteName, vTemp)

                            ' TABSSites lists every site sharing this item's entity. An empty list
                            ' means the entity is set up with no sites, and only a message is
                            ' shown for the item.
                            Dim TABSSites As List(Of String) = GlobalSettings.GetAllSitesWithTABSEntity(TABSEntityName, False)

                            If TABSSites.Count = 0 Then
                                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(368138) + PayrollItems.Item(Counter).FullSiteName + " appears to have a TABS entity but no sites appear on this entity.  Please contact BridaTo Support.", MsgBoxStyle.OkOnly, Nothing)
                            Else
                                ' Only one item per entity performs the export: the one whose site
                                ' comes first in TABSSites. The inner loop picks up the other
                                ' items of the entity, which is why the check at the top requires
                                ' all of the entity's listed sites to be selected.
                                If TABSSites.Item(0) = PayrollItems.Item(Counter).SiteName Then
                                    Dim DidntDirectlyExportStaff As String = ""
                                    Dim TABSBatches As New List(Of clExportTABS.clTABSBatch)
                                    Dim TABSXMLCreated As New List(Of String)

                                    Dim ProcessedList As New List(Of Integer)

                                    ' Each item in the entity is taken once, guarded by
                                    ' ProcessedList. It adds a batch built from its day-filtered
                                    ' timesheet, its location ID and IsDuplicateSite's answer for
                                    ' TABSSites, and its full name is added to
                                    ' DidntDirectlyExportStaff.
                                    For CounterX As Integer = 0 To PayrollItems.Count - 1
                                        If TABSSites.Contains(PayrollItems.Item(CounterX).SiteName) AndAlso ProcessedList.Contains(CounterX) = False Then
                                            ProcessedList.Add(CounterX)
                                            DidntDirectlyExportStaff &= IIf(DidntDirectlyExportStaff = "", "", vbNewLine) & PayrollItems.Item(CounterX).FullSiteName
                                            TABSBatches.Add(New clExportTABS.clTABSBatch(ConvertToclSubmittedForPrinting(PayrollItems.Item(CounterX).StartDate, CloneTimesheetDays(PayrollItems.Item(CounterX).TimesheetToUpdate, DaysToProcess), False, Nothing), PayrollItems.Item(CounterX).TABSLocationID, IsDuplicateSite(TABSSites, PayrollItems.Item(CounterX).SiteName)))

                                            ' Staff are read only for sites that are not paid
                                            ' under another site of the same entity.
                                            ' TABSXMLCreated keeps a site's staff from being added
                                            ' twice when several items share a site code.
                                            If (PayrollItems.Item(CounterX).SeparatePayrollForMainSite = "" OrElse TABSSites.Contains(PayrollItems.Item(CounterX).SeparatePayrollForMainSite) = False) AndAlso TABSXMLCreated.Contains(PayrollItems.Item(CounterX).SiteName) = False Then
                                                Dim NewStaffList As New StaffList

                                                If _comodSerialise.ReadStaff(Me, gbUsingSiteLevelDepartments, False, PayrollItems.Item(CounterX).SiteName, Nothing, Nothing, NewStaffList, False, False, False, False, True, False, True, Nothing, True) Then
                                                    ' Staff1 is created before the item loop and is not
                                                    ' reset inside this branch, so AddRange keeps the
                                                    ' staff of earlier entities as well.
                                                    Staff1.AddRange(ConvertToclStaffForPrinting(NewStaffList))
                                                    TABSXMLCreated.Add(PayrollItems.Item(CounterX).SiteName)
                                                End If
                                            End If
                                        ElseIf PayrollItems.Item(CounterX).SeparatePayrollForMainSite = PayrollItems.Item(Counter).SiteName Then
                                            ' An item outside the entity that is paid under the
                                            ' leading site is marked processed without a batch of
                                            ' its own, so it shares the leader's Success.
                                            ProcessedList.Add(CounterX)
                                        End If
                                    Next
                                    Dim vTemp2 As String = 0
                                    Dim EntityName As String = GlobalSettings.GetTABSEntity(PayrollItems.Item(Counter).SiteName, vTemp2)
                                    Dim AllSites As List(Of String)
                                    Dim AllEntitySites As List(Of String)
                                    Dim IsAnEntity As Boolean = False
                                    ' IsAnEntity is True when the entity has more than one site
                                    ' and the two GetAllSitesWithTABSEntity lookups, with True and
                                    ' with False as the second argument, return the same number of
                                    ' sites. With no entity name it stays False.
                                    If EntityName <> "" Then
                                        AllSites = GlobalSettings.GetAllSitesWithTABSEntity(EntityName, True)
                                        AllEntitySites = GlobalSettings.GetAllSitesWithTABSEntity(EntityName, False)
                                        IsAnEntity = (AllSites.Count > 1 AndAlso AllSites.Count = AllEntitySites.Count)
                                    End If

                                    Dim ctq As New clExportTABS

                                    ' A successful write marks every item in ProcessedList as
                                    ' exported.
                                    If ctq.WriteXML(Me, PayrollItems.Item(Counter).SiteName, Groups.GetPayGroupAt(PayrollItems.Item(Counter).StartDate), PayrollItems.Item(Counter).IsWeekly, GarviDex.Sites.Item(ToLookAt).SiteName, Staff1, fbdMain.SelectedPath, PayrollItems.Item(Counter).StartDate, True, GarviDex.Sites.Item(ToLookAt).MaintainWageRates, TABSEntityName, TABSBatches, GarvidexSettings.PayrollFormat, True, ErrorMessage, RunningParallel, PayrollItems.Item(Counter).customisedAward, "", False, PayrollItems.Item(Counter).DeptsControlledCentrally, PayrollItems.Item(Counter).Depts, IsAnEntity, False) Then
                                        For xCounter As Integer = 0 To ProcessedList.Count - 1
                                            PayrollItems.Item(ProcessedList.Item(xCounter)).Success = True
                                        Next
                                    End If

                                    ' With no ErrorMessage, the names of the entity's sites are
                                    ' appended to AllErrorsMessage for the message shown after the
                                    ' loop. Otherwise a message naming those sites and the error
                                    ' is shown at once.
                                    If ErrorMessage = "" Then
                                        AllErrorsMessage += vbNewLine + DidntDirectlyExportStaff
                                    Else
                                        MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(368138) + DidntDirectlyExportStaff + StringTable.StringTable.GetMessageText(368362) + ErrorMessage, MsgBoxStyle.OkOnly, Nothing)
                                    End If
                                End If
                            End If
                        End If
                    Next

                    ' The collected site names are shown in one message at the end, only when at
                    ' least one entity produced no ErrorMessage.
                    If AllErrorsMessage <> "" Then
                        MessageBoxCompat.ShowMessage(Me, "The following sites have not been exported to XML because the export method cannot create XML entities." + AllErrorsMessage, MsgBoxStyle.OkOnly, Nothing)
                    End If

                Case enmPayrollFormat.LANDMARK
                    fbdMain.Description = "Select the Parent Directory to Save the Payroll Data file to.  These files will be saved in to their own folder." & vbNewLine
                    fbdMain.Description += "If required, you can create multiple pay levels in Landmark by processing each department separately and selecting the same 'Pay Run Number' when prompted."
                    If fbdMain.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                        'Timesheet has been saved, but payroll not exported.
                        SavePayrollItems(PayrollItems, True, True)
                        Exit Sub
                    End If

                    _comodSerialise.ReadLocOpts(Me, "", "")
                    LocOpts.Control.LastSelectedPayrollDir = fbdMain.SelectedPath
                    _comodSerialise.WriteLocOpts(Me)

                    Dim Staff1 As New clStaff

                    For Counter As Integer = 0 To PayrollItems.Count - 1
                        Dim ToLookAt As Integer = GarviDex.Sites.IndexOf(PayrollItems.Item(Counter).SiteName)

                        If ToLookAt <> -1 Then
                            Dim ErrorMessage As String = ""

                            ' Only the site's own batch is used here. Unlike the TABS branch, a
                            ' main site's batch is not looked up, and nothing restores the default
                            ' pay groups afterwards.
                            If GarviDex.UsePayGroupBatches AndAlso GarviDex.Sites.Item(ToLookAt).PayGroupBatch <> "" Then
                                _comodSerialise.CentralisedReadPayGroups(GarviDex.Sites.Item(ToLookAt).PayGroupBatch)
                            End If

                            Dim NewStaffList As New StaffList

                            If _comodSerialise.ReadStaff(Me, gbUsingSiteLevelDepartments, False, PayrollItems.Item(Counter).SiteName, Staff1, Nothing, NewStaffList, False, False, False, False, True, False, True, Nothing, True) Then
                                Staff1 = ConvertToclStaffForPrinting(NewStaffList)

                                Dim ctq As New clExportLandmark

                                _comodSerialise.ReadLocOpts(Me, "", "")
                                ' Files are numbered by pay run. LocOpts is read just before the
                                ' write and again before the increment, so the stored number moves
                                ' on by one for each successful site. With LastPayrunNumber at 41,
                                ' the site is written as run 42, and then 42 is saved.
                                If ctq.WriteFiles(Me, Staff1, LocOpts.LastPayrunNumber + 1, fbdMain.SelectedPath, PayrollItems.Item(Counter).StartDate, True, _
                                  ConvertToclSubmittedForPrinting(PayrollItems.Item(Counter).StartDate, CloneTimesheetDays(PayrollItems.Item(Counter).TimesheetToUpdate, DaysToProcess), False, Nothing), True, PayrollItems.Item(Counter).customisedAward, ErrorMessage) Then
                                    PayrollItems.Item(Counter).Success = True
                                    _comodSerialise.ReadLocOpts(Me, "", "")
                                    LocOpts.LastPayrunNumber += 1

                                    _comodSerialise.WriteLocOpts(Me)
                                End If

                                ' After each successful staff read, exactly one message follows:
                                ' the writer's ErrorMessage, or the fixed text about pay levels
                                ' when that is empty.
                                If ErrorMessage <> "" Then
                                    MessageBoxCompat.ShowMessage(Me, ErrorMessage, MsgBoxStyle.OkOnly, Nothing)
                                Else
                                    MessageBoxCompat.ShowMessage(Me, "User Error: Exporting this site cannot create extra pay levels when trying to separate the pay as GarviDex does not maintain pay levels from a previous pay run.  If you need extra pay levels, process each department separately and chose the same 'Pay Run Number' as a previous pay run.", MsgBoxStyle.OkOnly, Nothing)
                                End If
                            End If
                        End If
                    Next

                Case enmPayrollFormat.PAYPAC
                    fbdMain.Description = "Select the Parent Directory to Save the Payroll Data file to.  These files will be saved in to their own folder."
                    If fbdMain.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                        'Timesheet has been saved, but payroll not exported.
                        SavePayrollItems(PayrollItems, True, True)
                        Exit Sub
                    End If
                    _comodSerialise.ReadLocOpts(Me, "", "")
                    LocOpts.Control.LastSelectedPayrollDir = fbdMain.SelectedPath
                    _comodSerialise.WriteLocOpts(Me)
                    Dim Staff1 As New clStaff
                    For Counter As Integer = 0 To PayrollItems.Count - 1
                        Dim iSelectedSite As Integer = GarviDex.Sites.IndexOf(PayrollItems.Item(Counter).SiteName)
                        If iSelectedSite <> -1 Then
                            If GarviDex.UsePayGroupBatches AndAlso GarviDex.Sites.Item(iSelectedSite).PayGroupBatch <> "" Then
                                _comodSerialise.CentralisedReadPayGroups(GarviDex.Sites.Item(iSelectedSite).PayGroupBatch)
                            End If

                            Dim NewStaffList As New StaffList

                            If _comodSerialise.ReadStaff(Me, gbUsingSiteLevelDepartments, False, PayrollItems.Item(Counter).SiteName, Staff1, Nothing, NewStaffList, False, False, False, False, True, False, True, Nothing, True) Then
                                Staff1 = ConvertToclStaffForPrinting(NewStaffList)

                                ' UseDepartment starts True and turns False only when neither
                                ' department source applies.
                                Dim DepartmentsList As New List(Of clGarviDexSettings.clDepartment)
                                Dim UseDepartment As Boolean = True
                                ' ROSTER_BY_DEPARTMENT uses the global GarviDex.Departments.
                                ' Otherwise, the departments cloned into the item during the
                                ' bureau step are used, copied again one by one, provided they
                                ' were centrally controlled and the list is not empty.
                                If GarviDex.DepartmentOption = enmDeptOptions.ROSTER_BY_DEPARTMENT Then
                                    DepartmentsList = GarviDex.Departments
                                Else
                                    If PayrollItems.Item(Counter).DeptsControlledCentrally AndAlso Not PayrollItems.Item(Counter).Depts Is Nothing AndAlso PayrollItems.Item(Counter).Depts.Count > 0 Then
                                        UseDepartment = True
                                        For CounterX As Integer = 0 To PayrollItems.Item(Counter).Depts.Count - 1
                                            DepartmentsList.Add(Clone(PayrollItems.Item(Counter).Depts.Item(CounterX)))
                                        Next
                                    Else
                                        UseDepartment = False
                                    End If
                                End If
                                Dim ctq As New clExportPAYPAC
                                If ctq.WriteFile(Me, PayrollItems.Item(Counter).SiteName, DepartmentsList, Staff1, fbdMain.SelectedPath, PayrollItems.Item(Counter).StartDate, _
                                  ConvertToclSubmittedForPrinting(PayrollItems.Item(Counter).StartDate, CloneTimesheetDays(PayrollItems.Item(Counter).TimesheetToUpdate, DaysToProcess), False, Nothing), PayrollItems.Item(Counter).IsWeekly, True, UseDepartment, PayrollItems.Item(Counter).customisedAward) Then
                                    PayrollItems.Item(Counter).Success = True
                                    ' The completion message appears inside the loop, once for
                                    ' each site that writes successfully.
                                    MessageBoxCompat.ShowMessage(Me, "All sites processed.", MsgBoxStyle.OkOnly, Nothing)
                                End If
                            End If
                        End If
                    Next
                Case enmPayrollFormat.ATTACHE, enmPayrollFormat.ATTACHE_BI
                    Dim Staff1 As New clStaff
                    Dim NoSuccessfullyExported As Integer = 0
                    For Counter As Integer = 0 To PayrollItems.Count - 1
                        Dim ToLookAt As Integer = GarviDex.Sites.IndexOf(PayrollItems.Item(Counter).SiteName)
                        If ToLookAt <> -1 Then
                            If GarviDex.UsePayGroupBatches AndAlso GarviDex.Sites.Item(ToLookAt).PayGroupBatch <> "" Then
                                _comodSerialise.CentralisedReadPayGroups(GarviDex.Sites.Item(ToLookAt).PayGroupBatch)
                            End If
                            Dim NewStaffList As New StaffList

                            If _comodSerialise.ReadStaff(Me, gbUsingSiteLevelDepartments, False, PayrollItems.Item(Counter).SiteName, Staff1, Nothing, NewStaffList, False, False, False, False, True, False, True, Nothing, True) Then
                                Staff1 = ConvertToclStaffForPrinting(NewStaffList)

                                ' A blank company file, after trimming, means the site has no
                                ' usable mapping. It gets an error message and Continue For skips
                                ' it, so it stays unsuccessful and is not counted.
                                If PayrollItems.Item(Counter).CompanyFile.Trim = "" Then
                                    MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(368812) + PayrollItems.Item(Counter).FullSiteName + ": Please set up a Company File in the Advanced Payroll Mapping for this location.", MsgBoxStyle.OkOnly, Nothing)
                                    Continue For
                                End If

                                Dim ctq As New clExportAttache

                                ' The writer is given the picker's ending date rather than the
                                ' item's start date, along with the batch name, company file, job
                                ' number and the full Mappings.
                                If ctq.WriteFile(Me, RunningParallel, PayrollItems.Item(Counter).FullSiteName, PayrollItems.Item(Counter).SiteName, PayrollItems.Item(Counter).SeparatePayrollForMainSite, _
                                                 Staff1, PayrollItems.Item(Counter).PayGroupBatchName, PayrollItems.Item(Counter).CompanyFile, dtpEndingOn.Value, _
                                                 PayrollItems.Item(Counter).IsWeekly, ConvertToclSubmittedForPrinting(PayrollItems.Item(Counter).StartDate, CloneTimesheetDays(PayrollItems.Item(Counter).TimesheetToUpdate, DaysToProcess), False, Nothing), _
                                                 PayrollItems.Item(Counter).MYOBJobNumber, True, Mappings, PayrollItems.Item(Counter).customisedAward) Then
                                    PayrollItems.Item(Counter).Success = True
                                    NoSuccessfullyExported += 1
                                End If
                            End If
                        End If
                    Next
                    MessageBoxCompat.ShowMessage(Me, "Successfully exported " & NoSuccessfullyExported & IIf(NoSuccessfullyExported = 1, StringTable.StringTable.GetMessageText(367832), StringTable.StringTable.GetMessageText(367850)) & vbNewLine & StringTable.StringTable.GetMessageText(369178), MsgBoxStyle.OkOnly, Nothing)
                Case enmPayrollFormat.WAGEEASY, enmPayrollFormat.ACCRIVIA, enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                    ' These formats use their own folder dialog, seeded from TSOutputPath. The
                    ' description depends on the format.
                    Dim fdbMainTSOutput As New FolderBrowserDialog
                    If GarvidexSettings.PayrollFormat = enmPayrollFormat.ACCRIVIA Then
                        fdbMainTSOutput.Description = "Select the location to export the Accrivia Timesheet for this site to."
                    ElseIf GarvidexSettings.PayrollFormat = enmPayrollFormat.EMPLOYMENT_INNOVATIONS Then
                        fdbMainTSOutput.Description = "Select the location to export the Employment Innovations for this site to."
                    Else
                        fdbMainTSOutput.Description = "Select the location to export the Powermate Hours for this site to."
                    End If
                    ' Assigning a stored path can throw, and the empty Catch then leaves the
                    ' dialog at its default folder.
                    Try
                        fdbMainTSOutput.SelectedPath = LocOpts.Control.TSOutputPath
                    Catch ex As Exception

                    End Try
                    If fdbMainTSOutput.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        LocOpts.Control.TSOutputPath = fdbMainTSOutput.SelectedPath
                        _comodSerialise.WriteLocOpts(Me)
                    Else
                        StartupHelpers.StartupTasks.RunStartupTask()
                        SavePayrollItems(PayrollItems, True, True)
                        Exit Sub
                    End If
                    Dim Staff1 As New clStaff
                    Dim NoSuccessfullyExported As Integer = 0
                    ' ExportType names the format in the closing message. It is only changed
                    ' inside the writer switch, so if no item reaches a writer it keeps its
                    ' initial value.
                    Dim ExportType As String = "WageEasy"
                    For Counter As Integer = 0 To PayrollItems.Count - 1
                        Dim TSToday As String = ""
                        Dim Element As Integer = GarviDex.Sites.IndexOf(PayrollItems.Item(Counter).SiteName)
                        If Element <> -1 Then
                            If GarviDex.UsePayGroupBatches AndAlso GarviDex.Sites.Item(Element).PayGroupBatch <> "" Then
                                _comodSerialise.CentralisedReadPayGroups(GarviDex.Sites.Item(Element).PayGroupBatch)
                            End If

                            ' Pay groups are loaded from the item's own site batch first. Only
                            ' then does Element move to the main site, for a site paid under one,
                            ' so the connection and department read use the main site while staff
                            ' are still read for the item's own site.
                            If GarviDex.Sites.Item(Element).SeparatePayrollForMainSite <> "" Then
                                Dim eMain As Integer = GarviDex.Sites.IndexOf(GarviDex.Sites.Item(Element).SeparatePayrollForMainSite)
                                If eMain <> -1 Then
                                    Element = eMain
                                End If
                            End If
                            Dim si As clGarviDexSettings.clSite = GarviDex.Sites.Item(Element)
                            ' The results of the connection and the department read are not
                            ' checked. The writers below receive the global Depts as loaded here.
                            StartupHelpers.StartupTasks.ConnectToSite(Me, si.Server + StringTable.StringTable.GetMessageText(210402), Paths.Root(si.Server + StringTable.StringTable.GetMessageText(210402), si.SiteName), si.SiteName, si.Password, False)
                            _comodSerialise.ReadDepartments(Me, False, False, True)

                            si = Nothing

                            Dim NewStaffList As New StaffList

                            If _comodSerialise.ReadStaff(Me, gbUsingSiteLevelDepartments, False, PayrollItems.Item(Counter).SiteName, Staff1, Nothing, NewStaffList, False, False, False, False, True, False, False, Nothing, True) Then
                                Staff1 = ConvertToclStaffForPrinting(NewStaffList)

                                Dim WE = New clExportWageEasy
                                Dim Acr = New clExportAccrivia
                                Dim EI = New clExportEmploymentInnovations

                                ' dtSunday is overwritten with the raw picker value, and dtMonday
                                ' counts back 6 or 13 days according to the item's IsWeekly flag.
                                ' An ending date on the 14th gives the 8th for weekly items and
                                ' the 1st for fortnightly ones. ThisBatch is passed only to the
                                ' default writer.
                                dtSunday = dtpEndingOn.Value
                                Dim dtMonday As Date = dtSunday.AddDays(If(PayrollItems.Item(Counter).IsWeekly, -6, -13))
                                Dim ThisBatch As clSubmitted = App.RosterHelpers.GetSubmittedForPrinting(Me, dtMonday, False)
                                ' When departments are not centrally controlled, Depts.Use is
                                ' switched off on the shared global before it reaches the writers.
                                ' The flag stays off on the global until departments are read
                                ' again.
                                If Depts.CentralControl = False Then
                                    Depts.Use = False
                                End If

                                ' TSToday carries the site's batch name only when both pay group
                                ' batches and MYOBByBatch are on. Otherwise the writers receive an
                                ' empty string.
                                If GarviDex.UsePayGroupBatches AndAlso GarviDex.MYOBByBatch Then
                                    TSToday = GarviDex.Sites.Item(Element).PayGroupBatch
                                End If

                                Select Case GarvidexSettings.PayrollFormat
                                    Case enmPayrollFormat.ACCRIVIA
                                        ExportType = "Accrivia"
                                        If Acr.WriteFile(Me, RunningParallel, Mappings, Staff1, LocOpts.Control.TSOutputPath, dtMonday, ConvertToclSubmittedForPrinting(PayrollItems.Item(Counter).StartDate, CloneTimesheetDays(PayrollItems.Item(Counter).TimesheetToUpdate, DaysToProcess), False, Nothing), Depts, TSToday, PayrollItems.Item(Counter).SiteName, GarviDex.Sites.Item(Element).SeparatePayrollForMainSite) Then
                                            PayrollItems.Item(Counter).Success = True
                                            NoSuccessfullyExported += 1
                                        End If
                                    Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                                        ExportType = "Employment Innovations"
                                        ' The EMPLOYMENT_INNOVATIONS writer receives Counter > 0:
                                        ' False for the first item and True for every later one.
                                        If EI.WriteFile(Me, RunningParallel, Mappings, Staff1, LocOpts.Control.TSOutputPath, dtMonday, ConvertToclSubmittedForPrinting(PayrollItems.Item(Counter).StartDate, CloneTimesheetDays(PayrollItems.Item(Counter).TimesheetToUpdate, DaysToProcess), False, Nothing), Depts, TSToday, PayrollItems.Item(Counter).SiteName, GarviDex.Sites.Item(Element).SeparatePayrollForMainSite, Counter > 0, PayrollItems.Item(Counter).customisedAward) Then
                                            PayrollItems.Item(Counter).Success = True
                                            NoSuccessfullyExported += 1
                                        End If

                                    Case Else
                                        If WE.WriteFile(Me, RunningParallel, Mappings, PayrollItems.Item(Counter).SiteName, Staff1, LocOpts.Control.TSOutputPath, dtMonday, ConvertToclSubmittedForPrinting(PayrollItems.Item(Counter).StartDate, CloneTimesheetDays(PayrollItems.Item(Counter).TimesheetToUpdate, DaysToProcess), False, Nothing), ThisBatch, Depts, TSToday) Then
                                            PayrollItems.Item(Counter).Success = True
                                            NoSuccessfullyExported += 1
                                        End If
                                End Select

                                UnlockForm(Me, False, False)

                            End If
                        End If
                    Next
                    StartupHelpers.StartupTasks.RunStartupTask()
                    MessageBoxCompat.ShowMessage(Me, ExportType + " File created on " & NoSuccessfullyExported & IIf(NoSuccessfullyExported = 1, StringTable.StringTable.GetMessageText(367832), StringTable.StringTable.GetMessageText(367850)), MsgBoxStyle.OkOnly, Nothing)

                Case enmPayrollFormat.PRECEDA, enmPayrollFormat.E_PAYROLL_CSV
                    ' The form is disabled and the progress panel shown while PayrollExporter
                    ' runs. Both are restored after the export block, whether or not anything was
                    ' exported.
                    Me.Enabled = False
                    pnlProgress.Visible = True

                    Dim xmlEmailList() As String = GarviDex.TimesheetToEmailAddress.Split(";"c)

                    Dim cp9 As New clPrintData
                    Dim PayItemsToExport As New List(Of PayrollItem)

                    ' With batches, each item is cloned while its own batch's pay groups are
                    ' loaded, and then the default set is restored. Without batches, the whole
                    ' list is cloned in one call.
                    If GarviDex.UsePayGroupBatches Then
                        For CounterX As Integer = 0 To PayrollItems.Count - 1
                            _comodSerialise.CentralisedReadPayGroups(PayrollItems.Item(CounterX).PayGroupBatchName)
                            PayItemsToExport.Add(ClonePayrollItem(PayrollItems.Item(CounterX), DaysToProcess))
                        Next
                        _comodSerialise.CentralisedReadPayGroups("")
                    Else
                        PayItemsToExport = ClonePayrollItems(PayrollItems, DaysToProcess)
                    End If

                    ' items is built from the clones before the count check, in PayrollItems
                    ' order. The Success copy after the export depends on that order.
                    Dim items As List(Of clSubmittedItem) = App.RosterHelpers.ConvertPayrollItems(PayItemsToExport)

                    If PayItemsToExport.Count > 0 Then
                        Dim UserId As String = GetUserIdForPayrollSystem(Mappings)
                        Dim Password As String = GetPasswordForPayrollSystem(Mappings)

                        ' Stored credentials come from Mappings. When PromptCred is set, the
                        ' dialog's values replace them, and cancelling saves the items and stops.
                        If Mappings.PromptCred Then
                            Dim frmPayrollAPICred As New frmPromptCred(GarvidexSettings.PayrollFormat)
                            frmPayrollAPICred.ShowDialog(Me)

                            If frmPayrollAPICred.retCancelled Then
                                'Timesheet has been saved, but payroll not exported.
                                SavePayrollItems(PayrollItems, True, True)
                                Exit Sub
                            Else
                                UserId = frmPayrollAPICred.retUserID
                                Password = frmPayrollAPICred.retPassword
                            End If
                        End If

                        Dim DB As New PayrollExporter
                        ' UpdateProgress receives the exporter's progress events, and GetStaffFile
                        ' lets it call back into ReadStaffMember for staff data. Both handlers are
                        ' detached once PerformCentralExport returns.
                        AddHandler DB.Progress_Changed, AddressOf UpdateProgress
                        AddHandler DB.GetStaffFile, AddressOf ReadStaffMember

                        Dim MYOBExportOptions As clGlobalSettings.MyobSettings = Mappings
                        _comodSerialise.ReadLocOpts(Me, "", "")
                        ' The exporter gets the timesheet folder as its output location, the
                        ' option flags from Mappings, cp9, CreateUnreallocTS, and the pay group
                        ' loader so that it can switch batches itself. LocOpts is read before the
                        ' call and written after it.
                        DB.PerformCentralExport(Me, RunningParallel, GarvidexSettings, Mappings, _centralExportPrefix, Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username), items,
                                dtpEndingOn.Value, UserId, Password, App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, MYOBExportOptions.DoNotUpdateHourlyRates, False, cp9, MYOBExportOptions.OnlyCheckHourlyRates, MYOBExportOptions.AllocTSToDay, MYOBExportOptions.NoNegOneTS, GarviDex.CreateUnreallocTS, AddressOf _comodSerialise.CentralisedReadPayGroups)
                        _comodSerialise.WriteLocOpts(Me)

                        MYOBExportOptions = Nothing

                        RemoveHandler DB.Progress_Changed, AddressOf UpdateProgress
                        RemoveHandler DB.GetStaffFile, AddressOf ReadStaffMember
                    End If

                    pnlProgress.Visible = False
                    Me.Enabled = True

                    ' Success is copied by position from the exporter's items to PayrollItems, and
                    ' NoSuccessfullyExported counts the copies.
                    Dim NoSuccessfullyExported As Integer = 0
                    For Counter As Integer = 0 To items.Count - 1
                        If items(Counter).Success Then
                            PayrollItems(Counter).Success = True
                            NoSuccessfullyExported += 1
                        End If
                    Next

                    ' The combined CSV path runs only for E_PAYROLL_CSV with at least one success
                    ' and one particular session user name. The combine dialog returns the files
                    ' to attach, and a single email carries every site's full name and collated
                    ' notes.
                    If GarvidexSettings.PayrollFormat = enmPayrollFormat.E_PAYROLL_CSV AndAlso NoSuccessfullyExported > 0 AndAlso Cloud.Session.modSession.Username = "xyz" Then
                        Dim xmlPath As String = Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username)

                        Dim frmCombineCsv As frmCombineTaldeTecCSV
                        If AppSettings.ControlHelpers.CaptureInProgress Then
                            frmCombineCsv = New frmNewLookCombineTaldeTecCSV(xmlPath)
                        Else
                            frmCombineCsv = New frmCombineTaldeTecCSV(xmlPath)
                        End If
                        frmCombineCsv.ShowDialog()
                        ' Files listed by the combine dialog are attached only if they still exist
                        ' on disk.
                        Dim timesheetFiles As List(Of String) = frmCombineCsv.TimesheetFiles

                        Dim emailSubject As String = "Payroll " + Format(PayrollItems.Item(0).StartDate, "dd-MM-yyyy")

                        Dim AllSites As String = ""

                        For Counter As Integer = 0 To PayrollItems.Count - 1
                            AllSites += PayrollItems.Item(Counter).FullSiteName + vbNewLine
                            AllSites += TimesheetUtilsv2_0.modAPITimesheetv2_0.CollatedNotes(PayrollItems.Item(Counter).TimesheetToUpdate, If(GarviDex.FortnightlyTimesheet, 13, 6))

                            AllSites += vbNewLine
                        Next

                        Dim Email As New ObsaTo.Core.EmailMessage("WageLink Import File", xmlEmailList(0), emailSubject, AllSites, "", "", "", False)

                        For xCounter As Integer = 1 To xmlEmailList.Length - 1
                            Email.SendTo.Add(xmlEmailList(xCounter))
                        Next

                        For Counter As Integer = 0 To timesheetFiles.Count - 1
                            Dim filename As String = timesheetFiles.Item(Counter)

                            If File.Exists(filename) Then
                                Email.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment(filename))
                            End If
                        Next

                        Dim FrmMessages As New frmSendEmail(Email)
                        FrmMessages.ShowDialog(Me)

                        If FrmMessages.retMessagesSent = 0 Then
                            MessageBoxCompat.ShowMessage(Me, "No message was sent.", MsgBoxStyle.OkOnly, Nothing)
                        Else
                            MessageBoxCompat.ShowMessage(Me, "A total of " & NoSuccessfullyExported & IIf(NoSuccessfullyExported = 1, StringTable.StringTable.GetMessageText(367832), StringTable.StringTable.GetMessageText(367850)), MsgBoxStyle.OkOnly, Nothing)
                        End If

                        ' After the email dialog, the combined files and each site's pay file in
                        ' the timesheet folder are deleted. One Try covers both loops, so the
                        ' first failed delete silently skips the rest.
                        Try
                            For Counter As Integer = 0 To timesheetFiles.Count - 1
                                File.Delete(timesheetFiles.Item(Counter))
                            Next

                            For Counter As Integer = 0 To PayrollItems.Count - 1
                                Dim fName As String = StringTable.StringTable.GetMessageText(170306) + PayrollItems.Item(Counter).FullSiteName + " Site Pay Files " + Format(dtpEndingOn.Value, "yyyy-MM-dd") + StringTable.StringTable.GetMessageText(26342)
                                File.Delete(xmlPath + StringTable.StringTable.GetMessageText(17368) + fName)
                            Next
                        Catch ex As Exception

                        End Try
                    Else
                        ' Otherwise one email is built per item. The body is the site code
                        ' followed by its collated notes, and the subject adds the site's full
                        ' name.
                        Dim messagesToSend As New List(Of ObsaTo.Core.EmailMessage)

                        Dim emailSubject As String = "Payroll " + Format(PayrollItems.Item(0).StartDate, "dd-MM-yyyy")

                        For Counter As Integer = 0 To PayrollItems.Count - 1
                            Dim AllSites As New List(Of String)
                            Dim Notes As String = ""

                            Notes += PayrollItems.Item(Counter).SiteName + vbNewLine
                            Notes += TimesheetUtilsv2_0.modAPITimesheetv2_0.CollatedNotes(PayrollItems.Item(Counter).TimesheetToUpdate, If(GarviDex.FortnightlyTimesheet, 13, 6))
                            Notes += vbNewLine

                            ' SingleWeek and MainSite go to AddSummarySections. A site processed
                            ' weekly is summarised as a single week under its main site's code
                            ' when it is paid under one, or under its own code otherwise. MainSite
                            ' stays empty for all other sites.
                            Dim SingleWeek As Boolean = GarviDex.FortnightlyTimesheet = False

                            Dim iTemp As Integer = GarviDex.Sites.IndexOf(PayrollItems.Item(Counter).SiteName)
                            Dim MainSite As String = ""
                            If iTemp <> -1 AndAlso GarviDex.Sites.Item(iTemp).ProcessWeekly Then
                                SingleWeek = True
                                MainSite = GarviDex.Sites.Item(iTemp).SiteName
                                If GarviDex.Sites.Item(iTemp).SeparatePayrollForMainSite <> "" Then
                                    Dim iii As Integer = GarviDex.Sites.IndexOf(GarviDex.Sites.Item(iTemp).SeparatePayrollForMainSite)
                                    If iii <> -1 Then
                                        MainSite = GarviDex.Sites.Item(iii).SiteName
                                    End If
                                End If
                            End If

                            Dim EmailSummary As New clPrintData
                            Dim EmailWitness As New clPrintData
                            Dim DisplayNews As Boolean = False
                            Dim DisplayInformation As Boolean = False
                            ' The summary is built from TimesheetToUpdate as it stands, not from
                            ' the day-filtered clones, and is then written to the timesheet folder
                            ' under a per-site name with the start date as MM-dd-yyyy.
                            AddSummarySections(PayrollItems.Item(Counter).FullSiteName, False, ConvertToclStaffForPrinting(PayrollItems.Item(Counter).TimesheetToUpdate.Staff), ConvertToclSubmittedForPrinting(PayrollItems.Item(Counter).StartDate, PayrollItems.Item(Counter).TimesheetToUpdate, False, Nothing), PayrollItems.Item(Counter).StartDate, EmailSummary, SingleWeek, Access.Allowed(enumUserPerm.SEE_FINANCIALS), GlobalSettings.DollarsOnTSSummary, DisplayNews, DisplayNews, DisplayInformation, EmailWitness, MainSite)

                            Dim PayrollFileName As String = StringTable.StringTable.GetMessageText(369884) + PayrollItems.Item(Counter).FullSiteName + " Site Pay Files " + PayrollItems.Item(Counter).StartDate.ToString("MM-dd-yyyy")
                            EmailSummary.ExportToFile(Me, "", PayrollFileName + StringTable.StringTable.GetMessageText(26342), Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username), True, True)
                            AllSites.Add(PayrollFileName)

                            Dim Email As New ObsaTo.Core.EmailMessage("WageLink Import File", xmlEmailList(0), emailSubject + " Site Pay Files " + PayrollItems.Item(Counter).FullSiteName, Notes, "", "", "", False)

                            For xCounter As Integer = 1 To xmlEmailList.Length - 1
                                Email.SendTo.Add(xmlEmailList(xCounter))
                            Next

                            Dim FolderName As String = Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username)

                            Dim filename As String = ""

                            ' The pay file to attach has a fixed message-text name for PRECEDA.
                            ' For E_PAYROLL_CSV it has a per-site name with the picker's ending
                            ' date as yyyy-MM-dd.
                            If GarvidexSettings.PayrollFormat = enmPayrollFormat.PRECEDA Then
                                filename = StringTable.StringTable.GetMessageText(369912)
                            Else
                                filename = StringTable.StringTable.GetMessageText(170306) + PayrollItems.Item(Counter).FullSiteName + " Site Pay Files " + Format(dtpEndingOn.Value, "yyyy-MM-dd") + StringTable.StringTable.GetMessageText(26342)
                            End If

                            ' The pay file is attached only if it exists, after being read fully
                            ' into a read-only memory stream. The summary files are attached
                            ' afterwards by path.
                            If File.Exists(FolderName + StringTable.StringTable.GetMessageText(17466) + filename) Then
                                Dim attachment As New MemoryStream(File.ReadAllBytes(FolderName + StringTable.StringTable.GetMessageText(17466) + filename), False)
                                Email.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment(filename, attachment))
                                attachment.Close()
                            End If

                            For xCounter As Integer = 0 To AllSites.Count - 1
                                If File.Exists(Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) + StringTable.StringTable.GetMessageText(17466) + AllSites.Item(xCounter) + StringTable.StringTable.GetMessageText(26342)) Then
                                    Email.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment(Paths.Timesheet(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) + StringTable.StringTable.GetMessageText(17466) + AllSites.Item(xCounter) + StringTable.StringTable.GetMessageText(26342)))
                                End If
                            Next

                            ' For PRECEDA the pay file is renamed to a per-site name with the
                            ' start date after it has been attached. Rename errors are ignored.
                            If GarvidexSettings.PayrollFormat = enmPayrollFormat.PRECEDA Then
                                Try
                                    My.Computer.FileSystem.RenameFile(filename, StringTable.StringTable.GetMessageText(369936) + PayrollItems.Item(Counter).FullSiteName + " Site Pay Files " + Format(PayrollItems.Item(Counter).StartDate, "MM-dd-yyyy") + StringTable.StringTable.GetMessageText(139070))
                                Catch ex As Exception

                                End Try
                            End If

                            messagesToSend.Add(Email)
                        Next

                        Dim frmMessages As New frmSendEmail(messagesToSend)
                        frmMessages.ShowDialog(Me)

                        ' Success here comes from the exporter results, not from the number of
                        ' messages sent. The send count only chooses which message is shown.
                        If frmMessages.retMessagesSent = 0 Then
                            MessageBoxCompat.ShowMessage(Me, "No messages were sent starting at " + PayrollItems.Item(frmMessages.retMessagesSent).FullSiteName + ".", MsgBoxStyle.OkOnly, Nothing)
                        Else
                            MessageBoxCompat.ShowMessage(Me, "A total of " & NoSuccessfullyExported & IIf(NoSuccessfullyExported = 1, StringTable.StringTable.GetMessageText(367832), StringTable.StringTable.GetMessageText(367850)), MsgBoxStyle.OkOnly, Nothing)
                        End If
                    End If

                Case enmPayrollFormat.MICROSOFT_NAV
                    Me.Enabled = False
                    pnlProgress.Visible = True

                    Dim xmlEmailList() As String = GarviDex.TimesheetToEmailAddress.Split(";"c)

                    Dim cp9 As New clPrintData
                    Dim PayItemsToExport As New List(Of PayrollItem)

                    If GarviDex.UsePayGroupBatches Then
                        For i As Integer = 0 To PayrollItems.Count - 1
                            _comodSerialise.CentralisedReadPayGroups(PayrollItems.Item(i).PayGroupBatchName)
                            PayItemsToExport.Add(ClonePayrollItem(PayrollItems.Item(i), DaysToProcess))
                        Next
                        _comodSerialise.CentralisedReadPayGroups("")
                    Else
                        PayItemsToExport = ClonePayrollItems(PayrollItems, DaysToProcess)
                    End If

                    If PayItemsToExport.Count > 0 Then
                        Dim UserId As String = GetUserIdForPayrollSystem(Mappings)
                        Dim Password As String = GetPasswordForPayrollSystem(Mappings)

                        If Mappings.PromptCred Then
                            Dim frmPayrollAPICred As New frmPromptCred(GarvidexSettings.PayrollFormat)
                            frmPayrollAPICred.ShowDialog(Me)

                            If frmPayrollAPICred.retCancelled Then
                                'Timesheet has been saved, but payroll not exported.
                                SavePayrollItems(PayrollItems, True, True)
                                Exit Sub
                            Else
                                UserId = frmPayrollAPICred.retUserID
                                Password = frmPayrollAPICred.retPassword
                            End If
                        End If

                        If GarvidexSettings.PayrollFormat = enmPayrollFormat.MICROSOFT_NAV Then
                            Dim TotalSuccessFullyExported As Integer = 0

                            ' This export needs a positive TimesheetColumnCount and at least one
                            ' entry in TimesheetColumnOrder. If either is missing, the run stops
                            ' with a message and the items are not saved.
                            If Mappings.TimesheetColumnCount <= 0 Then
                                MessageBoxCompat.ShowMessage(Me, "You must have more than 0 columns to export to Navision Time Sheet", MsgBoxStyle.OkOnly, Nothing)
                                Exit Sub
                            Else
                                If Mappings.TimesheetColumnOrder.Count <= 0 Then
                                    MessageBoxCompat.ShowMessage(Me, "You must tick some shifts to export to Navision Timesheets", MsgBoxStyle.OkOnly, Nothing)
                                    Exit Sub
                                End If
                            End If

                            For Counter As Integer = 0 To PayItemsToExport.Count - 1
                                ' Staff details come from the item's unfiltered TimesheetToUpdate,
                                ' converted for printing.
                                Dim submittedDetails As clSubmitted = ConvertToclSubmittedForPrinting(PayrollItems.Item(Counter).StartDate, PayrollItems.Item(Counter).TimesheetToUpdate, False, Nothing)

                                Dim MissingMYOBCodes As New List(Of String)

                                ' Each timesheet row's staff member is checked. Staff shown on the
                                ' timesheet without an ExternalPayrollCode are listed once per
                                ' row, and any such name blocks that site's export with a message,
                                ' while later sites still run.
                                For counterX As Integer = 0 To submittedDetails.Rows.Count - 1
                                    Dim idStaff As Integer = submittedDetails.Staff.IndexOf(submittedDetails.Rows.Item(counterX).StaffCode, True)
                                    If idStaff <> -1 Then
                                        If submittedDetails.Staff.Item(idStaff).DoNotShowOnTimesheet = False Then
                                            If submittedDetails.Staff.Item(idStaff).ExternalPayrollCode = "" Then
                                                MissingMYOBCodes.Add(submittedDetails.Staff.Item(idStaff).FullName(False, False, False, False))
                                            End If
                                        End If
                                    End If
                                Next

                                If MissingMYOBCodes.Count > 0 Then
                                    Dim ErrorString As String = ""
                                    For counterX As Integer = 0 To MissingMYOBCodes.Count - 1
                                        If ErrorString <> "" Then
                                            ErrorString += vbNewLine
                                        End If

                                        ErrorString += MissingMYOBCodes.Item(counterX)
                                    Next

                                    MessageBoxCompat.ShowMessage(Me, "The site: " + PayrollItems.Item(Counter).SiteName + " has the staff " + ErrorString, MsgBoxStyle.OkOnly, Nothing)
                                Else
                                    ' A site that passes the check is exported through
                                    ' PayrollExporter into the timesheet folder for its site code.
                                    ' It is then emailed with the summary and the CSV attached,
                                    ' using the same handler and LocOpts sequence as the other
                                    ' exporter branches.
                                    Dim DB = New PayrollExporter
                                    AddHandler DB.Progress_Changed, AddressOf UpdateProgress
                                    AddHandler DB.GetStaffFile, AddressOf ReadStaffMember

                                    Dim MYOBExportOptions As clGlobalSettings.MyobSettings = Mappings

                                    _comodSerialise.ReadLocOpts(Me, "", "")
                                    DB.PerformCentralExport(Me, RunningParallel, GarvidexSettings, Mappings, _centralExportPrefix, Paths.Timesheet(Cloud.Session.modSession.Host, PayrollItems.Item(Counter).SiteName), App.RosterHelpers.ConvertPayrollItems(PayItemsToExport), dtpEndingOn.Value, UserId, Password, App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, MYOBExportOptions.DoNotUpdateHourlyRates, False, cp9, MYOBExportOptions.OnlyCheckHourlyRates, MYOBExportOptions.AllocTSToDay, MYOBExportOptions.NoNegOneTS, GarviDex.CreateUnreallocTS, AddressOf _comodSerialise.CentralisedReadPayGroups)
                                    _comodSerialise.WriteLocOpts(Me)

                                    MYOBExportOptions = Nothing

                                    RemoveHandler DB.Progress_Changed, AddressOf UpdateProgress
                                    RemoveHandler DB.GetStaffFile, AddressOf ReadStaffMember

                                    ' The subject uses the first item's start date, whichever site
                                    ' is being sent.
                                    Dim FileNames As String = StringTable.StringTable.GetMessageText(370486) + Format(PayrollItems.Item(0).StartDate, "MM-dd-yyyy")

                                    Dim EmailBody As String = ""

                                    Dim ListOfAttachements As New List(Of String)
                                    Dim CsvAttachement As String = ""

                                    Dim EmailMessage As New ObsaTo.Core.EmailMessage("WageLink Import File", xmlEmailList(0), FileNames, EmailBody, "", "", "", False)
                                    For xCounter As Integer = 1 To xmlEmailList.Length - 1
                                        EmailMessage.SendTo.Add(xmlEmailList(xCounter))
                                    Next

                                    EmailBody += PayrollItems.Item(Counter).SiteName + StringTable.StringTable.GetMessageText(72780) + submittedDetails.Notes(PayrollItems.Item(Counter).StartDate, True, "Sub Timesheet Summary (Day split by shift)") + vbNewLine

                                    Dim IsWeekly As Boolean = GarviDex.FortnightlyTimesheet = False

                                    Dim iTemp As Integer = GarviDex.Sites.IndexOf(PayrollItems.Item(Counter).SiteName)
                                    If iTemp <> -1 AndAlso GarviDex.Sites.Item(iTemp).ProcessWeekly Then
                                        IsWeekly = True
                                    End If

                                    Dim EmailSummary As New clPrintData
                                    Dim EmailWitness As New clPrintData
                                    Dim DisplayNews As Boolean = False
                                    Dim DisplayInformation As Boolean = False
                                    AddSummarySections(PayrollItems.Item(Counter).FullSiteName, False, submittedDetails.Staff, submittedDetails, PayrollItems.Item(Counter).StartDate, EmailSummary, IsWeekly, Access.Allowed(enumUserPerm.SEE_FINANCIALS), GlobalSettings.DollarsOnTSSummary, DisplayNews, DisplayNews, DisplayInformation, EmailWitness, PayrollItems.Item(Counter).MainSiteName)

                                    Dim PayrollFileName As String = StringTable.StringTable.GetMessageText(369884) + PayrollItems.Item(Counter).FullSiteName + " Site Pay Files " + PayrollItems.Item(Counter).StartDate.ToString("MM-dd-yyyy")
                                    EmailSummary.ExportToFile(Me, "", PayrollFileName + StringTable.StringTable.GetMessageText(26342), Paths.Timesheet(Cloud.Session.modSession.Host, PayrollItems.Item(Counter).SiteName), True, True)
                                    ListOfAttachements.Add(PayrollFileName)

                                    ' The CSV name is built from message-text parts, the full site
                                    ' name and the start date. Its full path is kept in
                                    ' CsvAttachement so the file can be renamed after sending.
                                    If GarvidexSettings.PayrollFormat = enmPayrollFormat.MICROSOFT_NAV Then
                                        Dim filename As String = StringTable.StringTable.GetMessageText(170306) + PayrollItems.Item(Counter).FullSiteName + StringTable.StringTable.GetMessageText(5448) + PayrollItems.Item(Counter).StartDate.ToString(StringTable.StringTable.GetMessageText(148510)) + StringTable.StringTable.GetMessageText(26342)
                                        CsvAttachement = Paths.Timesheet(Cloud.Session.modSession.Host, PayrollItems.Item(Counter).SiteName) + StringTable.StringTable.GetMessageText(17466) + filename
                                        If File.Exists(CsvAttachement) Then
                                            Dim attachment As New MemoryStream(File.ReadAllBytes(CsvAttachement), False)
                                            EmailMessage.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment(filename, attachment))
                                            attachment.Close()
                                        End If
                                    End If

                                    For xCounter As Integer = 0 To ListOfAttachements.Count - 1
                                        If File.Exists(Paths.Timesheet(Cloud.Session.modSession.Host, PayrollItems.Item(Counter).SiteName) + StringTable.StringTable.GetMessageText(17466) + ListOfAttachements.Item(xCounter) + StringTable.StringTable.GetMessageText(26342)) Then
                                            EmailMessage.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment(Paths.Timesheet(Cloud.Session.modSession.Host, PayrollItems.Item(Counter).SiteName) + StringTable.StringTable.GetMessageText(17466) + ListOfAttachements.Item(xCounter) + StringTable.StringTable.GetMessageText(26342)))
                                        End If
                                    Next

                                    Dim frmMessages As New frmSendEmail(EmailMessage)
                                    frmMessages.ShowDialog(Me)

                                    If frmMessages.retMessagesSent < PayrollItems.Count Then
                                        TotalSuccessFullyExported += frmMessages.retMessagesSent
                                        PayrollItems.Item(Counter).Success = True
                                        MessageBoxCompat.ShowMessage(Me, "No messages were sent starting at " + PayrollItems.Item(frmMessages.retMessagesSent).FullSiteName + ".", MsgBoxStyle.OkOnly, Nothing)
                                    Else
                                        ' When the send count is not below the item count, the CSV
                                        ' is renamed to its base name plus a message-text suffix.
                                        ' Rename errors are ignored.
                                        TotalSuccessFullyExported += 1
                                        PayrollItems.Item(Counter).Success = True

                                        Try
                                            My.Computer.FileSystem.RenameFile(CsvAttachement, System.IO.Path.GetFileNameWithoutExtension(CsvAttachement) + StringTable.StringTable.GetMessageText(139070))
                                        Catch ex As Exception

                                        End Try
                                    End If
                                End If
                            Next

                            pnlProgress.Visible = False
                            Me.Enabled = True

                            ' The form is re-enabled and the total shown only after all sites have
                            ' been tried.
                            MessageBoxCompat.ShowMessage(Me, "A total of " & TotalSuccessFullyExported & IIf(TotalSuccessFullyExported = 1, StringTable.StringTable.GetMessageText(367832), StringTable.StringTable.GetMessageText(367850)), MsgBoxStyle.OkOnly, Nothing)
                        End If
                    End If
                ' Writes a staff hours report for each site into the chosen folder, using the
                ' day-filtered timesheet.
                Case enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS
                    fbdMain.Description = "Select the Directory to Save the Payroll Data XML files for each site to."
                    If fbdMain.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                        'Timesheet has been saved, but payroll not exported.
                        SavePayrollItems(PayrollItems, True, True)
                        Exit Sub
                    End If

                    _comodSerialise.ReadLocOpts(Me, "", "")
                    LocOpts.Control.LastSelectedPayrollDir = fbdMain.SelectedPath
                    _comodSerialise.WriteLocOpts(Me)

                    Dim Staff1 As New clStaff

                    Dim AllSites As String = ""
                    ' Pay groups are switched per item exactly as in the WageLink branch, and the
                    ' default set is restored after the loop.
                    For Counter As Integer = 0 To PayrollItems.Count - 1
                        If GarviDex.UsePayGroupBatches AndAlso PayrollItems.Item(Counter).PayGroupBatchName <> "" Then
                            _comodSerialise.CentralisedReadPayGroups(PayrollItems.Item(Counter).PayGroupBatchName)
                        Else
                            _comodSerialise.CentralisedReadPayGroups("")
                        End If

                        Dim NewStaffList As New StaffList

                        _comodSerialise.ReadStaff(Me, gbUsingSiteLevelDepartments, False, PayrollItems.Item(Counter).SiteName, Staff1, Nothing, NewStaffList, False, False, False, False, True, False, True, Nothing, True)
                        Staff1 = ConvertToclStaffForPrinting(NewStaffList)
                        Dim FileName As String = PayrollItems.Item(Counter).FullSiteName
                        If FileName = "" Then
                            FileName = PayrollItems.Item(Counter).SiteName
                        End If

                        FileName = FileName + " Timesheet Allocations " + Format(PayrollItems.Item(Counter).StartDate, "MM-dd-yyyy") + StringTable.StringTable.GetMessageText(26342)

                        If TimesheetExport.ExportHelpers.BuildStaffHoursReport(Me, Staff1, PayrollItems.Item(Counter).StartDate, ConvertToclSubmittedForPrinting(PayrollItems.Item(Counter).StartDate, CloneTimesheetDays(PayrollItems.Item(Counter).TimesheetToUpdate, DaysToProcess), False, Nothing), fbdMain.SelectedPath, FileName, True) Then
                            PayrollItems.Item(Counter).Success = True
                            AllSites += PayrollItems.Item(Counter).FullSiteName + vbNewLine
                        End If
                    Next

                    ' The full names of successful sites are listed in one message, which is
                    ' skipped when none succeeded.
                    If AllSites <> "" Then
                        MessageBoxCompat.ShowMessage(Me, "Successfully exported the following sites: " + AllSites, MsgBoxStyle.OkOnly, Nothing)
                    End If
                    _comodSerialise.CentralisedReadPayGroups("")

                Case Else
                    ' All remaining formats go through PayrollExporter, with output to
                    ' TSOutputPath.
                    Me.Enabled = False
                    pnlProgress.Visible = True

                    Dim cp9 As New clPrintData
                    Dim PayItemsToExport As New List(Of PayrollItem)

                    If GarviDex.UsePayGroupBatches Then
                        For CounterX As Integer = 0 To PayrollItems.Count - 1
                            _comodSerialise.CentralisedReadPayGroups(PayrollItems.Item(CounterX).PayGroupBatchName)
                            PayItemsToExport.Add(ClonePayrollItem(PayrollItems.Item(CounterX), DaysToProcess))
                        Next
                        _comodSerialise.CentralisedReadPayGroups("")
                    Else
                        PayItemsToExport = ClonePayrollItems(PayrollItems, DaysToProcess)
                    End If

                    Dim items As New List(Of clSubmittedItem)

                    If PayItemsToExport.Count > 0 Then
                        Dim UserId As String = GetUserIdForPayrollSystem(Mappings)
                        Dim Password As String = GetPasswordForPayrollSystem(Mappings)

                        ' RECKON_HOSTED and RECKON_HOSTED_AUTH_ONCE skip the credential prompt
                        ' even when PromptCred is set, and use the stored credentials.
                        If Mappings.PromptCred AndAlso GarvidexSettings.PayrollFormat <> enmPayrollFormat.RECKON_HOSTED AndAlso GarvidexSettings.PayrollFormat <> enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE Then
                            Dim frmPayrollAPICred As New frmPromptCred(GarvidexSettings.PayrollFormat)
                            frmPayrollAPICred.ShowDialog(Me)

                            If frmPayrollAPICred.retCancelled Then
                                'Timesheet has been saved, but payroll not exported.
                                SavePayrollItems(PayrollItems, True, True)
                                Exit Sub
                            Else
                                UserId = frmPayrollAPICred.retUserID
                                Password = frmPayrollAPICred.retPassword
                            End If
                        End If

                        Dim DB As New PayrollExporter
                        AddHandler DB.Progress_Changed, AddressOf UpdateProgress
                        AddHandler DB.GetStaffFile, AddressOf ReadStaffMember

                        Dim MYOBExportOptions As clGlobalSettings.MyobSettings = Mappings

                        _comodSerialise.ReadLocOpts(Me, "", "")

                        ' items is built from the clones just before the export. Success then
                        ' flows back by position, from items to PayItemsToExport and from there to
                        ' PayrollItems.
                        items = App.RosterHelpers.ConvertPayrollItems(PayItemsToExport)
                        DB.PerformCentralExport(Me, RunningParallel, GarvidexSettings, Mappings, _centralExportPrefix, LocOpts.Control.TSOutputPath, items,
                                dtpEndingOn.Value, UserId, Password, App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, MYOBExportOptions.DoNotUpdateHourlyRates, False, cp9, MYOBExportOptions.OnlyCheckHourlyRates, MYOBExportOptions.AllocTSToDay, MYOBExportOptions.NoNegOneTS, GarviDex.CreateUnreallocTS, AddressOf _comodSerialise.CentralisedReadPayGroups)
                        _comodSerialise.WriteLocOpts(Me)

                        ' Both copies rely on ConvertPayrollItems and the clone helpers keeping
                        ' one entry per item in the same order.
                        For xCounter As Integer = 0 To items.Count - 1
                            PayItemsToExport.Item(xCounter).Success = items.Item(xCounter).Success
                        Next

                        MYOBExportOptions = Nothing

                        RemoveHandler DB.Progress_Changed, AddressOf UpdateProgress
                        RemoveHandler DB.GetStaffFile, AddressOf ReadStaffMember
                    End If

                    pnlProgress.Visible = False
                    Me.Enabled = True
                    Dim NoSuccessfullyExported As Integer = 0
                    ' FormatType supplies the format name for the closing message, which counts
                    ' the successful items.
                    For Counter As Integer = 0 To PayItemsToExport.Count - 1
                        If PayItemsToExport.Item(Counter).Success Then
                            PayrollItems.Item(Counter).Success = True
                            NoSuccessfullyExported += 1
                        End If
                    Next
                    MessageBoxCompat.ShowMessage(Me, FormatType + " Import File created on " & NoSuccessfullyExported & IIf(NoSuccessfullyExported = 1, StringTable.StringTable.GetMessageText(367832), StringTable.StringTable.GetMessageText(367850)), MsgBoxStyle.OkOnly, Nothing)

                    ' When the exporter has added sections to cp9, they are offered in a print
                    ' options dialog. The subject is built from the week-commencing date as
                    ' dd-MM-yyyy.
                    If cp9.Sections.Count > 0 Then
                        Dim Subject As String = "Rouge List for Payroll Week Ending " + Format(dtWeekCommencing, "dd-MM-yyyy")
                        Dim frmRL As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(366026), StringTable.StringTable.GetMessageText(366052), Subject, cp9, New CustomisedAward, False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
                        frmRL.ShowDialog(Me)
                    End If

                    ' The combine dialog opens only for TALDETEC when something was exported,
                    ' TaldeTecCSV was set at the start, and this location is a centralised payroll
                    ' bureau.
                    If GarvidexSettings.PayrollFormat = enmPayrollFormat.TALDETEC AndAlso NoSuccessfullyExported > 0 Then
                        If TaldeTecCSV AndAlso GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
                            Dim frmCombineCsv As frmCombineTaldeTecCSV
                            If AppSettings.ControlHelpers.CaptureInProgress Then
                                frmCombineCsv = New frmNewLookCombineTaldeTecCSV(LocOpts.Control.TSOutputPath)
                            Else
                                frmCombineCsv = New frmCombineTaldeTecCSV(LocOpts.Control.TSOutputPath)
                            End If
                            frmCombineCsv.ShowDialog()
                        End If
                    End If
            End Select

            ' Accruals are skipped entirely for parallel runs, and only items marked successful
            ' take part.
            If RunningParallel = False Then
                For Counter As Integer = 0 To PayrollItems.Count - 1
                    Dim CurrentItem As PayrollItem = PayrollItems.Item(Counter)

                    If CurrentItem.Success Then
                        ' A main-site item whose accruals are not yet processed first has earlier
                        ' entries for its end date reversed. Accruals are then processed for each
                        ' site paid under it, and after that for the main site itself.
                        If CurrentItem.SeparatePayrollForMainSite = "" Then
                            If CurrentItem.TimesheetToUpdate.AccrualsProcessed = False Then
                                ReverseEntriesFromTimesheet(Me, CurrentItem.SiteName, CurrentItem.TimesheetToUpdate.EndDate, False, False)

                                ' Sub-sites are found from GarviDex.Sites, not from this run, so a
                                ' site paid under this main site is included even if it was not
                                ' selected.
                                Dim SitesToProcessAccrualsFor As New List(Of String)
                                For CounterX As Integer = 0 To GarviDex.Sites.Count - 1
                                    If GarviDex.Sites.Item(CounterX).SeparatePayrollForMainSite = CurrentItem.SiteName Then
                                        SitesToProcessAccrualsFor.Add(GarviDex.Sites.Item(CounterX).SiteName)
                                    End If
                                Next
                                For CounterXX As Integer = 0 To SitesToProcessAccrualsFor.Count - 1
                                    Dim thisSite As String = SitesToProcessAccrualsFor.Item(CounterXX)

                                    Dim TimesheetOrigFound As Timesheet = Nothing
                                    Dim TimesheetToUpdateFound As Timesheet = Nothing
                                    Dim TimesheetFound As Boolean = False

                                    For CounterY As Integer = 0 To PayrollItems.Count - 1
                                        If PayrollItems.Item(CounterY).SiteName = thisSite Then
                                            TimesheetOrigFound = PayrollItems.Item(CounterY).TimesheetOrig
                                            TimesheetToUpdateFound = PayrollItems.Item(CounterY).TimesheetToUpdate
                                            TimesheetFound = True
                                            Exit For
                                        End If
                                    Next

                                    ' A sub-site outside this run has its timesheet read here,
                                    ' using the main item's start date.
                                    If TimesheetFound = False Then
                                        _comodSerialise.CentralisedReadTimesheet(Me, False, False, thisSite, CurrentItem.StartDate, Nothing, CurrentItem.NonPayrollShifts, Nothing, TimesheetOrigFound, TimesheetToUpdateFound, True, False, True, False)
                                    End If

                                    ' AccrualsProcessed is cleared before the sub-site's accruals
                                    ' are processed and recorded on its locked timesheet.
                                    TimesheetToUpdateFound.AccrualsProcessed = False
                                    modAccruals.ProcessAccrualsAndRecordOnLockedTimesheet(Me, Nothing, TimesheetOrigFound, TimesheetToUpdateFound, CurrentItem.StartDate, CurrentItem.IsWeekly, thisSite, CurrentItem.MainServer, CurrentItem.MainSiteName, CurrentItem.MainPassword, CurrentItem.PayGroupBatchName, False)
                                Next
                            End If

                            ' A failure in the main site's accrual step saves the items and stops,
                            ' so later items get no accruals.
                            If modAccruals.ProcessAccrualsAndRecordOnLockedTimesheet(Me, Nothing, CurrentItem.TimesheetOrig, CurrentItem.TimesheetToUpdate, CurrentItem.StartDate, CurrentItem.IsWeekly, CurrentItem.SiteName, CurrentItem.MainServer, CurrentItem.MainSiteName, CurrentItem.MainPassword, CurrentItem.PayGroupBatchName, False) = False Then
                                SavePayrollItems(PayrollItems, True, True)
                                Exit Sub
                            End If
                        Else
                            ' A sub-site item processes its own accruals only when its main site
                            ' is not in this run. Otherwise it is left to its main site's item
                            ' above.
                            Dim FoundMainSite As Boolean = False
                            For CounterX As Integer = 0 To PayrollItems.Count - 1
                                If PayrollItems.Item(CounterX).SiteName = CurrentItem.SeparatePayrollForMainSite Then
                                    FoundMainSite = True
                                    Exit For
                                End If
                            Next
                            If FoundMainSite = False Then
                                If modAccruals.ProcessAccrualsAndRecordOnLockedTimesheet(Me, Nothing, CurrentItem.TimesheetOrig, CurrentItem.TimesheetToUpdate, CurrentItem.StartDate, CurrentItem.IsWeekly, CurrentItem.SiteName, CurrentItem.MainServer, CurrentItem.MainSiteName, CurrentItem.MainPassword, CurrentItem.PayGroupBatchName, False) = False Then
                                    SavePayrollItems(PayrollItems, True, True)
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                    CurrentItem = Nothing
                Next
            End If

            ' The final save passes False as the third argument, where the early exits above pass
            ' True.
            SavePayrollItems(PayrollItems, True, False)
            ' Pairs with the FixStoreColours(False) call made before the multi store count.
            FixStoreColours(True)
            StartupHelpers.StartupTasks.RunStartupTask()
            Dim pd As New clPrintData

            ' Timesheet notes are gathered for every item, exported or not, from the unfiltered
            ' TimesheetToUpdate.
            For Counter As Integer = 0 To PayrollItems.Count - 1
                modConvertToPrintableData.Process_Print_Notes(pd, PayrollItems.Item(Counter).StartDate, ConvertToclSubmittedForPrinting(PayrollItems.Item(Counter).StartDate, PayrollItems.Item(Counter).TimesheetToUpdate, False, Nothing), PayrollItems.Item(Counter).FullSiteName, PayrollItems.Item(Counter).IsWeekly)
            Next

            ' The notes dialog opens only when at least one section was produced. Its subject adds
            ' the week-commencing date as dd-MM-yyyy.
            If pd.Sections.Count > 0 Then
                Dim Subject As String = StringTable.StringTable.GetMessageText(370862) + Format(dtWeekCommencing, "dd-MM-yyyy")
                Dim frmRL As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(186530), StringTable.StringTable.GetMessageText(245450), Subject, pd, New CustomisedAward, True, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
                frmRL.ShowDialog(Me)
            End If
        End Sub
    End Class
End Namespace
