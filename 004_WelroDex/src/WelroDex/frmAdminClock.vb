' Shows, prints and edits one day's clock-in and clock-out times per staff member, and imports
' more times from a file. On show, the form syncs clock times and loads the staff list into
' App.RosterHelpers.CurrentStaff, which the other methods use for names and merges. Every date
' change goes through dtpDate_ValueChanged into PopulateData. PopulateData, printing and deleting
' each re-read the current user's clock times, merge in the external ones when
' GarviDex.ReadClockTimesFromExternalLocation is set, and then work on one day picked by
' GetDayIndex. Create, edit and import all end by calling PopulateData so the list shows the
' stored data.
Imports ObsaTo.Core

Namespace WelroDex
Public Class frmAdminClock
    Private Sub frmAdminClock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Leaves the design surface untouched, so skinning and data access only run in the live
        ' application.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        ' If this changes the picker's value, ValueChanged fires and PopulateData runs here,
        ' before the Shown handler has refreshed CurrentStaff.
        dtpDate.Value = Now
    End Sub

    ''' <summary>
    ''' Despite its name, this handles Shown. The order matters: clock times are synced and
    ''' refreshed, and staff are read into CurrentStaff, before PopulateData uses CurrentStaff to
    ''' turn staff codes into names.
    ''' </summary>
    Private Sub frmAdminClock_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim StaffFromApi As ObsaTo.Core.StaffList
        Dim ExtStaffList As ObsaTo.Core.StaffList
        Dim StaffChanged As Boolean
        Dim StaffExt As clStaffExt

        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        ClockSync.ClockSyncHelpers.SyncWeekClockTimes(Nothing, False, True)
        ClockSync.ClockSyncHelpers.RefreshClockTimes(Nothing, True, True, False)

        StaffFromApi = New ObsaTo.Core.StaffList
        ExtStaffList = Nothing
        StaffChanged = False
        StaffExt = Nothing

        ' StaffFromApi goes in empty, and its contents afterwards are what the next line converts,
        ' so this call has to come before that conversion.
        ReadStaff(Me, gbUsingSiteLevelDepartments, LocOpts.Time.ClockingMethod <> 0, Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff, ExtStaffList, StaffFromApi, False, False, StaffChanged, False, False, False, True, StaffExt, False)

        ' Replaces the shared staff list that PopulateData, printing, the merges and the importer
        ' all read.
        App.RosterHelpers.CurrentStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(StaffFromApi)

        StartupHelpers.StartupTasks.RunStartupTask()

        PopulateData(dtpDate.Value)
    End Sub

    Private Sub frmAdminClock_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Repeats the refresh done on show, with the same arguments, as the form closes.
        ClockSync.ClockSyncHelpers.RefreshClockTimes(Nothing, True, True, False)
    End Sub

    Private Sub frmAdminClock_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1 ' Help
                ' Marking the key handled stops further processing of F1 once the help video is
                ' started.
                e.Handled = True
                StartVideoAssist()

        End Select
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds one print section for the selected day. It has a heading row with "Name" plus one
    ''' column per clock column, and one row per staff entry. Times are laid out so the cell
    ''' position alternates in, out, in, out, with a blank cell inserted where a staff member's
    ''' sequence breaks that pattern.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim pd As New clPrintData
        Dim DayI As Integer
        Dim sd As clPrintData.SectionDetail
        Dim hd As clPrintData.HeadingRowDetail
        Dim rd As clPrintData.RowDetail
        Dim MaxCols As Integer
        Dim NumCols As Integer
        Dim ClockTimes As ObsaTo.Core.ClockTimes
        Dim ExtClockTimes As ObsaTo.Core.ClockTimes
        Dim WeekStartDate As Date
        Dim CT As clClockTimes
        Dim ExtCT As clClockTimes
        Dim EmpIndex As Integer
        Dim ColI As Integer
        Dim StaffName As String
        Dim CellIndex As Integer
        Dim CTI As Integer
        Dim IsInCell As Boolean
        Dim Title As String

        DayI = GetDayIndex(dtpDate.Value)

        sd = New clPrintData.SectionDetail(" - " & Format(dtpDate.Value, "dd-MMM-yy"), 20, 28, 100, False)

        hd = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)

        hd.Cells.AddText("Name", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)

        MaxCols = 0

        ClockTimes = Nothing

        ' Start and end are both the selected date, so only that day's times are read.
        ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, Cloud.Session.modSession.Username, dtpDate.Value, dtpDate.Value, Nothing, ClockTimes, True, False)

        ' The week start comes from the clock file name for the date. The conversion lays out days
        ' from it, and DayI picks the selected day within that week.
        WeekStartDate = CDate(GetClockFileName(dtpDate.Value, False))

        CT = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ClockTimes, WeekStartDate)

        If GarviDex.ReadClockTimesFromExternalLocation Then
            ExtClockTimes = Nothing
            ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Nothing, GarviDex.ExternalClockFileUsername, dtpDate.Value, dtpDate.Value, Nothing, ExtClockTimes, False, False)
            ExtCT = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ExtClockTimes, WeekStartDate)
            CT = MergeClockTimes(App.RosterHelpers.CurrentStaff, CT, ExtCT)
        End If

        ' MaxCols becomes the largest count that any entry reports. For example, entries reporting
        ' 3 and 5 give MaxCols = 5, which sets the heading width.
        For EmpIndex = 0 To CT.Days(DayI).Entries.Count - 1
            NumCols = CT.Days(DayI).Entries(EmpIndex).NumClockTimeColsStartingWithIN()
            If NumCols > MaxCols Then
                MaxCols = NumCols
            End If
        Next

        ' No entry has any clock column, so the message is shown and nothing is printed.
        If MaxCols = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        For ColI = 0 To MaxCols - 1
            hd.Cells.AddText(CStr(IIf(ColI Mod 2 = 0, "Mon ", "Mon")), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
        Next

        sd.HeadingRows.Add(hd)

        For EmpIndex = 0 To CT.Days(DayI).Entries.Count - 1

            rd = New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

            StaffName = App.RosterHelpers.CurrentStaff.FullNameFromCode(CT.Days(DayI).Entries(EmpIndex).StaffCode, True, False, False, True)

            rd.Cells.AddText(StaffName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)

            ' CellIndex tracks the printed cell position apart from CTI, because an inserted blank
            ' cell moves it without using up a clock time.
            CellIndex = 0

            ' Trace for times In 9:00 and In 13:00: CTI 0 puts 9:00 in an in-position (CellIndex
            ' goes to 1). CTI 1 finds an in-time at an out-position, so a blank cell is added
            ' (CellIndex 2) and then 13:00 (CellIndex 3).
            For CTI = 0 To MaxCols - 1

                IsInCell = CellIndex Mod 2 = 0

                ' Rows with fewer times than MaxCols just stop adding cells, leaving the rest of
                ' the row empty.
                If CTI < CT.Days(DayI).Entries(EmpIndex).ClockTimes.Count Then

                    If CT.Days(DayI).Entries(EmpIndex).ClockTimes(CTI).IsClockIn <> IsInCell Then
                        rd.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                        CellIndex += 1
                    End If

                    ' Added times get a text prefix in front of the time, so they can be told
                    ' apart on paper.
                    If CT.Days(DayI).Entries(EmpIndex).ClockTimes(CTI).IsAdded Then
                        rd.Cells.AddText("IN - " & CT.Days(DayI).Entries(EmpIndex).ClockTimes(CTI).Time.ToString(False, False), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                    Else
                        rd.Cells.AddText(CT.Days(DayI).Entries(EmpIndex).ClockTimes(CTI).Time.ToString(False, False), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                    End If

                    CellIndex += 1
                End If
            Next

            sd.Rows.Add(rd)

        Next

        ' Column 0 holds names and is left-aligned. Columns 1 to MaxCols hold times and are
        ' centred.
        sd.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, clPrintData.enumBorders.NotSet)

        For ColI = 1 To MaxCols
            sd.ApplyColumnStyle(ColI, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, clPrintData.enumBorders.NotSet)
        Next

        ' Rows are sorted on the name column, so the printed order follows the displayed names
        ' rather than the entry order.
        sd.SortByColumn(0)

        pd.Sections.Add(sd)

        Title = "" & Format(dtpDate.Value, "")

        ' The assembled print data is handed to the print options dialog, which is shown modally
        ' over this form.
        Dim PrintForm As New DepartmentPrinting.PrintOptionsForm("Clocking Report", "", Title, pd, New ObsaTo.Core.CustomisedAward(), True, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)

        PrintForm.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Rebuilds the list for SelectedDate. There is one item per staff entry that has at least one
    ''' time, and time sub-items alternate between in and out columns. Extra columns are created
    ''' when needed beyond the three fixed ones.
    ''' </summary>
    Private Sub PopulateData(ByVal SelectedDate As Date)
        Dim CT As ObsaTo.Core.ClockTimes
        Dim ExtCT As ObsaTo.Core.ClockTimes
        Dim WeekStartDate As Date
        Dim MergedClockTimes As clClockTimes
        Dim ExtClockTimes As clClockTimes
        Dim NumEntries As Integer
        Dim EntryIndex As Integer
        Dim Entry As clClockTimes.clEntry
        Dim ItemText As String
        Dim StaffIndex As Integer
        Dim Item As ListViewItem
        Dim ColIndex As Integer
        Dim NumClocks As Integer
        Dim ClockIndex As Integer
        Dim IsInCol As Boolean

        ' Clearing the items also clears the selection, so Delete and Edit are disabled to match.
        btnDelete.Enabled = False
        btnEdit.Enabled = False

        lvwClock.Items.Clear()

        ' Disposing a column header removes it from the ListView, so the count drops each pass.
        ' Only columns 0 to 2 survive from the previous date.
        While lvwClock.Columns.Count > 3
            lvwClock.Columns(lvwClock.Columns.Count - 1).Dispose()
        End While

        CT = Nothing

        ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, Cloud.Session.modSession.Username, SelectedDate, SelectedDate, Nothing, CT, True, False)

        WeekStartDate = CDate(GetClockFileName(SelectedDate, False))

        MergedClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(CT, WeekStartDate)

        If GarviDex.ReadClockTimesFromExternalLocation Then
            ExtCT = Nothing
            ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Nothing, GarviDex.ExternalClockFileUsername, SelectedDate, SelectedDate, Nothing, ExtCT, True, False)
            ExtClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ExtCT, WeekStartDate)
            MergedClockTimes = MergeClockTimes(App.RosterHelpers.CurrentStaff, MergedClockTimes, ExtClockTimes)
        End If

        ' This holds the last index, not the count. An empty day gives -1, so the loop body never
        ' runs.
        NumEntries = MergedClockTimes.Days(GetDayIndex(SelectedDate)).Entries.Count - 1

        For EntryIndex = 0 To NumEntries

            Entry = MergedClockTimes.Days(GetDayIndex(SelectedDate)).Entries(EntryIndex)

            If Entry.ClockTimes.Count > 0 Then

                ' This text stays in place when the staff code is not found in CurrentStaff
                ' (IndexOf gives -1).
                ItemText = "IN - " & Entry.StaffCode

                StaffIndex = App.RosterHelpers.CurrentStaff.IndexOf(Entry.StaffCode, True)

                If StaffIndex > -1 Then
                    Dim StaffEntry As clStaff.Entry = App.RosterHelpers.CurrentStaff(StaffIndex)

                    ' Surname order follows the inverse of LocOpts.ShowSurnameLast.
                    ItemText = StaffEntry.FullName(Not LocOpts.ShowSurnameLast, False, False, False)

                    ' Staff terminated before the selected date get a prefix on their name.
                    If StaffEntry.WasTerminatedBefore(SelectedDate) Then
                        ItemText = "IN - " & ItemText
                    End If
                End If

                Item = lvwClock.Items.Add(ItemText)
                ' The staff code kept in Tag is what Delete, Edit and ExtAlreadyClocked read back.
                ' The display text is not used for that.
                Item.Tag = Entry.StaffCode
                ' Without this, the per-sub-item colours set below would be ignored.
                Item.UseItemStyleForSubItems = False

                ColIndex = 0

                NumClocks = Entry.ClockTimes.Count - 1

                For ClockIndex = 0 To NumClocks

                    IsInCol = ColIndex Mod 2 = 0

                    ' Time k sits at column ColIndex + 1, so a column is added only when that
                    ' index doesn't exist yet. With the three fixed columns, the first new one
                    ' appears at ColIndex 2, which is even, so it is titled "In".
                    If 1 + ColIndex = lvwClock.Columns.Count Then
                        lvwClock.Columns.Add(CStr(IIf(IsInCol, "In", "Out")), 80, HorizontalAlignment.Center)
                    End If

                    ' Keeps in-times in even positions and out-times in odd ones. For example, an
                    ' in-time at ColIndex 1 gets a blank out cell, and ColIndex moves to 2. The
                    ' column title uses IsInCol from before that step, which is why the labels are
                    ' swapped.
                    If Entry.ClockTimes(ClockIndex).IsClockIn <> IsInCol Then
                        Item.SubItems.Add("")
                        ColIndex += 1

                        If 1 + ColIndex = lvwClock.Columns.Count Then
                            lvwClock.Columns.Add(CStr(IIf(IsInCol, "Out", "In")), 80, HorizontalAlignment.Center)
                        End If
                    End If

                    If Entry.ClockTimes(ClockIndex).IsMobile Then
                        Item.SubItems.Add("IN - " & Entry.ClockTimes(ClockIndex).Time.ToString(True, False))
                    Else
                        Item.SubItems.Add(Entry.ClockTimes(ClockIndex).Time.ToString(True, False))
                    End If

                    ' Sub-item 0 is the item text, so time ColIndex sits at sub-item ColIndex + 1.
                    Item.SubItems(ColIndex + 1).ForeColor = Color.White

                    ' Added times are blue, other ins are green and other outs are red.
                    If Entry.ClockTimes(ClockIndex).IsAdded Then
                        Item.SubItems(ColIndex + 1).BackColor = Color.Blue
                    Else
                        Item.SubItems(ColIndex + 1).BackColor = CType(IIf(Entry.ClockTimes(ClockIndex).IsClockIn, Color.Green, Color.Red), Color)
                    End If

                    ColIndex += 1
                Next

            End If

            Entry = Nothing

        Next

    End Sub

    ''' <summary>
    ''' The date picker and the Prev, Next and Today buttons all reach PopulateData only through
    ''' this handler.
    ''' </summary>
    Private Sub dtpDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpDate.ValueChanged
        PopulateData(dtpDate.Value)
    End Sub

    Private Sub btnPrevDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevDay.Click
        dtpDate.Value = dtpDate.Value.AddDays(-1)
    End Sub

    Private Sub btnNextDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextDay.Click
        dtpDate.Value = dtpDate.Value.AddDays(1)
    End Sub

    Private Sub btnToday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToday.Click
        dtpDate.Value = Now
    End Sub

    ''' <summary>
    ''' A delete goes ahead only if every time the staff member has that day is an added time and
    ''' all of them passed the LocID filter. After confirmation, the whole staff entry is removed
    ''' from the raw week data and the week is written back.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim Name As String, DayIndex As Integer
        Dim StaffCode As String
        Dim PrevClockTimes As ObsaTo.Core.ClockTimes
        Dim ClockTimes As ObsaTo.Core.ClockTimes
        Dim ExtClockTimes As ObsaTo.Core.ClockTimes
        Dim WeekStartDate As Date
        Dim MergedClockTimes As clClockTimes
        Dim ExtMergedClockTimes As clClockTimes
        Dim AllClockTimes As clClockTimes
        Dim Entry As clClockTimes.clEntry
        Dim EntryIndex As Integer
        Dim ClockIndex As Integer
        Dim AllIndex As Integer
        Dim LocalIndex As Integer

        ' Blocks the user only when DENY_MODIFY_CLOCK_TIMES applies to them and they are not an
        ' admin.
        If Access.Allowed(enumUserPerm.DENY_MODIFY_CLOCK_TIMES) Then
            If Not Access.IsAdmin() Then
                MessageBox.modMessageBox.Show(Me, "The Admin does not allow you to delete a clock times", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                Exit Sub
            End If
        End If

        ' Delete is enabled only while an item is selected, so SelectedItems(0) exists here.
        Name = lvwClock.SelectedItems(0).Text

        StaffCode = CStr(lvwClock.SelectedItems(0).Tag)

        DayIndex = GetDayIndex(dtpDate.Value)

        PrevClockTimes = Nothing

        ClockTimes = Nothing

        WeekStartDate = CDate(GetClockFileName(dtpDate.Value, False))

        ' The whole seven-day week is loaded because Write below saves by week start. The same
        ' PrevClockTimes is passed to both calls.
        ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, Cloud.Session.modSession.Username, WeekStartDate, WeekStartDate.AddDays(6), PrevClockTimes, ClockTimes, True, False)

        MergedClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ClockTimes, WeekStartDate)

        If GarviDex.ReadClockTimesFromExternalLocation Then
            ExtClockTimes = Nothing
            ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Nothing, GarviDex.ExternalClockFileUsername, WeekStartDate, WeekStartDate.AddDays(6), Nothing, ExtClockTimes, True, False)
            ExtMergedClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ExtClockTimes, WeekStartDate)
            MergedClockTimes = MergeClockTimes(App.RosterHelpers.CurrentStaff, MergedClockTimes, ExtMergedClockTimes)
        End If

        ' Keeps an untrimmed copy, because the loop below removes times from MergedClockTimes.
        AllClockTimes = Clone(MergedClockTimes)

        ' Walking backwards lets RemoveAt drop times and entries without shifting the indexes
        ' still to be visited.
        For EntryIndex = MergedClockTimes.Days(DayIndex).Entries.Count - 1 To 0 Step -1
            Entry = MergedClockTimes.Days(DayIndex).Entries(EntryIndex)

            For ClockIndex = Entry.ClockTimes.Count - 1 To 0 Step -1
                ' Only times whose LocID equals App.RosterHelpers.ItemCount are kept. An entry
                ' left with none is removed.
                If Entry.ClockTimes(ClockIndex).LocID <> App.RosterHelpers.ItemCount Then
                    Entry.ClockTimes.RemoveAt(ClockIndex)
                End If
            Next

            If Entry.ClockTimes.Count = 0 Then
                MergedClockTimes.Days(DayIndex).Entries.RemoveAt(EntryIndex)
            End If

            Entry = Nothing
        Next

        AllIndex = AllClockTimes.Days(DayIndex).Entries.IndexOf(StaffCode)

        If AllIndex = -1 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Any time that is not marked IsAdded stops the delete.
        For ClockIndex = 0 To AllClockTimes.Days(GetDayIndex(dtpDate.Value)).Entries(AllIndex).ClockTimes.Count - 1
            If Not AllClockTimes.Days(GetDayIndex(dtpDate.Value)).Entries(AllIndex).ClockTimes(ClockIndex).IsAdded Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        Next

        LocalIndex = MergedClockTimes.Days(DayIndex).Entries.IndexOf(StaffCode)

        ' A missing local entry, or fewer local times than in the full set, means some of this
        ' staff member's times failed the LocID filter. The delete is refused in that case.
        If LocalIndex = -1 OrElse AllClockTimes.Days(DayIndex).Entries(AllIndex).ClockTimes.Count <> MergedClockTimes.Days(DayIndex).Entries(LocalIndex).ClockTimes.Count Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' DefaultButton2 makes Cancel the default, so pressing Enter does not delete.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & Name & "" & Format(dtpDate.Value, "") & "", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.OK Then
            Exit Sub
        End If

        ' The search runs over the raw week data, indexed by date, and compares the numeric
        ' StaffId with the tag converted by CDbl. Only the last matching entry is removed before
        ' writing and exiting.
        EntryIndex = ClockTimes.Days(dtpDate.Value).Entries.Count - 1

        While EntryIndex >= 0
            If ClockTimes.Days(dtpDate.Value).Entries(EntryIndex).StaffId = CDbl(StaffCode) Then

                ClockTimes.Days(dtpDate.Value).Entries.RemoveAt(EntryIndex)

                lvwClock.SelectedItems(0).Remove()

                ClockTimeUtilsv2_0.modAPIClockTimev2_0.Write(Me, Cloud.Session.modSession.Username, WeekStartDate, False, PrevClockTimes, ClockTimes, True, False, "")

                Exit Sub

            Else
                EntryIndex -= 1
            End If
        End While

    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If Access.Allowed(enumUserPerm.DENY_MODIFY_CLOCK_TIMES) Then
            If Not Access.IsAdmin() Then
                MessageBox.modMessageBox.Show(Me, "", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If
        End If

        EditHandler()
    End Sub

    ''' <summary>
    ''' Opens the editor for the selected staff code. If the new dialog has already disposed itself,
    ''' nothing is shown. Otherwise it runs modally, is disposed, and the list is rebuilt so it
    ''' shows any saved change.
    ''' </summary>
    Private Sub EditHandler()
        Dim r As frmAdminClockEdit

        If AppSettings.ControlHelpers.CaptureInProgress Then
            r = New frmNewLookClockTimesEdit(DirectCast(CObj(Me), frmNewLookClockTimes), Me.dtpDate.Value, GetDayIndex(Me.dtpDate.Value), CStr(Me.lvwClock.SelectedItems(0).Tag))
        Else
            r = New frmAdminClockEdit(Me, Me.dtpDate.Value, GetDayIndex(Me.dtpDate.Value), CStr(Me.lvwClock.SelectedItems(0).Tag))
        End If

        If r.IsDisposed Then
            Exit Sub
        End If

        r.ShowDialog(Me)
        r.Dispose()

        PopulateData(Me.dtpDate.Value)
    End Sub

    ''' <summary>
    ''' Same flow as EditHandler, but with an empty staff code and no selection needed.
    ''' </summary>
    Private Sub btnCreate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Dim r As frmAdminClockEdit

        If Access.Allowed(enumUserPerm.DENY_MODIFY_CLOCK_TIMES) Then
            If Not Access.IsAdmin() Then
                MessageBox.modMessageBox.Show(Me, "The Admin does not allow you to create a clock times", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If
        End If

        If AppSettings.ControlHelpers.CaptureInProgress Then
            r = New frmNewLookClockTimesEdit(DirectCast(CObj(Me), frmNewLookClockTimes), Me.dtpDate.Value, GetDayIndex(Me.dtpDate.Value), "")
        Else
            r = New frmAdminClockEdit(Me, Me.dtpDate.Value, GetDayIndex(Me.dtpDate.Value), "")
        End If

        If r.IsDisposed Then
            Exit Sub
        End If

        r.ShowDialog(Me)
        r.Dispose()

        PopulateData(Me.dtpDate.Value)

    End Sub

    Private Sub lvwClock_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwClock.DoubleClick
        ' Without a selection, EditHandler would have no item to read the staff code from.
        If lvwClock.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        EditHandler()
    End Sub

    ''' <summary>
    ''' Answers only from the items currently listed, meaning staff shown for the selected date, by
    ''' matching each item's Tag against StaffCode.
    ''' </summary>
    Public Function ExtAlreadyClocked(ByVal StaffCode As String) As Boolean
        Dim ItemIndex As Integer

        For ItemIndex = 0 To lvwClock.Items.Count - 1
            If lvwClock.Items(ItemIndex).Tag = StaffCode Then
                Return True
            End If
        Next

        Return False
    End Function

    Private Sub lvwClock_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwClock.SelectedIndexChanged

        ' Keeps Delete and Edit enabled exactly while an item is selected, which both handlers
        ' depend on.
        If lvwClock.SelectedItems.Count = 0 Then
            btnDelete.Enabled = False
            btnEdit.Enabled = False
            Exit Sub
        End If

        btnDelete.Enabled = True

        btnEdit.Enabled = True


    End Sub

    ''' <summary>
    ''' Reads a clock file where the first line is skipped and each later line is passed to the
    ''' importer. The importer gathers ClockItems and error text. Any errors are shown, and the
    ''' gathered items are still added using the business-hours and early-clock-in settings before
    ''' the list is rebuilt.
    ''' </summary>
    Private Sub btnImport_Click(sender As System.Object, e As System.EventArgs) Handles btnImport.Click
        Dim FileName As String
        Dim Importer As clImportClockTimes
        Dim ErrorText As String
        Dim IsFirstLine As Boolean
        Dim Line As String
        Dim ClockItems As List(Of clAddClockTimes.ClockTimesItem)
        Dim StartTime As ObsaTo.Core.Time
        Dim EndTime As ObsaTo.Core.Time
        Dim EarlyCutoff As ObsaTo.Core.Time
        Dim AddErrorText As String

        If ofdImport.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If

        FileName = ofdImport.FileName

        Importer = New clImportClockTimes

        If FileName = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim NewStaffItem As New ObsaTo.Core.StaffListItem

        ClockItems = New List(Of clAddClockTimes.ClockTimesItem)

        Dim ExtraItems As New List(Of clAddClockTimes.ClockTimesItem)

        ErrorText = ""

        ' The Using block closes the file even if reading or importing a line throws.
        Using Reader As New System.IO.StreamReader(FileName)
            IsFirstLine = True

            Do
                Line = Reader.ReadLine()

                ' ReadLine returns Nothing at end of file, which is the only way out of the loop.
                If Line Is Nothing Then Exit Do

                If IsFirstLine Then
                    IsFirstLine = False
                Else
                    Importer.ReadEmployeeLineAndImportClockTimes(Line, Cloud.Session.modSession.Username, StaffAPI, App.RosterHelpers.ItemCount, Now, UsingXero(False), IsPayroll(), GarviDex.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_DALSALIO, ClockItems, ErrorText)
                End If
            Loop
        End Using

        ' Line errors are reported, but the import continues with whatever items were gathered.
        If ErrorText <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ErrorText, MsgBoxStyle.OkOnly, Nothing)
        End If

        If ClockItems IsNot Nothing AndAlso ClockItems.Count > 0 Then
            AddErrorText = ""

            ' Only hour and minute are carried into these times. Seconds are dropped.
            StartTime = New ObsaTo.Core.Time(GarviDex.BusinessHours.Span.StartTime.Hour, GarviDex.BusinessHours.Span.StartTime.Minute)
            EndTime = New ObsaTo.Core.Time(GarviDex.BusinessHours.Span.EndTime.Hour, GarviDex.BusinessHours.Span.EndTime.Minute)
            EarlyCutoff = New ObsaTo.Core.Time(GarviDex.EarlyClockInCutoff.Hour, GarviDex.EarlyClockInCutoff.Minute)

            Dim Adder As New clAddClockTimes(GarviDex.StartingWeekDayIndex, StartTime, EndTime, GarviDex.AssumeClockOffAfterHours, GarviDex.PutEarlyClockInAtEndOfPrevDay, EarlyCutoff)
            Dim Details As New List(Of clAddClockTimes.ClockDetails)

            ' On failure the error is shown and the method returns without rebuilding the list.
            If Not Adder.AddClockTimes(Cloud.Session.modSession.Username, App.RosterHelpers.ItemCount, BridaToAPIv2_0, True, True, ClockItems, True, Details, AddErrorText) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, AddErrorText, MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        End If

        PopulateData(dtpDate.Value)
    End Sub
End Class
End Namespace
