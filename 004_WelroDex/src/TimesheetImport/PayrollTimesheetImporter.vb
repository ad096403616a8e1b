' Moves submitted timesheet hours for staff who worked away from their main site onto that main
' site's sheet, and reports any shifts that clash once moved. ImportSubmittedShifts goes through
' each submitted item and loads that site's staff. It puts the site's business hours and split
' break differential into the shared settings for the duration of the item. For each row that
' qualifies it calls ReallocateToSite, which copies paid splits and adjustments into the
' destination sheet, removes the source row and can recalculate the destination's pay minutes.
' Clashes are gathered in one table built by CreateReallocationTable and shown through
' ShowPrintPreview. Shared settings such as week start, loaded pay groups and business hours are
' changed and restored around each step, so those pairs must stay together.
Imports System.Windows.Forms
Imports WelroDex

Namespace TimesheetImport
Module PayrollTimesheetImporter

#Region " Roster Upload "
    ''' <summary>
    ''' Returns False only when CheckOnly is set and the user answers No to the unallocated-staff
    ''' prompt. Otherwise it returns True after changing the sheets inside SubmittedItems in place.
    ''' With MainSiteFirst, item 0 is treated as the main site, which receives hours and is never
    ''' processed as a source.
    ''' </summary>
    Public Function ImportSubmittedShifts(ByVal form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef SubmittedItems As List(Of clSubmittedItem), ByVal CheckOnly As Boolean, ByVal SuppressUnallocatedWarning As Boolean, ByVal ReservedFlag As Boolean, ByVal MainSiteFirst As Boolean, ByVal AllStaff As clStaff, ByVal RecalculateDestination As Boolean) As Boolean
        ' One table serves every item, so clashes from all sites end up in a single report at the
        ' end.
        Dim ReallocationTable As DataTable = CreateReallocationTable()
        Dim StaffList As New clStaff

        ' With MainSiteFirst the loop starts at 1, so item 0 is only a target here and is cleaned
        ' up after the loop.
        For ItemIndex As Integer = If(MainSiteFirst, 1, 0) To SubmittedItems.Count - 1

            With SubmittedItems(ItemIndex).Sheet
                ' Fills StaffList with this item's site staff. If the read fails, no rows are
                ' moved for this item, but it still goes through the all-reallocated check below.
                If _comodSerialise.ReadStaff(form, _comodMain.gbUsingSiteLevelDepartments, False, SubmittedItems(ItemIndex).SiteName, StaffList, Nothing, Nothing, False, False, False, False, True, False, True, Nothing, False) Then

                    ' The clone is needed because the lines below overwrite fields of the shared
                    ' BusinessHours object in place. Assigning the clone back afterwards undoes
                    ' those changes.
                    Dim SavedBusinessHours As clGarviDexSettings.clBusHours = _comodMain.Clone(Of clGarviDexSettings.clBusHours)(_comodFiles.GarviDex.BusinessHours)
                    Dim SavedSplitBrkDifferential As Integer = _comodFiles.GarviDex.SplitBrkDifferential
                    Dim SiteSettings As ObsaTo.Core.GarviDexSettings = Nothing

                    ' The shared settings are overridden only when the site's own settings can be
                    ' read. If they can't, the global values are used for this item.
                    If GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.Read(form, SubmittedItems(ItemIndex).SiteName, SiteSettings, False, False, "") Then
                        _comodFiles.GarviDex.BusinessHours.Span.StartTime.Hour = SiteSettings.BusinessHours.Span.StartTime.Hour
                        _comodFiles.GarviDex.BusinessHours.Span.StartTime.Minute = SiteSettings.BusinessHours.Span.StartTime.Minute
                        _comodFiles.GarviDex.BusinessHours.Span.EndTime.Hour = SiteSettings.BusinessHours.Span.EndTime.Hour
                        _comodFiles.GarviDex.BusinessHours.Span.EndTime.Minute = SiteSettings.BusinessHours.Span.EndTime.Minute
                        _comodFiles.GarviDex.SplitBrkDifferential = SiteSettings.SplitBrkDifferential
                    End If

                    ' These lists collect distinct full site names and staff names whose main site
                    ' has no submitted item, for the warning after the row loop.
                    Dim UnallocatedSites As New List(Of String)
                    Dim UnallocatedStaff As New List(Of String)

                    ' Rows are walked from the end because ReallocateToSite removes the row at
                    ' RowIndex. Going backwards keeps the remaining lower indices valid.
                    For RowIndex As Integer = .Rows.Count - 1 To 0 Step -1

                        Dim StaffIndex As Integer = StaffList.IndexOf(.Rows(RowIndex).StaffCode, True)
                        If StaffIndex <> -1 Then

                            ' The first entry in a staff member's Sites list is taken as their
                            ' main site.
                            Dim MainSite As String = StaffList(StaffIndex).Sites(0)
                            ' With MainSiteFirst, only staff whose main site is item 0's site are
                            ' handled. Without it, every staff member found in StaffList is
                            ' considered.
                            If MainSite = SubmittedItems(0).SiteName OrElse Not MainSiteFirst Then

                                ' A row is moved only when it belongs to someone from another site
                                ' and its split-column minutes plus adjustments are nonzero. Rows
                                ' that don't meet this just have their empty splits removed in the
                                ' Else branch.
                                If MainSite <> SubmittedItems(ItemIndex).SiteName AndAlso .Rows(RowIndex).GetSplitColumnMinutesAndAdjustments(SubmittedItems(ItemIndex).Sheet.Columns) <> 0 Then

                                    Dim FoundTarget As Boolean = False
                                    ' The search for the submitted item for the staff member's
                                    ' main site stops at the first match.
                                    For TargetIndex As Integer = 0 To SubmittedItems.Count - 1
                                        If SubmittedItems(TargetIndex).SiteName = MainSite Then

                                            If Not CheckOnly Then
                                                ' With no separate payroll, the target item's own
                                                ' pay group batch is used. Otherwise the batch comes
                                                ' from the site named in SeparatePayrollForMainSite.
                                                If SubmittedItems(TargetIndex).SeparatePayrollForMainSite = "" Then
                                                    SubmittedItems(TargetIndex).ReallocatedHours = True
                                                    SubmittedItems(ItemIndex).ReallocatedHours = True
                                                    ReallocateToSite(form, StaffList, SubmittedItems(ItemIndex).StartDate, SubmittedItems(ItemIndex).SiteName, SubmittedItems(ItemIndex).Sheet, RowIndex, SubmittedItems(TargetIndex).SiteName, SubmittedItems(TargetIndex).Sheet, StaffList(StaffIndex).Code, SubmittedItems(TargetIndex).PayGroupBatchName, SubmittedItems(TargetIndex).IsWeekly, SubmittedItems(TargetIndex).OverrideStartingWeekDayIndexPlusOne, RecalculateDestination, ReallocationTable)
                                                Else
                                                    ' If that named site isn't in the settings, nothing
                                                    ' is moved for this row, but the target still counts
                                                    ' as found.
                                                    Dim SiteIndex As Integer = _comodFiles.GarviDex.Sites.IndexOf(SubmittedItems(TargetIndex).SeparatePayrollForMainSite)
                                                    If SiteIndex <> -1 Then
                                                        SubmittedItems(TargetIndex).ReallocatedHours = True
                                                        SubmittedItems(ItemIndex).ReallocatedHours = True
                                                        ReallocateToSite(form, StaffList, SubmittedItems(ItemIndex).StartDate, SubmittedItems(ItemIndex).SiteName, SubmittedItems(ItemIndex).Sheet, RowIndex, SubmittedItems(TargetIndex).SiteName, SubmittedItems(TargetIndex).Sheet, StaffList(StaffIndex).Code, _comodFiles.GarviDex.Sites(SiteIndex).PayGroupBatch, SubmittedItems(TargetIndex).IsWeekly, SubmittedItems(TargetIndex).OverrideStartingWeekDayIndexPlusOne, RecalculateDestination, ReallocationTable)
                                                    End If
                                                End If
                                            End If

                                            ' This is set even when CheckOnly skips the move, so a
                                            ' dry run reports only staff whose main site has no
                                            ' submitted item at all.
                                            FoundTarget = True
                                            Exit For
                                        End If
                                    Next

                                    ' When no target exists, the row stays on this sheet and the
                                    ' site and staff names are recorded once each.
                                    If Not FoundTarget Then
                                        Dim FullSiteName As String = _comodFiles.GarviDex.GetFullSiteName(MainSite)
                                        If Not UnallocatedSites.Contains(FullSiteName) Then
                                            UnallocatedSites.Add(FullSiteName)
                                        End If

                                        Dim StaffName As String = StaffList(StaffIndex).FullName(False, False, False, False)
                                        If Not UnallocatedStaff.Contains(StaffName) Then
                                            UnallocatedStaff.Add(StaffName)
                                        End If
                                    End If

                                Else

                                    ' Fourteen day slots per row are checked. A split is dropped
                                    ' only when it has zero minutes including roles and zero
                                    ' split-column minutes.
                                    For DayIndex As Integer = 0 To 13
                                        With .Rows(RowIndex).Days(DayIndex)
                                            For PaidSplitIndex As Integer = .PaidSplits.Count - 1 To 0 Step -1
                                                If .PaidSplits(PaidSplitIndex).TotalMinutesInclRoles = 0 AndAlso .PaidSplits(PaidSplitIndex).GetSplitColumnMinutes() = 0 Then
                                                    .PaidSplits.RemoveAt(PaidSplitIndex)
                                                End If
                                            Next
                                        End With
                                    Next

                                End If
                            End If
                        End If
                    Next

                    ' Restores the shared settings before any warning is shown, so the early
                    ' Return False below also leaves them restored.
                    _comodFiles.GarviDex.BusinessHours = SavedBusinessHours
                    _comodFiles.GarviDex.SplitBrkDifferential = SavedSplitBrkDifferential

                    If UnallocatedSites.Count > 0 Then

                        ' Each list is joined by putting the same string-table text between
                        ' entries, for example three sites give A, text, B, text, C.
                        Dim SiteNames As String = UnallocatedSites(0)
                        For SiteNameIndex As Integer = 1 To UnallocatedSites.Count - 1
                            SiteNames = SiteNames & StringTable.StringTable.GetMessageText(4824) & UnallocatedSites(SiteNameIndex)
                        Next

                        Dim StaffNames As String = UnallocatedStaff(0)
                        For StaffNameIndex As Integer = 1 To UnallocatedStaff.Count - 1
                            StaffNames = StaffNames & StringTable.StringTable.GetMessageText(4824) & UnallocatedStaff(StaffNameIndex)
                        Next

                        If Not SuppressUnallocatedWarning Then
                            ' In a check-only run the user can cancel. Answering No runs the
                            ' startup task and aborts the whole import, skipping the clash report
                            ' and the main-site cleanup.
                            If CheckOnly Then
                                If MessageDialogs.MessageBoxCompat.ShowMessage(form, StringTable.StringTable.GetMessageText(271132) & SubmittedItems(ItemIndex).FullSiteName & StringTable.StringTable.GetMessageText(271154) & StaffNames & StringTable.StringTable.GetMessageText(271200) & SiteNames & StringTable.StringTable.GetMessageText(271298), MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.No Then
                                    StartupHelpers.StartupTasks.RunStartupTask()
                                    Return False
                                End If
                            Else
                                ' Outside a check-only run, the warning is informational and
                                ' processing carries on.
                                MessageDialogs.MessageBoxCompat.ShowMessage(form, StringTable.StringTable.GetMessageText(271132) & SubmittedItems(ItemIndex).FullSiteName & StringTable.StringTable.GetMessageText(271154) & StaffNames & StringTable.StringTable.GetMessageText(271200) & SiteNames & StringTable.StringTable.GetMessageText(271676), MsgBoxStyle.Exclamation, Nothing)
                            End If
                        End If
                    End If

                End If
            End With

            ' An item counts as fully reallocated when no paid split on any row or day has nonzero
            ' minutes. A sheet with no rows also ends up flagged.
            Dim AllReallocated As Boolean = True
            For SheetRowIndex As Integer = 0 To SubmittedItems(ItemIndex).Sheet.Rows.Count - 1
                For SheetDayIndex As Integer = 0 To 13
                    With SubmittedItems(ItemIndex).Sheet.Rows(SheetRowIndex).Days(SheetDayIndex)
                        For SplitIndex As Integer = .PaidSplits.Count - 1 To 0 Step -1
                            If .PaidSplits(SplitIndex).TotalMinutesInclRoles <> 0 OrElse .PaidSplits(SplitIndex).GetSplitColumnMinutes() <> 0 Then
                                AllReallocated = False
                                Exit For
                            End If
                        Next
                    End With
                    ' The inner Exit For leaves only the split loop, so these two checks stop the
                    ' day and row loops too once a nonzero split is found.
                    If Not AllReallocated Then Exit For
                Next
                If Not AllReallocated Then Exit For
            Next

            If AllReallocated Then
                SubmittedItems(ItemIndex).Sheet.AllReallocatedToAnotherStore = True
            End If
        Next

        ' The report is shown only if ReallocateToSite recorded at least one overlap. It is
        ' bracketed by two audit messages and a critical message box.
        If ReallocationTable.Rows.Count > 0 Then
            modSportal.Send_BridaToAudit(Cloud.Session.modSession.Username, _comodFiles.Access.UserName.ToString(), "", StringTable.StringTable.GetMessageText(271926), StringTable.StringTable.GetMessageText(271980), False)
            MessageDialogs.MessageBoxCompat.ShowMessage(form, StringTable.StringTable.GetMessageText(272034), MsgBoxStyle.Critical, Nothing)
            ShowPrintPreview(ReallocationTable)
            modSportal.Send_BridaToAudit(Cloud.Session.modSession.Username, _comodFiles.Access.UserName.ToString(), "", StringTable.StringTable.GetMessageText(272122), StringTable.StringTable.GetMessageText(272178), False)
        End If

        ' Removes rows from the main site's sheet for staff whose first site is elsewhere, so only
        ' the main site's own staff stay on it.
        If MainSiteFirst Then
            Dim OtherSiteStaffCodes As New List(Of String)
            For AllStaffIndex As Integer = 0 To AllStaff.Count - 1
                ' Staff with no sites are never added, so their rows stay on the main sheet. The
                ' same holds for staff codes missing from AllStaff.
                If AllStaff(AllStaffIndex).Sites.Count > 0 Then
                    If AllStaff(AllStaffIndex).Sites(0) <> SubmittedItems(0).SiteName Then
                        OtherSiteStaffCodes.Add(AllStaff(AllStaffIndex).Code)
                    End If
                End If
            Next

            ' Removal goes backwards so that RemoveAt doesn't shift rows that haven't been checked
            ' yet.
            For MainRowIndex As Integer = SubmittedItems(0).Sheet.Rows.Count - 1 To 0 Step -1
                With SubmittedItems(0).Sheet.Rows(MainRowIndex)
                    If OtherSiteStaffCodes.Contains(.StaffCode) Then
                        SubmittedItems(0).Sheet.Rows.RemoveAt(MainRowIndex)
                    End If
                End With
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds an empty four-column string table. Its column names are string-table texts that
    ''' ReallocateToSite and ShowPrintPreview later look up by name, so those message numbers must
    ''' match here and there.
    ''' </summary>
    Public Function CreateReallocationTable() As DataTable
        Dim RosDT As New DataTable

        Dim StaffCodeColumn As New DataColumn
        With StaffCodeColumn
            .ColumnName = StringTable.StringTable.GetMessageText(272234)
            .DataType = Type.GetType("System.String")
            .Caption = StringTable.StringTable.GetMessageText(272256)
        End With
        RosDT.Columns.Add(StaffCodeColumn)


        Dim DateColumn As New DataColumn
        With DateColumn
            ' The date column uses the same text for its name and its caption.
            .ColumnName = StringTable.StringTable.GetMessageText(131624)
            .DataType = Type.GetType("System.String")
            .Caption = StringTable.StringTable.GetMessageText(131624)
        End With
        RosDT.Columns.Add(DateColumn)

        Dim TimeColumn As New DataColumn
        With TimeColumn
            .ColumnName = StringTable.StringTable.GetMessageText(272280)
            .DataType = Type.GetType("System.String")
            .Caption = StringTable.StringTable.GetMessageText(272300)
        End With
        RosDT.Columns.Add(TimeColumn)

        Dim SiteNameColumn As New DataColumn
        With SiteNameColumn
            .ColumnName = StringTable.StringTable.GetMessageText(272348)
            .DataType = Type.GetType("System.String")
            .Caption = StringTable.StringTable.GetMessageText(272364)
        End With
        RosDT.Columns.Add(SiteNameColumn)

        Return RosDT
    End Function


    ''' <summary>
    ''' Turns the reallocation table into a single print section, with one heading row of column
    ''' captions and one body row per data row, then shows it in a maximised modal preview.
    ''' </summary>
    Public Sub ShowPrintPreview(ByVal RosDT As DataTable)
        Dim PreviewRoster As New clPrintData
        Dim RosterService As clPrintData.SectionDetail = PreviewRoster.Sections.Add(StringTable.StringTable.GetMessageText(272400), 25, 20)
        Dim Heading As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)

        ' Heading cells follow the table's column order, so the printed columns match
        ' CreateReallocationTable.
        For ix As Integer = 0 To RosDT.Columns.Count - 1
            Heading.Cells.AddText(RosDT.Columns(ix).Caption, enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
        Next
        RosterService.HeadingRows.Add(Heading)

        For Fix As Integer = 0 To RosDT.Rows.Count - 1
            Dim Body As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

            For Tx As Integer = 0 To RosDT.Columns.Count - 1
                Body.Cells.AddText(RosDT.Rows(Fix)(Tx).ToString(), enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            Next

            ' A throwaway Label provides a Graphics to measure a reference string at 12 point.
            ' That width becomes the wrap width for working out the row height.
            Dim MeasureLabel As New Label
            Dim TextSize As SizeF
            Using MeasureGraphics As Graphics = MeasureLabel.CreateGraphics(), MeasureFont As New Font(StringTable.StringTable.GetMessageText(35834), 12.0F, FontStyle.Regular)
                TextSize = MeasureGraphics.MeasureString(StringTable.StringTable.GetMessageText(247458), MeasureFont)
            End Using
            Dim ColumnWidth As Integer = CInt(TextSize.Width)
            ' The row height depends only on the text in the destination column, wrapped at the
            ' measured width. Longer destination descriptions give taller rows.
            Body.Height = _comodMain.measureStringHeight(RosDT.Rows(Fix)(StringTable.StringTable.GetMessageText(272348)).ToString(), ColumnWidth, Nothing)
            MeasureLabel.Dispose()

            RosterService.Rows.Add(Body)
        Next

        Dim AsciiFileName As String = StringTable.StringTable.GetMessageText(272514)
        Dim PrintPreview As New GoodPrintPreviewDialog

        ' Which print-options form builds the document depends on whether a capture is in
        ' progress. Both get the same arguments.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Dim ReportToCreate As New DataLibrary.PrintOptionsForm(StringTable.StringTable.GetMessageText(272558), StringTable.StringTable.GetMessageText(272586), AsciiFileName, PreviewRoster, New ObsaTo.Core.CustomisedAward, False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
            PrintPreview.Document = ReportToCreate.GetDocument()
        Else
            Dim Report As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(272558), StringTable.StringTable.GetMessageText(272586), AsciiFileName, PreviewRoster, New ObsaTo.Core.CustomisedAward, False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
            PrintPreview.Document = Report.GetDocument()
        End If

        PrintPreview.WindowState = FormWindowState.Maximized
        PrintPreview.ShowDialog()
    End Sub

#End Region

#Region " Post Submitted "

    ''' <summary>
    ''' Works like ReallocateToSite but returns a string of clash dates instead of filling a table.
    ''' It doesn't move the row's adjustments.
    ''' </summary>
    Private Function ReallocateToSiteListingOverlaps(ByVal form As System.Windows.Forms.Form, ByVal StaffList As clStaff, ByVal ForDate As Date, ByVal SiteName As String, ByRef Timesheet As clSubmitted, ByVal ForRowIndex As Integer, ByVal Timesheet2SiteName As String, ByRef Timesheet2 As clSubmitted, ByVal Timesheet2StaffCode As String, ByVal Timesheet2PayGroupBatchName As String, ByVal Timesheet2IsWeekly As Boolean, ByVal Timesheet2StartingWeekdayIndexPlusOne As Integer, ByVal RemovePriorPostedEntries As Boolean) As String
        Dim OverlapDates As String = ""
        Dim StartingWeekDayIndex As Integer = _comodFiles.GarviDex.StartingWeekDayIndex

        ' A value of zero keeps the global week start. A value of n sets index n minus one, so 3
        ' selects index 2. The original is restored at the end.
        If Timesheet2StartingWeekdayIndexPlusOne > 0 Then
            _comodFiles.GarviDex.StartingWeekDayIndex = Timesheet2StartingWeekdayIndexPlusOne - 1
        End If

        ' Loads the destination's pay groups into the shared Groups so that the pay group in
        ' effect on ForDate sets up the destination columns.
        _comodSerialise.CentralisedReadPayGroups(Timesheet2PayGroupBatchName)
        Dim PayGroup As clGroups.clPayGroup = _comodFiles.Groups.At(ForDate)

        ' A missing destination row is added and assumed to be appended at the end of the rows.
        Dim DestinationStaffIndex As Integer = Timesheet2.Rows.IndexOf(Timesheet2StaffCode)
        If DestinationStaffIndex = -1 Then
            Timesheet2.Rows.AddIfNew(Timesheet2StaffCode, False)
            DestinationStaffIndex = Timesheet2.Rows.Count - 1
        End If
        Timesheet2.InitialiseColumns(PayGroup)

        ' Removes splits copied earlier from this same source site, so running the import again
        ' doesn't duplicate hours on the destination.
        ClearPriorPostedSubmittedEntries(SiteName, Timesheet2, DestinationStaffIndex)

        For DayIndex As Integer = 0 To 13
            Dim SourceSplits As List(Of clSubmitted.clPaidSplit) = Timesheet.Rows(ForRowIndex).Days(DayIndex).GetMergedSplits(Timesheet.Columns)
            Dim DestinationSplits As List(Of clSubmitted.clPaidSplit) = Timesheet2.Rows(DestinationStaffIndex).Days(DayIndex).GetMergedSplits(Timesheet2.Columns)

            For SourceIndex As Integer = 0 To SourceSplits.Count - 1
                With SourceSplits(SourceIndex)
                    For DestinationIndex As Integer = 0 To DestinationSplits.Count - 1
                        ' Each overlapping pair adds the separator plus the date, so the result
                        ' begins with the separator and can repeat a date.
                        If DestinationSplits(DestinationIndex).Span.OverlapMinutes(.Span) > 0 Then
                            OverlapDates = OverlapDates & StringTable.StringTable.GetMessageText(4824) & Format(ForDate.AddDays(DayIndex), StringTable.StringTable.GetMessageText(22826))
                        End If
                    Next

                    ' Each split is cloned so the destination doesn't share objects with the
                    ' source row, which is removed below. Tagging it with the source site lets a
                    ' later run clear it.
                    Dim NewPaidSplit As clSubmitted.clPaidSplit = _comodMain.Clone(Of clSubmitted.clPaidSplit)(SourceSplits(SourceIndex))
                    NewPaidSplit.ReallocatedFrom = SiteName
                    Timesheet2.Rows(DestinationStaffIndex).Days(DayIndex).PaidSplits.Add(NewPaidSplit)
                End With
            Next
        Next

        ' Removing the source row here relies on callers walking rows from the end.
        Timesheet.Rows.RemoveAt(ForRowIndex)

        ' The recalculation runs only when asked for and only for staff present in StaffList.
        If RemovePriorPostedEntries Then
            If StaffList.IndexOf(Timesheet2.Rows(DestinationStaffIndex).StaffCode, True) <> -1 Then

                For SiteColumnIndex As Integer = 0 To Timesheet2.Columns.Count - 1
                    If Not Timesheet2.Columns(SiteColumnIndex).IsManual Then
                        Timesheet2.Rows(DestinationStaffIndex).ClearPayMinutes(SiteColumnIndex, -1, False, False, 0)
                    End If
                Next

                For DayIndex As Integer = 0 To 13
                    With Timesheet2.Rows(DestinationStaffIndex).Days(DayIndex)
                        For PaidSplitIndex As Integer = .PaidSplits.Count - 1 To 0 Step -1
                            If .PaidSplits(PaidSplitIndex).TotalMinutesInclRoles = 0 AndAlso .PaidSplits(PaidSplitIndex).GetSplitColumnMinutes() = 0 Then
                                .PaidSplits.RemoveAt(PaidSplitIndex)
                            End If
                        Next
                    End With
                Next

                ' A weekly destination forces weekly. Otherwise weekly is the opposite of the
                ' global fortnightly setting.
                Dim IsWeekly As Boolean
                If Timesheet2IsWeekly Then
                    IsWeekly = True
                Else
                    IsWeekly = Not _comodFiles.GarviDex.FortnightlyTimesheet
                End If

                Dim Award As ObsaTo.Core.CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(Timesheet2, _comodFiles.CustomisedAwardBatches.Items(Timesheet2PayGroupBatchName).CustomisedAward)
                Timesheet2.AllocatePaidShiftsToPayMinutesForRow(form, Cloud.Session.modSession.Username, StaffList, ForDate, True, Nothing, Nothing, _comodMain.GetEightWeekOrFourWeekOr2WeekBaseTS(form, False, Timesheet2SiteName, IsWeekly, ForDate, Nothing, False, True), DestinationStaffIndex, IsWeekly, Award, True, True, False)
            End If
        End If

        ' Reloads the default pay groups and puts the week start back, undoing the overrides made
        ' at the top.
        _comodSerialise.CentralisedReadPayGroups("")
        _comodFiles.GarviDex.StartingWeekDayIndex = StartingWeekDayIndex

        Return OverlapDates
    End Function

    ''' <summary>
    ''' Strips, from one staff row across all fourteen days, every paid split whose ReallocatedFrom
    ''' equals Site. Splits from other sites and the row's own splits stay.
    ''' </summary>
    Private Sub ClearPriorPostedSubmittedEntries(ByVal Site As String, ByRef Timesheet As clSubmitted, ByVal StaffIndex As Integer)

        For ColumnIndex As Integer = 0 To 13
            For PaidSplitIndex As Integer = Timesheet.Rows(StaffIndex).Days(ColumnIndex).PaidSplits.Count - 1 To 0 Step -1
                If Timesheet.Rows(StaffIndex).Days(ColumnIndex).PaidSplits(PaidSplitIndex).ReallocatedFrom = Site Then
                    Timesheet.Rows(StaffIndex).Days(ColumnIndex).PaidSplits.RemoveAt(PaidSplitIndex)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Moves one source row's hours to the destination sheet. It copies merged paid splits day by
    ''' day, logs clashes in ReallocationTable, moves adjustments, removes the source row and, if
    ''' RemovePriorPostedEntries is set, recalculates the destination row's pay minutes.
    ''' </summary>
    Private Sub ReallocateToSite(ByVal form As System.Windows.Forms.Form, ByVal StaffList As clStaff, ByVal ForDate As Date, ByVal SiteName As String, ByRef Timesheet As clSubmitted, ByVal ForRowIndex As Integer, ByVal Timesheet2SiteName As String, ByRef Timesheet2 As clSubmitted, ByVal Timesheet2StaffCode As String, ByVal Timesheet2PayGroupBatchName As String, ByVal Timesheet2IsWeekly As Boolean, ByVal Timesheet2StartingWeekdayIndexPlusOne As Integer, ByVal RemovePriorPostedEntries As Boolean, ByRef ReallocationTable As DataTable)
        Dim StartingWeekDayIndex As Integer = _comodFiles.GarviDex.StartingWeekDayIndex

        If Timesheet2StartingWeekdayIndexPlusOne > 0 Then
            _comodFiles.GarviDex.StartingWeekDayIndex = Timesheet2StartingWeekdayIndexPlusOne - 1
        End If

        _comodSerialise.CentralisedReadPayGroups(Timesheet2PayGroupBatchName)
        Dim PayGroup As clGroups.clPayGroup = _comodFiles.Groups.At(ForDate)

        ' A missing destination row is added and assumed to be appended at the end of the rows.
        Dim DestinationStaffIndex As Integer = Timesheet2.Rows.IndexOf(Timesheet2StaffCode)
        If DestinationStaffIndex = -1 Then
            Timesheet2.Rows.AddIfNew(Timesheet2StaffCode, False)
            DestinationStaffIndex = Timesheet2.Rows.Count - 1
        End If
        Timesheet2.InitialiseColumns(PayGroup)

        ' Clearing comes before overlap detection, so hours this site moved earlier are neither
        ' duplicated nor reported as clashes.
        ClearPriorPostedSubmittedEntries(SiteName, Timesheet2, DestinationStaffIndex)

        Dim StaffName As String = ""
        ' If the staff member isn't in StaffList, the report shows an empty name and the
        ' recalculation below is skipped.
        Dim StaffIndex As Integer = StaffList.IndexOf(Timesheet2StaffCode, True)
        If StaffIndex <> -1 Then
            StaffName = StaffList(StaffIndex).FullName(False, False, True, False)
        End If

        For DayIndex As Integer = 0 To 13
            Dim SourceSplits As List(Of clSubmitted.clPaidSplit) = Timesheet.Rows(ForRowIndex).Days(DayIndex).GetMergedSplits(Timesheet.Columns)
            ' Destination splits are captured before any copies are added, so splits copied from
            ' the source on the same day are never compared with each other.
            Dim DestinationSplits As List(Of clSubmitted.clPaidSplit) = Timesheet2.Rows(DestinationStaffIndex).Days(DayIndex).GetMergedSplits(Timesheet2.Columns)

            For SourceIndex As Integer = 0 To SourceSplits.Count - 1
                For DestinationIndex As Integer = 0 To DestinationSplits.Count - 1
                    Dim ReportRow As DataRow = ReallocationTable.NewRow()
                    ' Each overlapping pair adds a row giving the name, the date (ForDate plus the
                    ' day index), and the source site with its span.
                    If DestinationSplits(DestinationIndex).Span.OverlapMinutes(SourceSplits(SourceIndex).Span) > 0 Then
                        ReportRow(StringTable.StringTable.GetMessageText(272234)) = StaffName
                        ReportRow(StringTable.StringTable.GetMessageText(131624)) = Format(ForDate.AddDays(DayIndex), StringTable.StringTable.GetMessageText(131112))
                        ReportRow(StringTable.StringTable.GetMessageText(272280)) = _comodFiles.GarviDex.GetFullSiteName(SiteName) & StringTable.StringTable.GetMessageText(4824) & SourceSplits(SourceIndex).Span.ToString()

                        Dim ReallocatedFrom As String = DestinationSplits(DestinationIndex).ReallocatedFrom
                        ' The destination cell shows the destination site and span. If that split
                        ' was itself moved from a third site, that site's name is added in extra
                        ' text.
                        ReportRow(StringTable.StringTable.GetMessageText(272348)) = _comodFiles.GarviDex.GetFullSiteName(Timesheet2SiteName) & StringTable.StringTable.GetMessageText(4824) & DestinationSplits(DestinationIndex).Span.ToString() & If(ReallocatedFrom <> "", StringTable.StringTable.GetMessageText(272616) & _comodFiles.GarviDex.GetFullSiteName(ReallocatedFrom) & StringTable.StringTable.GetMessageText(16844), "")
                        ReallocationTable.Rows.Add(ReportRow)
                    End If
                Next

                ' Each split is cloned and tagged with the source site so that
                ' ClearPriorPostedSubmittedEntries can remove it on a later run.
                Dim NewPaidSplit As clSubmitted.clPaidSplit = _comodMain.Clone(Of clSubmitted.clPaidSplit)(SourceSplits(SourceIndex))
                NewPaidSplit.ReallocatedFrom = SiteName
                Timesheet2.Rows(DestinationStaffIndex).Days(DayIndex).PaidSplits.Add(NewPaidSplit)
            Next
        Next

        ' Adjustments are indexed by column. Each one is moved to the destination and then zeroed
        ' on the source, so the value exists in only one place.
        If Timesheet.Rows(ForRowIndex).rawAdjustments.Count > 0 Then
            For ColIndex As Integer = 0 To Timesheet.Rows(ForRowIndex).rawAdjustments.Count - 1
                ' When the destination row's indexed value for that column is true, the source
                ' adjustment is added to the destination's existing one. Otherwise it replaces it.
                If Timesheet2.Rows(DestinationStaffIndex)(ColIndex) Then
                    Dim BrkDifferentialAdjustment As Single = Timesheet2.Rows(DestinationStaffIndex).Adjustments(ColIndex)
                    Timesheet2.Rows(DestinationStaffIndex).Adjustments(ColIndex) = BrkDifferentialAdjustment + Timesheet.Rows(ForRowIndex).Adjustments(ColIndex)
                Else
                    Timesheet2.Rows(DestinationStaffIndex).Adjustments(ColIndex) = Timesheet.Rows(ForRowIndex).Adjustments(ColIndex)
                End If
                Timesheet.Rows(ForRowIndex).Adjustments(ColIndex) = 0
            Next
        End If

        ' The source row is removed here, which is why the caller walks rows from the end.
        Timesheet.Rows.RemoveAt(ForRowIndex)

        ' Clears the calculated pay minutes in non-manual columns and drops empty splits. Pay
        ' minutes are then allocated again from the combined splits, against the base timesheet
        ' for the destination site.
        If RemovePriorPostedEntries AndAlso StaffIndex <> -1 Then

            For SiteColumnIndex As Integer = 0 To Timesheet2.Columns.Count - 1
                If Not Timesheet2.Columns(SiteColumnIndex).IsManual Then
                    Timesheet2.Rows(DestinationStaffIndex).ClearPayMinutes(SiteColumnIndex, -1, False, False, 0)
                End If
            Next

            For DayIndex As Integer = 0 To 13
                With Timesheet2.Rows(DestinationStaffIndex).Days(DayIndex)
                    For PaidSplitIndex As Integer = .PaidSplits.Count - 1 To 0 Step -1
                        If .PaidSplits(PaidSplitIndex).TotalMinutesInclRoles = 0 AndAlso .PaidSplits(PaidSplitIndex).GetSplitColumnMinutes() = 0 Then
                            .PaidSplits.RemoveAt(PaidSplitIndex)
                        End If
                    Next
                End With
            Next

            ' A weekly destination forces weekly. Otherwise weekly is the opposite of the global
            ' fortnightly setting.
            Dim IsWeekly As Boolean
            If Timesheet2IsWeekly Then
                IsWeekly = True
            Else
                IsWeekly = Not _comodFiles.GarviDex.FortnightlyTimesheet
            End If

            ' The award comes from the destination timesheet or from the server batch keyed by the
            ' destination's pay group batch name.
            Dim Award As ObsaTo.Core.CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(Timesheet2, _comodFiles.CustomisedAwardBatches.Items(Timesheet2PayGroupBatchName).CustomisedAward)
            Timesheet2.AllocatePaidShiftsToPayMinutesForRow(form, Cloud.Session.modSession.Username, StaffList, ForDate, True, Nothing, Nothing, _comodMain.GetEightWeekOrFourWeekOr2WeekBaseTS(form, False, Timesheet2SiteName, IsWeekly, ForDate, Nothing, False, True), DestinationStaffIndex, IsWeekly, Award, True, True, False)
        End If

        ' Reloads the default pay groups and restores the week start, so the next item starts from
        ' the global settings.
        _comodSerialise.CentralisedReadPayGroups("")
        _comodFiles.GarviDex.StartingWeekDayIndex = StartingWeekDayIndex
    End Sub
#End Region

End Module
End Namespace
