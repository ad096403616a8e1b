' Prints a report, for each store checked in the list, of shifts that overlap on the same day
' where at least one of them was reallocated from another site. The click handler turns the
' checked items' Tag values into site indices and passes them to DoPrintOverlappingHours. That
' method builds one payroll item per site whose timesheet reads successfully, then reads each
' site's staff. For each staff member and day of a fourteen-day span, it compares the merged
' splits in pairs and adds one reallocation-table row per overlapping pair. The rows are keyed by
' the column names held in mCN, and the table is sorted by date before print preview.
Imports ObsaTo.Core

Namespace WelroDex
Partial Class frmPayroll_API
    Inherits System.Windows.Forms.Form

    Private Sub PrintOverlapHoursClick(sender As Object, e As EventArgs)
        ' The wait cursor stays on for the whole synchronous call to DoPrintOverlappingHours
        ' below.
        Me.UseWaitCursor = True

        Dim SiteIndices = New List(Of Integer)
        Dim StoreMonWaitCountMax As Integer = lvwStores.CheckedItems.Count - 1
        Dim StoreMonWaitCount As Integer = 0
        Do While StoreMonWaitCount <= StoreMonWaitCountMax
            ' Each checked item's Tag must convert with CInt to an index into GarviDex.Sites.
            SiteIndices.Add(CInt(lvwStores.CheckedItems(StoreMonWaitCount).Tag))
            StoreMonWaitCount = StoreMonWaitCount + 1
        Loop

        DoPrintOverlappingHours(SiteIndices)

        Me.UseWaitCursor = False

    End Sub

    Protected Sub DoPrintOverlappingHours(GarviDexSiteIndices As List(Of Integer))
        Dim PayrollItems = New List(Of PayrollItem)

        ' Formatting the picker value as a long date and parsing it back drops the time of day.
        ' Subtracting 13 gives the first day of a fourteen-day span that ends on the chosen day,
        ' and SecondDate is that span's eighth day.
        Dim FirstDate = CDate(Format(dtpEndingOn.Value, "dddd dd MMMM yyyy")).AddDays(-13)
        Dim SecondDate = FirstDate.AddDays(7)

        For ctr = 0 To GarviDexSiteIndices.Count - 1

            Dim pSiteIndex = GarviDexSiteIndices(ctr)
            ' Fortnightly timesheets are read as at the first week unless the site processes
            ' weekly. A site with ProcessWeekly set, or any site when timesheets are not
            ' fortnightly, is read as at the second week.
            Dim AsAtDate = CDate(IIf(_comodFiles.GarviDex.FortnightlyTimesheet AndAlso Not _comodFiles.GarviDex.Sites(pSiteIndex).ProcessWeekly, FirstDate, SecondDate))

            ' ShowAlways is False only in the one case that picks FirstDate above.
            Dim ShowAlways = Not _comodFiles.GarviDex.FortnightlyTimesheet
            If _comodFiles.GarviDex.Sites(pSiteIndex).ProcessWeekly Then
                ShowAlways = True
            End If

            With _comodFiles.GarviDex.Sites(pSiteIndex)

                ' Empty MYOB settings are created on first use, so the company-file lookup never
                ' runs on Nothing; this writes to the shared global settings.
                If _comodFiles.GlobalSettings.MYOB Is Nothing Then
                    _comodFiles.GlobalSettings.MYOB = New clGlobalSettings.MyobSettings
                End If

                Dim MYOBIndex = _comodFiles.GlobalSettings.MYOB.IndexOfCompanyFile(.SiteName)
                Dim customisedAward = _comodFiles.CustomisedAwardBatches.Items(.PayGroupBatch).CustomisedAward

                Dim PayrollItem As PayrollItem
                ' When no company file matches the site name, the item gets an empty company file
                ' and job number and default advanced settings.
                If MYOBIndex = -1 Then
                    PayrollItem = New PayrollItem(.Server, .Password, "", New clGlobalSettings.MyobSettings.clMYOBAdvanced,
                                                  New Timesheet, New Timesheet, .SiteName, .FullSiteName, AsAtDate, ShowAlways, .PayGroupBatch, "", "", .SeparatePayrollForMainSite, customisedAward)
                Else
                    ' The HR3 payroll format always gets an empty job number, even when a company
                    ' file is found.
                    PayrollItem = New PayrollItem(.Server, .Password, _comodFiles.GlobalSettings.MYOB.CompanyFiles(MYOBIndex).CompanyFile,
                                                  _comodFiles.GlobalSettings.MYOB.CompanyFiles(MYOBIndex).MYOBAdvanced,
                                                  New Timesheet, New Timesheet, .SiteName, .FullSiteName, AsAtDate,
                                                  ShowAlways, .PayGroupBatch, If(_comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.HR3, "", _comodFiles.GlobalSettings.MYOB.CompanyFiles(MYOBIndex).JobNumber), "",
                                                  .SeparatePayrollForMainSite,
                                                  customisedAward)
                End If

                Dim NonPayrollShifts As New Timesheet.DayList

                ' The read fills the item's non-payroll shifts and both timesheets. A site whose
                ' read returns False is left out of the report entirely.
                If CentralisedReadTimesheet(Me, False, False,
                                            .SiteName, AsAtDate, Nothing,
                                            PayrollItem.NonPayrollShifts, Nothing,
                                            PayrollItem.TimesheetOrig, PayrollItem.TimesheetToUpdate,
                                            False, False, True, False) Then

                    ' These site values are applied to the item only after a successful read, just
                    ' before it joins the list.
                    PayrollItem.Server = .Server
                    PayrollItem.Password = .Password
                    PayrollItem.OverrideStartingWeekDayIndexPlusOne = .OverrideStartingWeekDayIndexPlusOne
                    PayrollItems.Add(PayrollItem)

                End If

            End With

        Next

        Dim dt = TimesheetImport.PayrollTimesheetImporter.CreateReallocationTable()
        Dim staff = New StaffList
        For ctr = 0 To PayrollItems.Count - 1

            With PayrollItems(ctr)

                ' The same staff list object is passed for every site. A site whose staff read
                ' fails adds no rows.
                If ReadStaff(Me, gbUsingSiteLevelDepartments, False, PayrollItems(ctr).SiteName, Nothing, Nothing, staff, False, False, False, False, True, False, True, Nothing, False) Then
                    Dim collatedRows = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(.TimesheetToUpdate)
                    For ctr2 = collatedRows.Keys.Count - 1 To 0 Step -1
                        Dim colRow = collatedRows(collatedRows.Keys(ctr2))
                        ' Staff codes missing from the staff list give -1 and are skipped.
                        Dim idx = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(staff, colRow.StaffCode, True)
                        If idx <> -1 Then
                            ' Day offsets 0 to 13 are added to the item's StartDate to date each
                            ' row.
                            For ctr3 = 0 To 0 + 14 - 1
                                Dim splitsMerged = colRow.Days(ctr3).GetMergedSplits(.TimesheetToUpdate.PayGroups.Columns)
                                Dim usedList = New List(Of Integer)
                                For ctr4 = 0 To splitsMerged.Count - 1
                                    ' Only a split reallocated from another site starts a
                                    ' comparison; a split that was not reallocated can appear only
                                    ' as the second shift.
                                    If splitsMerged(ctr4).ReallocatedFrom <> "" Then
                                        For ctr5 = 0 To splitsMerged.Count - 1
                                            ' usedList stops a pair from being printed twice. If
                                            ' splits 0 and 1 are both reallocated and overlap,
                                            ' ctr4=0 with ctr5=1 adds a row and marks 0. Then
                                            ' ctr4=1 with ctr5=0 is skipped because 0 is marked.
                                            If ctr4 <> ctr5 And usedList.Contains(ctr5) = False AndAlso TimesheetUtilsv2_0._Split.modAPISplit.OverlapMinutes(splitsMerged(ctr5), splitsMerged(ctr4)) > 0 Then
                                                usedList.Add(ctr4)
                                                Dim rowM = dt.NewRow
                                                rowM(mCN.Staff) = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(.SiteName, staff.Items(idx), False, False, UsingXero(False), IsPayroll(), True, False, False, False)
                                                rowM(mCN.Date) = Format(.StartDate.AddDays(ctr3), "dd/MM/yyyy")
                                                ' Both shifts are labelled with this item's site
                                                ' name, and a reallocated split also shows the full
                                                ' name of its original site.
                                                rowM(mCN.Shift1) = .FullSiteName & " " & Format(splitsMerged(ctr4).StartTime, "HH:mm") & "-" & Format(splitsMerged(ctr4).EndTime, "HH:mm") &
                                   If(splitsMerged(ctr4).ReallocatedFrom <> "", " (original: " & _comodFiles.GarviDex.GetFullSiteName(splitsMerged(ctr4).ReallocatedFrom) & ")", "")
                                                rowM(mCN.Shift2) = .FullSiteName & " " & Format(splitsMerged(ctr5).StartTime, "HH:mm") & "-" & Format(splitsMerged(ctr5).EndTime, "HH:mm") &
                                   If(splitsMerged(ctr5).ReallocatedFrom <> "", " (original: " & _comodFiles.GarviDex.GetFullSiteName(splitsMerged(ctr5).ReallocatedFrom) & ")", "")
                                                dt.Rows.Add(rowM)
                                            End If
                                        Next
                                    End If
                                Next
                            Next
                        End If
                    Next
                End If

            End With
        Next

        ' ToTable copies the rows in the view's sort order, so the preview gets the date-sorted
        ' table.
        With dt.DefaultView
            .Sort = mCN.Date
            TimesheetImport.PayrollTimesheetImporter.ShowPrintPreview(.ToTable)
        End With

        ForceReEnableControls(Nothing)

    End Sub

    ''' <summary>
    ''' The column names of the reallocation table that CreateReallocationTable builds, by what each
    ''' column holds here: the staff member, the day, and the two overlapping shifts.
    ''' </summary>
    Private NotInheritable Class ReallocationColumnNames
        Public ReadOnly Staff As String = Global.StringTable.StringTable.GetMessageText(272234)
        Public ReadOnly [Date] As String = Global.StringTable.StringTable.GetMessageText(131624)
        Public ReadOnly Shift1 As String = Global.StringTable.StringTable.GetMessageText(272280)
        Public ReadOnly Shift2 As String = Global.StringTable.StringTable.GetMessageText(272348)
    End Class

    ''' <summary>
    ''' One instance per form supplies the column keys for every row added above. Its message texts
    ''' are fetched when the form is constructed.
    ''' </summary>
    Private ReadOnly mCN As New ReallocationColumnNames

End Class
End Namespace
