' Reallocates payroll hours across several sites, refreshes staff hourly rates, and promotes
' pay-level future rates once they take effect. DoReallocateCrossStoreHours builds one PayrollItem
' per selected site from that site's settings and payroll timesheet. It then hands the whole list
' to ReallocatePayrollHours and writes back only the timesheets whose hours moved.
' RefreshStaffRates and ApplyFutureRates each read staff or pay-detail records, recompute rates
' from _comodFiles.PayLevels, and write the records back. Both return early when no pay levels
' exist.
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem
Imports WelroDex.PayDetailsUtilsv2_0.modAPIPayDetailsv2_0


Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False if the user cancels the first prompt, and True only after every selected site
    ''' has been processed and written.
    ''' </summary>
    Protected Function DoReallocateCrossStoreHours(GarviDexSiteIndices As List(Of Integer)) As Boolean
        DoReallocateCrossStoreHours = False
        Dim Ask As Boolean = False
        Dim Result As DialogResult = MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(363708), MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing)
        Select Case Result
            ' A Yes answer makes each site also reload its staff and prior pay details and update
            ' the timesheet's rates before reallocation.
            Case DialogResult.Yes
                Ask = True
            Case DialogResult.Cancel
                Exit Function
        End Select

        Dim PayrollItems As New List(Of PayrollItem)
        ' Formatting the picker value to text and converting it back keeps only the date part.
        ' FirstDate is 13 days before the ending date, and SecondDate is 6 days before it. For
        ' example, an ending date of the 14th gives the 1st and the 8th.
        Dim FirstDate As Date = Format$(dtpEndingOn.Value, "ddd d-MMM-yyyy")
        FirstDate = FirstDate.AddDays(-13)
        Dim SecondDate As Date = FirstDate.AddDays(7)
        For IndexOfSite As Integer = 0 To GarviDexSiteIndices.Count - 1
            Dim SiteIndex As Integer = GarviDexSiteIndices(IndexOfSite)

            ' A fortnightly timesheet that the site does not process weekly starts on FirstDate.
            ' Every other case starts on SecondDate.
            Dim Dt As Date = IIf(_comodFiles.GarviDex.FortnightlyTimesheet AndAlso Not _comodFiles.GarviDex.Sites(SiteIndex).ProcessWeekly, FirstDate, SecondDate)
            ' This flag is True exactly when Dt is SecondDate, which happens when timesheets are
            ' not fortnightly or the site processes weekly.
            Dim Fortnightly As Boolean = Not _comodFiles.GarviDex.FortnightlyTimesheet
            If _comodFiles.GarviDex.Sites(SiteIndex).ProcessWeekly Then Fortnightly = True

            With _comodFiles.GarviDex.Sites(SiteIndex)
                ' Creates the settings object when it is missing, so the company-file lookup below
                ' has an object to search.
                If _comodFiles.GlobalSettings.MYOB Is Nothing Then _comodFiles.GlobalSettings.MYOB = New clGlobalSettings.MyobSettings

                Dim CompanyFileIndex As Integer = _comodFiles.GlobalSettings.MYOB.IndexOfCompanyFile(.SiteName)

                Dim CustomisedAward As CustomisedAward = _comodFiles.CustomisedAwardBatches.Items(.PayGroupBatch).CustomisedAward
                Dim PayrollItem As PayrollItem
                ' A result of -1 means no company file matches the site name. The item then gets
                ' an empty company file, default advanced settings and an empty job number.
                If CompanyFileIndex = -1 Then
                    PayrollItem = New PayrollItem(.Server, .Password, "", New clGlobalSettings.MyobSettings.clMYOBAdvanced, New Timesheet, New Timesheet, .SiteName, .FullSiteName, Dt, Fortnightly, .PayGroupBatch, "", "", .SeparatePayrollForMainSite, CustomisedAward)
                Else
                    ' The job number is blanked when the payroll format is HR3.
                    PayrollItem = New PayrollItem(.Server, .Password, _comodFiles.GlobalSettings.MYOB.CompanyFiles(CompanyFileIndex).CompanyFile, _comodFiles.GlobalSettings.MYOB.CompanyFiles(CompanyFileIndex).MYOBAdvanced, New Timesheet, New Timesheet, .SiteName, .FullSiteName, Dt, Fortnightly, .PayGroupBatch, If(_comodFiles.GarviDex.PayrollFormat = enmPayrollFormat.HR3, "", _comodFiles.GlobalSettings.MYOB.CompanyFiles(CompanyFileIndex).JobNumber), "", .SeparatePayrollForMainSite, CustomisedAward)
                End If

                Dim temp1 As New Timesheet.DayList
                ' Only sites whose timesheet read returns True are added to the list. The item's
                ' non-payroll shifts and both timesheets are passed into the read.
                If CentralisedReadTimesheet(Me, False, False, .SiteName, Dt, Nothing, PayrollItem.NonPayrollShifts, Nothing, PayrollItem.TimesheetOrig, PayrollItem.TimesheetToUpdate, True, False, True, False) Then
                    PayrollItem.Server = .Server
                    PayrollItem.Password = .Password
                    PayrollItem.OverrideStartingWeekDayIndexPlusOne = .OverrideStartingWeekDayIndexPlusOne
                    PayrollItems.Add(PayrollItem)
                End If

                ' This branch runs whether or not the timesheet read above succeeded.
                If Ask Then
                    Dim Staff As ObsaTo.Core.StaffList = Nothing
                    If ReadStaff(Me, gbUsingSiteLevelDepartments, False, .SiteName, Nothing, Nothing, Staff, False, False, False, False, True, False, True, Nothing, True) Then
                        Dim PayDetails As PayDetails = Nothing, PayDetailsPrior As PayDetails = Nothing
                        ReadPayDetailsAPI2_0(Me, .SiteName, PayDetails, PayDetailsPrior, False)
                        ' Rates are applied to TimesheetToUpdate using the prior pay details, not
                        ' the current ones, for the site's start date Dt.
                        StoreStaffAndUpdateRates(PayrollItem.TimesheetToUpdate, Staff, PayDetailsPrior, Dt, .SiteName)
                    End If
                End If
            End With
        Next

        ' All sites are passed together, so hours can move between them. Each item's
        ' ReallocatedHours flag records whether it changed.
        ReallocatePayrollHours(PayrollItems, False)

        For Each PayrollItem As PayrollItem In PayrollItems
            ' Sites that were left unchanged are not written back.
            If PayrollItem.ReallocatedHours Then
                Dim Server As String = PayrollItem.Server
                Dim SiteName As String = PayrollItem.SiteName
                Dim Password As String = PayrollItem.Password
                Dim mergedTimesheet As Timesheet
                If PayrollItem.SeparatePayrollForMainSite <> "" Then
                    Dim MainSiteIndex As Integer = _comodFiles.GarviDex.Sites.IndexOf(PayrollItem.SeparatePayrollForMainSite)
                    If MainSiteIndex <> -1 Then
                        Dim ServerMain As String = _comodFiles.GarviDex.Sites(MainSiteIndex).Server
                        Dim SiteNameMain As String = _comodFiles.GarviDex.Sites(MainSiteIndex).SiteName
                        Dim PasswordMain As String = _comodFiles.GarviDex.Sites(MainSiteIndex).Password
                        Dim msg As String = "Merging Main site: " & PayrollItem.SiteName
                    End If
                End If

                ' The JSON round trip yields a new Timesheet object. APIClone is used instead when
                ' FASTER is set.
                If FASTER Then
                    mergedTimesheet = APIClone(Of Timesheet)(PayrollItem.TimesheetToUpdate)
                Else
                    mergedTimesheet = JSONDeserialise(Of Timesheet)(JSONSerialise(PayrollItem.TimesheetToUpdate))
                End If

                ' Non-payroll shifts are added to the copy from the item's start date, according
                ' to its weekly flag, before it is saved.
                FillDayShifts(PayrollItem.StartDate, PayrollItem.IsWeekly, mergedTimesheet, PayrollItem.NonPayrollShifts)

                ' Overwrites the site's PAYROLL timesheet with the merged copy.
                TimesheetUtilsv2_0.modAPITimesheetv2_0.Replace(Me, PayrollItem.SiteName, TimesheetType.PAYROLL, mergedTimesheet, False)
            End If

        Next

        ' Runs once, after every write.
        FixStoreColours(True)

        DoReallocateCrossStoreHours = True

    End Function


    ''' <summary>
    ''' Recomputes each staff member's pay level, base rate and alternate rates as at StartDate,
    ''' then saves the staff list.
    ''' </summary>
    Private Sub RefreshStaffRates(ByVal SiteName As String, ByVal StartDate As Date)

        ' Without pay levels there is nothing to compute rates from, so the staff list is left
        ' untouched.
        If _comodFiles.PayLevels.Count = 0 Then Exit Sub

        Dim PrevStaff As New StaffList
        Dim Staff As New StaffList

        Dim LoadSiteDepartments As Boolean = gbUsingSiteLevelDepartments
        Dim ShowOptionForm As Boolean = True
        Dim CloudOnly As Boolean = False
        Dim CentralisedStaffHasBeenUpdated As Boolean = False
        Dim ExcludeTerminated As Boolean = False
        Dim OrderStaffByAlphabeticalOrder As Boolean = False
        Dim IncludeCasuals As Boolean = True
        Dim LoadEmploymentConditions As Boolean = True
        Dim LoadStaffInfo As Boolean = False
        Dim Created As Boolean = False
        Dim StaffExt As WelroDex.clStaffExt = Nothing

        ' Casuals and employment conditions are loaded, and terminated staff are not excluded. If
        ' the read fails, nothing is written.
        If Not ReadStaff(Me, LoadSiteDepartments, CloudOnly, SiteName, Nothing, PrevStaff, Staff, ShowOptionForm, ExcludeTerminated, CentralisedStaffHasBeenUpdated, OrderStaffByAlphabeticalOrder, IncludeCasuals, LoadStaffInfo, LoadEmploymentConditions, StaffExt, Created) Then Exit Sub

        _comodFiles.Groups.GetPayGroupAt(StartDate)

        For StaffIndex As Integer = 0 To Staff.Items.Count - 1
            Dim S As ObsaTo.Core.StaffListItem = Staff.Items(StaffIndex)

            ' The pay level is updated first because the rate lookups that follow read it from the
            ' same item.
            S.PayLevel = _comodMain.GetPayLevel(S.PayLevelAdjust, S.PayLevelAdjustDate, S.PayLevel)
            S.BaseHourlyRate = GetBaseHourlyRate(Staff.Items(StaffIndex), StartDate, _comodFiles.PayLevels, _comodFiles.GarviDex, _comodFiles.PayLevelAutoAdjust, True, "")
            ' Each alternate rate is looked up by its key and assigned to that entry's Rate. The
            ' collection of keys itself is not changed.
            For AltRateIndex As Integer = 0 To S.AltRates.Count - 1
                S.AltRates(S.AltRates.Keys(AltRateIndex)).Rate = GetAltHourlyRate(Staff.Items(StaffIndex), S.AltRates.Keys(AltRateIndex), StartDate, _comodFiles.PayLevels, _comodFiles.GarviDex, _comodFiles.PayLevelAutoAdjust, True, "")
            Next
        Next

        ' Both the previous and the updated lists are passed to the write.
        WriteStaffAPI2_0(Me, SiteName, False, PrevStaff, Staff, False, False)
    End Sub


    ''' <summary>
    ''' Moves each pay level's future rates into its current rates once their start date has been
    ''' reached, then saves the pay details.
    ''' </summary>
    Private Sub ApplyFutureRates(ByVal StartDate As Date)

        If _comodFiles.PayLevels.Count = 0 Then Exit Sub

        Dim PayDetails As ObsaTo.Core.PayDetails = Nothing
        Dim PayDetailsPrior As ObsaTo.Core.PayDetails = Nothing

        ' A failed read closes the whole form, not just this step.
        If Not ReadPayDetailsAPI2_0(Me, Cloud.Session.modSession.Username, PayDetails, PayDetailsPrior, True) Then
            Me.Close()
            Exit Sub
        End If

        Dim ChangedPayLevels As String = ""
        Dim NumOfPL As Integer = _comodFiles.PayLevels.Count - 1
        For Index As Integer = 0 To NumOfPL
            If _comodFiles.PayLevels(Index).UseFutureRates Then
                ' Both values go through short-date text, so only the dates are compared. For
                ' example, a future start of the 1st is applied for a StartDate of the 1st or
                ' later, but not for the 31st of the previous month.
                If CDate(_comodFiles.PayLevels(Index).StartDateForFutureRates.ToShortDateString) <= CDate(StartDate.ToShortDateString) Then
                    _comodFiles.PayLevels(Index).RatesByPaySplit = Clone(_comodFiles.PayLevels(Index).FutureRatesByPaySplit)
                    ' The future list is emptied and its flag cleared, so the same rates cannot be
                    ' promoted again on a later run.
                    _comodFiles.PayLevels(Index).FutureRatesByPaySplit = New List(Of clPayLevels.clSplit)
                    _comodFiles.PayLevels(Index).UseFutureRates = False
                    ' Collects the names of changed levels, each followed by a fixed message text,
                    ' for the notice below.
                    ChangedPayLevels = ChangedPayLevels & _comodFiles.PayLevels(Index).Name & StringTable.StringTable.GetMessageText(4824)
                End If
            End If
        Next

        If ChangedPayLevels <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(364542) & ChangedPayLevels & StringTable.StringTable.GetMessageText(364688), MsgBoxStyle.Information, Nothing)
        End If

        ' The pay details are converted and written even when no level changed.
        ConvertFromclPayLevels(PayDetailsPrior, _comodFiles.PayLevels)
        WritePayDetailsAPI2_0(Me, Cloud.Session.modSession.Username, PayDetails, PayDetailsPrior, True, False)

    End Sub

    ' Repeats PrintSelectedStores of frmPayroll_API.10.vb (line 183), the copy that is built.
