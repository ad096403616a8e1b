' Lists roster periods in two lists, unpublished and published, and lets the user publish,
' unpublish or republish them to the internet portal. LoadRosterLists reads each roster file date,
' drops periods that are long past, and sorts every period (or, with weekly view, each week) into
' one list or the other by its days' Published flags. The publish and unpublish handlers reload
' the chosen roster, flip the Published flag on its days, move the list item across and write the
' roster back. Publishing and republishing also ask for departments, store a published snapshot
' and send push notifications to staff whose shifts differ from the last snapshot.
Namespace WelroDex
Public Class frmInternetRosterPortal
    ''' <summary>
    ''' Holds one list line before it becomes a list item; Date is always the start of the whole
    ''' period, even for a second-week entry.
    ''' </summary>
    Private Class RosterEntry
        Public [Date] As Date
        Public SecondWeek2 As Boolean
        Public Description As String

        Public Sub New(rosterDate As Date, isSecondWeek As Boolean, text As String)
            Description = text
            SecondWeek2 = isSecondWeek
            ' Second-week entries are built from the day after the first week ends, so going back
            ' 7 days returns the period start; the handlers then add day offsets 7 to 13 to this
            ' date to reach the second week.
            If isSecondWeek Then [Date] = rosterDate.AddDays(-7) Else [Date] = rosterDate
        End Sub

    End Class
    ''' <summary>
    ''' List item that remembers which roster period and which week it stands for, so the handlers
    ''' can reload the right roster from a selected row.
    ''' </summary>
    Public Class ListViewItemExtra
        Inherits ListViewItem

        Public RosterDate As Date
        Public SecondWeek As Boolean

        Public Sub New()
            RosterDate = Date.MinValue
            SecondWeek = False
        End Sub
    End Class

    Private Sub frmInternetRosterPortal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Joining with "" gives an empty string rather than Nothing if no portal URL is set.
        linkURL.Text = "" & GarviDex.PortalURL
        lblLoginInfo.Text = ""
        chkShowWeekly.Visible = GarviDex.FortnightlyRoster
        chkShowWeekly.Visible = False
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        LoadRosterLists()
        lblAllDepts.Visible = False
    End Sub

    ''' <summary>
    ''' Rebuilds both list views from scratch; it also runs on each change of the weekly checkbox,
    ''' because the period length and item texts depend on it.
    ''' </summary>
    Private Sub LoadRosterLists()

        Dim ArrayDateStrings As List(Of String) = GetRosterFileDates(Me, App.RosterHelpers.RosterDate, App.RosterHelpers.IsLocked, False, False, True, Nothing, True, False, Nothing)
        Dim datesList As New List(Of Date)

        'Parse dates into a list we can easily sort and remove the back
        'dates from. The file list is a string list, so sort just in case.
        For i As Integer = 0 To ArrayDateStrings.Count - 1
            If CDate(ArrayDateStrings(i)).Date <> Nothing Then
                datesList.Add(CDate(ArrayDateStrings(i)).Date)
            End If
        Next
        ' Sorted ascending so the backward scans below meet the latest dates first.
        datesList.Sort()

        'Find the roster period that contains today
        Dim currentDate As Date = Now.Date
        ' Scans from the latest date down and takes the first period whose span holds today: 14
        ' days (offsets 0 to 13) for fortnightly rosters, 7 otherwise. If none holds today,
        ' currentDate stays as today.
        For i As Integer = datesList.Count - 1 To 0 Step -1
            If Now.Date >= datesList(i) Then
                If Now.Date <= datesList(i).AddDays(If(GarviDex.FortnightlyRoster, 13, 6)) Then
                    currentDate = datesList(i)
                    Exit For
                End If
            End If
        Next

        'Remove the back dates
        For i As Integer = datesList.Count - 1 To 0 Step -1
            Dim periodStart As Date = datesList(i)
            Dim periodEnd As Date = Nothing
            If i = ArrayDateStrings.Count - 1 Then
                periodEnd = periodStart.AddDays(If(GarviDex.FortnightlyRoster, 13, 6))
            Else
                periodEnd = datesList(i).AddDays(-1)
            End If
            ' A period is dropped only if it does not contain currentDate and currentDate is at
            ' least 16 days past its start: with start day D, current day D+16 gives D+15 >= D+15
            ' and removes it, while D+15 keeps it.
            If currentDate < periodStart OrElse currentDate > periodEnd Then
                If currentDate.AddDays(-1) >= periodStart.AddDays(15) Then
                    datesList.RemoveAt(i)
                End If
            End If
        Next

        Dim unpublishedList As New List(Of RosterEntry)
        Dim publishedList As New List(Of RosterEntry)
        Dim publishedRosters As New SortedList(Of Date, clRoster)

        For listcount As Integer = 0 To datesList.Count - 1
            Dim firstWeekPublished As Boolean = False
            Dim secondWeekPublished As Boolean = False
            ' ReadRoster fills these objects; only rosterOld's day flags are used below.
            Dim hidden As New clRoster
            Dim rosterOldout As New SolriNia.Core.Roster
            Dim rosterOld As New ObsaTo.Core.Roster
            ReadRoster(Me, datesList(listcount).Date, App.RosterHelpers.CurrentStaff, StaffAPI, rosterOldout, Nothing, rosterOld, Nothing, hidden, True, False, False, True, True, False)

            Dim weekStart As Date = datesList(listcount).Date
            Dim firstWeekEnd As Date = datesList(listcount).Date.AddDays(6)

            ' A period counts as published if any one of its days is flagged Published.
            ' Fortnightly rosters check 14 days, or just the first 7 when shown weekly.
            For dayIndex As Integer = 0 To If(GarviDex.FortnightlyRoster, If(chkShowWeekly.Checked, 6, 13), 6)
                If rosterOld.Days(weekStart.AddDays(dayIndex)).Published Then
                    ' Keyed by period start so the published list below can look up the roster and
                    ' test whether every part of it is published.
                    publishedRosters.Add(weekStart.Date, RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(weekStart, rosterOld))
                    publishedList.Add(New RosterEntry(weekStart, False, CStr(weekStart) & " - " & CStr(weekStart.AddDays(If(GarviDex.FortnightlyRoster, If(chkShowWeekly.Checked, 6, 13), 6)))))
                    firstWeekPublished = True
                    Exit For
                End If
            Next

            ' Weekly view lists the second week as its own entry, checked over offsets 7 to 13 the
            ' same way.
            If chkShowWeekly.Checked Then
                For dayIndex As Integer = 7 To 13
                    If rosterOld.Days(weekStart.AddDays(dayIndex)).Published Then
                        publishedList.Add(New RosterEntry(firstWeekEnd.AddDays(1), True, CStr(firstWeekEnd.AddDays(1)) & " - " & CStr(firstWeekEnd.AddDays(7))))
                        secondWeekPublished = True
                        Exit For
                    End If
                Next
                If Not secondWeekPublished Then
                    unpublishedList.Add(New RosterEntry(firstWeekEnd.AddDays(1), True, CStr(firstWeekEnd.AddDays(1)) & " - " & CStr(firstWeekEnd.AddDays(7))))
                End If
            End If

            ' Added after the second-week check, so within one period the second week's
            ' unpublished entry comes before the first week's.
            If Not firstWeekPublished Then
                unpublishedList.Add(New RosterEntry(weekStart, False, CStr(weekStart) & " - " & CStr(weekStart.AddDays(If(GarviDex.FortnightlyRoster, If(chkShowWeekly.Checked, 6, 13), 6)))))
            End If
        Next

        lvwUnpublished.Items.Clear()
        For id As Integer = 0 To unpublishedList.Count - 1
            Dim lviUnpublished As New ListViewItemExtra
            lviUnpublished.SecondWeek = unpublishedList(id).SecondWeek2
            lviUnpublished.RosterDate = unpublishedList(id).Date
            lviUnpublished.Text = unpublishedList(id).Description
            lvwUnpublished.Items.Add(lviUnpublished)
        Next

        lvwPublished.Items.Clear()
        For id As Integer = 0 To publishedList.Count - 1
            Dim lviPublished As New ListViewItemExtra
            'Highlight rosters that are only partly published
            If publishedRosters.ContainsKey(publishedList(id).Date) AndAlso Not RosterCompletelyPublished(Cloud.Session.modSession.Username, publishedRosters(publishedList(id).Date), New List(Of String)) Then
                lviPublished.BackColor = Color.Yellow
            End If
            lviPublished.SecondWeek = publishedList(id).SecondWeek2
            lviPublished.RosterDate = publishedList(id).Date
            lviPublished.Text = publishedList(id).Description
            lvwPublished.Items.Add(lviPublished)
        Next
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Double-clicking an unpublished row runs the same handler.
    ''' </summary>
    Private Sub btnPublish_Click(sender As Object, e As EventArgs) Handles btnPublish.Click, lvwUnpublished.DoubleClick
        If lvwUnpublished.SelectedItems.Count = 0 Then Exit Sub

        Dim rosterCL As New clRoster
        Dim oldRosterV1 As New SolriNia.Core.Roster
        Dim newRosterV1 As New SolriNia.Core.Roster
        Dim oldRoster As New ObsaTo.Core.Roster
        Dim newRoster As New ObsaTo.Core.Roster
        Dim rosterStart As ListViewItemExtra = CType(lvwUnpublished.SelectedItems(0), ListViewItemExtra)
        Dim wasPublished As Boolean = False
        ReadRoster(Me, rosterStart.RosterDate, App.RosterHelpers.CurrentStaff, StaffAPI, oldRosterV1, newRosterV1, oldRoster, newRoster, rosterCL, True, False, False, True, True, False)
        ' Passes the freshly read clRoster to _comodMain.Clone before any days are changed.
        _comodMain.Clone(rosterCL)

        Dim publishRoster As clRoster = Nothing
        Dim rosterStartDate As Date = rosterStart.RosterDate
        ' Built from oldRoster, read before the days are flagged, so this copy shows the state
        ' before this publish.
        publishRoster = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(oldRoster.StartDate, oldRoster)

        ' Day offsets to flag: second week 7 to 13; first week in weekly view 0 to 6; otherwise
        ' the full 0 to 13. Days missing from the roster are skipped.
        For c As Integer = If(rosterStart.SecondWeek, 7, 0) To If(chkShowWeekly.Checked, If(rosterStart.SecondWeek, 13, 6), 13)
            Dim rosterDay As Date = rosterStartDate.AddDays(c)
            If newRoster.Days.Items.ContainsKey(rosterDay) Then
                newRoster.Days(rosterDay).Published = True
            End If
        Next

        GetAllDeptsInRoster(publishRoster)
        Dim SelectedDepts As New List(Of String)
        Dim rosterList As New List(Of String)
        Dim cancelled As Boolean = False
        ' With departments in use, the user picks which of their permitted departments to publish;
        ' an empty choice or closing the dialog counts as a cancel and stops before anything is
        ' written.
        If Depts.Use Then
            rosterList = App.RosterHelpers.FilterDepartmentsForUser(GetAllDeptsInRoster(newRoster))
            Dim addDeptsFrm As New frmDeptSelection(rosterList)
            If addDeptsFrm.ShowDialog() = DialogResult.OK Then
                cancelled = (addDeptsFrm.SelectedDepartments.Count = 0)
                SelectedDepts = addDeptsFrm.SelectedDepartments
            Else
                'usercancelled
                cancelled = True
            End If
            addDeptsFrm = Nothing
        End If
        If cancelled Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim lviPublished As New ListViewItemExtra
        lviPublished.SecondWeek = rosterStart.SecondWeek
        lviPublished.RosterDate = rosterStart.RosterDate
        lviPublished.Text = rosterStart.Text
        ' Added in green so rows moved this session stand out; Sort places it among the others by
        ' text.
        lviPublished.BackColor = Color.Green
        lvwPublished.Items.Add(lviPublished)
        lvwPublished.Sort()
        lvwUnpublished.Items.RemoveAt(lvwUnpublished.SelectedItems(0).Index)

        If GlobalSettings.Roster.EmailOnRosterChanges Then
            Call Send_RosterChangeEmail(oldRoster, newRoster, StaffAPI, False)
        End If

        ' Read from the pre-publish copy, so it tells the push notice whether this period had been
        ' published before.
        wasPublished = publishRoster.Published()
        ' Keys of the result are staff names whose shifts differ between the last published
        ' snapshot and this roster; only they are notified below.
        Dim differences As SortedList(Of String, String) = Global.RosterComparisons.RosterComparison.GetRosterDifferences(RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(publishRoster.RosterStartDate, modRosterPublishing.GetPublishedRosterSnapShot(Cloud.Session.modSession.Username, publishRoster.RosterStartDate, True)), publishRoster, New List(Of String))
        ' Runs before SetPublishedRoster, so the snapshot it reads is still the previous published
        ' one.
        App.RosterHelpers.PublishRosterChanges(modRosterPublishing.GetPublishedRosterSnapShot(Cloud.Session.modSession.Username, publishRoster.RosterStartDate, True), newRoster, SelectedDepts)
        modRosterPublishing.SetPublishedRoster(Cloud.Session.modSession.Username, publishRoster, SelectedDepts)

        Dim changedStaff As New List(Of String)
        For i As Integer = 0 To differences.Count - 1
            changedStaff.Add(differences.Keys(i))
        Next
        If changedStaff.Count > 0 Then
            modRosterPublishing.SendPushNotificationRosterPublished(Cloud.Session.modSession.Username, publishRoster.RosterStartDate, GarviDex.FortnightlyRoster, wasPublished, modRosterPublishing.RosterPushWhat.Staff, changedStaff)
        End If

        ' Saves the flagged newRoster so the Published flags persist; oldRoster is passed
        ' alongside it.
        WriteRoster(Me, rosterStart.RosterDate, oldRosterV1, newRosterV1, False, StaffAPI, oldRoster, newRoster, rosterCL, True, True, True)

        ' The new item's index is looked up after Sort has moved it, then reselected.
        Dim index As Integer = lvwPublished.Items.IndexOf(lviPublished)
        lvwPublished.Items(index).Selected = True
    End Sub

    Private Sub btnUnpublish_Click(sender As Object, e As EventArgs) Handles btnUnpublish.Click, lvwPublished.DoubleClick
        If lvwPublished.SelectedItems.Count = 0 Then Exit Sub

        Dim rosterCL As New clRoster
        Dim oldRosterV1 As New SolriNia.Core.Roster
        Dim newRosterV1 As New SolriNia.Core.Roster
        Dim oldRoster As New ObsaTo.Core.Roster
        Dim newRoster As New ObsaTo.Core.Roster
        Dim rosterStart As ListViewItemExtra = CType(lvwPublished.SelectedItems(0), ListViewItemExtra)
        ReadRoster(Me, rosterStart.RosterDate, App.RosterHelpers.CurrentStaff, StaffAPI, oldRosterV1, newRosterV1, oldRoster, newRoster, rosterCL, True, False, False, True, True, False)
        _comodMain.Clone(rosterCL)

        Dim rosterStartDate As Date = rosterStart.RosterDate

        ' Same day-offset ranges as publishing, clearing the Published flag instead.
        For c As Integer = If(rosterStart.SecondWeek, 7, 0) To If(chkShowWeekly.Checked, If(rosterStart.SecondWeek, 13, 6), 13)
            Dim rosterDay As Date = rosterStartDate.AddDays(c)
            If newRoster.Days.Items.ContainsKey(rosterDay) Then
                newRoster.Days(rosterDay).Published = False
            End If
        Next

        Dim lviUnpublished As New ListViewItemExtra
        lviUnpublished.SecondWeek = rosterStart.SecondWeek
        lviUnpublished.RosterDate = rosterStart.RosterDate
        lviUnpublished.Text = rosterStart.Text
        lviUnpublished.BackColor = Color.Green
        lvwUnpublished.Items.Add(lviUnpublished)
        lvwUnpublished.Sort()
        lvwPublished.Items.RemoveAt(lvwPublished.SelectedItems(0).Index)

        If GlobalSettings.Roster.EmailOnRosterChanges Then
            Call Send_RosterChangeEmail(oldRoster, newRoster, StaffAPI, False)
        End If

        ' Unpublishing only writes the cleared flags and sends no push notice and stores no
        ' snapshot.
        WriteRoster(Me, rosterStart.RosterDate, oldRosterV1, newRosterV1, False, StaffAPI, oldRoster, newRoster, rosterCL, True, True, True)

        Dim index As Integer = lvwUnpublished.Items.IndexOf(lviUnpublished)
        lvwUnpublished.Items(index).Selected = True
    End Sub

    Private Sub chkShowWeekly_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowWeekly.CheckedChanged
        LoadRosterLists()
    End Sub

    Private Sub linkURL_Click(sender As Object, e As EventArgs) Handles linkURL.Click
        ' Opens the portal address with the system's default handler for it.
        Process.Start(linkURL.Text)
    End Sub

    ''' <summary>
    ''' Republishes each selected published period without changing any Published flags, so staff
    ''' see edits made since the last publish.
    ''' </summary>
    Private Sub btRePublish_Click(sender As Object, e As EventArgs) Handles btRePublish.Click
        For i As Integer = 0 To lvwPublished.SelectedItems.Count - 1
            Dim rosterCL As New clRoster
            Dim oldRosterV1 As New SolriNia.Core.Roster
            Dim newRosterV1 As New SolriNia.Core.Roster
            Dim oldRoster As New ObsaTo.Core.Roster
            Dim newRoster As New ObsaTo.Core.Roster
            Dim item As ListViewItemExtra = CType(lvwPublished.SelectedItems(i), ListViewItemExtra)
            ' Always True, since only rows in the published list can be selected here.
            Dim wasPublished As Boolean = True
            ReadRoster(Me, item.RosterDate, App.RosterHelpers.CurrentStaff, StaffAPI, oldRosterV1, newRosterV1, oldRoster, newRoster, rosterCL, True, False, False, True, True, False)

            ' Replaces the clRoster filled by ReadRoster with one built from oldRoster, which is
            ' what gets compared and stored.
            rosterCL = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(oldRoster.StartDate, oldRoster)
            GetAllDeptsInRoster(rosterCL)

            Dim SelectedDepts As New List(Of String)
            Dim rosterList As New List(Of String)
            Dim cancelled As Boolean = False
            ' The department dialog opens once per selected item; a cancel on any item leaves the
            ' handler, so later items are skipped and the closing message is not shown.
            If Depts.Use Then
                rosterList = App.RosterHelpers.FilterDepartmentsForUser(GetAllDeptsInRoster(newRoster))
                Dim addDeptsFrm As New frmDeptSelection(rosterList)
                If addDeptsFrm.ShowDialog() = DialogResult.OK Then
                    cancelled = (addDeptsFrm.SelectedDepartments.Count = 0)
                    SelectedDepts = addDeptsFrm.SelectedDepartments
                Else
                    'usercancelled
                    cancelled = True
                End If
                addDeptsFrm = Nothing
            End If
            If cancelled Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            ' Compared with the last published snapshot before it is replaced, so only staff with
            ' changed shifts get a notice.
            Dim differences As SortedList(Of String, String) = Global.RosterComparisons.RosterComparison.GetRosterDifferences(RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(rosterCL.RosterStartDate, modRosterPublishing.GetPublishedRosterSnapShot(Cloud.Session.modSession.Username, rosterCL.RosterStartDate, True)), rosterCL, New List(Of String))

            'Republishes modified roster
            modRosterPublishing.SetPublishedRoster(Cloud.Session.modSession.Username, rosterCL, SelectedDepts)

            Dim changedStaff As New List(Of String)
            For j As Integer = 0 To differences.Count - 1
                changedStaff.Add(differences.Keys(j))
            Next
            If changedStaff.Count > 0 Then
                modRosterPublishing.SendPushNotificationRosterPublished(Cloud.Session.modSession.Username, rosterCL.RosterStartDate, GarviDex.FortnightlyRoster, wasPublished, modRosterPublishing.RosterPushWhat.Staff, changedStaff)
            End If
        Next

        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, "")
    End Sub
End Class
End Namespace
