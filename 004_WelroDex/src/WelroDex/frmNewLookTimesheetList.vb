' Shows timesheet periods in two rounded boxes: one row for the next period that has no timesheet
' yet, and up to 75 rows for the periods passed in. RefreshList rebuilds both lists from a map of
' start date to end date and stores NextTimesheetStartDate and TotalHeightOfPreviousRosters.
' ScaleRosterBoxes then sizes the lower box from that stored height, and it runs again on every
' form resize. Clicking a row raises SelectedDate, whose current flag comes from comparing against
' NextTimesheetStartDate. A button un-submits the latest submitted timesheet, reverses accruals
' where needed, writes the change and rebuilds the list, with colours switched throughout by
' ENABLE_REBRAND.
Namespace WelroDex
Public Class frmNewLookTimesheetList
    ''' <summary>
    ''' IsCurrentTimesheet is true only for the row whose start date matches NextTimesheetStartDate,
    ''' which is the top row that RefreshList builds.
    ''' </summary>
    Public Event SelectedDate(ByVal StartDate As Date, ByVal EndDate As Date, ByVal IsCurrentTimesheet As Boolean)
    ''' <summary>
    ''' Written by RefreshList and read by the click handler, which compares only the date part
    ''' against each row's start date.
    ''' </summary>
    Private NextTimesheetStartDate As Date
    ''' <summary>
    ''' Read by ScaleRosterBoxes. Until RefreshList runs it is zero, so any resize with a positive
    ''' available height sets the previous box to zero height.
    ''' </summary>
    Private TotalHeightOfPreviousRosters As Integer

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Call modNewControls.DoubleBuffered(pnlCurrentContainer).Set()
        Call modNewControls.DoubleBuffered(pnlPreviousContainer).Set()
        ' The radius of 16 matches the borders drawn by the Paint and Resize handlers, so the
        ' clipped corners and the drawn outline line up.
        Call modNewControls.SetRoundedRegion(pnlCurrentContainer, 16)
        Call modNewControls.SetRoundedRegion(pnlPreviousContainer, 16)

        ' Only rows that already exist are recoloured here. Rows added later by RefreshList take
        ' their colours when they are created.
        If ENABLE_REBRAND Then
            ColorImaging.UiHelpers.EnableDoubleBuffering(pnlCurrentRosters)
            ColorImaging.UiHelpers.EnableDoubleBuffering(pnlPreviousRosters)
            ColorImaging.UiHelpers.EnableDoubleBuffering(pnlCurrentItemHeading)
            ColorImaging.UiHelpers.EnableDoubleBuffering(pnlPreviousItemHeading)
            ColorImaging.UiHelpers.EnableDoubleBuffering(pnlCurrentContainer)
            ColorImaging.UiHelpers.EnableDoubleBuffering(pnlPreviousContainer)
            UpdateBrandTheme()
        End If

    End Sub

    ''' <summary>
    ''' Recolours the fixed panels and any rows already present. Current rows always get ALT_ROW,
    ''' while previous rows alternate using I2, which counts only NewRosterDatePicker children. For
    ''' example, pickers at child indexes 0 and 2 with a label at 1 get ALT_ROW and REBRAND_BG in
    ''' turn.
    ''' </summary>
    Public Sub UpdateBrandTheme()

        Dim I As Integer
        Dim LoopMax As Integer

        Me.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        pnlRosters.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        pnlCurrentMainHeading.BackColor = NewLook.Colours.modNewLookColours.REBRAND_MAGENTA
        pnlPreviousMainHeading.BackColor = NewLook.Colours.modNewLookColours.REBRAND_MAGENTA

        pnlCurrentItemHeading.ForeColor = NewLook.Colours.modNewLookColours.REBRAND_FG
        pnlCurrentItemHeading.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        pnlPreviousItemHeading.ForeColor = NewLook.Colours.modNewLookColours.REBRAND_FG
        pnlPreviousItemHeading.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        pnlCurrentRosters.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        pnlPreviousRosters.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        pnlCurrentContainer.BackColor = Color.Transparent
        pnlPreviousContainer.BackColor = Color.Transparent

        Dim I2 As Integer = 0

        ' With no children LoopMax is -1, so the loop body never runs.
        LoopMax = pnlCurrentRosters.Controls.Count - 1
        For I = 0 To LoopMax
            ' -- Control the weekend color.
            If TypeOf pnlCurrentRosters.Controls(I) Is NewRosterDatePicker Then
                pnlCurrentRosters.Controls(I).BackColor = NewLook.Colours.modNewLookColours.ALT_ROW
                pnlCurrentRosters.Controls(I).ForeColor = NewLook.Colours.modNewLookColours.REBRAND_FG
            End If
        Next

        LoopMax = pnlPreviousRosters.Controls.Count - 1
        For I = 0 To LoopMax
            ' -- Control the weekend color.
            If TypeOf pnlPreviousRosters.Controls(I) Is NewRosterDatePicker Then
                pnlPreviousRosters.Controls(I).ForeColor = NewLook.Colours.modNewLookColours.REBRAND_FG
                pnlPreviousRosters.Controls(I).BackColor = If(I2 Mod 2 = 0, NewLook.Colours.modNewLookColours.ALT_ROW, NewLook.Colours.modNewLookColours.REBRAND_BG)
                I2 += 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Keys are start dates and values are end dates. The order of Keys decides which rows are
    ''' shown and their order from top to bottom.
    ''' </summary>
    Public Sub RefreshList(ByVal TimesheetDates As SortedList(Of Date, Date))

        Dim LoopMax As Integer
        Dim I As Integer
        Dim Rdp As NewRosterDatePicker
        Dim Scroll As Integer

        Me.SuspendLayout()
        ' This must stay paired with ResumeDrawing below, or the form stops painting.
        Call ControlTools.ControlLayout.SuspendDrawing(Me) ' -- Do not repaint the form until it's completed.

        ' -- Clear the controls within the pnlCurrentRosters and pnlPreviousRosters panels.
        pnlPreviousRosters.Controls.Clear()
        ' Both panels are emptied first so that repeated calls rebuild the rows rather than add
        ' more.
        pnlCurrentRosters.Controls.Clear()

        ' -- build the current timesheet.
        NextTimesheetStartDate = _comodFiles.SiteSettings.StartDateOfFirstTimesheet

        ' -- Keep looping until we reach a start date that has no timesheet yet.
        Do While TimesheetDates.ContainsKey(NextTimesheetStartDate) = True
            ' Steps forward one period at a time from the first timesheet's start date until it
            ' reaches a start date with no entry. For example, weekly with keys 3 Jan and 10 Jan
            ' gives 17 Jan. The walk stops at the first gap even if later periods exist, and it
            ' stays at the first start date if that date has no entry.
            NextTimesheetStartDate = NextTimesheetStartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 14, 7))
        Loop

        ' -- Set the total height of all current rosters is zero because
        ' -- we're starting the list.
        Scroll = 0

        ' -- Add the control that displays the current timesheet.
        Rdp = New NewRosterDatePicker
        Rdp.StartDate = NextTimesheetStartDate
        ' Adding 13 or 6 days makes the end date the last day of a 14-day or 7-day period, counted
        ' inclusively.
        Rdp.EndDate = NextTimesheetStartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))
        Rdp.BackColor = NewLook.Colours.modNewLookColours.ALT_ROW
        If ENABLE_REBRAND Then
            Rdp.ForeColor = NewLook.Colours.modNewLookColours.REBRAND_FG
        End If

        Rdp.Parent = pnlCurrentRosters
        Rdp.Width = pnlCurrentRosters.Width
        Rdp.Top = 0
        Rdp.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        AddHandler Rdp.Click, AddressOf NewRosterDatePicker_Click

        ' Fixed offsets shared by the heading labels and every row's date labels, so the start and
        ' end columns line up.
        Dim StartDateLeft As Integer = 41
        Dim EndDateLeft As Integer = 252

        lblStartDateCurrent.Left = StartDateLeft
        lblEndDateCurrent.Left = EndDateLeft

        lblStartDatePrevious.Left = StartDateLeft
        lblEndDatePrevious.Left = EndDateLeft

        Rdp.nlbStartDate.Left = StartDateLeft
        Rdp.nlbEndDate.Left = EndDateLeft

        ' -- Loop through the timesheet dates building the list.
        LoopMax = (If(TimesheetDates.Count < 75, TimesheetDates.Count, 75)) - 1
        ' SortedList keys are in descending date order (ReverseSortedList), so the newest 75 rows are built.
        For I = 0 To LoopMax
            Dim d As Date = TimesheetDates.Keys(I)
            Rdp = New NewRosterDatePicker

            Rdp.StartDate = d
            ' The end date is taken from the map rather than worked out from the period length.
            Rdp.EndDate = TimesheetDates(d)

            If ENABLE_REBRAND Then
                Rdp.ForeColor = NewLook.Colours.modNewLookColours.REBRAND_FG
                ' Even indexes get ALT_ROW, giving striped rows that match UpdateBrandTheme.
                Rdp.BackColor = If(I Mod 2 = 0, NewLook.Colours.modNewLookColours.ALT_ROW, NewLook.Colours.modNewLookColours.REBRAND_BG)
            Else
                Rdp.BackColor = If(I Mod 2 = 0, NewLook.Colours.modNewLookColours.ALT_ROW, System.Drawing.Color.White)
            End If
            Rdp.Parent = pnlPreviousRosters
            Rdp.Width = pnlPreviousRosters.Width

            ' Rows are stacked using the running Scroll offset. With a row height of 30, the tops
            ' are 0, 30, 60 and so on.
            Rdp.Top = Scroll
            Scroll += Rdp.Height
            Rdp.nlbStartDate.Left = StartDateLeft
            Rdp.nlbEndDate.Left = EndDateLeft
            Rdp.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            AddHandler Rdp.Click, AddressOf NewRosterDatePicker_Click

        Next I

        ' -- Calculate the total height of the previous rosters list.
        TotalHeightOfPreviousRosters = pnlPreviousMainHeading.Height + pnlPreviousItemHeading.Height + ((LoopMax + 1) * Rdp.Height) + 4


        ' The total above uses the height of the last Rdp created, which is the current row when
        ' no previous rows exist. For example, headings of 30 and 25 with 10 rows of 30 give
        ' 30+25+300+4 = 359. With an empty map only the previous box is hidden; the current box
        ' height and the scaling are left unchanged.
        If TimesheetDates.Count = 0 Then
            ' -- There are no previous timesheets, so hide the previous timesheets box.
            pnlPreviousContainer.Visible = False
        Else
            ' -- Size the current roster box to contain the current timesheet.
            pnlCurrentContainer.Height = pnlCurrentMainHeading.Height + pnlCurrentItemHeading.Height + Rdp.Height + 4

            ' -- Move the panel that displays the previous timesheets.
            pnlPreviousContainer.Top = pnlCurrentContainer.Top + pnlCurrentContainer.Height + 43
            ' Must run after the current box height and TotalHeightOfPreviousRosters are set,
            ' because it reads both.
            Call ScaleRosterBoxes()
        End If

        If ENABLE_REBRAND Then
            ' Reapplied after the rows are built so the panel background matches the rebrand
            ' scheme.
            pnlPreviousRosters.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        End If

        ' -- Repaint form now that all control changes have been made.
        Call ControlTools.ControlLayout.ResumeDrawing(Me)

        ' -- Put this after Calling ResumeDrawing(Me) or it does not repaint
        Me.ResumeLayout()
    End Sub

    Private Sub NewRosterDatePicker_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        ' -- When the client clicks on the control, raise an event to inform the main
        ' -- form of the selected timesheet dates.
        Dim c As NewRosterDatePicker = Sender
        ' Every row, current or previous, is wired to this handler, so Sender is always a
        ' NewRosterDatePicker.
        RaiseEvent SelectedDate(c.StartDate, c.EndDate, c.StartDate.Date = NextTimesheetStartDate.Date)
    End Sub

    Private Sub pnlCurrentContainer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlCurrentContainer.Paint


        If ENABLE_REBRAND Then
            ' Draws the rounded border in magenta when rebranded and in light grey otherwise.
            modNewControls.DrawRoundedRectangle(Me.pnlCurrentContainer, e.Graphics, NewLook.Colours.modNewLookColours.REBRAND_MAGENTA, 16)
        Else
            modNewControls.DrawRoundedRectangle(Me.pnlCurrentContainer, e.Graphics, Drawing.Color.FromArgb(255, 229, 229, 229), 16)

        End If

    End Sub

    Private Sub pnlCurrentContainer_Resize(sender As Object, e As EventArgs) Handles pnlCurrentContainer.Resize
        ' The rounded region is fixed to the size it was set at, so it is rebuilt on every resize.
        ' The border is then drawn straight away on a Graphics taken from the handle, which Using
        ' disposes.
        Using g As Graphics = Graphics.FromHwnd(pnlCurrentContainer.Handle)

            modNewControls.SetRoundedRegion(pnlCurrentContainer, 16)

            If ENABLE_REBRAND Then
                modNewControls.DrawRoundedRectangle(Me.pnlCurrentContainer, g, NewLook.Colours.modNewLookColours.REBRAND_MAGENTA, 16)
            Else
                modNewControls.DrawRoundedRectangle(Me.pnlCurrentContainer, g, Drawing.Color.FromArgb(255, 229, 229, 229), 16)
            End If
        End Using
    End Sub

    Private Sub pnlPreviousContainer_Paint(sender As Object, e As PaintEventArgs) Handles pnlPreviousContainer.Paint
        If ENABLE_REBRAND Then
            modNewControls.DrawRoundedRectangle(Me.pnlPreviousContainer, e.Graphics, NewLook.Colours.modNewLookColours.REBRAND_MAGENTA, 16)
        Else
            modNewControls.DrawRoundedRectangle(Me.pnlPreviousContainer, e.Graphics, Drawing.Color.FromArgb(255, 229, 229, 229), 16)
        End If

    End Sub

    Private Sub pnlPreviousContainer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlPreviousContainer.Resize

        Using g As Graphics = Graphics.FromHwnd(pnlPreviousContainer.Handle)

            ' Same steps as the current box's resize handler, applied to the previous box.
            modNewControls.SetRoundedRegion(pnlPreviousContainer, 16)
            If ENABLE_REBRAND Then
                modNewControls.DrawRoundedRectangle(Me.pnlPreviousContainer, g, NewLook.Colours.modNewLookColours.REBRAND_MAGENTA, 16)
            Else

                modNewControls.DrawRoundedRectangle(Me.pnlPreviousContainer, g, Drawing.Color.FromArgb(255, 229, 229, 229), 16)
            End If
        End Using


    End Sub

    ''' <summary>
    ''' The available height is the form height less the current box and fixed margins of 39 and 32.
    ''' If the full list does not fit, the box is clipped to that height and anchored to the bottom
    ''' so it stretches with the form; otherwise it gets exactly the list height and is anchored to
    ''' the top only. For example, a form of 600 and a current box of 100 give H = 429, so a list of
    ''' 359 is shown in full.
    ''' </summary>
    Private Sub ScaleRosterBoxes()

        Dim H As Integer

        ' -- Calculate the height available for the previous rosters panel.
        H = Me.Height - pnlCurrentContainer.Height - 39 - 32

        If H <= TotalHeightOfPreviousRosters Then
            Me.pnlPreviousContainer.Height = H
            Me.pnlPreviousContainer.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        Else
            ' -- Set the height of the scrollable previous roster to show all rosters.
            Me.pnlPreviousContainer.Height = TotalHeightOfPreviousRosters
            Me.pnlPreviousContainer.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        End If

    End Sub

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Keeps the previous box sized to the form using the height stored by the last
        ' RefreshList.
        Call ScaleRosterBoxes()
    End Sub

    Private Sub nlbtUnsubmitTimesheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nlbtUnsubmitTimesheet.Click

        ' -- Un-submit the most recent submitted timesheet of the current user.

        Dim sl As List(Of String)
        Dim tsl As ObsaTo.Core.TimesheetList
        Dim LastDate As Object
        Dim I As Integer
        Dim LoopMax As Integer
        Dim InSub1 As clSubmitted
        Dim Sub1 As ObsaTo.Core.Timesheet
        Dim Sub2 As ObsaTo.Core.Timesheet
        Dim WeekEndDate As Date
        Dim us As ObsaTo.Core.UserSettings
        Dim d As Date
        Dim uss As ObsaTo.Core.UserSettings

        sl = New List(Of String)
        tsl = Nothing
        ' Fills tsl with the user's original timesheets and stops here if the listing fails.
        If Not TimesheetUtilsv2_0.modAPITimesheetv2_0.List(Me, Cloud.Session.modSession.Username, ObsaTo.Core.TimesheetType.ORIGINAL, tsl, True) Then Exit Sub
        LoopMax = tsl.Count - 1
        For I = 0 To LoopMax
            If tsl(I).IsSubmitted = True Then
                ' Submitted start dates are stored as short date strings, and the sort below
                ' parses them back into dates so the last entry is the latest.
                sl.Add(Format(tsl(I).StartDate, "d"))
            End If
        Next I
        sl.Sort(Function(a, b) CDate(a).CompareTo(CDate(b)))
        ' With no submitted timesheets there is nothing to un-submit.
        If sl.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        LastDate = Nothing
        Try
            ' If parsing throws, LastDate stays Nothing and the check below shows a message and
            ' stops.
            LastDate = CDate(sl(sl.Count - 1))
        Catch ex As Exception
        End Try

        If LastDate Is Nothing Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr("" & LastDate & ""), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Cancel is the default button, and any answer other than OK abandons the un-submit.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr("" & IIf(_comodFiles.GarviDex.FortnightlyTimesheet, "", "") & "" & Format(CDate(LastDate), "")), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.OK Then Exit Sub

        InSub1 = New clSubmitted
        Sub1 = Nothing
        Sub2 = Nothing
        ' Loads the submitted timesheet into Sub1, Sub2 and InSub1. If that fails, the form is
        ' closed.
        If Not _comodSerialise.StandAloneReadTimesheet(Me, Cloud.Session.modSession.Username, CDate(LastDate), Sub1, Sub2, InSub1, True, False, True) Then
            Call Me.Close()
            Exit Sub
        End If

        d = CDate(LastDate)
        d = d.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))
        ' Gives the last day of the period with the time removed by the round trip through a short
        ' date string. For example, a weekly start of 3 Jan gives 9 Jan.
        WeekEndDate = CDate(d.ToShortDateString())

        ' Accrual reversal and the settings update happen only when payroll is not centralised.
        If Not _comodFiles.GarviDex.CentralisedPayrollBureau Then
            ' -- Reverse out any Accruals entries affected by this timesheet.
            AccrualUtilsv2_0.modAPIAccrualv2_0.ReverseEntriesFromTimesheet(Me, Cloud.Session.modSession.Username, WeekEndDate, False, False)

            uss = Nothing
            us = Nothing
            If UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Me, Cloud.Session.modSession.Username, uss, us, True, False) Then
                If us.EndDateOfLastTSProcessedForAccruals.Set Then
                    ' The marker moves back only when it points at this period's end date. For
                    ' example, a weekly end of 9 Jan becomes 2 Jan.
                    If us.EndDateOfLastTSProcessedForAccruals.Value = WeekEndDate Then
                        ' -- Set the EndDateOfLastTSProcessedForAccruals to one period
                        ' -- before the reversed timesheet date.
                        us.EndDateOfLastTSProcessedForAccruals.Value = WeekEndDate.AddDays(-(If(_comodFiles.GarviDex.FortnightlyTimesheet, 14, 7)))
                    End If
                End If
                ' Runs whenever the read succeeded, even if the marker was not changed.
                ' AccrualsProcessed is cleared only on this path.
                UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Me, Cloud.Session.modSession.Username, uss, us, True)
                Sub2.AccrualsProcessed = False
            End If
        End If

        ' The flag is cleared before writing. Only a successful write rebuilds the list from
        ' freshly read file dates and shows the confirmation.
        Sub2.IsSubmitted = False
        If _comodSerialise.WriteSubmitted(Me, Cloud.Session.modSession.Username, CDate(LastDate), App.RosterHelpers.CurrentStaff, InSub1, False, Sub1, Sub2, True, True, True) Then
            RefreshList(_comodMain.GetTimesheetFileDates(Me, True, True, Cloud.Session.modSession.enumStatus.OK, True))
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Visibility is decided once, at load. System engineers always see the button; other users
    ''' need submit permission or admin rights, plus AllowUnsubmit and a submitting method other
    ''' than NO_SUBMIT.
    ''' </summary>
    Private Sub nlbtUnsubmitTimesheet_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        ' -- Show the nlbtUnsubmitTimesheet if the current user is a system engineer, or if:
        '      - the user has permission, and
        '      - un-submitting is allowed and timesheets are submitted.

        nlbtUnsubmitTimesheet.Visible = If(_comodFiles.Access.IsSystemEngineer, True, If(_comodFiles.Access.Allowed(enumUserPerm.SUBMIT_TIMESHEETS) OrElse _comodFiles.Access.IsAdmin(), If(_comodFiles.GarviDex.AllowUnsubmit, _comodFiles.LocOpts.Time.Submitting.Method <> modEnums.enmSubmittingMethod.NO_SUBMIT, False), False))
    End Sub

    Private Sub pnlCurrentItemHeading_Paint(sender As Object, e As PaintEventArgs) Handles pnlCurrentItemHeading.Paint
        If ENABLE_REBRAND Then

        End If

    End Sub

    Private Sub pnlPreviousItemHeading_Paint(sender As Object, e As PaintEventArgs) Handles pnlPreviousItemHeading.Paint
        If ENABLE_REBRAND Then

        End If

    End Sub

    Private Sub pnlCurrentRosters_Paint(sender As Object, e As PaintEventArgs) Handles pnlCurrentRosters.Paint

    End Sub

    Private Sub pnlPreviousRosters_Paint(sender As Object, e As PaintEventArgs) Handles pnlPreviousRosters.Paint

    End Sub

End Class
End Namespace