#If False Then
    Private Sub PrintSelectedStores(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim PrintData As New clPrintData
        Dim ReportTitle As String = ""
        Dim ReportOption As Boolean = False
        Dim StoreNames As New List(Of String)
        Dim SiteIndices As New List(Of Integer)

        If lvwStores.CheckedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(364812), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        For StoreIndex As Integer = 0 To lvwStores.CheckedItems.Count - 1
            StoreNames.Add(lvwStores.CheckedItems(StoreIndex).Text)
            SiteIndices.Add(CInt(lvwStores.CheckedItems(StoreIndex).Tag))
            If lvwStores.CheckedItems(StoreIndex).BackColor = Color.Red Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(364952) & lvwStores.CheckedItems(StoreIndex).Text & StringTable.StringTable.GetMessageText(363568), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        Next

        Dim EndingOn As Date = CDate(Format(dtpEndingOn.Value, "ddd d-MMM-yyyy"))
        Dim StartingOn As Date = EndingOn.AddDays(-13)

        If Not AccrualReports.AccrualComparers.BuildTimesheetReport(Me, ReportTitle, ReportOption, PrintData, StoreNames, SiteIndices, dtpEndingOn.Value, StartingOn) Then Exit Sub

        Using PrintForm As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(365034), StringTable.StringTable.GetMessageText(365072), ReportTitle, PrintData, New ObsaTo.Core.CustomisedAward, True, ReportOption, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
            PrintForm.ShowDialog()
        End Using
    End Sub
#End If

End Class
End Namespace
