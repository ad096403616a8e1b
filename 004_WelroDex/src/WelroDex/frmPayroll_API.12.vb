' Runs a payroll export from the stores ticked on the form. RunPayrollExport chooses between the
' primary and the parallel payroll settings and checks the ticked stores. For Xero it then prints
' a pay-rate difference report; for any other format it passes the stores' site indices to
' DoCompare. DoCompare builds one PayrollItem per site with its timesheets and may prompt for
' payroll-system credentials. It then runs PayrollExporter.PerformCentralExport with progress and
' staff-file handlers attached, and previews the two sets of print data that come back.
Imports ObsaTo.Core
Imports System.ServiceModel
Imports C1.C1Zip
Imports WelroDex.modEnums
Imports Renci.SshNet

Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits Form

    ''' <summary>
    ''' The settings chosen here flow on: LoadSettings picks the payroll format, and
    ''' WizardSettings.MYOB supplies the company-file mappings. Parallel settings are used
    ''' automatically when only the parallel format is MYOB, MYOB cloud or Xero. When both formats
    ''' are, a selector dialog decides: Cancel aborts, No picks parallel, and any other result keeps
    ''' the primary settings.
    ''' </summary>
    Private Sub RunPayrollExport(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim UseParallelSettings As Boolean
        Dim WizardSettings As clGlobalSettings
        Dim strPayrollClass As String
        Dim lst As List(Of Integer)
        Dim MoreThanOneTimesheet As Boolean
        Dim IsPrimaryApi As Boolean
        Dim rRes As DialogResult
        Dim PayrollFormat As enmPayrollFormat

        Dim lngItem As Integer

        Dim myobPayrollDiffs As SortedList(Of String, List(Of PayRateDifferences))
        Dim CPrintData As clPrintData

        Dim ctr1 As Integer
        Dim ctr2 As Integer
        Dim ctr3 As Integer
        Dim CurKey As String
        Dim CurS As clPrintData.SectionDetail
        Dim CurH As clPrintData.HeadingRowDetail
        Dim CurR As clPrintData.RowDetail

        Dim lngHrRt As Integer
        Dim lngHrRtEnd As Integer
        Dim LoadSettings As clGarviDexSettings
        Dim strEndingOn As String
        Dim strHeading As String

        UseParallelSettings = False

        ' LoadSettings is the object whose PayrollFormat is overwritten for a parallel run; the
        ' decision below still reads the shared _comodFiles.GarviDex.
        LoadSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

        ' This must run before GlobalSettings is cloned into WizardSettings, so the clone reflects
        ' what was just read.
        ReadGlobalSettings(Me, False, True, True, False)

        WizardSettings = _comodMain.Clone(Of clGlobalSettings)(_comodFiles.GlobalSettings)

        If _comodFiles.GarviDex.RunningParallelPayrolls Then

            ' The Boolean given to UsingMYOBCloud and UsingXero is False for the primary format
            ' and True for the parallel one, matching the later UsingXero(UseParallelSettings)
            ' calls.
            IsPrimaryApi = _comodFiles.GarviDex.PayrollFormat = enmPayrollFormat.MYOB OrElse UsingMYOBCloud(False) OrElse UsingXero(False)
            ' Despite its name, this is true when the parallel payroll format is MYOB, MYOB cloud
            ' or Xero.
            MoreThanOneTimesheet = _comodFiles.GarviDex.ParallelPayrollFormat = enmPayrollFormat.MYOB OrElse UsingMYOBCloud(True) OrElse UsingXero(True)

            If IsPrimaryApi AndAlso MoreThanOneTimesheet Then

                Using selector As New frmParallelSettingsDBSelector()
                    rRes = selector.ShowDialog(Me)
                End Using

                If rRes = Windows.Forms.DialogResult.Cancel Then Exit Sub

                ' Only an explicit No switches to parallel; Yes or any other non-Cancel result
                ' leaves the primary settings in place.
                If rRes = Windows.Forms.DialogResult.No Then
                    UseParallelSettings = True
                End If

            ElseIf MoreThanOneTimesheet Then
                UseParallelSettings = True
            End If

        End If

        ' Both the format and the MYOB mappings are swapped, so the Xero branch and DoCompare see
        ' a consistent parallel configuration.
        If UseParallelSettings Then
            LoadSettings.PayrollFormat = LoadSettings.ParallelPayrollFormat
            WizardSettings = ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(_comodFiles.GlobalSettings)
        End If

        ' The payroll-system label used in the messages below starts as one string-table entry and
        ' is replaced for the QuickBooks/Reckon and Xero families.
        strPayrollClass = CStr(LookupString(149172))
        PayrollFormat = LoadSettings.PayrollFormat

        Select Case PayrollFormat
            Case enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                strPayrollClass = CStr(LookupString(333100))
            Case enmPayrollFormat.XERO_API, enmPayrollFormat.XERO_WEB_AUTH_ONCE
                strPayrollClass = CStr(LookupString(333072))
        End Select

        ' With nothing ticked, the user is told and no export or report is attempted.
        If lvwStores.CheckedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupString(365110)) & strPayrollClass & CStr(If(UsingXero(UseParallelSettings), LookupString(365246), LookupString(365210))) & CStr(LookupString(365280)), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        lst = New List(Of Integer)
        ' Every ticked store must show a blue back colour. The first one that does not aborts the
        ' whole run with a message naming it, so no partial list is ever exported.
        For lngItem = 0 To lvwStores.CheckedItems.Count - 1
            If GetListItemBackColor(lvwStores.CheckedItems(lngItem)) <> Color.Blue Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.GetMessageText(365294) & strPayrollClass & CStr(LookupString(365210)) & lvwStores.CheckedItems(lngItem).Text & StringTable.GetMessageText(365336), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
            ' The Tag holds the store's index into GarviDex.Sites, which DoCompare uses to look up
            ' the site.
            lst.Add(CInt(lvwStores.CheckedItems(lngItem).Tag))
        Next

        ' The Xero path only reports rate differences and never calls DoCompare.
        If UsingXero(UseParallelSettings) Then

            ' Each key of the returned sorted list becomes its own print section, in key order.
            myobPayrollDiffs = ReadDifferencesFromXero(lst, LoadSettings.PayrollFormat, WizardSettings.MYOB)

            CPrintData = New clPrintData

            For ctr1 = 0 To myobPayrollDiffs.Count - 1
                CurKey = myobPayrollDiffs.Keys(ctr1)

                ' Each section gets a four-cell heading matching the four cells of every row:
                ' first name, surname, BaseHourlyRate and XeroBaseHourlyRate.
                CurS = New clPrintData.SectionDetail("", 10, 28, 100, False)

                CurH = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
                CurH.Cells.AddText("Staff MYOB Pay Rate different to Roster Rate", CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                CurH.Cells.AddText(CStr(LookupString(25432)), CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                CurH.Cells.AddText(CStr(LookupString(365430)), CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                CurH.Cells.AddText(CStr(LookupString(365484)), CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                CurS.HeadingRows.Add(CurH)

                ' For an empty list this is -1, so the loop does not run and the empty section is
                ' skipped by the row-count test below.
                lngHrRt = myobPayrollDiffs(CurKey).Count - 1

                For ctr2 = 0 To lngHrRt
                    CurR = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                    With myobPayrollDiffs(CurKey)(ctr2)
                        CurR.Cells.AddText(.FirstName, CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        CurR.Cells.AddText(.Surname, CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        CurR.Cells.AddText(CStr(.BaseHourlyRate), CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        CurR.Cells.AddText(CStr(.XeroBaseHourlyRate), CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                    End With
                    CurS.Rows.Add(CurR)
                Next

                If CurS.Rows.Count > 0 Then
                    ' Sorting by column 0 orders each section's rows by first name.
                    CurS.SortByColumn(0)

                    lngHrRtEnd = CurS.Rows.Count - 1
                    For ctr3 = 0 To lngHrRtEnd
                    Next

                    CPrintData.Sections.Add(CurS)
                End If
            Next

            ' The preview opens only if at least one key produced rows; otherwise a message is
            ' shown instead.
            If CPrintData.Sections.Count > 0 Then
                strEndingOn = Format(dtpEndingOn.Value, CStr(LookupString(131546)))
                strHeading = CStr(LookupString(365530)) & strEndingOn

                With New DepartmentPrinting.PrintOptionsForm(StringTable.GetMessageText(365620), CStr(LookupString(365620)), strHeading, CPrintData, New ObsaTo.Core.CustomisedAward(), True, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
                    .ShowDialog(Me)
                End With
            Else
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.GetMessageText(365676), MsgBoxStyle.OkOnly, Nothing)
            End If

        Else
            ' LoadSettings already carries the parallel format when parallel settings were chosen,
            ' so DoCompare exports against whichever system was selected above.
            DoCompare(lst, LoadSettings, WizardSettings.MYOB)
        End If

    End Sub

    ''' <summary>
    ''' Builds a PayrollItem per site index, runs the central export once for the whole list, and
    ''' previews the individual and pay-group totals. Mappings may be Nothing on entry.
    ''' </summary>
    Protected Sub DoCompare(ByVal GarviDexSiteIndices As List(Of Integer), ByVal GarvidexSettings As clGarviDexSettings, ByVal Mappings As clGlobalSettings.MyobSettings)
        Dim pdItem As PayrollItem
        Dim PayrollList As New List(Of PayrollItem)
        Dim FNweek1 As Date
        Dim FNweek2 As Date
        Dim changeFNWeek As Date
        Dim PeriodEnd As Date

        Dim PrintData1 As clPrintData
        Dim PrintData2 As clPrintData

        Dim ctr1 As Integer
        Dim GarvidexSiteIndex As Integer
        Dim Site As clGarviDexSettings.clSite
        '-- Get Company File information from Mappings to populate Payroll Item
        Dim cfIdx As Integer
        Dim CustomisedAward As CustomisedAward
        Dim WeekNo As Boolean

        ' PeriodEnd is the picker value passed through the string-table date format and back
        ' through CDate.
        PeriodEnd = CDate(Format(dtpEndingOn.Value, StringTable.GetMessageText(17108)))

        ' FNweek1 starts the 14-day period ending on PeriodEnd, and FNweek2 starts its second
        ' week; a period ending 28 Jan gives 15 Jan and 22 Jan.
        FNweek1 = PeriodEnd.AddDays(-13)
        FNweek2 = FNweek1.AddDays(7)

        For ctr1 = 0 To GarviDexSiteIndices.Count - 1

            GarvidexSiteIndex = GarviDexSiteIndices(ctr1)

            ' Only a fortnightly timesheet at a site without ProcessWeekly reads from FNweek1,
            ' covering the whole fortnight; every other case reads from FNweek2. In the same way,
            ' WeekNo ends up true whenever either the global timesheet or the site is weekly.
            changeFNWeek = IIf(_comodFiles.GarviDex.FortnightlyTimesheet AndAlso Not _comodFiles.GarviDex.Sites(GarvidexSiteIndex).ProcessWeekly, FNweek1, FNweek2)
            WeekNo = Not _comodFiles.GarviDex.FortnightlyTimesheet

            If _comodFiles.GarviDex.Sites(GarvidexSiteIndex).ProcessWeekly Then WeekNo = True

            Site = _comodFiles.GarviDex.Sites(GarvidexSiteIndex)

            ' Because the parameter itself is reassigned, the credential lookup and export later
            ' in this method use this same empty instance.
            If Mappings Is Nothing Then
                Mappings = New clGlobalSettings.MyobSettings
            End If

            ' The company file is matched by site name; -1 means no mapping, giving a blank
            ' company file, a new MYOBAdvanced object and a blank job number.
            cfIdx = Mappings.IndexOfCompanyFile(Site.SiteName)

            Dim SubmittedRows As New clSubmitted.clRows

            ' The site's PayGroupBatch is used as the key into CustomisedAwardBatches to find the
            ' award passed to the item.
            CustomisedAward = _comodFiles.CustomisedAwardBatches.Items(Site.PayGroupBatch).CustomisedAward

            If cfIdx = -1 Then
                pdItem = New PayrollItem(Site.Server,
                                         Site.Password,
                                         "",
                                         New clGlobalSettings.MyobSettings.clMYOBAdvanced(),
                                         New Timesheet(),
                                         New Timesheet(),
                                         Site.SiteName,
                                         Site.FullSiteName,
                                         changeFNWeek,
                                         WeekNo,
                                         Site.PayGroupBatch,
                                         "",
                                         "",
                                         Site.SeparatePayrollForMainSite,
                                         CustomisedAward)
            Else
                ' For the HR3 format the job number is left blank even when the site has a mapped
                ' company file.
                pdItem = New PayrollItem(Site.Server,
                                         Site.Password,
                                         Mappings.CompanyFiles(cfIdx).CompanyFile,
                                         Mappings.CompanyFiles(cfIdx).MYOBAdvanced,
                                         New Timesheet(),
                                         New Timesheet(),
                                         Site.SiteName,
                                         Site.FullSiteName,
                                         changeFNWeek,
                                         WeekNo,
                                         Site.PayGroupBatch,
                                         If(GarvidexSettings.PayrollFormat = enmPayrollFormat.HR3, "", Mappings.CompanyFiles(cfIdx).JobNumber),
                                         "",
                                         Site.SeparatePayrollForMainSite,
                                         CustomisedAward)
            End If

            ' The item's NonPayrollShifts, TimesheetOrig and TimesheetToUpdate are handed over
            ' here, so each item carries the timesheet data for its site from changeFNWeek into
            ' the export.
            CentralisedReadTimesheet(Me, False, False, Site.SiteName, changeFNWeek, Nothing, pdItem.NonPayrollShifts, Nothing, pdItem.TimesheetOrig, pdItem.TimesheetToUpdate, False, False, True, False)

            PayrollList.Add(pdItem)
            Site = Nothing
        Next


        ' From here the form is disabled with the progress panel showing. Both the
        ' credential-cancel exit and the Finally block restore these.
        UnlockForm(Me, True, False)
        PrintData1 = New clPrintData
        PrintData2 = New clPrintData

        Me.Enabled = False
        pnlProgress.Visible = True

        ' Credentials default to those held in the mappings and are replaced only by a completed
        ' prompt.
        Dim PayrollSystemUserID As String = GetUserIdForPayrollSystem(Mappings)
        Dim PayrollSystemPassword As String = GetPasswordForPayrollSystem(Mappings)

        If Mappings.PromptCred Then
            If Not GarvidexSettings.PayrollFormat = enmPayrollFormat.RECKON_HOSTED OrElse Not GarvidexSettings.PayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE Then

                ' The QuickBooks and Reckon formats never show the credential prompt; every other
                ' format does when PromptCred is set.
                Select Case GarvidexSettings.PayrollFormat
                    Case enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    Case Else
                        Using r As New frmPromptCred(GarvidexSettings.PayrollFormat)
                            r.ShowDialog(Me)

                            If r.retCancelled Then
                                pnlProgress.Visible = False
                                Me.Enabled = True
                                Exit Sub
                            End If

                            PayrollSystemUserID = r.retUserID
                            PayrollSystemPassword = r.retPassword
                        End Using
                End Select

            End If

        End If


        ' The handlers feed progress to the form and let the exporter read staff files. They are
        ' removed in Finally whether or not the export throws.
        Dim DB As New PayrollExporter

        AddHandler DB.Progress_Changed, AddressOf UpdateProgress
        AddHandler DB.GetStaffFile, AddressOf ReadStaffMember
        Try

            With Mappings

                Dim ResetStatus As Boolean = False

                ' This applies only to a Xero primary format run by a system engineer when the
                ' status is not already AUTO. After confirmation, the status is set to AUTO for
                ' this run and written back as DRAFT once the export returns.
                If UsingXero(False) AndAlso
                    _comodFiles.Access.IsSystemEngineer AndAlso
                    .TimesheetStatus <> "AUTO" Then
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Set Timesheet Status to 'AUTO' for this Parallel Payroll Run?", MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.Yes Then
                        ResetStatus = True
                        .TimesheetStatus = "AUTO"
                    End If
                End If

                ' LocOpts are read first because TSOutputPath is taken from them for the export,
                ' and they are written back afterwards.
                ReadLocOpts(Me, "", "")

                ' Individual totals come back as the return value. PrintData2 is passed in and
                ' then checked for pay-group totals, so both objects must exist before this call.
                PrintData1 = DB.PerformCentralExport(Me,
                                        False,
                                        GarvidexSettings,
                                        Mappings,
                                        _centralExportPrefix,
                                        _comodFiles.LocOpts.Control.TSOutputPath,
                                        App.RosterHelpers.ConvertPayrollItems(PayrollList),
                                        dtpEndingOn.Value,
                                        PayrollSystemUserID,
                                        PayrollSystemPassword,
                                        App.RosterHelpers.HeaderTitle,
                                        App.RosterHelpers.HeaderSubtitle,
                                        .DoNotUpdateHourlyRates,
                                        True,
                                        PrintData2,
                                        .OnlyCheckHourlyRates,
                                        .AllocTSToDay,
                                        .NoNegOneTS,
                                        _comodFiles.GarviDex.CreateUnreallocTS,
                                        AddressOf CentralisedReadPayGroups)
                WriteLocOpts(Me)

                If ResetStatus Then
                    .TimesheetStatus = "DRAFT"
                End If

            End With

        Finally
            RemoveHandler DB.Progress_Changed, AddressOf UpdateProgress
            RemoveHandler DB.GetStaffFile, AddressOf ReadStaffMember

            pnlProgress.Visible = False
            Me.Enabled = True
        End Try

        ' If neither print set has sections, the run ends with a message and no preview.
        If PrintData1.Sections.Count = 0 AndAlso PrintData2.Sections.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No hours recorded for any employees for the specified period.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If PrintData1.Sections.Count > 0 Then
            ' The displayed week follows only the global fortnightly flag, not each site's
            ' ProcessWeekly setting, and always uses the dd/MM/yyyy format.
            Dim DisplayValue As String = "Week Ending on " & Format(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, FNweek1, FNweek2), "dd/MM/yyyy")

            With New DepartmentPrinting.PrintOptionsForm("Individual Totals", "PAYROLL", DisplayValue, PrintData1, New ObsaTo.Core.CustomisedAward(), True, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
                .ShowDialog(Me)
            End With
        End If

        If PrintData2.Sections.Count > 0 Then
            Dim DisplayValue As String = "Mon " & Format(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, FNweek1, FNweek2), "dd/MM/yyyy")

            ' This preview differs from the individual-totals one in its titles, its label prefix
            ' and the False passed as its sixth argument.
            With New DepartmentPrinting.PrintOptionsForm("Individual PayGroup Totals", "PAYROLL", DisplayValue, PrintData2, New ObsaTo.Core.CustomisedAward(), False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
                .ShowDialog(Me)
            End With
        End If

    End Sub

End Class
End Namespace
