' Builds the roster clock list: it reloads staff, filters them by department and clock status, and
' shows them in a clocked-in list and a clocked-out list. RefreshStaffList does the loading and
' filtering and passes each visible entry to AddStaffToList. It must be preceded by
' BeginStaffListUpdate and followed by EndStaffListUpdate, which sorts the two collected lists and
' lays out the split panels. A timer repeats the server refresh when more than five minutes have
' passed since the last one, and a refresh button runs it behind a waiting overlay. LoadDepts
' fills the department checklist that RefreshStaffList reads.
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports C1.C1Zip
Imports C1.C1Schedule
Imports System.Web.HttpUtility
Imports ObsaTo.Core.Misc.GeoLocation
Imports STANDARD
Imports STANDARD.StringFunctions
Imports STANDARD.CalculationFunctions
Imports STANDARD.PictureFunctions
Imports STANDARD.ResizeFunctions
Imports STANDARD.FileHandlingFunctions
Imports STANDARD.DateFunctions
Imports STANDARD.GuiFunctions
Imports App
Imports AppSettings
Imports ClockSync
Imports ClockPromptHelpers
Imports RosterRules2
Imports RosterComparisons

Namespace WelroDex
Partial Public Class frmNewLookClockListForRoster
    Inherits System.Windows.Forms.Form

    Protected Function RefreshStaffList(ByVal UpdateFromServer As Boolean) As Boolean

        ' Stamped at the start, not on success, so OnRefreshTimerTick counts five minutes from the
        ' last attempt even when it failed.
        Me._lastRefreshTime = Now

        RefreshStaffList = False

        ' The clock setting is saved here and written back at the end, so anything the calls in
        ' between change in it does not last past this refresh.
        Dim bNoInterSiteClocks As Boolean = False
        bNoInterSiteClocks = UserSettings.Clock.NoInterSiteClocks

        ' A zero stored width means no saved window size, so the form fills a screen's working
        ' area: the second screen while printing, otherwise the primary screen at its origin.
        If Machine.LastTimeWindowSize.Width = 0 Then
            If RosterHelpers.IsPrinting Then
                Dim rSecondScreen As Rectangle = Screen.AllScreens(1).WorkingArea
                Me.SetBounds(rSecondScreen.Left, rSecondScreen.Top, rSecondScreen.Width, rSecondScreen.Height)
            Else
                Dim rMainScreen As Rectangle = Screen.AllScreens(0).WorkingArea
                Me.SetBounds(0, 0, rMainScreen.Width, rMainScreen.Height)
            End If
        End If

        If UpdateFromServer Then
            Try
                Dim sStaff As clStaff = Nothing
                Dim sList As ObsaTo.Core.StaffList = Nothing

                RefreshStaffList = ReadStaff(Nothing, gbUsingSiteLevelDepartments, LocOpts.Time.ClockingMethod <> 0, Cloud.Session.modSession.Username, sStaff, Nothing, sList, False, False, False, True, UpdateFromServer, True, True, Nothing, False)

                ' The shared staff and the form's list are replaced only when ReadStaff reports
                ' success; otherwise the previous _staffList is kept.
                If RefreshStaffList Then
                    RosterHelpers.CurrentStaff = sStaff
                    Me._staffList = sList
                End If

            Catch ex As Exception
            End Try
        End If

        ' Runs on every call, server update or not, so the displayed staff always comes from
        ' _staffList.
        RosterHelpers.CurrentStaff = CType(ConvertStaffForPrinting(Me._staffList), clStaff)
        Call ReadGlobalSettings(Nothing, False, True, UpdateFromServer, True)

        ClockSyncHelpers.RefreshClockTimes(Nothing, True, True, False)
        Call RefreshTime()
        Call BeginStaffListUpdate()

        Dim bFirstCheck As Boolean = True
        Dim lstDepartments As New List(Of String)

        ' The department filter applies only when the panel is visible; if no boxes are checked
        ' the list stays empty and every entry counts as in a department.
        If pnlDepartments.Visible Then
            For iDept As Integer = 0 To Me.cboDepartments.CheckedItems.Count - 1
                lstDepartments.Add(Me.cboDepartments.CheckedItems(iDept))
            Next
        End If

        For ct As Integer = 0 To GetEntryCount(RosterHelpers.CurrentStaff) - 1

            Dim sEntry As clStaff.Entry = RosterHelpers.CurrentStaff(ct)
            Dim bShow As Boolean = True
            Dim bInDepartment As Boolean = True

            If lstDepartments.Count > 0 Then
                bInDepartment = RosterComparison.HasCommonItems(StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, sEntry.Code), lstDepartments)
            End If

            If IsEntryTerminated(sEntry) OrElse StaffRosterHelpers.CanViewStaffEntry(Cloud.Session.modSession.Username, RosterHelpers.CurrentStaff(ct)) Then
                bShow = False
            End If

            Dim bClockedIn As Boolean = False
            Dim tLastClock As New clTime
            Dim bHasLastClock As Boolean = False
            Dim dtNow As Date = GetCurrentTime()

            ' Nothing as a Date is Date.MinValue, so entries are processed only when
            ' GetCurrentTime returns a real time.
            If dtNow > Nothing Then

                ' bFirstCheck is True only for the first entry to reach this call and False for
                ' every later one.
                bClockedIn = ClockPromptUtilities.IsWithinClockWindow(bFirstCheck, sEntry.Code, dtNow, bHasLastClock, tLastClock, Date.MinValue)
                bFirstCheck = False

                ' Being clocked in can make an entry visible even after the checks above hid it,
                ' unless the site setting disables this.
                bShow = bShow Or (Not SiteSettings.DisableShowingStaffFromFilter AndAlso bClockedIn)

                If bShow AndAlso bInDepartment Then

                    Dim sName As String = sEntry.FullName(Not LocOpts.ShowSurnameLast, True, False, False)

                    If LocOpts.Time.ShowLastClockTimeWithName AndAlso bHasLastClock Then
                        sName = sName & "" & tLastClock.ToString(True, False)
                    End If

                    Dim eStatus As RegistrationStatus = RegistrationStatus.UNREGISTERED
                    AddStaffToList(sEntry.Code, sName, eStatus, bClockedIn)

                End If

            End If

            sEntry = Nothing
        Next

        UserSettings.Clock.NoInterSiteClocks = bNoInterSiteClocks

        Call EndStaffListUpdate()

    End Function

    ''' <summary>
    ''' Sorts the two collected lists by name (different comparers) before they are added to the
    ''' list views.
    ''' </summary>
    Public Sub EndStaffListUpdate()

        Me._staffLists.PrimaryEntries.Sort(AddressOf EntryNameComparer.Default.CompareEntriesByName)
        Me._staffLists.SecondaryEntries.Sort(AddressOf EntryNameComparer.Default.CompareEntriesByNameAlt)

        ' With no primary entries, only the clocked-out view is filled, the top panel is collapsed
        ' and the top padding removed.
        If Me._staffLists.PrimaryEntries.Count = 0 Then
            Me.AddStaffToVisibleLists(CType(GetClockedOutListView(Me), NewListView), Me._staffLists.SecondaryEntries)
            Me.nlpMain.Padding = New Padding(0, 0, 0, 0)
            Me.SplitContainer1.Panel1Collapsed = True
        Else
            Me.AddStaffToVisibleLists(Me.nlvClockedIn, Me._staffLists.PrimaryEntries)
            Me.nlpMain.Padding = New Padding(0, 10, 0, 0)

            ' With primary entries, the second panel is shown only when there are secondary
            ' entries to put in it; otherwise it is collapsed.
            If Me._staffLists.SecondaryEntries.Count <> 0 Then
                Me.AddStaffToVisibleLists(CType(GetClockedOutListView(Me), NewListView), Me._staffLists.SecondaryEntries)
                Me.SplitContainer1.Panel1Collapsed = False
                Me.SplitContainer1.Panel2Collapsed = False
            Else
                Me.SplitContainer1.Panel2Collapsed = True
            End If
        End If

        Me.nlvClockedIn.EndUpdate()
        CType(GetClockedOutListView(Me), NewListView).EndUpdate()

        ' The shrink and zoom buttons are enabled again once both lists are filled.
        Me.nlBtnShrink.Enabled = True
        CType(GetZoomButton(Me), Control).Enabled = True

        Me._departmentsLoaded = False

    End Sub

    Private Sub OnClockTimerTick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTime.Tick
        Call RefreshTime()
    End Sub

    Private Sub OnRefreshTimerTick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The timer is paused while the refresh runs and restarted afterwards.
        Me.tmrProcessFP.Enabled = False

        ' Example: last refresh at 10:00, tick at 10:06 gives 6 minutes, which is over 5, so the
        ' server refresh runs; at 10:05 it gives exactly 5 and is skipped.
        If DateDiff(DateInterval.Minute, Me._lastRefreshTime, Now) > 5 Then
            Call RefreshStaffList(True)
        End If

        Me.tmrProcessFP.Enabled = True

    End Sub

    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call InitForm()
        Me.nbtPrintWhosHere.Visible = True
    End Sub

    Private Sub RefreshStaffListSafely(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The overlay is disposed by the Using block even if the refresh throws.
        Using New ControlHelpers.WaitingOverlay(Me)
            Call RefreshStaffList(True)
        End Using

    End Sub

    Public Sub LoadDepts()

        ' When departments are not in use the panel is hidden, which also turns off the department
        ' filter in RefreshStaffList.
        If Not Depts.Use Then
            pnlDepartments.Visible = False
            Exit Sub
        End If

        Dim nlComboBox As NewCombo = Me.cboDepartments

        nlComboBox.Items.Clear()

        SetComboCheckBoxes(nlComboBox, True)

        Dim NameList As New List(Of String)

        For x As Integer = 0 To Depts.Items.Count - 1
            ' Under department restriction only departments the user is assigned to are listed;
            ' otherwise all are.
            If IsDepartmentRestricted(Access) Then
                If Not Access.UserAssignedToDepartment(Depts.Items(x).Name) Then
                    Continue For
                End If
                NameList.Add(Depts.Items(x).Name)
            Else
                NameList.Add(Depts.Items(x).Name)
            End If
        Next

        ' Names are sorted before being added, so the checklist appears in sorted order.
        NewListViewGroupSort(NameList)

        For inc As Integer = 0 To NameList.Count - 1

            NewComboBoxItemToggleQuick(nlComboBox, NameList(inc), True)

        Next

        nlComboBox = Nothing

    End Sub

    Private Sub OnRefreshButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call RefreshStaffListSafely(sender, e)

    End Sub


End Class
End Namespace
