' Moves timesheet hours worked by staff away from their home site onto the payroll item for that
' home site, across a list of payroll items. For each item it loads that site's staff and swaps
' the shared GarviDex business hours, split-break differential and optional-allowance flag for the
' site's own values. It then walks the timesheet's collated rows and restores the shared values
' before going on to the next item. Rows to move go to BuildPayrollRows, which adds any problems
' to one reallocation table that is shown after all items. In check-only mode no rows are built,
' and the user is only asked whether to go on when some home sites are not in the list.
Imports ObsaTo.Core

Namespace WelroDex
    Partial Public Class frmPayroll_API
        Inherits System.Windows.Forms.Form

#Region " frmPayroll_API PART 8 "

        ''' <summary>
        ''' Returns False only in check-only mode, when the user answers No to the missing-sites
        ''' warning; every other path returns True, even if reallocation errors were recorded. The
        ''' list is never replaced; the method changes the items' ReallocatedHours flags and their
        ''' timesheets.
        ''' </summary>
        Private Function ReallocatePayrollHours(ByRef payItems As List(Of PayrollItem), checkOnly As Boolean) As Boolean
            Dim result As Boolean
            Dim errorTable As DataTable
            Dim itemIndex As Integer
            Dim siteStaff As StaffList
            Dim savedBusinessHours As clGarviDexSettings.clBusHours = Nothing
            Dim savedSplitBrkDifferential As Integer
            Dim savedUsesOptAllow As Boolean
            Dim siteSettings As GarviDexSettings = Nothing
#Region " Locals for reallocations "
            Dim otherSiteNames As List(Of String)
            Dim otherStaffNames As List(Of String)
            Dim collatedRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
            Dim allReallocated As Boolean
            Dim rowIndex As Integer
            Dim row As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow
            Dim skipRow As Boolean
            Dim staffIndex As Integer
            Dim handled As Boolean
            Dim otherIndex As Integer
            Dim buildRows As Boolean
            Dim otherCollatedRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
            Dim errorMessage As String
            Dim siteIndex As Integer
            Dim fullSiteName As String
            Dim staffName As String
            Dim dayIndex As Integer
            Dim collatedShift As Timesheet.Shift
            Dim splitIndex As Integer
            Dim shiftLengthTS As System.TimeSpan
            Dim sitesText As String
            Dim staffText As String
            Dim i As Integer
            Dim j As Integer
            Dim dayOffset As Integer
            Dim workDate As DateTime
            Dim startDate As DateTime
            Dim shiftIndex As Integer
            Dim timesheetShift As Timesheet.Shift
            Dim partIndex As Integer
            Dim staffHomeSite As String
