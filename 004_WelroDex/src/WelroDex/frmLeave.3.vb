' Sets up the leave form, tallies leave for each day shown in the calendar, hosts a leave report
' in a tab page and enables the request buttons. OnFormLoad runs the steps in a fixed order:
' BuildDayLeaveLists, then the staff loads, then AddLeaveForm and CheckandDisableSportButtons.
' BuildDayLeaveLists fills the shared DayLeaveCounts and ColumnLists arrays, indexed by day offset
' from _calMain._StartDate, and hands both to _calMain. The approve, approve-and-book and decline
' buttons are enabled only when a qualifying row in grdRequests is found.
Imports System.Math

Namespace WelroDex
Partial Public Class frmLeave
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enables the three request buttons together when any grid row from index 1 upward has a true
    ''' first column and an empty UserData. With three rows, only rows 1 and 2 are checked. With
    ''' zero or one row, all three buttons are disabled.
    ''' </summary>
    Public Sub CheckandDisableSportButtons()
        Dim blhaveData As Boolean

        Dim glastrow As Int32
        ' When the site is not using the portal, the buttons are left exactly as they were.
        If Not modSportal.SiteUsingPortal(GetSportalSiteCode()) Then
            Exit Sub
        End If

        blhaveData = False
        If Me.grdRequests.Rows.Count > 0 Then
            glastrow = Me.grdRequests.Rows.Count - 1 'get no of rows
            ' Row 0 is never examined, so a selected row 0 cannot enable the buttons.
            For Indx As Int32 = 1 To glastrow
                If CBool(Me.grdRequests(Indx, 0)) AndAlso Me.grdRequests.Rows(Indx).UserData = "" Then
                    blhaveData = True
                    Exit For
                End If
            Next
        End If

        SetControlEnabled(GetButApprove(Me), blhaveData)
        Me.butapproveandbook.Enabled = blhaveData
        Me.butDecline.Enabled = blhaveData
    End Sub

    Private Sub OnFormLoad(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' Returns before any data loading when the form is hosted in the designer.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If

        ' The clear-leaves button shows only under a debugger or for system engineer access.
        butClearLeaves.Visible = System.Diagnostics.Debugger.IsAttached OrElse IsSystemEngineerAccess(_comodFiles.Access)

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            Me.Button2.Visible = System.Diagnostics.Debugger.IsAttached
        End If

        LoadLeaveDates(App.RosterHelpers.CurrentStaff, Me, "", False)
        ' The day tallies use _calMain._StartDate as it stands at this point, before
        ' ResetCalendarToToday runs.
        BuildDayLeaveLists()
        ResetCalendarToToday()
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            ' Placed after skinning so the button lines up with the calendar's left edge as set by
            ' SkinFormAndFitScreen.
            butClearLeaves.Left = _calMain.Left + 15
        End If

        ' The calendar gets the public holiday list, then is invalidated so it repaints with it.
        _calMain._PubHols = _comodFiles.PubHols
        InvalidateControl(_calMain)

        LoadStaff()
        LoadStaffLeaves()

        Me.Top = CurrentPage
        Me.Left = PageCount
        AddLeaveForm()
        ' Runs after the staff and leave loads so the grid state it inspects is filled.
        CheckandDisableSportButtons()
        ' The block-dates button appears only when the site's portal is live.
        SetControlVisible(GetBtnBlockSportalDates(Me), modSportal.SitePortalIsLive(GetSportalSiteCode()))

    End Sub

    Private Sub OnCloseClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Close()
    End Sub

    'counts the staff on leave for each day of the calendar and collects their names
    Private Sub BuildDayLeaveLists()
        Dim lLeaveGroup As List(Of String)
        Dim lLeaveCodes As List(Of String)
        Dim lLeaveDates As SortedList(Of Date, List(Of String))
        Dim bInRange As Boolean
        Dim startDate As Date
        Dim endDate As Date
        Dim iDayDifference As Int32
        Dim idate As Date
        Dim lWeekDay As Int32
        Dim completeName As String
        Dim lPeriod As clPeriod
        Dim tmpLeave As clAvailability.Entry
        Dim strLeaveCode As String
        Dim daysDiff As TimeSpan

        ' ReDim without Preserve discards any earlier contents. The final size is 140 slots (0 to
        ' 139), with counts at zero and lists at Nothing.
        ReDim DayLeaveCounts(1)
        ReDim DayLeaveCounts(139)
        ReDim ColumnLists(1)
        ReDim ColumnLists(139)

        Dim sStaffName As String = ""
        Dim it As Int32 = 0
        Dim iCol As Int32 = 0

        Try
            For lngCol As Int32 = 0 To DayLeaveCounts.Length - 1
                DayLeaveCounts(lngCol) = 0
            Next

            For Each lLeave As clsLeaveDates.clsLeaveDate In _comodMain.gLeaveDates
                'only leave within the range of the calendar
                If GetLeaveDate(lLeave) < Me._calMain._StartDate.AddDays(139) And lLeave.getDateOfLeave >= _calMain._StartDate.AddDays(-1) Then
                    daysDiff = lLeave.getDateOfLeave.Subtract(_calMain._StartDate)
                    ' Ceiling maps a part day to the next column. 10:00 on the start day gives
                    ' 0.42, which becomes column 1. Noon the day before gives -0.5, which becomes
                    ' column 0. Midnight the day before gives -1, which is skipped.
                    iCol = CInt(Math.Ceiling(daysDiff.TotalDays))
                    If iCol >= 0 Then
                        ' Each leave entry adds one to the count, even when its staff code is not
                        ' found or the name is already listed.
                        DayLeaveCounts(iCol) += 1

                        'locate the index of the staff code in the array
                        it = GetStaffIndex(App.RosterHelpers.CurrentStaff, GetStaffCode(lLeave), False)
                        If it >= 0 Then
                            ' The first name and surname are joined with the value looked up at
                            ' index 4832. A name is stored once per column.
                            sStaffName = App.RosterHelpers.CurrentStaff(it).FirstName & CStr(LookupObjectByIndex(4832)) & App.RosterHelpers.CurrentStaff(it).Surname
                            lLeaveGroup = ColumnLists(iCol)
                            If lLeaveGroup Is Nothing Then
                                lLeaveGroup = New List(Of String)
                            End If
                            If Not lLeaveGroup.Contains(sStaffName) Then
                                lLeaveGroup.Add(sStaffName)
                            End If
                            ColumnLists(iCol) = lLeaveGroup
                        End If
                    End If
                End If
            Next

            ' Availability is only merged in when the checkbox is ticked and ReadAvailability
            ' reports success.
            If GetCheckBoxChecked(GetChkIncludeUnavailability(Me)) Then
                If _comodSerialise.ReadAvailability(Me, False, True, True) Then
                    ' Records which staff codes have already been handled on each date, so
                    ' overlapping entries for one person add nothing more that day.
                    lLeaveDates = New SortedList(Of Date, List(Of String))

                    For lngLeaveIndex As Int32 = 0 To _comodFiles.Avail.Count - 1
                        tmpLeave = _comodFiles.Avail(lngLeaveIndex)
                        bInRange = True
                        startDate = tmpLeave.StartDate
                        endDate = tmpLeave.EndDate

                        'if the period is NOT within the range of the calendar, simply drop out
                        If endDate < _calMain._StartDate.AddDays(-1) Then
                            bInRange = False
                        End If
                        If startDate > _calMain._StartDate.AddDays(139) Then
                            bInRange = False
                        End If

                        If bInRange Then
                            ' The entry is clipped to the window, from one day before the start to
                            ' 139 days after it.
                            If startDate < _calMain._StartDate.AddDays(-1) Then
                                startDate = _calMain._StartDate.AddDays(-1)
                            End If
                            If endDate > _calMain._StartDate.AddDays(139) Then
                                endDate = _calMain._StartDate.AddDays(139)
                            End If

                            ' The loop runs inclusively, so an entry that starts and ends on the
                            ' same day gives 0 here and one pass.
                            iDayDifference = CInt(DateDiff(DateInterval.Day, startDate, endDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))

                            For iIndex As Int32 = 0 To iDayDifference
                                idate = startDate.AddDays(iIndex).Date
                                If Not lLeaveDates.ContainsKey(idate) Then
                                    lLeaveDates.Add(idate, New List(Of String))
                                End If

                                lWeekDay = idate.DayOfWeek
                                completeName = tmpLeave.StaffCode
                                it = App.RosterHelpers.CurrentStaff.IndexOf(completeName, False)

                                'check for duplicate staff on the same day
                                If lLeaveDates(idate).Contains(completeName) Then
                                    it = -1
                                End If

                                If it >= 0 Then
                                    lLeaveDates(idate).Add(completeName)
                                    sStaffName = App.RosterHelpers.CurrentStaff(it).FirstName & CStr(LookupObjectByIndex(4832)) & App.RosterHelpers.CurrentStaff(it).Surname
                                    strLeaveCode = ""
                                    ' This replaces the DayOfWeek value set earlier with the index
                                    ' the availability lookup expects.
                                    lWeekDay = _comodMain.GetGarviDexDayIndexFromDate(idate)
                                    lPeriod = New clPeriod(New clTime(0), New clTime(1440))
                                    ' A non-empty return is the code to show for that staff member
                                    ' on that day. An empty return adds nothing.
                                    strLeaveCode = _comodFiles.Avail.Available(idate, lWeekDay, lPeriod, completeName, sStaffName)

                                    If strLeaveCode <> "" Then
                                        daysDiff = idate.Subtract(_calMain._StartDate)
                                        iCol = CInt(Math.Ceiling(daysDiff.TotalDays))
                                        ' idate has no time part, so with a midnight start the day
                                        ' before gives -1 and is dropped. Start plus 139 days
                                        ' still fits the last slot.
                                        If iCol >= 0 And iCol <= 139 Then
                                            Try
                                                lLeaveCodes = ColumnLists(iCol)
                                                If lLeaveCodes Is Nothing Then
                                                    lLeaveCodes = New List(Of String)
                                                End If
                                                ' The codes share ColumnLists with the staff names.
                                                ' The count rises once per distinct code, so two
                                                ' staff with the same code on one day add 1.
                                                If Not lLeaveCodes.Contains(strLeaveCode) Then
                                                    lLeaveCodes.Add(strLeaveCode)
                                                    DayLeaveCounts(iCol) += 1
                                                End If
                                                ColumnLists(iCol) = lLeaveCodes
                                            Catch exList As Exception
                                            End Try
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        tmpLeave = Nothing
                    Next
                End If
            End If

        Catch objEx As Exception
            ' On an error the message is shown, and whatever was already tallied is still passed
            ' on below.
            MessageBox.modMessageBox.Show(Me, objEx.Message, StringTable.StringTable.GetMessageText(5122), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' These run outside the Try, so the calendar always receives the arrays, complete or
        ' partial.
        _calMain._SetCountOfOnLeave(DayLeaveCounts)
        _calMain._setStaffNamesOnLeave(ColumnLists)

    End Sub

    Public Sub AddLeaveForm()
        Dim pnl As Panel
        Dim myCR As ClockOnRoleReport

        ' The report is built as a leave report and then hosted inside this form rather than shown
        ' on its own.
        myCR = New ClockOnRoleReport(ClockOnRoleReport.eReportType.LeaveReport)
        myCR.Text = StringTable.StringTable.GetMessageText(566502)

        pnl = New Panel()
        pnl.Dock = DockStyle.Fill

        ' TopLevel must be False before a Form can be placed inside another control.
        myCR.TopLevel = False
        myCR.FormBorderStyle = FormBorderStyle.None

        ' Clearing the tab first means each call replaces the previously hosted report.
        Me.TabPage3.Controls.Clear()
        'add to controls collection
        Me.TabPage3.Controls.Add(pnl)

        myCR.Dock = DockStyle.Fill
        SetControlVisible(GetCloseButton(myCR), False)

        Me.TabPage3.Padding = New Padding(0, 0, 0, 0) 'reset padding

        Utils.AddFormToPanel(pnl, myCR)

        ' The checkbox states are set after hosting, so the embedded report shows booked leave
        ' without clock or roster data.
        SetCheckBoxChecked(GetBookedLeaveCheckBox(myCR), True)
        SetCheckBoxChecked(GetShowClockCheckBox(myCR), False)
        myCR.chkShowRoster.Checked = False
    End Sub

End Class
End Namespace
