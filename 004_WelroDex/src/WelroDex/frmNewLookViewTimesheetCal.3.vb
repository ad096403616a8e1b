' Builds a timesheet calendar form on top of frmViewTimesheet. Each constructor runs the base
' constructor, then InitializeTimesheetControls, InitializeLayout and Init in that order, so the
' control swaps are done before Init is called. InitializeLayout exchanges many base-form controls
' (panels, list views, date pickers, buttons, group options, labels, grids) with counterparts and
' stores the resulting references back into the form's fields. It also adds a check box above the
' breakdown grid for hiding zero-hour columns. SetClockTimeFlipped switches the clock-time display
' of every shift strip in mroShift at once.
Imports WelroDex.Cloud
Imports System.Data.SqlClient
Imports C1.Win.C1Command
Imports System.ComponentModel

Namespace WelroDex
Partial Public Class frmNewLookViewTimesheetCal
    Inherits frmViewTimesheet

    ''' <summary>
    ''' Holds the last value passed to SetClockTimeFlipped, and is kept even when there are no
    ''' shifts to update.
    ''' </summary>
    Private ClockTimeFlipped As Boolean = False
    ''' <summary>
    ''' Set only by the overload that takes bolFromPreSubmit; the other overloads leave it False.
    ''' </summary>
    Private IsFromPreSubmit As Boolean = False

    ''' <summary>
    ''' Records the flag first, then applies FLIPPED or NORMAL to every strip in mroShift. Code that
    ''' reads ClockTimeFlipped therefore sees the new value even when no strips were changed.
    ''' </summary>
    Private Sub SetClockTimeFlipped(ByVal value As Boolean)

        ClockTimeFlipped = value

        ' With no shift collection yet, the flag is still stored; only the strip update is
        ' skipped.
        If mroShift Is Nothing Then
            Return
        End If

        If ClockTimeFlipped Then

            ' An empty collection gives Count - 1 = -1, so the loop body never runs.
            For I As Integer = 0 To mroShift.Count - 1
                Call SetClockTimeDisplay(mroShift(I), RosterStrip.enmClockTimeDisplay.FLIPPED)
            Next

        Else

            For I As Integer = 0 To mroShift.Count - 1
                Call SetClockTimeDisplay(mroShift(I), RosterStrip.enmClockTimeDisplay.NORMAL)
            Next

        End If

    End Sub

    ''' <summary>
    ''' StaffIndex defaults to -1 and is passed unchanged to both the base constructor and Init.
    ''' </summary>
    Sub New(ByVal NoPrefixForUnreallocStaff As Boolean, ByVal SortByPayrollCode As Boolean, ByVal ShowSurnameLast As Boolean, Optional ByVal StaffIndex As Integer = -1)
        MyBase.New(NoPrefixForUnreallocStaff, SortByPayrollCode, ShowSurnameLast, StaffIndex)

        ' This call is required by the designer.
        InitializeTimesheetControls()

        ' InitializeLayout runs before Init in every overload, so Init is called only after all
        ' the control swaps are done.
        InitializeLayout()
        Init(StaffIndex)

    End Sub

    Sub New(ByVal stfUse As clStaff, ByVal subUse As clSubmitted, ByVal SortByPayrollCode As Boolean, ByVal SiteName As String, ByVal ShowSurnameLast As Boolean, ByVal StaffCode As String, ByVal bolFromPreSubmit As Boolean)
        MyBase.New(stfUse, subUse, SortByPayrollCode, SiteName, ShowSurnameLast, StaffCode)

        ' This call is required by the designer.
        InitializeTimesheetControls()

        ' Set before InitializeLayout and Init run, so both are reached with the step already at
        ' 3.
        miCurrentStep = 3

        IsFromPreSubmit = bolFromPreSubmit


        '2012-07-19 WL-1359.
        'Get the clock times.
        Call GetClockTime(Session.modSession.Username, mtStartDate, ClockTimesWeek1, ClockTimesWeek2)

        ' GetClockTime has already run with the session user and mtStartDate by this point, before
        ' the layout is built or Init is called.
        InitializeLayout()
        ' This overload has no index parameter, so Init gets the miStaffIndex field instead.
        Init(miStaffIndex)

    End Sub
    ''' <summary>
    ''' Overload taking an explicit start date and read-only flag; it always passes -1 to Init as
    ''' the staff index.
    ''' </summary>
    Sub New(ByVal stfUse As clStaff, ByVal SortByPayrollCode As Boolean, ByVal SiteName As String, ByVal ShowSurnameLast As Boolean, ByVal subUse As clSubmitted, ByVal StartDate As Date, ByVal isReadOnly As Boolean)
        MyBase.New(stfUse, SortByPayrollCode, SiteName, ShowSurnameLast, subUse, StartDate, isReadOnly)
        InitializeTimesheetControls()
        InitializeLayout()
        Init(-1)

    End Sub

    ''' <summary>
    ''' Every block follows one pattern: load a pair of controls into two variables, call
    ''' ReplaceControl with them, then store each variable back into a field after the call. The
    ''' argument order passed to ReplaceControl differs from block to block, so check each pair
    ''' before changing one.
    ''' </summary>
    Private Sub InitializeLayout()
        Dim ctlFirst As Control
        Dim ctlSecond As Control
        Dim lvwOriginal As ListView
        Dim nlvwReplacement As NewListView
        Dim grdOriginal As DataGridView
        Dim ngrdReplacement As NewDataGridView

        ' Each of these three list views gets one column with an empty header before any of the
        ' swaps below run.
        Call CType(GetStoresListView(Me), ListView).Columns.Add("")
        Call CType(GetWeeksListView(Me), ListView).Columns.Add("")
        Call CType(GetNamesListView2(Me), ListView).Columns.Add("")

        'Step panels
        ctlSecond = CType(GetStep0Panel3(Me), Control)
        ctlFirst = npnlStep0
        AppSettings.ControlHelpers.ReplaceControl(ctlSecond, ctlFirst)
        npnlStep0 = CType(ctlFirst, Panel)
        SetStep0Panel(Me, CType(ctlSecond, Panel))

        ctlFirst = pnlStep1
        ctlSecond = npnlStep1
        AppSettings.ControlHelpers.ReplaceControl(ctlFirst, ctlSecond)
        npnlStep1 = CType(ctlSecond, Panel)
        SetStep1Panel(Me, CType(ctlFirst, Panel))

        ' For the step-2 pair, both results are stored through setters; npnlStep2 itself is not
        ' reassigned here.
        ctlSecond = CType(GetStep2Panel2(Me), Control)
        ctlFirst = npnlStep2
        AppSettings.ControlHelpers.ReplaceControl(ctlSecond, ctlFirst)
        SetStep2Panel2(Me, CType(ctlFirst, Panel))
        SetStep2Panel3(Me, CType(ctlSecond, Panel))

        ctlFirst = pnlStep3
        ctlSecond = CType(GetNewStep3Panel(Me), Control)
        AppSettings.ControlHelpers.ReplaceControl(ctlFirst, ctlSecond)
        npnlStep3 = CType(ctlSecond, Panel)
        SetStep3Panel(Me, CType(ctlFirst, Panel))

        ctlSecond = CType(GetDetailPanel2(Me), Control)
        ctlFirst = CType(GetDetailPanel3(Me), Control)
        AppSettings.ControlHelpers.ReplaceControl(ctlSecond, ctlFirst)
        SetDetailPanel(Me, CType(ctlFirst, Panel))
        SetDetailPanel2(Me, CType(ctlSecond, Panel))

        'List views
        lvwOriginal = lvwStores
        ' Settings are copied between the original ListView and its NewListView, with True as the
        ' third argument in all three list view copies.
        nlvwReplacement = CType(GetStoresView(Me), NewListView)
        AppSettings.ControlHelpers.CopyListViewSettings(lvwOriginal, nlvwReplacement, True)
        SetStoresListView3(Me, nlvwReplacement)
        SetStoresListView2(Me, lvwOriginal)

        lvwOriginal = lvwWeeks
        nlvwReplacement = nlvwWeeks
        AppSettings.ControlHelpers.CopyListViewSettings(lvwOriginal, nlvwReplacement, True)
        ' The weeks pair is written straight back to nlvwWeeks and lvwWeeks instead of through
        ' setter helpers.
        nlvwWeeks = nlvwReplacement
        lvwWeeks = lvwOriginal

        lvwOriginal = CType(GetNamesListView2(Me), ListView)
        nlvwReplacement = CType(GetNamesListView3(Me), NewListView)
        AppSettings.ControlHelpers.CopyListViewSettings(lvwOriginal, nlvwReplacement, True)
        SetNamesListView(Me, nlvwReplacement)
        SetNamesListView2(Me, lvwOriginal)

        'Date pickers
        ctlFirst = CType(GetFromPicker(Me), Control)
        ' After the swap, CType casts each variable back to its picker type and throws
        ' InvalidCastException if a variable no longer holds that type.
        ctlSecond = CType(GetFromDatePicker(Me), Control)
        AppSettings.ControlHelpers.ReplaceControl(ctlFirst, ctlSecond)
        ndtpFrom = CType(ctlSecond, NewDateTimePicker)
        dtpFrom = CType(ctlFirst, DateTimePicker)

        ctlSecond = CType(GetDateToPicker(Me), Control)
        ctlFirst = ndtpTo
        AppSettings.ControlHelpers.ReplaceControl(ctlSecond, ctlFirst)
        ndtpTo = CType(ctlFirst, NewDateTimePicker)
        SetToPicker(Me, CType(ctlSecond, DateTimePicker))

        'Buttons
        ctlFirst = CType(GetNextButton5(Me), Control)
        ' The button blocks store the NewButton and the plain Button from the pair into separate
        ' fields, so both stay reachable.
        ctlSecond = CType(GetNextButton2(Me), Control)
        AppSettings.ControlHelpers.ReplaceControl(ctlFirst, ctlSecond)
        SetNextButton2(Me, CType(ctlSecond, NewButton))
        SetNextButton(Me, CType(ctlFirst, Button))

        ctlSecond = CType(GetPrevButton(Me), Control)
        ctlFirst = CType(GetNewPrevButton(Me), Control)
        AppSettings.ControlHelpers.ReplaceControl(ctlSecond, ctlFirst)
        SetPrevButton2(Me, CType(ctlFirst, NewButton))
        SetPrevButton4(Me, CType(ctlSecond, Button))

        ctlFirst = CType(GetCancelButton(Me), Control)
        ctlSecond = nlbClose
        AppSettings.ControlHelpers.ReplaceControl(ctlFirst, ctlSecond)
        SetCloseButton(Me, CType(ctlSecond, NewButton))
        SetCancelButton(Me, CType(ctlFirst, Button))

        ctlSecond = CType(GetPrintButton2(Me), Control)
        ctlFirst = nbtnPrint
        AppSettings.ControlHelpers.ReplaceControl(ctlSecond, ctlFirst)
        SetPrintButton2(Me, CType(ctlFirst, NewButton))
        SetPrintButton5(Me, CType(ctlSecond, Button))

        ctlFirst = CType(GetPrintTimesheetButton2(Me), Control)
        ctlSecond = nbtnPrintTimesheet
        AppSettings.ControlHelpers.ReplaceControl(ctlFirst, ctlSecond)
        SetNewPrintTimesheetButton(Me, CType(ctlSecond, NewButton))
        SetPrintTimesheetButton(Me, CType(ctlFirst, Button))

        ctlSecond = CType(GetPrintSummaryButton(Me), Control)
        ctlFirst = nbtnPrintSummary
        AppSettings.ControlHelpers.ReplaceControl(ctlSecond, ctlFirst)
        nbtnPrintSummary = CType(ctlFirst, NewButton)
        SetPrintSummaryButton(Me, CType(ctlSecond, Button))

        ' For the send-to-tester and award-compare pairs, the NewButton goes through a setter and
        ' the Button variable is assigned directly to a field.
        ctlFirst = CType(GetSendToTesterButton(Me), Control)
        ctlSecond = CType(GetNewSendToTesterButton(Me), Control)
        AppSettings.ControlHelpers.ReplaceControl(ctlFirst, ctlSecond)
        SetSendToTesterButton(Me, CType(ctlSecond, NewButton))
        btnSendToTester = CType(ctlFirst, Button)

        ctlSecond = CType(GetAwardCompareButton2(Me), Control)
        ctlFirst = CType(GetNewAwardCompareButton(Me), Control)
        AppSettings.ControlHelpers.ReplaceControl(ctlSecond, ctlFirst)
        SetAwardCompareButton(Me, CType(ctlFirst, NewButton))
        btnAwardCompare = CType(ctlSecond, Button)

        'Group options
        ctlFirst = CType(GetDateRangeOption(Me), Control)
        ctlSecond = noptDateRange
        AppSettings.ControlHelpers.ReplaceControl(ctlFirst, ctlSecond)
        noptDateRange = CType(ctlSecond, NewGroupOption)
        optDateRange = CType(ctlFirst, uctGroupOption)

        ' The pay-period pair stores its NewGroupOption through a setter and assigns the
        ' uctGroupOption directly to optPayPeriod.
        ctlSecond = CType(GetPayPeriodRadio(Me), Control)
        ctlFirst = noptPayPeriod
        AppSettings.ControlHelpers.ReplaceControl(ctlSecond, ctlFirst)
        SetPayPeriodOption(Me, CType(ctlFirst, NewGroupOption))
        optPayPeriod = CType(ctlSecond, uctGroupOption)

        'Labels
        ctlFirst = lblInstruct
        ctlSecond = nlblInstruct
        AppSettings.ControlHelpers.ReplaceControl(ctlFirst, ctlSecond)
        SetInstructLabel(Me, CType(ctlSecond, NewLabel))
        SetBaseInstructLabel(Me, CType(ctlFirst, Label))

        ctlSecond = CType(GetCountHeadingLabel(Me), Control)
        ctlFirst = nlblCountHeading
        AppSettings.ControlHelpers.ReplaceControl(ctlSecond, ctlFirst)
        SetCountHeadingLabel3(Me, CType(ctlFirst, NewLabel))
        SetCountHeadingLabel2(Me, CType(ctlSecond, Label))

        ' The count label's NewLabel goes through SetCountLabel, and the original goes back into
        ' lblCount.
        ctlFirst = lblCount
        ctlSecond = CType(GetCountLabel(Me), Control)
        AppSettings.ControlHelpers.ReplaceControl(ctlFirst, ctlSecond)
        SetCountLabel(Me, CType(ctlSecond, NewLabel))
        lblCount = CType(ctlFirst, Label)

        'Grids
        grdOriginal = CType(GetWeek1Grid(Me), DataGridView)
        ' The breakdown grid gets settings from the one-week grid here and again from grd2Weeks in
        ' the next block. Both copies target the grid returned by GetBreakdownGrid.
        ngrdReplacement = CType(GetBreakdownGrid(Me), NewDataGridView)
        AppSettings.ControlHelpers.CopyDataGridViewSettings(grdOriginal, ngrdReplacement, True)
        SetBreakdownGrid(Me, ngrdReplacement)
        ' The original one-week grid is kept in OneWeekGrid after the copy.
        OneWeekGrid = grdOriginal

        grdOriginal = grd2Weeks
        ngrdReplacement = CType(GetBreakdownGrid(Me), NewDataGridView)
        AppSettings.ControlHelpers.CopyDataGridViewSettings(grdOriginal, ngrdReplacement, True)
        SetBreakdownGrid(Me, ngrdReplacement)
        SetWeeks2Grid(Me, grdOriginal)

        'WL-2493.
        Me.nlchkHideZeroColumns = New NewCheckBox()
        Me.nlchkHideZeroColumns.Text = "Hide columns with no hours"
        ' Toggling the box calls HideZeroColumns; the handler is attached before the box is added
        ' to pnlBreakdown.
        AddHandler Me.nlchkHideZeroColumns.CheckedChanged, AddressOf HideZeroColumns
        Me.pnlBreakdown.Controls.Add(Me.nlchkHideZeroColumns)
        ' Placed near the top-left of pnlBreakdown; the breakdown grid is moved below it next.
        Me.nlchkHideZeroColumns.Top = 5
        Me.nlchkHideZeroColumns.Left = 10

        ngrdReplacement = CType(GetBreakdownGrid(Me), NewDataGridView)
        ' The grid moves down by the box height plus a 10-pixel gap and shrinks by the same
        ' amount, so its bottom edge stays put. For example, a 24-pixel box moves a grid at Top 0,
        ' Height 400 to Top 34, Height 366, and its bottom stays at 400.
        ngrdReplacement.Top = ngrdReplacement.Top + (Me.nlchkHideZeroColumns.Height + 10)
        ngrdReplacement = CType(GetBreakdownGrid(Me), NewDataGridView)
        ngrdReplacement.Height = ngrdReplacement.Height - (Me.nlchkHideZeroColumns.Height + 10)

    End Sub

End Class
End Namespace