#End Region

            ' One table serves the whole run, so errors from every item and every moved row are
            ' shown together at the end.
            errorTable = TimesheetImport.PayrollTimesheetImporter.CreateReallocationTable()

            For itemIndex = 0 To payItems.Count - 1
                siteStaff = New StaffList
                ' If this site's staff can't be read, the item is skipped whole: no settings are
                ' swapped, no rows are moved and its timesheet is not flagged.
                If Not _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, payItems(itemIndex).SiteName, Nothing, Nothing, siteStaff, False, False, False, False, True, False, True, Nothing, False) Then
                    Continue For
                End If

                ' Save the current settings
                savedBusinessHours = _comodMain.Clone(_comodFiles.GarviDex.BusinessHours)
                ' These saved values are written back after the rows are processed, so the next
                ' item and any later code see the shared settings rather than this site's.
                savedSplitBrkDifferential = _comodFiles.GarviDex.SplitBrkDifferential
                savedUsesOptAllow = _comodFiles.GarviDex.Custom.UsesOptAllow

                ' Use the settings of this site while processing it
                siteSettings = Nothing
                ' If the site's settings can't be read, the shared values stay as they are and the
                ' rows are processed with them.
                If GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.Read(Me, payItems(itemIndex).SiteName, siteSettings, False, False, "") Then
                    ' Only the hour and minute of the span's start and end come from the site; any
                    ' other business-hours fields keep their shared values.
                    _comodFiles.GarviDex.BusinessHours.Span.StartTime.Hour = siteSettings.BusinessHours.Span.StartTime.Hour
                    _comodFiles.GarviDex.BusinessHours.Span.StartTime.Minute = siteSettings.BusinessHours.Span.StartTime.Minute
                    _comodFiles.GarviDex.BusinessHours.Span.EndTime.Hour = siteSettings.BusinessHours.Span.EndTime.Hour
                    _comodFiles.GarviDex.BusinessHours.Span.EndTime.Minute = siteSettings.BusinessHours.Span.EndTime.Minute
                    _comodFiles.GarviDex.SplitBrkDifferential = siteSettings.SplitBrkDifferential
                    _comodFiles.GarviDex.Custom.UsesOptAllow = siteSettings.Custom.UseOptAllows
                End If

                ' Fresh lists for each item hold the home sites that are not in the batch and the
                ' staff working away from them, for the warning shown after the rows.
                otherSiteNames = New List(Of String)
                otherStaffNames = New List(Of String)

                ' Setup collated rows
                collatedRows = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(payItems(itemIndex).TimesheetToUpdate)
                ' Rows are visited by position from the last key to the first; this loop removes
                ' no rows.
                For rowIndex = collatedRows.Keys.Count - 1 To 0 Step -1
                    row = collatedRows(collatedRows.Keys.ElementAtOrDefault(rowIndex))
                    skipRow = False

                    ' Find the staff for this timesheet row
                    staffIndex = GetStaffIndex(siteStaff, row.StaffCode, True)
                    ' A row whose staff code is not in this site's staff list is left alone: it is
                    ' neither tidied, moved nor warned about.
                    If staffIndex <> -1 Then
                        ' The first entry of the staff member's Sites is taken as the home site.
                        staffHomeSite = CStr(ConvertToString(siteStaff.Items(staffIndex).Sites(0)))
                        ' The row stays on this timesheet when the staff member belongs to this
                        ' site, or when it has no split column minutes or adjustments to move. For
                        ' example, a staff member from site B on site A's timesheet with 0 minutes
                        ' is only tidied here, not sent to B.
                        If staffHomeSite = payItems(itemIndex).SiteName OrElse row.GetSplitColumnMinutesAndAdjustments(payItems(itemIndex).TimesheetToUpdate) = 0 Then
                            ' Remove the empty split parts
                            For dayIndex = 0 To 13
                                ' A collated row holds 14 days; only days that have a shift are
                                ' tidied.
                                If row.Days(dayIndex).Shift IsNot Nothing Then
                                    collatedShift = row.Days(dayIndex).Shift
                                    ' Splits are walked backwards so RemoveAt does not shift the
                                    ' indices of splits still to be checked.
                                    For splitIndex = collatedShift.Splits.Count - 1 To 0 Step -1
                                        shiftLengthTS = collatedShift.Splits(splitIndex).EndTime - collatedShift.Splits(splitIndex).StartTime
                                        ' A split is dropped only when it is zero-length and also
                                        ' carries no column minutes; a zero-length split that has
                                        ' column minutes is kept.
                                        If shiftLengthTS.TotalMinutes = 0 Then
                                            If TimesheetUtilsv2_0._Split.modAPISplit.GetColMinutes(collatedShift.Splits(splitIndex)) = 0 Then
                                                collatedShift.Splits.RemoveAt(splitIndex)
                                            End If
                                        End If
                                    Next
                                    collatedShift = Nothing
                                End If
                            Next
                        Else
                            ' Find the payroll item of the staff member's own site
                            handled = False
                            ' Looks for the batch item whose site is the staff member's home site;
                            ' the first match is used.
                            For otherIndex = 0 To payItems.Count - 1
                                If payItems(otherIndex).SiteName = staffHomeSite Then
                                    buildRows = True
                                    If buildRows Then
                                        ' In check-only mode a matched row still counts as handled
                                        ' but nothing is built, so it never reaches the warning
                                        ' lists.
                                        If Not checkOnly Then
                                            ' The destination timesheet's collated rows are
                                            ' fetched again for each row that is moved.
                                            otherCollatedRows = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(payItems(otherIndex).TimesheetToUpdate)
                                            errorMessage = ""
                                            ' With no separate payroll, the rows go to the other
                                            ' item's own server, password and batch. Otherwise
                                            ' they go to those of the linked site in
                                            ' GarviDex.Sites.
                                            If payItems(otherIndex).SeparatePayrollForMainSite = "" Then
                                                ' Both the source and the destination item are
                                                ' marked as having reallocated hours.
                                                payItems(otherIndex).ReallocatedHours = True
                                                payItems(itemIndex).ReallocatedHours = True
                                                BuildPayrollRows(siteStaff, payItems(itemIndex).StartDate, payItems(itemIndex).SiteName, payItems(itemIndex).TimesheetToUpdate, row, payItems(otherIndex).SiteName, payItems(otherIndex).TimesheetToUpdate, otherCollatedRows, payItems(otherIndex).Server, payItems(otherIndex).SiteName, payItems(otherIndex).Password, payItems(otherIndex).PayGroupBatchName, payItems(otherIndex).IsWeekly, payItems(otherIndex).OverrideStartingWeekDayIndexPlusOne, errorTable)
                                            Else
                                                ' The hours go to the separate payroll of the main site
                                                siteIndex = _comodFiles.GarviDex.Sites.IndexOf(payItems(otherIndex).SeparatePayrollForMainSite)
                                                ' If the separate-payroll site is not in
                                                ' GarviDex.Sites, nothing is built and no flags are
                                                ' set. The row still counts as handled below, so it
                                                ' is neither moved nor warned about.
                                                If siteIndex <> -1 Then
                                                    payItems(otherIndex).ReallocatedHours = True
                                                    payItems(itemIndex).ReallocatedHours = True
                                                    BuildPayrollRows(siteStaff, payItems(itemIndex).StartDate, payItems(itemIndex).SiteName, payItems(itemIndex).TimesheetToUpdate, row, payItems(otherIndex).SiteName, payItems(otherIndex).TimesheetToUpdate, otherCollatedRows, _comodFiles.GarviDex.Sites(siteIndex).Server, _comodFiles.GarviDex.Sites(siteIndex).SiteName, _comodFiles.GarviDex.Sites(siteIndex).Password, _comodFiles.GarviDex.Sites(siteIndex).PayGroupBatch, payItems(otherIndex).IsWeekly, payItems(otherIndex).OverrideStartingWeekDayIndexPlusOne, errorTable)
                                                End If
                                            End If
                                            If errorMessage <> "" Then
                                                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(362150) & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(payItems(itemIndex).SiteName, siteStaff.Items(staffIndex), False, False, _comodMain.UsingXero(False), IsPayrollMode(), True, False, False, False) & CStr(LookupString(362174)) & payItems(itemIndex).FullSiteName & CStr(LookupString(362212)) & payItems(otherIndex).FullSiteName & Global.StringTable.StringTable.GetMessageText(362228) & errorMessage & Global.StringTable.StringTable.GetMessageText(362282), MsgBoxStyle.Critical, Nothing)
                                            End If
                                        End If
                                    End If
                                    ' Only the first item for the home site is used.
                                    handled = True
                                    Exit For
                                End If
                            Next

                            ' Reaching here means no item in the batch is for the staff member's
                            ' home site.
                            If Not handled Then
                                If Not skipRow Then
                                    ' The staff member's site is not being processed, so remember it for the warning
                                    fullSiteName = _comodFiles.GarviDex.GetFullSiteName(staffHomeSite)
                                    If Not otherSiteNames.Contains(fullSiteName) Then
                                        otherSiteNames.Add(fullSiteName)
                                    End If
                                    staffName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(payItems(itemIndex).SiteName, siteStaff.Items(staffIndex), False, False, _comodMain.UsingXero(False), IsPayrollMode(), False, False, False, False)
                                    If Not otherStaffNames.Contains(staffName) Then
                                        otherStaffNames.Add(staffName)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                ' Restore the settings
                _comodFiles.GarviDex.BusinessHours = savedBusinessHours
                ' The settings are restored before any warning, so the early return below still
                ' leaves the shared settings as they were before this item.
                _comodFiles.GarviDex.SplitBrkDifferential = savedSplitBrkDifferential
                _comodFiles.GarviDex.Custom.UsesOptAllow = savedUsesOptAllow

                If otherSiteNames.Count > 0 Then
                    ' Names are joined with the separator text. For example, North, South and East
                    ' become North, sep, South, sep, East.
                    sitesText = otherSiteNames(0)
                    For i = 1 To otherSiteNames.Count - 1
                        sitesText = sitesText & Global.StringTable.StringTable.GetMessageText(4824) & otherSiteNames(i)
                    Next
                    staffText = otherStaffNames(0)
                    For j = 1 To otherStaffNames.Count - 1
                        staffText = staffText & CStr(LookupString(4824)) & otherStaffNames(j)
                    Next

                    ' In check-only mode the user gets Yes/No, with DefaultButton2 making No the
                    ' default. No runs the startup task and returns False, which leaves later
                    ' items unprocessed and the error table unshown. Otherwise the warning is only
                    ' informative and processing goes on.
                    If checkOnly Then
                        If Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupString(271132)) & payItems(itemIndex).FullSiteName & Global.StringTable.StringTable.GetMessageText(271154) & staffText & CStr(LookupString(271200)) & sitesText & CStr(LookupString(271298)), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                            Global.StartupHelpers.StartupTasks.RunStartupTask()
                            result = False
                            Return result
                        End If
                    Else
                        Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupString(271132)) & payItems(itemIndex).FullSiteName & CStr(LookupString(271154)) & staffText & CStr(LookupString(271200)) & sitesText & CStr(LookupString(271676)), MsgBoxStyle.Exclamation, Nothing)
                    End If
                End If

                ' Check whether any hours are left on this timesheet
                allReallocated = True
                ' Scans 14 days from the timesheet's start date and stops at the first split that
                ' has both a non-zero length and column minutes.
                For dayOffset = 0 To 13
                    startDate = GetTimesheetStartDate(payItems(itemIndex).TimesheetToUpdate)
                    workDate = startDate.AddDays(dayOffset)
                    For shiftIndex = 0 To payItems(itemIndex).TimesheetToUpdate.Days(workDate).Shifts.Count - 1
                        timesheetShift = payItems(itemIndex).TimesheetToUpdate.Days(workDate).Shifts(shiftIndex)
                        For partIndex = timesheetShift.Splits.Count - 1 To 0 Step -1
                            shiftLengthTS = timesheetShift.Splits(partIndex).EndTime - timesheetShift.Splits(partIndex).StartTime
                            If shiftLengthTS.TotalMinutes <> 0 Then
                                If TimesheetUtilsv2_0._Split.modAPISplit.GetColMinutes(timesheetShift.Splits(partIndex)) <> 0 Then
                                    allReallocated = False
                                    ' This exits only the split loop; the checks below then exit
                                    ' the shift and day loops in turn.
                                    Exit For
                                End If
                            End If
                        Next
                        timesheetShift = Nothing
                        If Not allReallocated Then
                            Exit For
                        End If
                    Next
                    If Not allReallocated Then
                        Exit For
                    End If
                Next
                ' The flag is only ever set here, never cleared. It is also set in check-only mode
                ' when the timesheet has no hours left.
                If allReallocated Then
                    payItems(itemIndex).TimesheetToUpdate.AllReallocatedToAnotherStore = True
                End If
            Next

            ' Report any errors
            If errorTable.Rows.Count > 0 Then
                ' Errors gathered from every item are shown once, as a message followed by a print
                ' preview of the table.
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(272034), MsgBoxStyle.Critical, Nothing)
                TimesheetImport.PayrollTimesheetImporter.ShowPrintPreview(errorTable)
            End If

            ' True is returned even when the error table has rows.
            result = True
            Return result
        End Function

#End Region

    End Class
End Namespace
