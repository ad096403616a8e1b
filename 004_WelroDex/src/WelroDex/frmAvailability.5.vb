' Event handlers and helpers for the availability form. When an availability dialog saves an entry
' through the updater interface, the entry is copied into the availability file store and the
' per-staff availability data, and, if Sportal uses availability, sent there as well. The result
' is then written out with WriteAvailabilityAPI2_0 and the list is rebuilt. Other handlers store
' the reverse-view option, print a report for one staff code or all of them, push all entries to
' Sportal, decide whether the requests tab is shown, and give a date's week (1 or 2) within a
' fortnight.
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session
Imports WelroDex.AvailabilityUtilsv2_0
Namespace WelroDex
Partial Public Class frmAvailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.AvailabilityUpdater


    Public Sub ExtUpdateAvailability(Detail As clAvailability.Entry, Optional ListItemTag As Object = Nothing) Implements Availability.Dialogs.AvailabilityForm.AvailabilityUpdater.ExtUpdateAvailability
        Dim li As ListViewItem
        Dim NewEntry As clAvailability.Entry
        Dim ApplyColor As Color
        Dim av As clAvailability
        Dim Found As Boolean
        Dim itemIndex As Integer
        Dim NewListItem As AvailabilityListItem
        Dim ItemTag As clsTag
        Dim ApiItem As AvailabilityItem
        Dim dtsAdded As List(Of String)
        Dim StartDate As Date
        Dim i As Integer

        av = New clAvailability

        ' A missing tag or a negative Integer tag means a new entry, so a new entry may carry -1
        ' as its tag. Any other tag must be a clsTag, or the DirectCast in the other branch fails.
        If ListItemTag Is Nothing OrElse (TypeOf ListItemTag Is Integer AndAlso ListItemTag < 0) Then
            'new entry
            NewEntry = _comodFiles.Avail.Add(_comodMain.Clone(Of clAvailability.Entry)(Detail))
            ' The new entry was just appended, so its index in Avail is Count - 1.
            AddEntryRow(Detail, _comodFiles.Avail.Count - 1)

            'sportal
            If modSportal.SportalUsingAvailability() Then
                ' Only the new entry is placed in av, so Sportal receives this single entry with a
                ' final flag of False, not the whole store.
                av.Add(NewEntry)
                modSportal.Send_AvailabilityToSportal(modSportal.SiteCodeForSportal(), av, StringTable.StringTable.GetMessageText(23478), DisableChangesToDataOnServer, App.RosterHelpers.CurrentStaff, False)
            End If

            Found = False
            For itemIndex = 0 To _availabilityData.Items.Count - 1
                ' The staff code is converted twice: with CDbl for this match and with CLng for a
                ' new group, so it must be numeric text.
                If _availabilityData.Items(itemIndex).StaffId = CDbl(Detail.StaffCode) Then
                    _availabilityData.Items(itemIndex).Items.Add(ConvertFromEntry(Detail))
                    Found = True
                    Exit For
                End If
            Next

            ' When no group exists yet for this staff member, one is created, so the data holds
            ' one group per staff code as long as every add goes through this loop.
            If Not Found Then
                NewListItem = New AvailabilityListItem
                NewListItem.StaffId = CLng(Detail.StaffCode)
                NewListItem.Items.Add(ConvertFromEntry(Detail))
                _availabilityData.Items.Add(NewListItem)
            End If
        Else
            'existing entry
            ItemTag = DirectCast(ListItemTag, clsTag)
            ApiItem = ConvertFromEntry(Detail)
            ' The tag's two indexes locate the entry in the per-staff data, first the staff group
            ' and then the entry inside it. Only days and the start and end dates are copied over.
            With _availabilityData.Items(ItemTag.ItemIndex).Items(ItemTag.AvailabilityIndex)
                .Days = ApiItem.Days
                .EndDate = ApiItem.EndDate
                .StartDate = ApiItem.StartDate
            End With

            'sportal
            If modSportal.SportalUsingAvailability() Then
                av.Add(_comodMain.Clone(Of clAvailability.Entry)(Detail))
                modSportal.Send_AvailabilityToSportal(modSportal.SiteCodeForSportal(), av, StringTable.StringTable.GetMessageText(23478), DisableChangesToDataOnServer, App.RosterHelpers.CurrentStaff, False)
            End If

            NewEntry = _comodMain.Clone(Of clAvailability.Entry)(Detail)

            ' This assumes the row being edited is the first selected item in the list view.
            li = _lvwAvailability.SelectedItems(0)
            li.SubItems(1).Text = Format(Detail.StartDate, StringTable.StringTable.GetMessageText(22826))
            li.SubItems(2).Text = Format(Detail.EndDate, StringTable.StringTable.GetMessageText(22826))

            ' Every calendar date from start to end is collected once, end date included, as text
            ' in a format from the string table. For 3 to 5 March that gives three strings.
            dtsAdded = New List(Of String)
            StartDate = Detail.StartDate
            Do While StartDate.Date <= Detail.EndDate.Date
                If Not dtsAdded.Contains(StartDate.ToString(StringTable.StringTable.GetMessageText(52292))) Then
                    dtsAdded.Add(StartDate.ToString(StringTable.StringTable.GetMessageText(52292)))
                End If
                StartDate = StartDate.AddDays(1)
            Loop

            ' For a span shorter than five days, a weekday column is filled only if its weekday
            ' name matches one of the collected date strings. Unmatched columns get placeholder
            ' text in white on white, so they look blank.
            If CInt(DateDiff(DateInterval.Day, Detail.StartDate, Detail.EndDate)) < 5 Then
                StartDate = Detail.StartDate
                For i = 0 To 6
                    If Not dtsAdded.Contains(CStr(_comodMain.GetWeekdayNameFromGarviDexDayIndex(i, True))) Then
                        li.SubItems.Add(StringTable.StringTable.GetMessageText(4832))
                        ' The index i + 3 picks out the subitem just added only if the row held
                        ' exactly three subitems (item text, start, end) before this loop.
                        li.SubItems(i + 3).ForeColor = Color.White
                        li.SubItems(i + 3).BackColor = Color.White
                    Else
                        If StartDate < Detail.EndDate AndAlso Detail.EndDate <> Detail.StartDate Then
                            StartDate = StartDate.AddDays(1)
                        End If
                        li.SubItems.Add(DescribeDay(Detail(i), ApplyColor))
                        li.SubItems(i + 3).ForeColor = Color.White
                        li.SubItems(i + 3).BackColor = ApplyColor
                    End If
                Next
            Else
                ' For spans of five days or more, all seven weekday columns are described.
                For i = 0 To 6
                    li.SubItems.Add(DescribeDay(Detail(i), ApplyColor))
                    li.SubItems(i + 3).ForeColor = Color.White
                    li.SubItems(i + 3).BackColor = ApplyColor
                Next
            End If
        End If

        ' Saving and rebuilding the list comes after both branches, so the list reflects the
        ' stored data, not only the edits made to the row above.
        _comodSerialise.WriteAvailabilityAPI2_0(Me, True, _availabilities, _availabilityData, True)
        PopulateAvailabilityList()

    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The form closes as soon as this handler runs.
        Me.Close()
    End Sub

    Private Sub ApplyLocalOptions(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Local options are read again before the flag is set, so the write keeps the other stored
        ' options as they are now, not as they were held in memory.
        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.Control.ReverseAvailability = chkReverse.Checked
        _comodSerialise.WriteLocOpts(Me)
        PopulateAvailabilityList()
    End Sub

    Private Sub CloseCalendar(sender As Object, e As FormClosedEventArgs)
        ' Errors from closing the calendar are ignored, so the reference is cleared even if the
        ' form is already closing.
        Try
            If _calendarForm IsNot Nothing Then
                If Not _calendarForm.IsDisposed Then
                    _calendarForm.Close()
                End If
            End If
        Catch
        End Try
        _calendarForm = Nothing
    End Sub

    Private Sub PrintAvailability(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pdat As clPrintData
        Dim StaffNames As List(Of String)
        Dim PrintTime As Date
        Dim Heading As String

        StaffNames = New List(Of String)

        ' When the selected filter key equals this string-table value, every distinct staff code
        ' in the store is printed. Otherwise only the selected key is printed.
        If cboFilter.SelectedKey = StringTable.StringTable.GetMessageText(750446) Then
            For Each AvEntry As clAvailability.Entry In _comodFiles.Avail
                If Not StaffNames.Contains(AvEntry.StaffCode) Then
                    StaffNames.Add(AvEntry.StaffCode)
                End If
            Next
        Else
            StaffNames.Add(CStr(cboFilter.SelectedKey))
        End If

        pdat = New clPrintData

        ' The report helper fills pdat. A False result stops the print before any window opens.
        If Not RosterPrinting2.RosterPrintHelper.PrintAvailabilityReport(Me, pdat, StaffNames, chkReverse.Checked, chkShowAll.Checked, _currentStaff, "", _accessibleDepartments) Then Exit Sub

        PrintTime = Now
        Heading = StringTable.StringTable.GetMessageText(750542) & Format(PrintTime, StringTable.StringTable.GetMessageText(439274))

        ' The same arguments go to a print-options form while capture is in progress, and to a
        ' print preview otherwise.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Call New PayrollPrinting.PrintOptionsForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, StringTable.StringTable.GetMessageText(750590), StringTable.StringTable.GetMessageText(595340), Heading, pdat, False, False, Nothing, Nothing, "", Nothing, False, False, "", False, True, False, False, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER).ShowDialog()
        Else
            Dim Preview As New RosterPrinting.RosterPrintForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, StringTable.StringTable.GetMessageText(750590), StringTable.StringTable.GetMessageText(595340), Heading, pdat, False, False, Nothing, Nothing, "", Nothing, False, False, "", False, True, False, False, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER)
            Preview.ShowDialog()
        End If
    End Sub

    Private Sub InitializeSportal(ByVal sender As Object, ByVal e As System.EventArgs)
        PopulateAvailabilityList()
        LoadSportalList()
    End Sub

    Private Sub SendToSportal(sender As System.Object, e As System.EventArgs)
        Dim tname = Me.Text
        ' Unlike the per-entry sends, this one passes the whole store with the final flag True.
        modSportal.Send_AvailabilityToSportal(modSportal.SiteCodeForSportal(), _comodFiles.Avail, StringTable.StringTable.GetMessageText(23478), DisableChangesToDataOnServer, App.RosterHelpers.CurrentStaff, True)
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(214666), MsgBoxStyle.OkOnly, Nothing)
    End Sub

    Private Sub UpdateSportalVisibility(sender As System.Object, e As System.EventArgs)
        ' The load button appears only under a debugger or when inactive items are shown.
        butLoadSportal.Visible = Debugger.IsAttached Or App.RosterHelpers.ShowInactive
        LoadSportalList()
    End Sub

    Public Sub LoadSportalList()
        If modSportal.SiteUsingPortal(modSportal.SiteCodeForSportal()) Then
            ' The requests tab stays, and its grid loads with an empty filter, only if the site
            ' uses the portal and its availability setting equals the string-table value. In every
            ' other case the tab is removed.
            If modSportal.SportalSiteRec.AvailabilityEnabled <> StringTable.StringTable.GetMessageText(12138) Then
                tc.TabPages.Remove(tprequests)
            Else
                LoadRequestsGrid("")
            End If
        Else
            tc.TabPages.Remove(tprequests)
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 or 2 for the week of the fortnight that ThisDate falls in. For fortnightly rosters
    ''' the count starts at the site's first timesheet start date; otherwise it starts at the
    ''' availability start date.
    ''' </summary>
    Public Function GetRosterWeekForDate(AvStartDate As Date, ThisDate As Date) As Integer
        Dim f As Integer
        Dim FirstFortStartDate As Date

        If _comodFiles.GarviDex.FortnightlyRoster Then
            FirstFortStartDate = _comodFiles.SiteSettings.StartDateOfFirstTimesheet
            ' This gives (Floor(days / 7) And 1) + 1. For example, 10 days gives (1 And 1) + 1 = 2.
            ' Dates before the anchor also give 1 or 2, as with -10 days: (-2 And 1) + 1 = 1.
            f = (CInt(Math.Floor(DateDiff(DateInterval.Day, FirstFortStartDate, ThisDate) / 7)) And 1) + 1
        Else
            ' The formula is the same with the availability start as anchor. A date 7 days after
            ' it gives 2, and one 14 days after it gives 1.
            f = (CInt(Math.Floor(DateDiff(DateInterval.Day, AvStartDate, ThisDate) / 7)) And 1) + 1
        End If

        Return f
    End Function


End Class


End Namespace
