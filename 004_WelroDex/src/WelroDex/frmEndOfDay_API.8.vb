' Links the form's roster strips to the timesheet's shifts and clock times for the selected day.
' Each strip's Name ends in "_" plus an index, and that index also selects the header label whose
' Tag holds the staff code. Mouse events on a strip are passed on to the strip's own handlers.
' During capture, a Ctrl+left click on a clock index instead applies that clock time to the
' strip's splits. RefreshMe repopulates every strip, and ShowNoteForStaffClick opens a modal note
' dialog whose Close button marks the note read.
Imports ObsaTo
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form

#Region "Properties"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Appends a new shift for the header's staff member to the day found by adding
    ''' miDayIndexBase14 days to the timesheet start date, and returns it through oShift. The
    ''' strip's Tag is set to Count - 1 after the Add, so if the day held 3 shifts the new one is
    ''' recorded as 3.
    ''' </summary>
    Private Sub LoadShiftForStrip( _
        ByVal iIndex As Integer, _
        ByRef oShift As Timesheet.Shift _
    )

        Dim Shifts As APIIDList(Of Timesheet.Shift)
        Dim lpShift As Timesheet.Shift

        lpShift = New Timesheet.Shift
        lpShift.StaffCode = CStr(HeaderLabels(iIndex).Tag)

        Shifts = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).Shifts

        Shifts.Add(lpShift)
        oShift = lpShift

        _rosterStrips(iIndex).Tag = Shifts.Count - 1

        Shifts = Nothing

    End Sub

    Private Sub ApplyPaidShiftTimes( _
        ByVal sender As Object _
    )
        Dim oStaffMem As ObsaTo.Core.StaffListItem
        Dim sStaffCode As String
        Dim lpRost As RosterStripAPIv2_0

        Dim lpStaffMemIndex As Integer
        Dim hlpShift As Integer

        Dim vDepartments As List(Of String)

        lpRost = CType(sender, RosterStripAPIv2_0)
        ' A name such as "x_4" gives index 4; a name with no "_" or a non-numeric suffix throws
        ' here.
        hlpShift = CInt(lpRost.Name.Split("_"c)(1))
        sStaffCode = CStr(HeaderLabels(hlpShift).Tag)

        ' When FindStaffIndex returns -1, an empty StaffListItem is passed on rather than Nothing.
        oStaffMem = New ObsaTo.Core.StaffListItem

        lpStaffMemIndex = FindStaffIndex(_comodFiles.StaffAPI, sStaffCode, True)
        If lpStaffMemIndex <> -1 Then
            oStaffMem = _comodFiles.StaffAPI.Items(lpStaffMemIndex)
        End If

        TimesheetUtilsv2_0.modAPITimesheetFillv2_0.InitialisePaidShiftTimes(lpRost.ShiftRef, Cloud.Session.modSession.Username, oStaffMem, mtTimesheetStartDate, miDayIndexBase14, _roster, False, _currentDay, msDepartmentFilter, _defaultClockTimes, _clockTimes, _comodFiles.GarviDex, _comodFiles.SiteSettings, _comodFiles.Groups.GetPayGroupAt(mtTimesheetStartDate))

        ' Only the clicked strip is repopulated afterwards, and mbChanged marks the form as having
        ' unsaved edits.
        UpdateSelectedStaffIndex()

        vDepartments = BuildStaffCodeList()
        PopulateStrip(hlpShift, True, vDepartments)

        mbChanged = True

    End Sub

    ''' <summary>
    ''' Uses the loaded clock times once _isInitialized is set, otherwise the defaults, and looks up
    ''' the current day's entry by the header's staff code. A missing entry yields a new empty list,
    ''' so callers never get Nothing.
    ''' </summary>
    Private Function GetClockEntriesForStrip(ByVal iday As Integer) As List(Of clClockTimes.clClock)
        Dim lClockDetails As clClockTimes = If(_isInitialized, _clockTimes, _defaultClockTimes)
        Dim iIndex As Integer = lClockDetails.Days(_currentDayIndex).Entries.IndexOf(CStr(HeaderLabels(iday).Tag))

        If iIndex <> -1 Then
            Return Clone(Of List(Of clClockTimes.clClock))(lClockDetails.Days(_currentDayIndex).Entries(iIndex).ClockTimes)
        Else
            Return New List(Of clClockTimes.clClock)
        End If
    End Function

    ''' <summary>
    ''' Parses the strip index from the sender's name as the other strip handlers do, and hands the
    ''' event to that strip.
    ''' </summary>
    Private Sub StripMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim iIndex As Integer = CInt(CType(sender, RosterStripAPIv2_0).Name.Split("_"c)(1))

        _rosterStrips(iIndex).RosterStrip_MouseMove(sender, e)
    End Sub

    Private Sub StripMouseRelease(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim iIndex As Integer = CInt(CType(sender, RosterStripAPIv2_0).Name.Split("_"c)(1))

        _rosterStrips(iIndex).RosterStrip_MouseUp(sender, e)
    End Sub

    Private Sub StripMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim rosFrom As RosterStripAPIv2_0
        Dim iSender As Integer
        Dim lpRost As RosterStripAPIv2_0
        Dim iHour As Integer
        Dim sStaffCode As String

        rosFrom = CType(sender, RosterStripAPIv2_0)

        iSender = CInt(rosFrom.Name.Split("_"c)(1))
        lpRost = _rosterStrips(iSender)

        ' Capture mode proceeds only when SnapPaid is on and the click is a Ctrl+left click over a
        ' clock index; any other click does nothing here.
        If AppSettings.ControlHelpers.CaptureInProgress Then

            If _comodFiles.SiteSettings.SnapPaid = False Then Exit Sub
            If e.Button <> MouseButtons.Left Then Exit Sub
            If My.Computer.Keyboard.CtrlKeyDown = False Then Exit Sub

            sStaffCode = CStr(HeaderLabels(iSender).Tag)

            If lpRost Is Nothing Then Exit Sub

            iHour = rosFrom.PointIsOverClockIndex(e.X)

            If iHour = -1 Then Exit Sub

            ' Picks which clock set to apply. On a fortnightly timesheet, day index 9 uses
            ' _clockTimes, while day index 3, or any day on a weekly timesheet, falls through to
            ' _defaultClockTimes.
            If FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate) Then
                If miDayIndexBase14 > 6 Then
                    ApplyClockTimeToSplits(sStaffCode, iHour, lpRost, _clockTimes)
                    Exit Sub
                End If
            End If

            ApplyClockTimeToSplits(sStaffCode, iHour, lpRost, _defaultClockTimes)
        Else
            lpRost.RosterStrip_MouseDown(sender, e)
        End If

    End Sub

    Protected Sub RefreshMe(ByVal DoFillCostSubmitted As Boolean)

        Dim iIndex As Integer
        Dim vDepartments As List(Of String)

        ' Does nothing unless _isRefreshing is True and no navigation is under way, and it also
        ' stops on a disposed form.
        If _isRefreshing = False Then Exit Sub
        If _isNavigating Then Exit Sub
        If Me.IsDisposed Then Exit Sub

        ' Paid shifts and leave are reallocated before the strips are drawn, so the strips show
        ' the new allocation.
        If DoFillCostSubmitted Then
            AllocatePaidShifts()
            populateLeave()
        End If

        ' The staff code list is built once and shared by every strip in the loop.
        vDepartments = BuildStaffCodeList()

        For iIndex = 0 To SHIFT_SELECTOR_COUNT - 1
            PopulateStrip(iIndex, False, vDepartments)
        Next

        UpdateScrollBar()
        Me.Refresh()
    End Sub

    Public Sub MarkNoteRead(ByVal Sender As Object, ByVal e As EventArgs)
        ' Tag holds two space-separated tokens, as built in ShowNoteForStaffClick; the first is
        ' passed as the date and the second as the ID. A space inside the first token would shift
        ' both.
        Dim sDate As String = CStr(Sender.Tag.Split(" ")(0))
        Dim sID As String = CStr(Sender.Tag.Split(" ")(1))
        MarkDayasRead(GetSportalSiteCode(), sDate, sID)
        Sender.FindForm.Close()
    End Sub

    Public Sub ShowNoteForStaffClick(ByVal Sender As Object, ByVal e As EventArgs)
        Dim sDate As String = CStr(Sender.Tag)

        ' Returns early when the staff member has no note text for this date.
        If DailyNoteForStaff(sDate) = "" Then Exit Sub
        Dim frm As New Form
        frm.StartPosition = FormStartPosition.CenterParent
        frm.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        frm.ControlBox = False
        frm.Text = "Notes for " & Sender.Parent.Text & ", " & Format(_selectedDate.Date, "dd/MM/yyyy")
        frm.Padding = New Padding(10)

        If AppSettings.ControlHelpers.CaptureInProgress Then
            frm.Size = New System.Drawing.Size(700, 330)
            frm.BackColor = Color.White

            Dim pan As New Panel
            pan.AutoScroll = True
            pan.Size = New System.Drawing.Size(650, 240)
            pan.Dock = DockStyle.Top

            Dim lbl As New NewLabel
            lbl.MaximumSize = New System.Drawing.Size(600, 0)
            lbl.AutoSize = True
            ' Both layouts turn "<br>" into line breaks.
            DirectCast(lbl, Label).Text = DailyNoteForStaff(sDate).Replace("<br>", vbCrLf)
            pan.Controls.Add(lbl)

            Dim cmd As New NewButton
            cmd.Text = "Close"
            cmd.Tag = sDate & " " & Format(_selectedDate.Date, "yyyy-MM-dd")
            cmd.AutoSize = True
            cmd.Top = 257
            cmd.Anchor = Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Right
            ' With a width of 600, padding of 10 and a button 75 wide, this gives 600 - 10 - 82.5
            ' = 507.5, which CInt rounds to 508.
            cmd.Left = CInt(frm.Width - frm.Padding.Right - cmd.Width * 1.1)
            AddHandler cmd.Click, AddressOf MarkNoteRead

            frm.Controls.Add(pan)
            frm.Controls.Add(cmd)

            AppSettings.ControlHelpers.ReplaceTitleBar(frm)
        Else
            frm.Size = New System.Drawing.Size(600, 320)

            Dim txt As New TextBox
            txt.ReadOnly = True
            txt.ScrollBars = ScrollBars.Both
            txt.Multiline = True

            Dim cmdOK As New Button
            cmdOK.Text = "Close"
            cmdOK.Tag = sDate & " " & Format(_selectedDate.Date, "yyyy-MM-dd")
            AddHandler cmdOK.Click, AddressOf MarkNoteRead

            txt.Size = New Size(600, 240)
            txt.Dock = DockStyle.Top
            frm.Controls.Add(txt)
            frm.Controls.Add(cmdOK)

            cmdOK.AutoSize = True
            cmdOK.Top = 255
            cmdOK.Anchor = Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Right
            cmdOK.Left = CInt(frm.Width - frm.Padding.Right - cmdOK.Width * 1.1)

            txt.Text = DailyNoteForStaff(sDate).Replace("<br>", vbCrLf)

            Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
        End If

        ' ShowDialog blocks until MarkNoteRead closes the form, and a form shown modally is not
        ' disposed on Close, so it is disposed here.
        frm.ShowDialog(Me)
        frm.Dispose()
        frm = Nothing

    End Sub

#End Region
End Class
End Namespace
