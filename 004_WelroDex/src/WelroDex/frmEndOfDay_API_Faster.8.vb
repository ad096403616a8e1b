' Handles per-row actions on the end-of-day roster form: adding shifts, recalculating paid shifts,
' reading clock times, routing mouse events from strip controls, refreshing rows and showing a
' staff member's daily note. Each strip control carries its row number after an underscore in its
' Name. That number selects the matching entry in _rosterStrips and ClockLabels, and the
' ClockLabels Tag holds the staff code. Clock data comes from either _clockTimes or
' ClockTimesAlternate, chosen per path. Edits rebuild the staff list before the affected row is
' refreshed.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Creates a shift for the staff code of row index and appends it to the shift list of the day
    ''' at mtTimesheetStartDate plus miDayIndexBase14. The shift is returned through pShift, and its
    ''' list position is kept on the strip's Tag.
    ''' </summary>
    Private Sub BuildShifts(ByVal index As Integer, ByRef pShift As ObsaTo.Core.Timesheet.Shift)
        Dim lShift As ObsaTo.Core.Timesheet.Shift
        Dim lApiTimesheetShiftList As APIIDList(Of ObsaTo.Core.Timesheet.Shift)

        lShift = New ObsaTo.Core.Timesheet.Shift
        lShift.StaffCode = CStr(ClockLabels(index).Tag)

        lApiTimesheetShiftList = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).Shifts
        lApiTimesheetShiftList.Add(lShift)
        pShift = lShift
        ' Add appends to the end, so Count - 1 is the new shift's position; with 3 existing
        ' shifts, the Tag becomes 3.
        _rosterStrips(index).Tag = lApiTimesheetShiftList.Count - 1
        lApiTimesheetShiftList = Nothing
    End Sub

    Private Sub UpdatePaidShifts(ByVal pTitle As Object)
        Dim lStrip As RosterStripAPIv2_0 = CType(pTitle, RosterStripAPIv2_0)
        ' The row number is the text after the first underscore, so a name like prefix_4 gives row
        ' 4; a name without an underscore throws here.
        Dim index As Integer = CInt(lStrip.Name.Split("_"c)(1))
        Dim ndx As Integer
        Dim lsStaffCode As String
        Dim lsUserName As String
        Dim lStaffListItem As StaffListItem
        Dim lStaffList As List(Of String)


        lsStaffCode = CStr(ClockLabels(index).Tag)
        ndx = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_comodFiles.StaffAPI, lsStaffCode, True)

        ' An unknown staff code still gets a blank StaffListItem, so the paid-time calculation
        ' below runs with default staff data.
        If ndx = -1 Then
            lStaffListItem = New StaffListItem
        Else
            lStaffListItem = _comodFiles.StaffAPI.Items(ndx)
        End If

        lsUserName = Cloud.Session.modSession.Username


        ' Recalculates paid times for this strip's shift reference. The staff count, staff list
        ' and row refresh that follow read its result, so they must come after it.
        TimesheetUtilsv2_0.modAPITimesheetFillv2_0.InitialisePaidShiftTimes(lStrip.ShiftRef,
                                                                           lsUserName, lStaffListItem,
                                                                           mtTimesheetStartDate, miDayIndexBase14,
                                                                           _roster, False, _clockDay,
                                                                           msDepartmentFilter, _clockTimes, ClockTimesAlternate,
                                                                           _comodFiles.GarviDex, _comodFiles.SiteSettings,
                                                                           _comodFiles.Groups.At(mtTimesheetStartDate))
        RefreshStaffCount()
        lStaffList = BuildStaffList()
        RefreshStaffRow(index, True, lStaffList)
        ' Flags the form as holding unsaved edits.
        mbChanged = True
    End Sub

    ''' <summary>
    ''' Looks up the staff member's entry for the current _dayOffset and returns its clock times
    ''' passed through _comodMain.Clone. A staff member with no entry gets a new empty list rather
    ''' than Nothing.
    ''' </summary>
    Private Function GetClockTimes(ByVal index As Integer) As List(Of clClockTimes.clClock)
        ' SkipValidation switches the source to ClockTimesAlternate.
        Dim lTimesheet As clClockTimes = If(SkipValidation, ClockTimesAlternate, _clockTimes)
        Dim lindex As Integer = lTimesheet.Days(_dayOffset).Entries.IndexOf(CStr(ClockLabels(index).Tag))
        If lindex <> -1 Then 'Get Paid Times
            GetClockTimes = _comodMain.Clone(Of List(Of clClockTimes.clClock))(lTimesheet.Days(_dayOffset).Entries(lindex).ClockTimes)
        Else 'If paid times are not there, start with an empty list
            GetClockTimes = New List(Of clClockTimes.clClock)()
        End If
    End Function

    ''' <summary>
    ''' Passes the event on to the strip found from the row number in the sender's name; the two
    ''' handlers below work the same way.
    ''' </summary>
    Private Sub ForwardStripMouseEvent(ByVal sender As Object, ByVal e As MouseEventArgs)
        _rosterStrips(CInt(CType(sender, RosterStripAPIv2_0).Name.Split("_"c)(1))).RosterStrip_MouseMove(sender, e)
    End Sub

    Private Sub HandleStripMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        _rosterStrips(CInt(CType(sender, RosterStripAPIv2_0).Name.Split("_"c)(1))).RosterStrip_MouseUp(sender, e)
    End Sub

    ''' <summary>
    ''' Outside capture mode the strip handles the press itself. In capture mode, a left click over
    ''' a clock mark splits that clock time, but only when the site's SnapPaid setting is on.
    ''' Otherwise the press does nothing.
    ''' </summary>
    Private Sub HandleStripMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim cb As RosterStripAPIv2_0
        Dim index As Integer
        Dim lStrip As RosterStripAPIv2_0
        Dim lsStaffCode As String
        Dim lClockIndex As Integer


        cb = CType(sender, RosterStripAPIv2_0)
        index = CInt(cb.Name.Split("_"c)(1))
        lStrip = _rosterStrips(index)

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            lStrip.RosterStrip_MouseDown(sender, e)
            Exit Sub
        End If

        If Not _comodFiles.SiteSettings.SnapPaid Then Exit Sub
        If e.Button <> MouseButtons.Left Then Exit Sub

        lsStaffCode = CStr(ClockLabels(index).Tag)
        If lStrip Is Nothing Then Exit Sub

        lClockIndex = cb.PointIsOverClockIndex(e.X)
        ' PointIsOverClockIndex gives -1 when the click is not over any clock mark.
        If lClockIndex = -1 Then Exit Sub

        ' Day indexes above 6 fall in the second week of a fortnight, so ClockTimesAlternate is
        ' used. For example, miDayIndexBase14 = 9 on a fortnightly timesheet picks
        ' ClockTimesAlternate, while 3 picks _clockTimes.
        If IsFortnightlyTimesheet(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate) AndAlso (miDayIndexBase14 > 6) Then 'Second week of a fortnightly timesheet
            ClockTimeToSplit(lsStaffCode, lClockIndex, lStrip, ClockTimesAlternate)
        Else
            ClockTimeToSplit(lsStaffCode, lClockIndex, lStrip, _clockTimes)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing before initialisation, while _isLoaded is set, or after disposal. When
    ''' DoFillCostSubmitted is true, the timesheet and leave are rebuilt first so the rows show
    ''' current data. Every row from 0 to SHIFT_SELECTOR_COUNT - 1 is then refreshed with one shared
    ''' staff list.
    ''' </summary>
    Protected Sub RefreshMe(ByVal DoFillCostSubmitted As Boolean)
        Dim lDefCodeList As List(Of String)
        Dim i As Integer
        If Not _isInitialised Then Exit Sub
        If _isLoaded Then Exit Sub
        If IsDisposed Then Exit Sub

        If DoFillCostSubmitted Then
            RebuildTimesheet()
            populateLeave()
        End If

        lDefCodeList = BuildStaffList()
        For i = 0 To SHIFT_SELECTOR_COUNT - 1
            RefreshStaffRow(i, False, lDefCodeList)
        Next
        Slide()
        Refresh()
    End Sub
#Region "Note"

    ''' <summary>
    ''' Reads the staff code and note from items 0 and 1 of a value fetched late-bound from
    ''' Sender.Tag, and marks that day read for the site. It then calls a method on a member of the
    ''' sender.
    ''' </summary>
    Public Sub MarkNoteRead(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        Dim lsStaffCode, lsNote As String
        lsStaffCode = CStr(CallByName(Sender.Tag, CStr(LookupById(114694)), CallType.Get, LookupById(33444))(0))
        lsNote = CStr(CallByName(Sender.Tag, CStr(LookupById(114694)), CallType.Get, LookupById(33444))(1))
        MarkDayAsRead(modSportal.SiteCodeForSportal(), lsStaffCode, lsNote)
        CallByName(CallByName(Sender, CStr(LookupById(29424)), CallType.Get), CStr(LookupById(36414)), CallType.Method)
    End Sub
    ''' <summary>
    ''' Shows the staff member's daily note in a fixed-border modal dialog centred on this form. No
    ''' dialog is created for an empty note. Capture mode and the normal mode build different
    ''' controls, but in both the OK button calls MarkNoteRead, with a Tag made of the staff code, a
    ''' separator and the formatted roster date.
    ''' </summary>
    Public Sub ShowNoteForStaffClick(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        Dim lsStaffCode As String
        Dim _Frm As Form
        Dim pTextBox As NewTextBox
        Dim btnOK As NewButton
        Dim tb As Windows.Forms.TextBox
        Dim btnMi As Button
        lsStaffCode = Sender.Tag
        If DailyNoteForStaff(lsStaffCode) = "" Then Exit Sub 'No need to create anything

        _Frm = New Form With {.StartPosition = FormStartPosition.CenterParent, .FormBorderStyle = FormBorderStyle.FixedDialog, .ControlBox = False, .Text = "Note for " & Sender.Parent.Text & " on " & Format(RosterDate.Date, "ddd d MMM"), .Padding = New Padding(10)}

        If AppSettings.ControlHelpers.CaptureInProgress Then
            _Frm.Size = New Size(700, 330)
            _Frm.BackColor = Color.White

            pTextBox = New NewTextBox With {.ReadOnly = True}
            pTextBox.ScrollBars = ScrollBars.Both : pTextBox.Multiline = True : pTextBox.ReadOnly = True
            pTextBox.Size = New Size(600, 240)
            pTextBox.Dock = DockStyle.Top
            pTextBox.Text = Replace(DailyNoteForStaff(lsStaffCode), CStr(LookupById(12150)), CStr(LookupById(4824)))

            btnOK = New NewButton
            btnOK.Text = LCL.OK
            btnOK.Tag = lsStaffCode & CStr(LookupById(33444)) & Format(RosterDate.Date, CStr(LookupById(17108)))
            With btnOK
                .AutoSize = True
                .Top = 257 : .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
                ' Right-aligns the button inside the padding, with a gap of a tenth of its width.
                ' With a form width of 700, padding 10 and a button width of 80, Left = 700 - 10 -
                ' 88 = 602.
                .Left = _Frm.Width - _Frm.Padding.Right - (.Width * 1.1)
            End With
            AddHandler btnOK.Click, AddressOf MarkNoteRead

            _Frm.Controls.Add(pTextBox)
            _Frm.Controls.Add(btnOK)
            AppSettings.ControlHelpers.ReplaceTitleBar(_Frm)
        Else
            _Frm.Size = New Size(600, 320)

            tb = New Windows.Forms.TextBox
            With tb
                .ReadOnly = True : .ScrollBars = ScrollBars.Both : .Multiline = True
            End With

            btnMi = New Button
            btnMi.Text = LCL.OK
            btnMi.Tag = lsStaffCode & CStr(LookupById(33444)) & Format(RosterDate.Date, CStr(LookupById(17108)))
            AddHandler btnMi.Click, AddressOf MarkNoteRead

            tb.Size = New Size(600, 240)
            tb.Dock = DockStyle.Top
            _Frm.Controls.Add(tb)
            _Frm.Controls.Add(btnMi)
            With btnMi
                .AutoSize = True
                .Top = 255 : .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
                .Left = _Frm.Width - _Frm.Padding.Right - (.Width * 1.1)
            End With
            tb.Text = Replace(DailyNoteForStaff(lsStaffCode), CStr(LookupById(12150)), CStr(LookupById(4824)))
            Helpers2.SkinModule.SkinFormAndFitScreen(_Frm, True)
        End If

        ' ShowDialog blocks until the dialog closes. A modal form is not disposed on close, so it
        ' is disposed here explicitly.
        _Frm.ShowDialog(Me)
        _Frm.Dispose()
        _Frm = Nothing
    End Sub
#End Region
End Class
End Namespace
