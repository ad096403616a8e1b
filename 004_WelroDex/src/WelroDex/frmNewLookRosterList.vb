' Shows roster periods as clickable rows in two rounded panels, future periods at the top and
' current or past ones below, and lets the user start a new roster or open the publish dialog.
' RefreshList does the main work: it reorders the date strings, builds one NewRosterDatePicker per
' date, sizes both containers, and fills the create-new dropdown through SetRosters. Clicking a
' row raises SelectedDate with that row's start date, and picking a create option raises
' CreateClicked with exactly one flag set. RefreshList stores TemplateNames and
' pnlPreviousItemsHeight, which SetRosters and SetFooterLocation read later, so resize handling
' depends on the values from the last refresh.
Imports WelroDex.NewLook.Colours
Imports WelroDex.Cloud.Session
Imports ColorImaging

Namespace WelroDex
Public Class frmNewLookRosterList
    ''' <summary>
    ''' The handler below always raises this with exactly one of the five flags True, matching the
    ''' dropdown text that was chosen.
    ''' </summary>
    Public Event CreateClicked(Blank As Boolean, FromRoster As Boolean, FromTemplate As Boolean, FromRotation As Boolean, FromSimpleSalon As Boolean)
    Public Event SelectedDate(StartDate As Date)

    ''' <summary>
    ''' Number of future rows the future container is sized to show; further future rows are still
    ''' created but lie below that height.
    ''' </summary>
    Private _MaxItems As Integer = 3

    ''' <summary>
    ''' Replaced on each RefreshList call; SetRosters only checks whether it has any entries to
    ''' decide on the "From Template" option.
    ''' </summary>
    Private TemplateNames As New List(Of String)

    ''' <summary>
    ''' Height the previous container would need to show every previous row with both headings,
    ''' measured with the default row height; SetFooterLocation compares it with the room left on
    ''' the form.
    ''' </summary>
    Private pnlPreviousItemsHeight As Integer

    ''' <summary>
    ''' Highlight for the row whose range contains today; it is only assigned when the rebrand is
    ''' enabled and otherwise keeps its default value.
    ''' </summary>
    Private CurrentItemBackColor As Color

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        modNewControls.DoubleBuffered(Me.pnlFutureContainer).Set()
        modNewControls.DoubleBuffered(Me.pnlPreviousContainer).Set()

        ' A region is fixed to the size the panel has at that moment, so the resize handlers below
        ' set it again whenever a container changes size.
        SetRoundedRegion(pnlFutureContainer, 16)
        SetRoundedRegion(pnlPreviousContainer, 16)

        If ENABLE_REBRAND Then
            UiHelpers.EnableDoubleBuffering(pnlFutureRosters)
            UiHelpers.EnableDoubleBuffering(pnlPreviousRosters)
            UiHelpers.EnableDoubleBuffering(pnlFutureItemHeading)
            UiHelpers.EnableDoubleBuffering(pnlPreviousItemHeading)
            UiHelpers.EnableDoubleBuffering(pnlFutureContainer)
            UiHelpers.EnableDoubleBuffering(pnlPreviousContainer)

            CurrentItemBackColor = ColorTranslator.FromHtml("#d7f4f2")

            ' Should do this in a bit more central location, but will do here just now
            UpdateBrandTheme()
        End If

    End Sub

    ''' <summary>
    ''' Restripes every row; RowIndex is shared by both loops, so striping in the previous panel
    ''' continues from the future rows rather than restarting. With 2 future rows, those get ALT_ROW
    ''' then REBRAND_BG, and the first previous row gets index 2 and so ALT_ROW, the same pattern
    ''' RefreshList produces.
    ''' </summary>
    Public Sub UpdateBrandTheme()
        With Me
            .BackColor = REBRAND_BG
            .pnlFutureMainHeading.BackColor = REBRAND_MAGENTA
            .pnlPreviousMainHeading.BackColor = REBRAND_MAGENTA

            .pnlFutureItemHeading.ForeColor = REBRAND_FG
            .pnlFutureItemHeading.BackColor = REBRAND_BG
            .pnlPreviousItemHeading.ForeColor = REBRAND_FG
            .pnlPreviousItemHeading.BackColor = REBRAND_BG

            .pnlFutureRosters.BackColor = REBRAND_BG
            .pnlPreviousRosters.BackColor = REBRAND_BG

            .pnlPreviousContainer.BackColor = Color.Transparent
            .pnlFutureContainer.BackColor = Color.Transparent

            Dim RowIndex As Integer = 0

            For i As Integer = 0 To .pnlFutureRosters.Controls.Count - 1
                If TypeOf .pnlFutureRosters.Controls(i) Is NewRosterDatePicker Then
                    .pnlFutureRosters.Controls(i).ForeColor = REBRAND_FG
                    .pnlFutureRosters.Controls(i).BackColor = If(RowIndex Mod 2 = 0, ALT_ROW, REBRAND_BG)
                    RowIndex += 1
                End If
            Next

            For j As Integer = 0 To .pnlPreviousRosters.Controls.Count - 1
                If TypeOf .pnlPreviousRosters.Controls(j) Is NewRosterDatePicker Then
                    .pnlPreviousRosters.Controls(j).ForeColor = REBRAND_FG
                    ' The current period always starts on or before today, so it lands in the
                    ' previous panel; this check keeps its highlight instead of overwriting it
                    ' with a stripe.
                    If .pnlPreviousRosters.Controls(j).BackColor <> CurrentItemBackColor Then
                        .pnlPreviousRosters.Controls(j).BackColor = If(RowIndex Mod 2 = 0, ALT_ROW, REBRAND_BG)
                    End If
                    RowIndex += 1
                End If
            Next
        End With
    End Sub


    ''' <summary>
    ''' Rebuilds both lists from scratch with drawing and layout suspended; every suspend here is
    ''' matched by the resume calls at the end, so an early exit added in between would leave the
    ''' form frozen.
    ''' </summary>
    Public Sub RefreshList(RosterDates As List(Of String), TemplateNames As List(Of String))
        Dim colWidth As Integer

        SuspendLayout()

        ControlTools.ControlLayout.SuspendDrawing(Me)

        Me.TemplateNames = TemplateNames

        ' Loops backwards because disposing a child removes it from the collection and shifts the
        ' later indexes down.
        For k As Integer = pnlPreviousRosters.Controls.Count - 1 To 0 Step -1
            If TypeOf pnlPreviousRosters.Controls(k) Is NewRosterDatePicker Then pnlPreviousRosters.Controls(k).Dispose()
        Next
        For k As Integer = pnlFutureRosters.Controls.Count - 1 To 0 Step -1
            If TypeOf pnlFutureRosters.Controls(k) Is NewRosterDatePicker Then pnlFutureRosters.Controls(k).Dispose()
        Next
        pnlPreviousRosters.Controls.Clear()
        pnlFutureRosters.Controls.Clear()

        Dim Dates As New List(Of String)
        Dim dtToday As Date = Now.Date
        Dim TopOfNextItem As Integer = 0
        Dim TopOfPreviousItem As Integer = 0
        Dim FutureDateCount As Integer = 0
        Dim PreviousDateCount As Integer = 0

        Dim DefaultItemHeight As Integer

        'used to work out how much we need for next section of controls
        Using tc = New NewRosterDatePicker
            ' A throwaway picker gives the standard row height used for the container sizes below.
            DefaultItemHeight = tc.Height
        End Using
        ' The show-all checkbox only appears with 75 or more dates while a debugger is attached.
        nlchkshowallDates.Visible = (RosterDates.Count >= 75 AndAlso System.Diagnostics.Debugger.IsAttached)
        ' With 120 dates and the checkbox hidden or unchecked, only the first 75 entries of the
        ' input list are used; with fewer than 75, all are used.
        Dim MAXDATESTODISPLAY As Integer = If((nlchkshowallDates.Checked AndAlso nlchkshowallDates.Visible) OrElse RosterDates.Count < 75, RosterDates.Count, 75)

        ' Future dates are inserted at the front, reversing their input order, and the rest are
        ' appended in order. Input [F2, F1, P1], with F1 and F2 future, becomes [F1, F2, P1].
        ' CDate throws if a string is not a date in the current culture.
        For i As Integer = 0 To MAXDATESTODISPLAY - 1
            If CDate(RosterDates(i)).Date > dtToday Then
                Dates.Insert(0, RosterDates(i))
            Else
                Dates.Add(RosterDates(i))
            End If
        Next

        ' From here on RosterDates holds exactly MAXDATESTODISPLAY entries, so the second loop
        ' indexes the reordered list.
        RosterDates = Dates

        DoCatchUp(WelroDex.Cloud.Session.modSession.Username, RosterDates, App.RosterHelpers.CurrentStaff)


        'Used to check if rosters have been published or not (for the bunting)
        Dim PublishedDates As List(Of DateTime) = WelroDex.modRosterPublishing.PublishedDates(WelroDex.Cloud.Session.modSession.Username)
        ' Distinct start dates of finalised rosters, used below to mark the matching rows as
        ' locked.
        Dim FinalisedDates As List(Of Date) = New List(Of Date)

        If FinalisedRosters IsNot Nothing Then
            For m As Integer = 0 To FinalisedRosters.Count - 1
                If FinalisedDates.Contains(FinalisedRosters.Item(m).RosterStartDate) = False Then
                    FinalisedDates.Add(FinalisedRosters.Item(m).RosterStartDate)
                End If
            Next
        End If

        ' The finalised column headers show only when finalising is allowed and at least one
        ' finalised roster exists.
        If Not GarviDex.AllowFinalisingRosters OrElse FinalisedRosters Is Nothing OrElse FinalisedRosters.Count = 0 Then
            lblFinalisedRostersFuture.Visible = False
            lblFinalisedRostersPrevious.Visible = False
        Else
            lblFinalisedRostersFuture.Visible = True
            lblFinalisedRostersPrevious.Visible = True
        End If

        If GlobalSettings.Roster.Publish = enmRosterPublishOptions.NO_PUBLISH Then
            lblPublishedRostersFuture.Visible = False
            lblPublishedRostersPrevious.Visible = False
        End If

        ' Column starts are 41, 241, 441, 641 and 741; when the finalised column is hidden, the
        ' published column moves to 641 in its place.
        colWidth = 41

        Dim colStartDateStart As Integer = colWidth
        Dim colEndDateStart As Integer = colStartDateStart + 200
        Dim colDetailStart As Integer = colEndDateStart + 200
        Dim colFinalisedStart As Integer = colDetailStart + 200
        Dim colPublishedStart As Integer = colFinalisedStart + 100

        If Not GarviDex.AllowFinalisingRosters OrElse FinalisedRosters Is Nothing OrElse FinalisedRosters.Count = 0 Then colPublishedStart = colDetailStart + 200

        lblStartDateFuture.Left = colStartDateStart
        lblStartDatePrevious.Left = colStartDateStart

        lblEndDateFuture.Left = colEndDateStart
        lblEndDatePrevious.Left = colEndDateStart


        lblFinalisedRostersFuture.Left = colFinalisedStart
        lblFinalisedRostersPrevious.Left = colFinalisedStart

        lblPublishedRostersFuture.Left = colPublishedStart
        lblPublishedRostersPrevious.Left = colPublishedStart

        Dim LoadTimer As New Stopwatch

        LoadTimer.Start()
        For i As Integer = 0 To MAXDATESTODISPLAY - 1
            Dim dtStart As Date = CDate(RosterDates(i)).Date
            ' Inclusive last day of the period, 6 or 13 days after the start; it is used only for
            ' the current-period test below.
            Dim dtEnd As Date = dtStart.AddDays(If(GarviDex.FortnightlyRoster, 13, 6))


            ' Processes pending window messages for each row so the form stays responsive, which
            ' also lets other handlers run while the list is only partly built.
            System.Windows.Forms.Application.DoEvents()

            Dim tc As New NewRosterDatePicker
            tc.StartDate = dtStart
            If PublishedDates.Contains(dtStart.Date) AndAlso GlobalSettings.Roster.Publish <> enmRosterPublishOptions.NO_PUBLISH Then tc.Published = True
            If FinalisedDates.Contains(dtStart) AndAlso GarviDex.AllowFinalisingRosters Then tc.Finalised = True
            tc.EndDate = dtStart.AddDays(If(GarviDex.FortnightlyRoster, 13, 6))
            If WelroDex.modRebrand.ENABLE_REBRAND Then
                tc.ForeColor = REBRAND_FG
                ' Stripes follow i across the reordered list, future rows first. A row is then
                ' highlighted when today lies between its start and dtEnd inclusive: with start S
                ' and today S+6, both differences are 6 and 0, and both are at least zero.
                tc.BackColor = If(i Mod 2 = 0, ALT_ROW, REBRAND_BG)
                If (Now.Date - dtStart).Days >= 0 Then
                    If (dtEnd - Now.Date).Days >= 0 Then
                        tc.BackColor = CurrentItemBackColor
                    End If
                End If
            Else
                ' Without the rebrand, rows alternate between ALT_ROW and white, and the current
                ' period gets no highlight.
                tc.BackColor = If(i Mod 2 = 0, ALT_ROW, Color.White)
            End If

            tc.Detail = GetDateRangeString(dtStart)

            ' Only starts strictly after today count as future, so a period starting today goes to
            ' the previous panel. Each panel stacks its rows by adding each row's height to a
            ' running top.
            If dtStart > dtToday Then
                tc.Parent = Me.pnlFutureRosters
                tc.Width = pnlFutureRosters.Width
                tc.Top = TopOfNextItem
                TopOfNextItem += tc.Height
                FutureDateCount += 1
            Else
                tc.Parent = Me.pnlPreviousRosters
                tc.Width = pnlPreviousRosters.Width
                tc.Top = TopOfPreviousItem
                TopOfPreviousItem += tc.Height
                PreviousDateCount += 1
            End If

            ' Row labels reuse the header column starts so cells line up under their headings; the
            ' lock and published icons sit 30 and 40 pixels into their columns.
            tc.nlbStartDate.Left = colStartDateStart
            tc.nlbEndDate.Left = colEndDateStart
            tc.nlbDetail.Left = colDetailStart

            tc.pbLocked.Left = colFinalisedStart + 30
            tc.pbPublished.Left = colPublishedStart + 40

            tc.Anchor = (AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top)

            AddHandler tc.Click, AddressOf tc_Click
        Next

        LoadTimer.Stop()

        ' For example, headings of 30 and 25 with 10 previous rows of 40 give 455.
        Dim MaxPreviousItemsHeight As Integer = pnlPreviousMainHeading.Height + pnlPreviousItemHeading.Height + (PreviousDateCount * DefaultItemHeight)

        pnlPreviousItemsHeight = MaxPreviousItemsHeight

        ' With no future rows, the publish and create controls move to the previous heading, the
        ' future container collapses, and the previous container takes its top position.
        If FutureDateCount = 0 Then
            btnPublish.Parent = pnlPreviousMainHeading
            ncoCreateNew.Parent = pnlPreviousMainHeading

            pnlFutureContainer.Height = 0
            pnlFutureContainer.Visible = False

            pnlPreviousContainer.Top = pnlFutureContainer.Top

            SetFooterLocation()
        Else

            btnPublish.Parent = pnlFutureMainHeading
            ncoCreateNew.Parent = pnlFutureMainHeading


            ' If there are more than 3 rosters, then we will pre-resize the future container to fit 3 rosters, and a footer where 
            ' the start of the previous container is displayed, etc
            If FutureDateCount > _MaxItems Then
                ' Fits the two headings, three rows and 4 pixels of padding.
                pnlFutureContainer.Height = pnlFutureMainHeading.Height + pnlFutureItemHeading.Height + (_MaxItems * DefaultItemHeight) + 4
            Else
                ' No more than 3 rosters, so just change the height of the main container
                ' to be as high as content.
                pnlFutureContainer.Height = pnlFutureMainHeading.Height + pnlFutureItemHeading.Height + TopOfNextItem + 4
            End If

            ' Leaves a 43 pixel gap between the two containers.
            pnlPreviousContainer.Top = pnlFutureContainer.Top + pnlFutureContainer.Height + 43

            SetFooterLocation()

        End If

        SetRosters(FutureDateCount + PreviousDateCount)

        ControlTools.ControlLayout.ResumeDrawing(Me)
        Me.ResumeLayout()
        Me.Refresh()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The item texts added here must match the Case strings in ncoCreateNew_SelectedIndexChanging
    ''' exactly, or a choice raises no event.
    ''' </summary>
    Private Sub SetRosters(NumberOfRosters As Integer)
        Me.ncoCreateNew.Items.Clear()
        Me.ncoCreateNew.Items.Add("Blank Timetable")

        If NumberOfRosters > 0 Then Me.ncoCreateNew.Items.Add("This Rosters Structure")

        If TemplateNames.Count > 0 Then Me.ncoCreateNew.Items.Add("From Template")

        If _comodFiles.SiteSettings.RotatingRosters.Use Then Me.ncoCreateNew.Items.Add("Generate")

        If RosterStates.SalonUsage.IsSalonInUse() Then Me.ncoCreateNew.Items.Add("Simple Salon")
    End Sub

    ''' <summary>
    ''' Builds the relative label shown in each row. EndDate here is exclusive (start plus 7 or 14),
    ''' unlike the inclusive dtEnd in RefreshList, and callers pass a date with no time part, so day
    ''' spans come out whole.
    ''' </summary>
    Private Function GetDateRangeString(StartDate As Date) As String
        Dim Result As String
        Dim EndDate As Date
        Dim NowTime As Date
        Dim dtToday As Date
        Dim Period As String
        Dim ShowBrackets As Boolean
        Dim DaysAgo As Integer
        Dim Span As TimeSpan
        Dim DaysAway As Integer

        EndDate = StartDate.AddDays(IIf(GarviDex.FortnightlyRoster, 14, 7))
        NowTime = Now
        dtToday = New Date(NowTime.Year, NowTime.Month, NowTime.Day)

        Period = "week"
        If GarviDex.FortnightlyRoster Then Period = "fortnight"
        ShowBrackets = False

        If dtToday >= StartDate And dtToday < EndDate Then
            If Not ShowBrackets Then
                Result = "This " & Period
            Else
                Result = "(This " & Period & ")"
            End If
        ElseIf dtToday <= StartDate Then
            Span = EndDate - dtToday
            DaysAway = CInt(Span.TotalDays)
            ' Weekly, with today 3 days before the start: span 10, which is at most 14, gives
            ' "Next week". With today 20 days before: span 27, and Fix(26 / 7) = 3 gives "3 weeks
            ' away".
            If DaysAway <= IIf(GarviDex.FortnightlyRoster, 14, 7) * 2 Then
                If ShowBrackets Then
                    Result = "(Next " & Period & ")"
                Else
                    Result = "Next " & Period
                End If
            Else
                Result = If(ShowBrackets, "(", "") & CStr(Fix((DaysAway - 1) / IIf(GarviDex.FortnightlyRoster, 14, 7))) & " " & Period & "s away" & If(ShowBrackets, ")", "")
            End If
        Else
            Span = dtToday - StartDate
            DaysAgo = CInt(Span.TotalDays)
            ' Weekly, with today 10 days after the start: 10 is under 14, so "Last week". With
            ' today 30 days after: Fix(30 / 7) = 4 gives "4 weeks ago".
            If DaysAgo < IIf(GarviDex.FortnightlyRoster, 14, 7) * 2 Then
                If Not ShowBrackets Then
                    Result = "Last " & Period
                Else
                    Result = "(Last " & Period & ")"
                End If
            Else
                Result = If(ShowBrackets, "(", "") & CStr(Fix(DaysAgo / IIf(GarviDex.FortnightlyRoster, 14, 7))) & " " & Period & "s ago" & If(ShowBrackets, ")", "")
            End If
        End If

        Return Result
    End Function

#Region " Selected Items Handler "
    'whenever an item in the list is selected, this will fire the SelectedDate event to let the container know what date to select.
    Private Sub tc_Click(sender As Object, e As EventArgs)
        ' Only pickers get this handler, attached in RefreshList, so the cast holds.
        Dim tc As NewRosterDatePicker = DirectCast(sender, NewRosterDatePicker)

        RaiseEvent SelectedDate(tc.StartDate)
    End Sub

#End Region

#Region " Publish Future Rosters "
    Private Sub btnPublish_Click(sender As Object, e As EventArgs) Handles btnPublish.Click
        Using p As New frmPublish
            p.ShowDialog(Me)
        End Using
    End Sub

#End Region

#Region " ncoCreateNew "
    Private Sub ncoCreateNew_SelectedIndexChanging(sender As Object, ix As Integer, selectedX As Integer, ByRef Allow As Boolean) Handles ncoCreateNew.SelectedIndexChanging
        ' selectedX indexes the item being chosen; Allow is always set True, so every selection is
        ' accepted.
        Select Case ncoCreateNew.Items(selectedX)
            Case "Blank Timetable"
                RaiseEvent CreateClicked(True, False, False, False, False)
            Case "This Rosters Structure"
                RaiseEvent CreateClicked(False, True, False, False, False)
            Case "From Template"
                RaiseEvent CreateClicked(False, False, True, False, False)
            Case "Generate"
                RaiseEvent CreateClicked(False, False, False, True, False)
            Case "Simple Salon"
                RaiseEvent CreateClicked(False, False, False, False, True)
        End Select
        Allow = True
    End Sub
#End Region

    ''' <summary>
    ''' Sizes the previous container to its content when it fits, or else fills the remaining height
    ''' and anchors to the bottom so it grows with the form. Form 700, future container 200 and the
    ''' flag set leave 700 - 200 - 39 - 32 = 429; with an items height of 455 the container becomes
    ''' 434 high.
    ''' </summary>
    Private Sub SetFooterLocation()
        Dim SizeLeft As Integer

        If UiHelpers.HasControlFlag(pnlFutureContainer) Then
            SizeLeft = Me.Height - pnlFutureContainer.Height - 39 - 32
        Else
            SizeLeft = Me.Height - 32
        End If

        If SizeLeft > pnlPreviousItemsHeight Then
            pnlPreviousContainer.Height = pnlPreviousItemsHeight + 5
            pnlPreviousContainer.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        Else
            pnlPreviousContainer.Height = SizeLeft + 5
            pnlPreviousContainer.Anchor = (AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right)
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the previous container's height against the new form height, using the items
    ''' height stored by the last refresh.
    ''' </summary>
    Private Sub frmNewLookRosterList_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        SetFooterLocation()
    End Sub

    Private Sub nlchkshowallDates_CheckedChanged(sender As Object, e As EventArgs) Handles nlchkshowallDates.CheckedChanged
        Dim RefreshTemplates As List(Of String) = New List(Of String)
        Dim MySortedDates As List(Of String)

        ' Refetches dates and templates; the list passed as the last argument is what RefreshList
        ' then uses as template names.
        MySortedDates = GetRosterFileDates(Me, DateTime.MinValue, False, False, False, True, enumStatus.OK, True, True, RefreshTemplates)

        ' The waiting overlay stays up for the whole rebuild and is disposed once RefreshList
        ' returns.
        Using Overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            RefreshList(MySortedDates, RefreshTemplates)
        End Using
    End Sub

    ''' <summary>
    ''' Draws the border in magenta under the rebrand and in light grey otherwise, both with the
    ''' same corner radius as the region.
    ''' </summary>
    Private Sub pnlFutureContainer_Paint(sender As Object, e As PaintEventArgs) Handles pnlFutureContainer.Paint
        If ENABLE_REBRAND Then
            DrawRoundedRectangle(pnlFutureContainer, e.Graphics, REBRAND_MAGENTA, 16)
        Else
            DrawRoundedRectangle(pnlFutureContainer, e.Graphics, Color.FromArgb(255, 229, 229, 229), 16)
        End If
    End Sub

    Private Sub pnlPreviousContainer_Paint(sender As Object, e As PaintEventArgs) Handles pnlPreviousContainer.Paint
        If ENABLE_REBRAND Then
            DrawRoundedRectangle(pnlPreviousContainer, e.Graphics, REBRAND_MAGENTA, 16)
        Else
            DrawRoundedRectangle(pnlPreviousContainer, e.Graphics, Color.FromArgb(255, 229, 229, 229), 16)
        End If
    End Sub

    Private Sub pnlPreviousContainer_Resize(sender As Object, e As EventArgs) Handles pnlPreviousContainer.Resize
        ' Resets the rounded region to the new size and draws the border at once through a
        ' graphics object taken from the panel's handle.
        Using g As Graphics = Graphics.FromHwnd(pnlPreviousContainer.Handle)
            SetRoundedRegion(pnlPreviousContainer, 16)
            If ENABLE_REBRAND Then
                DrawRoundedRectangle(pnlPreviousContainer, g, REBRAND_MAGENTA, 16)
            Else
                DrawRoundedRectangle(pnlPreviousContainer, g, Color.FromArgb(255, 229, 229, 229), 16)
            End If
        End Using
    End Sub

    Private Sub pnlFutureContainer_Resize(sender As Object, e As EventArgs) Handles pnlFutureContainer.Resize
        ' Same as the previous container's resize: it refits the region to the new height set by
        ' RefreshList and redraws the border.
        Using g As Graphics = Graphics.FromHwnd(Me.pnlFutureContainer.Handle)
            SetRoundedRegion(Me.pnlFutureContainer, 16)
            If ENABLE_REBRAND Then
                DrawRoundedRectangle(pnlFutureContainer, g, REBRAND_MAGENTA, 16)
            Else
                DrawRoundedRectangle(pnlFutureContainer, g, Color.FromArgb(255, 229, 229, 229), 16)
            End If
        End Using
    End Sub
End Class
End Namespace
