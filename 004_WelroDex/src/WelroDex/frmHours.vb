' Shows a grid of hours per staff member for a one- or two-week roster period. Each row has one
' cell per day, and in hours mode there are also week and period total cells, with totals rows at
' the end. Each public constructor stores its source (pay data, or a roster, converted first when
' a v2.0 API roster is given) in fields and runs the first rebuild. After that, the radio buttons,
' the "Don't Count Unworked Hours" box, maximising and ResizeEnd call RefreshHeldData, which
' rebuilds from whichever source was stored. Every rebuild clears the list, fills a clHoursRoster,
' sizes and adds columns, then adds items whose day cells come from GetAMForDay or
' GetSummaryAMForDay while minutes collect into per-day total arrays. The hours/times choice and
' the box state are written to the local options and read back when the form next opens; handlers
' do nothing while mblnInitialised is False.
Imports ObsaTo.Core
Imports ObsaTo.Core.Costing
Imports WelroDex.Cloud.Session
Imports WelroDex.NewLook.Colours

Namespace WelroDex
    Public Class frmHours
        Private sCurrentSiteCodeUse As String
        ''' <summary>
        ''' Department names handed to every rebuild and, when printing, to the report builder. A
        ''' Nothing or empty filter makes the roster rebuild skip GetRowsForDepartment.
        ''' </summary>
        Private dsDepartmentFilter As List(Of String)

        ''' <summary>
        ''' Roster source, set only by the two roster Initialise overloads; RefreshHeldData falls
        ''' back to it when maPays is Nothing.
        ''' </summary>
        Private mRos As clRoster
        ''' <summary>
        ''' Pay group passed to each rebuild, where it decides the role names that count.
        ''' </summary>
        Private mPGp As clGroups.clPayGroup
        ''' <summary>
        ''' Gate for the radio, check box and resize handlers: while False they return without
        ''' rebuilding. It starts False in the protected constructor and is then taken from the
        ''' Initialised argument.
        ''' </summary>
        Private mblnInitialised As Boolean
        ''' <summary>
        ''' Pay data source; when it is not Nothing, RefreshHeldData takes the pay path instead of
        ''' the roster path.
        ''' </summary>
        Private maPays As clPays

        ''' <summary>
        ''' Designer constructor; every public constructor chains here first, so the controls exist
        ''' before Initialise touches them.
        ''' </summary>
        Protected Sub New()
            mblnInitialised = False

            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Skips Initialise at design time, so the designer can load the form without any roster
        ''' data.
        ''' </summary>
        Public Sub New(ByVal DepartmentFilter As List(Of String), ByVal StartDate As Date, ByVal Roster As clRoster, _
        ByVal rstAPIv1_0 As SolriNia.Core.Roster, ByVal rstAPIv2_0 As ObsaTo.Core.Roster, _
        ByVal PayUse As clGroups.clPayGroup, ByVal Initialised As Boolean)

            Me.New()

            If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
                Initialise(DepartmentFilter, StartDate, Roster, rstAPIv1_0, rstAPIv2_0, PayUse, Initialised)
            End If
        End Sub

        Protected Sub Initialise(ByVal DepartmentFilter As List(Of String), ByVal StartDate As Date, ByVal Roster As clRoster, _
                            ByVal rstAPIv1_0 As SolriNia.Core.Roster, ByVal rstAPIv2_0 As ObsaTo.Core.Roster, _
                            ByVal PayUse As clGroups.clPayGroup, ByVal Initialised As Boolean)

            ' The Roster argument is replaced by a roster converted from the v2.0 roster for
            ' StartDate, so the converted roster is what mRos keeps and what the rebuild reads.
            Roster = WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(StartDate, rstAPIv2_0)
            dsDepartmentFilter = DepartmentFilter

            mRos = Roster
            mPGp = PayUse
            mblnInitialised = Initialised

            chkIncludeWorkedHoursOnly.Visible = True
            chkIncludeWorkedHoursOnly.Text = "Don't Count Unworked Hours"
            ' The box shows the inverse of IncludeNonWorkedHoursInPays. mblnInitialised is already
            ' set at this point, so when Initialised is True and this assignment changes the box,
            ' chkIncludeWorkedHoursOnly_CheckedChanged runs now: it writes the same option back
            ' and rebuilds from the held fields, and the call below then rebuilds again.
            chkIncludeWorkedHoursOnly.Checked = Not _comodFiles.LocOpts.Roster.IncludeNonWorkedHoursInPays

            ' Uses the roster overload; the box text set above is set again inside that overload.
            RefreshHours(PayUse, Roster, DepartmentFilter)
        End Sub

        Public Sub New(ByVal DepartmentFilter As List(Of String), ByVal StartDate As Date, ByVal Roster As clRoster, ByVal PayUse As clGroups.clPayGroup, ByVal Initialised As Boolean)
            Me.New()

            If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
                Initialise(DepartmentFilter, StartDate, Roster, PayUse, Initialised)
            End If
        End Sub

        ''' <summary>
        ''' Same steps as the API overload, except that the Roster argument is kept as given.
        ''' </summary>
        Protected Sub Initialise(ByVal DepartmentFilter As List(Of String), ByVal StartDate As Date, ByVal Roster As clRoster, ByVal PayUse As clGroups.clPayGroup, ByVal Initialised As Boolean)
            dsDepartmentFilter = DepartmentFilter

            mRos = Roster
            mPGp = PayUse
            mblnInitialised = Initialised

            chkIncludeWorkedHoursOnly.Visible = True
            chkIncludeWorkedHoursOnly.Text = "Don't Count Unworked Hours"
            chkIncludeWorkedHoursOnly.Checked = Not _comodFiles.LocOpts.Roster.IncludeNonWorkedHoursInPays

            RefreshHours(PayUse, Roster, DepartmentFilter)
        End Sub

        ''' <summary>
        ''' Pay-data constructor with the same designer guard.
        ''' </summary>
        Public Sub New(ByVal DepartmentFilter As List(Of String), ByVal Pays As clPays, ByVal PayUse As clGroups.clPayGroup, ByVal Initialised As Boolean)
            Me.New()

            If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
                Initialise(DepartmentFilter, Pays, PayUse, Initialised)
            End If
        End Sub

        ''' <summary>
        ''' Sets maPays, so every later RefreshHeldData call takes the pay path. The order note on
        ''' the check box in the API overload applies here too.
        ''' </summary>
        Protected Sub Initialise(ByVal DepartmentFilter As List(Of String), ByVal Pays As clPays, ByVal PayUse As clGroups.clPayGroup, ByVal Initialised As Boolean)
            dsDepartmentFilter = DepartmentFilter

            maPays = Pays
            mPGp = PayUse
            mblnInitialised = Initialised

            chkIncludeWorkedHoursOnly.Visible = True
            chkIncludeWorkedHoursOnly.Checked = Not _comodFiles.LocOpts.Roster.IncludeNonWorkedHoursInPays

            ' The current username is passed as the SiteCode argument, as RefreshHeldData does, so
            ' later rebuilds use the same value as the first one.
            RefreshHours(App.RosterHelpers.CurrentUsername, PayUse, Pays, DepartmentFilter)
        End Sub

        Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
            Me.Close()
        End Sub

        Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
            Dim oPrintData As New clPrintData
            Dim oTempData As New clPrintData
            Dim sFileRef As String
            Dim blnShowFinancials, blnShowChangesRequests As Boolean
            Dim sExtraPrintInfo As String

            ' Report options start off, with no financials, no change requests and empty file
            ' reference and extra text; the same variables are then handed on to the print form.
            sFileRef = ""
            blnShowFinancials = False
            blnShowChangesRequests = False
            sExtraPrintInfo = ""

            ' A False result ends the click without showing any print form. The form's own box
            ' state, hours/times choice and department filter are passed along with the app-wide
            ' roster date, type and filter.
            If Not RosterPrinting2.RosterPrintHelper.TryBuildRosterReport(Me, App.RosterHelpers.CurrentStaff, mRos, blnShowChangesRequests, blnShowFinancials, _
                      oPrintData, oTempData, True, App.RosterHelpers.RotationWeek2, App.RosterHelpers.RosterType, App.RosterHelpers.DepartmentFilter, _
                      chkIncludeWorkedHoursOnly.Checked, radHours.Checked, Nothing, CStr(App.RosterHelpers.RosterDate), dsDepartmentFilter, _
                      sFileRef, sExtraPrintInfo, False) Then Exit Sub

            ' The print form class depends on CaptureInProgress; both receive the same arguments,
            ' with the title "Hours" and the roster type fixed to a normal roster.
            If AppSettings.ControlHelpers.CaptureInProgress Then
                Dim oOptions As New PayrollPrinting.PrintOptionsForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, sFileRef, "Hours", sExtraPrintInfo, oPrintData, False, blnShowFinancials, _
                    Nothing, Nothing, "", Nothing, False, False, "", True, False, False, False, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER)

                ' GeneratePrintableRoster is attached only for the lifetime of the modal dialog,
                ' and each attach is paired with a detach once ShowDialog returns.
                oOptions.AddRosterChangedHandler(AddressOf RosterPrinting2.RosterPrintHelper.GeneratePrintableRoster)
                oOptions.ShowDialog(Me)
                oOptions.RemoveRosterChangedHandler(AddressOf RosterPrinting2.RosterPrintHelper.GeneratePrintableRoster)
            Else
                Dim oFR As New RosterPrinting.RosterPrintForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, sFileRef, "Hours", sExtraPrintInfo, oPrintData, False, blnShowFinancials, _
                    Nothing, Nothing, "", Nothing, False, False, "", True, False, False, False, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER)

                oFR.AddRosterChangedHandler(AddressOf RosterPrinting2.RosterPrintHelper.GeneratePrintableRoster)
                oFR.ShowDialog(Me)
                oFR.RemoveRosterChangedHandler(AddressOf RosterPrinting2.RosterPrintHelper.GeneratePrintableRoster)
            End If
        End Sub

        Private Sub frmHours_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

            ' Restores the last hours/times choice. Setting a radio raises its CheckedChanged,
            ' which rebuilds and saves only when mblnInitialised is True.
            If _comodFiles.LocOpts.Roster.LastSelectedViewtimesOnHoursTab Then
                radTimes.Checked = True
            Else
                radHours.Checked = True
            End If

            Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        End Sub

        ''' <summary>
        ''' Rebuilds the grid from pay data. Each shown staff row gives two items: a named line of
        ''' rostered minutes, and a "Totals" line of paid minutes whose Tag holds wage figures. In
        ''' hours mode, two department total lines follow.
        ''' </summary>
        Public Sub RefreshHours(ByVal SiteCode As String, ByVal mpayuse As clGroups.clPayGroup, ByVal mPays As clPays, ByVal msDepartmentFilter As List(Of String))
            chkIncludeWorkedHoursOnly.Visible = True
            chkIncludeWorkedHoursOnly.Text = "Don't Count Unworked Hours"
            ' Unlike the roster overload, this resets the box from the stored option on every
            ' rebuild. After a user toggle the handler has already saved the matching option, so
            ' this leaves the box unchanged and raises no further event.
            chkIncludeWorkedHoursOnly.Checked = Not _comodFiles.LocOpts.Roster.IncludeNonWorkedHoursInPays

            Dim ross As New clHoursRoster
            Dim roleNames As List(Of String) = Nothing
            ' roleNames stays Nothing while the box is clear, and that Nothing goes to the row and
            ' day minute lookups.
            If (chkIncludeWorkedHoursOnly.Checked) Then
                roleNames = GetRolesCountedInWorkedHours(mpayuse, True, True)
            End If

            Dim IDXLVI As Integer
            Dim iAm As Integer

            ' Clear removes the columns as well as the items, so the columns are added again on
            ' every rebuild.
            lvwSummary.Clear()

            ross.FillFromPays(SiteCode,
                                    App.RosterHelpers.CurrentStaff, mPays, msDepartmentFilter, _comodFiles.GlobalSettings.Roster.SortPrintedRoster)

            lvwSummary.Columns.Add("Staff Member", 128, HorizontalAlignment.Left)

            ' Width shared by every day and total column: the list width less 156 pixels, divided
            ' by the column count. In hours mode a fortnight has 14 days plus 2 week totals plus 1
            ' period column, so 17, and a week has 7 plus 1, so 8; times mode uses just the day
            ' count. For example, width 1000 on a weekly hours view gives 844 / 8 = 105.5, which
            ' CInt rounds to even, 106.
            iAm = CInt((lvwSummary.Width - 156) / IIf(_comodFiles.GarviDex.FortnightlyRoster, IIf(radTimes.Checked, 14, 17), IIf(radTimes.Checked, 7, 8)))
            ' Floor of 45 pixels; for example, width 400 on a fortnightly hours view gives 244 /
            ' 17 ≈ 14, which is raised to 45.
            If iAm < 45 Then
                iAm = 45
            End If
            ' Normal rosters head each day with its date counted from RosterDate; other roster
            ' types use weekday names counted from the configured starting weekday.
            For IDXLVI = 0 To 6
                If App.RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then
                    lvwSummary.Columns.Add(Format(App.RosterHelpers.RosterDate.AddDays(IDXLVI), "dd/MM/yyyy"), iAm, HorizontalAlignment.Center)
                Else
                    lvwSummary.Columns.Add(GetWeekdayNameFromIndex(IDXLVI, _comodFiles.GarviDex.StartingWeekDayIndex, True) & " Hours", iAm, HorizontalAlignment.Center)
                End If
            Next
            ' The week-total columns bracket the second week, in the same order as the cells each
            ' row adds.
            If _comodFiles.GarviDex.FortnightlyRoster Then
                If radHours.Checked Then
                    lvwSummary.Columns.Add("Week One", iAm, HorizontalAlignment.Center)
                End If
                For IDXLVI = 7 To 13
                    If App.RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then
                        lvwSummary.Columns.Add(Format(App.RosterHelpers.RosterDate.AddDays(IDXLVI), "dd/MM/yyyy"), iAm, HorizontalAlignment.Center)
                    Else
                        lvwSummary.Columns.Add(GetWeekdayNameFromIndex(IDXLVI, _comodFiles.GarviDex.StartingWeekDayIndex, True) & " Hours", iAm, HorizontalAlignment.Center)
                    End If
                Next
                If radHours.Checked Then
                    lvwSummary.Columns.Add("Week Two", iAm, HorizontalAlignment.Center)
                End If
            End If
            If radHours.Checked Then
                lvwSummary.Columns.Add("Total for Period", iAm, HorizontalAlignment.Center)
            End If

            ' Fourteen slots each (indexes 0–13), one per day of a fortnight; weekly rosters use
            ' only 0–6. adTotals gets rostered minutes, adTotalsWTotals gets paid minutes and
            ' adTotalsH gets wages.
            Dim adTotals(13) As Integer
            Dim adTotalsWTotals(13) As Integer
            Dim adTotalsH(13) As Single

            ' Counts shown rows only, so alternate shading follows the visible rows rather than
            ' the source index.
            Dim idxnn As Integer = 0

            ' iam is the same variable as iAm above, since Visual Basic names ignore case; the
            ' column width has already been applied before the variable is reused as the row
            ' index.
            For iam = 0 To ross.Rows.Count - 1
                ' A row is shown when it has any paid or rostered minutes for the role list; a row
                ' with neither adds nothing to the totals.
                If (ross.Rows(iam).PaidMinutes(roleNames) > 0) OrElse (ross.Rows(iam).MinutesRostered(roleNames) > 0) Then
                    Dim sAS As clStaff.Entry
                    ' When the staff code is not found, a new empty Entry is used, which
                    ' AddDepartmentSummaryLine reads only for the wage-visibility check.
                    Dim idx As Integer = App.RosterHelpers.CurrentStaff.IndexOf(ross.Rows(iam).StaffCode, True)
                    sAS = New clStaff.Entry
                    If idx <> -1 Then
                        sAS = App.RosterHelpers.CurrentStaff(idx)
                    End If

                    ' The same row is added twice with the same shading. The first pass adds the
                    ' named rostered line feeding adTotals; the second adds a "Totals" paid line
                    ' feeding adTotalsWTotals and, when wages are visible, adTotalsH.
                    AddDepartmentSummaryLine(sAS, ross.Rows(iam), adTotals, adTotalsH, idxnn Mod 2 = 0, roleNames, False)
                    AddDepartmentSummaryLine(sAS, ross.Rows(iam), adTotalsWTotals, adTotalsH, idxnn Mod 2 = 0, roleNames, True)

                    idxnn += 1
                End If
            Next
            'Add In The Totals Row

            'totals row 1
            If radHours.Checked Then
                ' First department line: rostered minutes per day, with a Tag of Nothing.
                AddDepartmentTotalLine("Totals", adTotals, Nothing)

                ' Wage list laid out like each row's Tag: 7 days, then for a fortnight the
                ' week-one total, 7 days and the week-two total, then the period total, giving 8
                ' or 17 entries.
                Dim adTotalsHRD As New List(Of Single)

                Dim sFirstWeekPayTotalHRD As Single = 0
                Dim sSecondWeekPayTotalHRD As Single
                Dim idxhrd As Integer

                For idxhrd = 0 To 6
                    adTotalsHRD.Add(adTotalsH(idxhrd))
                    sFirstWeekPayTotalHRD += adTotalsH(idxhrd)
                Next
                sSecondWeekPayTotalHRD = 0

                If _comodFiles.GarviDex.FortnightlyRoster Then
                    adTotalsHRD.Add(sFirstWeekPayTotalHRD)
                    For idxhrd = 7 To 13
                        adTotalsHRD.Add(adTotalsH(idxhrd))
                        sSecondWeekPayTotalHRD += adTotalsH(idxhrd)
                    Next

                    adTotalsHRD.Add(sSecondWeekPayTotalHRD)
                End If
                ' For weekly rosters the week-two total is still 0 here, so the last entry equals
                ' the week-one sum.
                adTotalsHRD.Add(sFirstWeekPayTotalHRD + sSecondWeekPayTotalHRD)

                ' Second department line: paid minutes per day under a blank heading, carrying the
                ' wage list in its Tag.
                AddDepartmentTotalLine("", adTotalsWTotals, adTotalsHRD)
            End If

            _lblDailyHoursHeading.Text = "Department " & IIf(_comodFiles.GarviDex.FortnightlyRoster, "Fortnight Wage", "Weekly Wage") & " (Excl Shift Charges)"
            ' The pay set's default member is called with the filter and role list, and its result
            ' is divided by 60 and shown to two decimals; for example, 2250 gives 37.50.
            lblDailyHours.Text = Format(mPays(msDepartmentFilter, roleNames) / 60, "0.00")

        End Sub

        ''' <summary>
        ''' Rebuilds the list from a roster, with the same column layout as the pay overload. This
        ''' is the overload that the radio, resize and check box handlers call on a form opened
        ''' with a roster.
        ''' </summary>
        Public Sub RefreshHours(ByVal mpayuse As clGroups.clPayGroup, ByVal mRoster As clRoster, ByVal msDepartmentFilter As List(Of String))
            chkIncludeWorkedHoursOnly.Visible = True
            ' This overload does not touch Checked, so the box keeps whatever Initialise or the
            ' user set.
            chkIncludeWorkedHoursOnly.Text = "Don't Count Unworked Hours"

            Dim ross As New clHoursRoster
            Dim IDXLVI As Integer
            Dim lvi As ListViewItem
            Dim iAm As Integer

            Dim roleNames As New List(Of String)
            ' The box state decides which roles count. The third argument is False here, but True
            ' in the pay and API overloads.
            roleNames = GetRolesCountedInWorkedHours(mpayuse, chkIncludeWorkedHoursOnly.Checked, False)

            lvwSummary.Clear()

            ' Blank split departments are filled in only when the filter is non-empty. The edit is
            ' made on the roster object passed in, before FillFromRoster reads it.
            If msDepartmentFilter IsNot Nothing AndAlso msDepartmentFilter.Count > 0 Then
                Call GetRowsForDepartment(mRoster)
            End If

            ' Normal rosters are filled from RosterDate; other roster types use the current time.
            ross.FillFromRoster(If(App.RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER, App.RosterHelpers.RosterDate, Now), mpayuse, App.RosterHelpers.CurrentStaff, mRoster, msDepartmentFilter,
                              _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff,
                              False, True)

            lvwSummary.Columns.Add("Staff Member", 128, HorizontalAlignment.Left)

            iAm = CInt((lvwSummary.Width - 156) / IIf(_comodFiles.GarviDex.FortnightlyRoster, IIf(radTimes.Checked, 14, 17), IIf(radTimes.Checked, 7, 8)))
            If iAm < 45 Then
                iAm = 45
            End If
            For IDXLVI = 0 To 6
                If App.RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then
                    lvwSummary.Columns.Add(Format(App.RosterHelpers.RosterDate.AddDays(IDXLVI), "dd/MM/yyyy"), iAm, HorizontalAlignment.Center)
                Else
                    lvwSummary.Columns.Add(GetWeekdayNameFromIndex(IDXLVI, _comodFiles.GarviDex.StartingWeekDayIndex, True) & " Hours", iAm, HorizontalAlignment.Center)
                End If
            Next
            If _comodFiles.GarviDex.FortnightlyRoster Then
                If radHours.Checked Then
                    lvwSummary.Columns.Add("Week One", iAm, HorizontalAlignment.Center)
                End If
                For IDXLVI = 7 To 13
                    If App.RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then
                        lvwSummary.Columns.Add(Format(App.RosterHelpers.RosterDate.AddDays(IDXLVI), "dd/MM/yyyy"), iAm, HorizontalAlignment.Center)
                    Else
                        lvwSummary.Columns.Add(GetWeekdayNameFromIndex(IDXLVI, _comodFiles.GarviDex.StartingWeekDayIndex, True) & " Hours", iAm, HorizontalAlignment.Center)
                    End If
                Next
                If radHours.Checked Then
                    lvwSummary.Columns.Add("Week Two", iAm, HorizontalAlignment.Center)
                End If
            End If
            If radHours.Checked Then
                lvwSummary.Columns.Add("Total for Period", iAm, HorizontalAlignment.Center)
            End If

            Dim adTotals(13) As Integer
            Dim sFirstWeekTotal As Integer = 0
            Dim sSecondWeekTotal As Integer = 0
            Dim idxnn As Integer = 0
            Dim lviH As ListViewItem

            For iAm = 0 To ross.Rows.Count - 1
                ' A row is shown when the box is clear and the role list has rostered minutes,
                ' when any minutes are rostered at all, or in times mode, which lists every row.
                ' For example, with the box checked in hours mode, a row whose
                ' TotalMinutesRostered is 0 is skipped.
                If (Not chkIncludeWorkedHoursOnly.Checked AndAlso ross.Rows(iAm).MinutesRostered(roleNames) > 0) _
                OrElse (ross.Rows(iAm).TotalMinutesRostered > 0 OrElse radTimes.Checked) Then
                    lvi = lvwSummary.Items.Add(_comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, ross.Rows(iAm).StaffCode, False, False, "", False))
                    ' Lets each sub-item keep its own colours: GetAMForDay colours the day cells,
                    ' and the period and week cells are green.
                    lvi.UseItemStyleForSubItems = False
                    ' During capture the text uses the new-look foreground. Even shown rows get an
                    ' alternate colour, chosen by capture state, and odd rows get the new-look
                    ' background either way.
                    If AppSettings.ControlHelpers.CaptureInProgress Then
                        lvi.ForeColor = modNewLookColours.REBRAND_FG
                    End If
                    If idxnn Mod 2 = 0 Then
                        If AppSettings.ControlHelpers.CaptureInProgress Then
                            lvi.BackColor = modNewLookColours.ALT_ROW
                        Else
                            lvi.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
                        End If
                    Else
                        lvi.BackColor = modNewLookColours.REBRAND_BG
                    End If

                    Dim sFirstweekTotalAM As Integer = 0
                    ' The period total is kept in hundredths of an hour and rounded per day. Three
                    ' 50-minute days give 83 each, so 249 shows as 2.49, while the totals row
                    ' divides summed minutes and shows 150 / 60 = 2.50.
                    Dim iPeriodHundredths As Integer = 0

                    For IDXLVI = 0 To 6
                        Dim AM As Integer = GetAMForDay(lvi, ross.Rows(iAm).Days(IDXLVI), idxnn Mod 2 = 0, roleNames)
                        adTotals(IDXLVI) += AM
                        sFirstweekTotalAM += AM
                        iPeriodHundredths += Math.Round(AM * 100 / 60, 0)
                    Next
                    ' For fortnights, sFirstweekTotalAM is written as the week-one cell, reset,
                    ' then reused for week two. sFirstWeekTotal and sSecondWeekTotal gather those
                    ' sums across rows for the totals line.
                    If _comodFiles.GarviDex.FortnightlyRoster Then
                        sFirstWeekTotal += sFirstweekTotalAM
                        If radHours.Checked Then
                            AddDurationInHoursMinutes(lvi, sFirstweekTotalAM)
                        End If
                        sFirstweekTotalAM = 0
                        For IDXLVI = 7 To 13
                            Dim am As Integer = GetAMForDay(lvi, ross.Rows(iAm).Days(IDXLVI), idxnn Mod 2 = 0, roleNames)
                            adTotals(IDXLVI) += am
                            sFirstweekTotalAM += am
                            iPeriodHundredths += Math.Round(am * 100 / 60, 0)
                        Next
                        sSecondWeekTotal += sFirstweekTotalAM
                        If radHours.Checked Then
                            AddDurationInHoursMinutes(lvi, sFirstweekTotalAM)
                        End If
                    End If
                    If radHours.Checked Then
                        Dim lvsi As ListViewItem.ListViewSubItem
                        ' A zero period shows as "-", the same way AddDurationInHoursMinutes shows
                        ' zero.
                        If iPeriodHundredths = 0 Then
                            lvsi = lvi.SubItems.Add("-")
                        Else
                            lvsi = lvi.SubItems.Add(Format(iPeriodHundredths / 100, "0.00"))
                        End If
                        lvsi.BackColor = Color.DarkSeaGreen
                        lvsi.ForeColor = Color.White
                    End If
                    idxnn += 1
                End If
            Next

            ' Totals row order: days 0–6, then for fortnights week one, days 7–13 and week two,
            ' then the grand total, matching the column order.
            If radHours.Checked Then
                lviH = lvwSummary.Items.Add("Totals")
                lviH.BackColor = Color.DarkSeaGreen
                lviH.ForeColor = Color.White
                Dim sGrandTotalTotal As Integer = 0

                For IDXLVI = 0 To 6
                    sGrandTotalTotal += adTotals(IDXLVI)
                    AddDurationInHoursMinutes(lviH, adTotals(IDXLVI))
                Next

                If _comodFiles.GarviDex.FortnightlyRoster Then
                    AddDurationInHoursMinutes(lviH, sFirstWeekTotal)
                    For IDXLVI = 7 To 13
                        sGrandTotalTotal += adTotals(IDXLVI)
                        AddDurationInHoursMinutes(lviH, adTotals(IDXLVI))
                    Next
                    AddDurationInHoursMinutes(lviH, sSecondWeekTotal)
                End If
                AddDurationInHoursMinutes(lviH, sGrandTotalTotal)
            End If

            _lblDailyHoursHeading.Text = "Department " & IIf(_comodFiles.GarviDex.FortnightlyRoster, "Fortnight Wage", "Weekly Wage") & " (Excl Shift Charges)"
            lblDailyHours.Text = Format(mRoster.MinutesRosteredForDepartment(msDepartmentFilter, roleNames) / 60, "0.00")
            ' Runs only while the label is still 9 point: it moves the label down 5 pixels,
            ' switches it to 12-point bold and hides the cost label. Later rebuilds find size 12
            ' and skip this, so the move happens once.
            If lblDailyHours.Font.Size = 9 Then
                With lblDailyHours
                    .Top += 5
                End With
                lblDailyHours.Font = New Font(lblDailyHours.Font.Name, 12, FontStyle.Bold)
                lblDailyCost.Visible = False
            End If

        End Sub

        ''' <summary>
        ''' Fills each split's blank department in place, first with the staff member's first
        ''' department and, if that is still blank, with the first configured department, which
        ''' needs that list to hold at least one entry. The day count comes from rawDays while rows
        ''' are read through Days, so both are taken to have the same length.
        ''' </summary>
        Private Sub GetRowsForDepartment(ByRef aRoster As clRoster)

            Dim Ix_Day As Integer
            Dim Ix_Row As Integer

            For Ix_Day = 0 To aRoster.rawDays.Count - 1

                For Ix_Row = 0 To aRoster.Days(Ix_Day).Rows.Count - 1

                    Dim Ix_Split As Integer

                    For Ix_Split = 0 To aRoster.Days(Ix_Day).Rows(Ix_Row).Splits.Count - 1

                        Dim CurrentRow As clRoster.clRow

                        CurrentRow = aRoster.Days(Ix_Day).Rows(Ix_Row)

                        If CurrentRow.Splits.Item(Ix_Split).Department = "" Then
                            CurrentRow.Splits.Item(Ix_Split).Department = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, CurrentRow.StaffCode)
                        End If

                        If CurrentRow.Splits.Item(Ix_Split).Department = "" Then
                            CurrentRow.Splits.Item(Ix_Split).Department = _comodFiles.Depts.Items(0).Name
                        End If

                        CurrentRow = Nothing
                    Next

                Next
            Next

        End Sub

        ''' <summary>
        ''' Builds the same layout straight from a v2.0 roster and pay group. None of this form's
        ''' handlers call it; their rebuilds go through RefreshHeldData.
        ''' </summary>
        Public Sub RefreshHoursAPIv2_0(ByVal payUse As ObsaTo.Core.PayGroup, ByVal mRoster As ObsaTo.Core.Roster, ByVal msDepartmentFilter As List(Of String), ByVal Rostertab As String)
            chkIncludeWorkedHoursOnly.Visible = True
            chkIncludeWorkedHoursOnly.Text = "Don't Count Unworked Hours"

            Dim ross As New clHoursRoster
            Dim IDXLVI As Integer
            Dim lvi As ListViewItem
            Dim iAm As Integer

            Dim roleNames As New List(Of String)
            roleNames = GetRolesCountedInWorkedHours(payUse, chkIncludeWorkedHoursOnly.Checked, True)

            lvwSummary.Clear()

            ' Fills from the session username, the v2.0 staff list, and a start date chosen as in
            ' the roster overload.
            ross.FillFromRosterAPIv2_0(Cloud.Session.modSession.Username, If(App.RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER, App.RosterHelpers.RosterDate, Now), payUse, _comodFiles.StaffAPI, mRoster, msDepartmentFilter, _
                              _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, False, True, False)


            lvwSummary.Columns.Add("Staff Member", 128, HorizontalAlignment.Left)

            iAm = CInt((lvwSummary.Width - 156) / IIf(_comodFiles.GarviDex.FortnightlyRoster, IIf(radTimes.Checked, 14, 17), IIf(radTimes.Checked, 7, 8)))
            If iAm < 45 Then
                iAm = 45
            End If
            For IDXLVI = 0 To 6
                If App.RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then
                    lvwSummary.Columns.Add(Format(App.RosterHelpers.RosterDate.AddDays(IDXLVI), "dd/MM/yyyy"), iAm, HorizontalAlignment.Center)
                Else
                    lvwSummary.Columns.Add(GetWeekdayNameFromIndex(IDXLVI, _comodFiles.GarviDex.StartingWeekDayIndex, True) & " Hours", iAm, HorizontalAlignment.Center)
                End If
            Next
            If _comodFiles.GarviDex.FortnightlyRoster Then
                If radHours.Checked Then
                    lvwSummary.Columns.Add("Week One", iAm, HorizontalAlignment.Center)
                End If
                For IDXLVI = 7 To 13
                    If App.RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then
                        lvwSummary.Columns.Add(Format(App.RosterHelpers.RosterDate.AddDays(IDXLVI), "dd/MM/yyyy"), iAm, HorizontalAlignment.Center)
                    Else
                        lvwSummary.Columns.Add(GetWeekdayNameFromIndex(IDXLVI, _comodFiles.GarviDex.StartingWeekDayIndex, True) & " Hours", iAm, HorizontalAlignment.Center)
                    End If
                Next
                If radHours.Checked Then
                    lvwSummary.Columns.Add("Week Two", iAm, HorizontalAlignment.Center)
                End If
            End If
            If radHours.Checked Then
                lvwSummary.Columns.Add("Total for Period", iAm, HorizontalAlignment.Center)
            End If

            Dim adTotals(13) As Integer
            Dim sFirstWeekTotal As Integer = 0
            Dim sSecondWeekTotal As Integer = 0
            Dim idxnn As Integer = 0
            Dim lviH As ListViewItem

            For iAm = 0 To ross.Rows.Count - 1
                ' A row is shown when the role list has rostered minutes, or in times mode. Unlike
                ' the roster overload, the box state does not widen this test.
                If (ross.Rows(iAm).MinutesRostered(roleNames) > 0) OrElse radTimes.Checked Then
                    lvi = lvwSummary.Items.Add(_comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, ross.Rows(iAm).StaffCode, False, False, "", False))
                    lvi.UseItemStyleForSubItems = False
                    ' Only even shown items get the alternate colour on the item itself;
                    ' GetAMForDay still colours the day cells.
                    If idxnn Mod 2 = 0 Then
                        lvi.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
                    End If
                    Dim sFirstweekTotalAM As Integer = 0

                    For IDXLVI = 0 To 6
                        Dim AM As Integer = GetAMForDay(lvi, ross.Rows(iAm).Days(IDXLVI), idxnn Mod 2 = 0, roleNames)
                        adTotals(IDXLVI) += AM
                        sFirstweekTotalAM += AM
                    Next
                    If _comodFiles.GarviDex.FortnightlyRoster Then
                        sFirstWeekTotal += sFirstweekTotalAM
                        If radHours.Checked Then
                            AddDurationInHoursMinutes(lvi, sFirstweekTotalAM)
                        End If
                        sFirstweekTotalAM = 0
                        For IDXLVI = 7 To 13
                            Dim am As Integer = GetAMForDay(lvi, ross.Rows(iAm).Days(IDXLVI), idxnn Mod 2 = 0, roleNames)
                            adTotals(IDXLVI) += am
                            sFirstweekTotalAM += am
                        Next
                        sSecondWeekTotal += sFirstweekTotalAM
                        If radHours.Checked Then
                            AddDurationInHoursMinutes(lvi, sFirstweekTotalAM)
                        End If
                    End If
                    If radHours.Checked Then
                        ' The period cell uses the row's rostered minutes for the role list as a
                        ' whole, not the sum of the day cells.
                        AddDurationInHoursMinutes(lvi, CInt(ross.Rows(iAm).MinutesRostered(roleNames)))
                    End If
                    idxnn += 1
                End If
            Next

            If radHours.Checked Then
                lviH = lvwSummary.Items.Add("Totals")
                lviH.BackColor = Color.DarkSeaGreen
                lviH.ForeColor = Color.White
                Dim sGrandTotalTotal As Integer = 0

                For IDXLVI = 0 To 6
                    sGrandTotalTotal += adTotals(IDXLVI)
                    AddDurationInHoursMinutes(lviH, adTotals(IDXLVI))
                Next

                If _comodFiles.GarviDex.FortnightlyRoster Then
                    AddDurationInHoursMinutes(lviH, sFirstWeekTotal)
                    For IDXLVI = 7 To 13
                        sGrandTotalTotal += adTotals(IDXLVI)
                        AddDurationInHoursMinutes(lviH, adTotals(IDXLVI))
                    Next
                    AddDurationInHoursMinutes(lviH, sSecondWeekTotal)
                End If
                AddDurationInHoursMinutes(lviH, sGrandTotalTotal)
            End If

            _lblDailyHoursHeading.Text = "Department " & If(_comodFiles.GarviDex.FortnightlyRoster, "Fortnight Wage", "Weekly Wage") & " (Excl Shift Charges)"

            Dim dMins As Single = 0

            ' With the box checked, the department minutes ignore the role list; otherwise
            ' roleNames is passed. Both calls pass the site's break settings.
            If chkIncludeWorkedHoursOnly.Checked Then
                dMins = RosterUtilsv2_0.modAPIRosterv2_0.MinutesRosteredForDepartment(mRoster, mRoster.StartDate, msDepartmentFilter,
                                                   _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes)
            Else
                dMins = RosterUtilsv2_0.modAPIRosterv2_0.MinutesRosteredForDepartment(mRoster, mRoster.StartDate, msDepartmentFilter, roleNames,
                                                   _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes)
            End If

            lblDailyHours.Text = Format(dMins / 60, "0.00")
            If lblDailyHours.Font.Size = 9 Then
                With lblDailyHours
                    .Top += 5
                End With
                lblDailyHours.Font = New Font(lblDailyHours.Font.Name, 12, FontStyle.Bold)
                lblDailyCost.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' Adds one line for a staff row. With CalcTotals False it is the named line of rostered
        ''' minutes; with True it is a "Totals" line of paid minutes that also adds day wages to
        ''' byDayHrs and stores the wage list in its Tag. Day minutes are added into ByDay, which
        ''' the caller keeps across rows.
        ''' </summary>
        Private Function AddDepartmentSummaryLine(ByVal salStaff As clStaff.Entry, ByVal mbStaff As clHoursRoster.clRow, ByRef ByDay() As Integer, ByRef byDayHrs() As Single, ByVal AlternateRow As Boolean, ByVal ms As List(Of String), ByVal CalcTotals As Boolean) As ListViewItem
            Dim lvi As ListViewItem

            If CalcTotals Then
                lvi = lvwSummary.Items.Add("Totals")
            Else
                lvi = lvwSummary.Items.Add(_comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, mbStaff.StaffCode, False, False, "", False))
            End If

            lvi.UseItemStyleForSubItems = False
            If AlternateRow Then
                lvi.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
            End If

            Dim bAbleToSeeWageCosts As Boolean = True
            ' Wages are listed only with SEE_FINANCIALS, and for staff hidden from non-admins only
            ' with SEE_ADMIN_FINANCIALS as well; otherwise zeros are listed.
            If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) AndAlso RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(salStaff) Then bAbleToSeeWageCosts = False
            If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then bAbleToSeeWageCosts = False
            ' Layout: 7 day wages, then for fortnights the week-one total, 7 day wages and the
            ' week-two total, then the period total, giving 8 entries for a week and 17 for a
            ' fortnight. It is built on every line but stored only on "Totals" lines.
            Dim lstTotalless As New List(Of Single)

            Dim lFirstweekTotalAM As Integer = 0
            Dim sFirstWeekTotal As Single = 0

            Dim MinsPerDay As Integer

            'We cannot force Total to 0 when ByDay(idxLVI) = 0 as the values are cumulative and ByDay(idxLVI) will be the total from the previous weeks
            For idxLVI = 0 To 6
                MinsPerDay = GetSummaryAMForDay(lvi, mbStaff.Days(idxLVI), AlternateRow, ms, CalcTotals)
                ByDay(idxLVI) += MinsPerDay
                lFirstweekTotalAM += MinsPerDay
                If bAbleToSeeWageCosts Then
                    ' Only the "Totals" call adds to byDayHrs, so each wage enters the department
                    ' totals once even though both calls list it.
                    If CalcTotals Then byDayHrs(idxLVI) += mbStaff.Days(idxLVI).TotalDayWage
                    lstTotalless.Add(mbStaff.Days(idxLVI).TotalDayWage)
                    sFirstWeekTotal += mbStaff.Days(idxLVI).TotalDayWage
                Else
                    lstTotalless.Add(0)
                End If
            Next

            Dim sSecondWeekTotal As Single = 0

            If _comodFiles.GarviDex.FortnightlyRoster Then
                lstTotalless.Add(sFirstWeekTotal)
                If radHours.Checked Then
                    AddDurationInHoursMinutes(lvi, lFirstweekTotalAM)
                End If
                lFirstweekTotalAM = 0
                For idxLVI = 7 To 13
                    MinsPerDay = GetSummaryAMForDay(lvi, mbStaff.Days(idxLVI), AlternateRow, ms, CalcTotals)
                    ByDay(idxLVI) += MinsPerDay
                    lFirstweekTotalAM += MinsPerDay
                    If bAbleToSeeWageCosts Then
                        If CalcTotals Then byDayHrs(idxLVI) += mbStaff.Days(idxLVI).TotalDayWage
                        sSecondWeekTotal += mbStaff.Days(idxLVI).TotalDayWage
                        lstTotalless.Add(mbStaff.Days(idxLVI).TotalDayWage)
                    Else
                        lstTotalless.Add(0)
                    End If
                Next

                lstTotalless.Add(sSecondWeekTotal)

                If radHours.Checked Then
                    AddDurationInHoursMinutes(lvi, lFirstweekTotalAM)
                End If

            End If

            lstTotalless.Add(sFirstWeekTotal + sSecondWeekTotal)
            ' The period cell comes from the row's own paid or rostered minutes for the role list,
            ' not from the day sum.
            If radHours.Checked Then
                If CalcTotals Then
                    AddDurationInHoursMinutes(lvi, CInt(mbStaff.PaidMinutes(ms)))
                Else
                    AddDurationInHoursMinutes(lvi, CInt(mbStaff.MinutesRostered(ms)))
                End If
            End If

            If CalcTotals Then
                lvi.Tag = lstTotalless

            End If

            Return lvi
        End Function

        ''' <summary>
        ''' Adds one day cell and returns its minutes. Times mode shows the day's time text and
        ''' returns 0, so the totals stay zero in that mode. Hours mode reads paid splits when
        ''' CalcPaid is True and rostered splits otherwise: no splits gives "-" and 0; otherwise the
        ''' minutes show as hours, for example 450 gives 7.50, and 0 gives "-".
        ''' </summary>
        Private Function GetSummaryAMForDay(ByVal l As ListViewItem, ByVal Day As clHoursRoster.clDay, ByVal AlternateRow As Boolean, ByVal ms As List(Of String), ByVal CalcPaid As Boolean) As Integer
            Dim lvsi As ListViewItem.ListViewSubItem
            Dim am As Integer = 0

            If radTimes.Checked Then
                lvsi = l.SubItems.Add(Day.GetTimeDetail(CalcPaid))
                If AlternateRow Then
                    lvsi.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
                End If
            Else
                Dim bNoShifts As Boolean = False

                If CalcPaid Then
                    bNoShifts = (Day.PaidSplits Is Nothing OrElse Day.PaidSplits.Count = 0)
                Else
                    bNoShifts = (Day.RosterSplits Is Nothing OrElse Day.RosterSplits.Count = 0)
                End If

                If bNoShifts Then
                    lvsi = l.SubItems.Add("-")
                    If AlternateRow Then
                        lvsi.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
                    End If
                Else
                    Dim iam As Integer = 0

                    If CalcPaid Then
                        iam = Day.PaidMinutes(ms)
                    Else
                        ' The day's default member, called with the role list, gives its rostered
                        ' minutes for those roles.
                        iam = Day(ms)
                    End If

                    If iam = 0 Then
                        lvsi = l.SubItems.Add("-")
                    Else
                        lvsi = l.SubItems.Add(Format(iam / 60, "0.00"))
                    End If
                    am = iam
                    If AlternateRow Then
                        lvsi.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
                    End If
                End If
            End If
            Return am
        End Function

        ''' <summary>
        ''' Works like GetSummaryAMForDay for rostered minutes only, with capture colours. During
        ''' capture the text uses the new-look foreground and alternate cells the new-look alternate
        ''' colour; non-alternate cells get the new-look background in every branch.
        ''' </summary>
        Private Function GetAMForDay(ByVal l As ListViewItem, ByVal Day As clHoursRoster.clDay, ByVal AlternateRow As Boolean, ByVal ms As List(Of String)) As Integer
            Dim lvsi As ListViewItem.ListViewSubItem
            Dim am As Integer = 0

            If radTimes.Checked Then
                lvsi = l.SubItems.Add(Day.GetTimeDetail(False))
                If AppSettings.ControlHelpers.CaptureInProgress Then
                    lvsi.ForeColor = modNewLookColours.REBRAND_FG
                End If
                If AlternateRow Then
                    If AppSettings.ControlHelpers.CaptureInProgress Then
                        lvsi.BackColor = modNewLookColours.ALT_ROW
                    Else
                        lvsi.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
                    End If
                Else
                    lvsi.BackColor = modNewLookColours.REBRAND_BG
                End If
            Else
                If Day.RosterSplits Is Nothing OrElse Day.RosterSplits.Count = 0 Then
                    lvsi = l.SubItems.Add("-")
                    If AppSettings.ControlHelpers.CaptureInProgress Then
                        lvsi.ForeColor = modNewLookColours.REBRAND_FG
                    End If
                    If AlternateRow Then
                        If AppSettings.ControlHelpers.CaptureInProgress Then
                            lvsi.BackColor = modNewLookColours.ALT_ROW
                        Else
                            lvsi.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
                        End If
                    Else
                        lvsi.BackColor = modNewLookColours.REBRAND_BG
                    End If
                Else
                    Dim iam As Integer = 0

                    ' With the box checked, the day's full rostered minutes are used, ignoring the
                    ' role list; otherwise only the listed roles count.
                    If chkIncludeWorkedHoursOnly.Checked Then
                        iam = Day.TotalRosteredMinutes
                    Else
                        iam = Day(ms)
                    End If

                    If iam = 0 Then
                        lvsi = l.SubItems.Add("-")
                    Else
                        lvsi = l.SubItems.Add(Format(iam / 60, "0.00"))
                    End If
                    am = iam
                    If AppSettings.ControlHelpers.CaptureInProgress Then
                        lvsi.ForeColor = modNewLookColours.REBRAND_FG
                    End If
                    If AlternateRow Then
                        If AppSettings.ControlHelpers.CaptureInProgress Then
                            lvsi.BackColor = modNewLookColours.ALT_ROW
                        Else
                            lvsi.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
                        End If
                    Else
                        lvsi.BackColor = modNewLookColours.REBRAND_BG
                    End If
                End If
            End If
            Return am
        End Function

        ''' <summary>
        ''' Adds a green total cell showing decimal hours, not hours and minutes: 90 gives 1.50 and
        ''' 45 gives 0.75, while 0 shows "-".
        ''' </summary>
        Private Sub AddDurationInHoursMinutes(ByVal l As ListViewItem, ByVal dur_in_minutes As Integer)
            Dim lvsi As ListViewItem.ListViewSubItem

            If dur_in_minutes = 0 Then
                lvsi = l.SubItems.Add("-")
            Else
                lvsi = l.SubItems.Add(Format(dur_in_minutes / 60, "0.00"))
            End If
            lvsi.BackColor = Color.DarkSeaGreen
            lvsi.ForeColor = Color.White
        End Sub

        ''' <summary>
        ''' Adds a green totals line from a 14-slot minute array: 7 day cells, then for fortnights
        ''' the week-one total, 7 day cells and the week-two total, then the period total. The list
        ''' given becomes the item's Tag.
        ''' </summary>
        Private Sub AddDepartmentTotalLine(ByVal Heading As String, _
                                    ByVal adGrp() As Integer, ByVal lstTags As List(Of Single))
            Dim idx As Integer
            Dim lvi As ListViewItem

            lvi = lvwSummary.Items.Add(Heading)
            lvi.Tag = lstTags
            lvi.BackColor = Color.DarkSeaGreen
            lvi.ForeColor = Color.White

            Dim firstweek As Integer = 0
            Dim secondweek As Integer = 0

            For idx = 0 To 6
                firstweek += adGrp(idx)
                AddDurationInHoursMinutes(lvi, adGrp(idx))
            Next

            If _comodFiles.GarviDex.FortnightlyRoster Then
                AddDurationInHoursMinutes(lvi, firstweek)
                For idx = 7 To 13
                    secondweek += adGrp(idx)
                    AddDurationInHoursMinutes(lvi, adGrp(idx))
                Next
                AddDurationInHoursMinutes(lvi, secondweek)
            End If
            ' For weekly rosters secondweek stays 0, so the period cell equals the week's sum.
            AddDurationInHoursMinutes(lvi, firstweek + secondweek)
        End Sub

        ''' <summary>
        ''' Rebuilds the list from what the form was opened with: its pay data, else its roster.
        ''' </summary>
        Private Sub RefreshHeldData()
            If maPays IsNot Nothing Then RefreshHours(App.RosterHelpers.CurrentUsername, mPGp, maPays, dsDepartmentFilter) Else RefreshHours(mPGp, mRos, dsDepartmentFilter)
        End Sub

        ''' <summary>
        ''' Both radios raise CheckedChanged on a switch; only the one that becomes checked acts, so
        ''' each switch rebuilds once.
        ''' </summary>
        Private Sub radHours_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radHours.CheckedChanged
            If mblnInitialised Then
                If radHours.Checked Then
                    RefreshHeldData()
                    ' The options are read back before one flag is changed and written, so the
                    ' write carries the stored values with just this flag changed.
                    _comodSerialise.ReadLocOpts(Me, "", "")
                    _comodFiles.LocOpts.Roster.LastSelectedViewtimesOnHoursTab = False
                    _comodSerialise.WriteLocOpts(Me)
                End If
            End If
        End Sub

        Private Sub radTimes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radTimes.CheckedChanged
            If mblnInitialised Then
                If radTimes.Checked Then
                    RefreshHeldData()
                    _comodSerialise.ReadLocOpts(Me, "", "")
                    _comodFiles.LocOpts.Roster.LastSelectedViewtimesOnHoursTab = True
                    _comodSerialise.WriteLocOpts(Me)
                End If
            End If
        End Sub

#Region "Window Resize"
        ''' <summary>
        ''' Only maximising rebuilds here, because WinForms does not raise ResizeEnd for maximise;
        ''' dragged resizes rebuild once in ResizeEnd. A rebuild recomputes the column widths from
        ''' the list's new width.
        ''' </summary>
        Private Sub frmHours_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
            Select Case True
                Case mblnInitialised = False
                    Exit Sub
                Case Me.WindowState <> FormWindowState.Maximized
                    Exit Sub

                Case Else
                    RefreshHeldData()

            End Select

        End Sub

        ''' <summary>
        ''' WinForms also raises ResizeEnd after a plain move, so moving the form rebuilds the grid
        ''' too.
        ''' </summary>
        Private Sub frmHours_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
            Select Case True
                Case mblnInitialised = False
                Case Else
                    RefreshHeldData()
            End Select
        End Sub

#End Region

#Region "Include Hours Not Worked"
        Private Sub chkIncludeWorkedHoursOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeWorkedHoursOnly.CheckedChanged
            Select Case True
                Case mblnInitialised = False
                Case Else
                    _comodSerialise.ReadLocOpts(Me, "", "")
                    ' The box means the opposite of the stored option: checking it stores
                    ' IncludeNonWorkedHoursInPays as False.
                    _comodFiles.LocOpts.Roster.IncludeNonWorkedHoursInPays = Not chkIncludeWorkedHoursOnly.Checked
                    _comodSerialise.WriteLocOpts(Me)

                    ' The rebuild comes after the save, so the pay overload's reset of the box
                    ' from the option finds the two already equal.
                    RefreshHeldData()

            End Select
        End Sub

        ''' <summary>
        ''' Places this form and the main window side by side at the top of the primary screen's
        ''' working area. Pressing again while this form sits right of the main window swaps the
        ''' two.
        ''' </summary>
        Private Sub btnDock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDock.Click
            ' Maximised windows are restored first, so the new sizes and locations apply to the
            ' visible windows.
            If frmMain.WindowState = FormWindowState.Maximized Then
                frmMain.WindowState = FormWindowState.Normal
            End If

            If Me.WindowState = FormWindowState.Maximized Then
                Me.WindowState = FormWindowState.Normal
            End If

            If Me.Left = frmMain.Right Then
                Me.Location = New Point(0, 0)
                frmMain.Location = New Point(Me.Right, 0)
            Else
                ' For example, a working width of 1920 gives the main window 960 and this form
                ' 960; 960 + 960 fits, so this form goes to x 960. With a width of 1919,
                ' CInt(959.5) rounds to even, 960, leaving 959 for this form. This form also takes
                ' the main window's height.
                frmMain.Location = New Point(0, 0)
                frmMain.Width = CInt(Screen.PrimaryScreen.WorkingArea.Width / 2)

                Me.Width = Screen.PrimaryScreen.WorkingArea.Width - frmMain.Width
                Me.Height = frmMain.Height

                If frmMain.Width + Me.Width <= Screen.PrimaryScreen.WorkingArea.Width Then
                    Me.Location = New Point(frmMain.Right, 0)
                Else
                    ' When the widths do not fit, this form is centred horizontally and keeps its
                    ' current Y.
                    Me.Location = New Point(CInt(Screen.PrimaryScreen.WorkingArea.Width / 2 - Me.Width / 2), Me.Location.Y)
                End If
            End If
        End Sub

#End Region


    

        ''' <summary>
        ''' The application's main window, the first form it opened (the roster form, or the
        ''' new-look main form).
        ''' </summary>
        Private ReadOnly Property frmMain As Form
            Get
                ' With no open forms this form is returned, so the property never yields Nothing;
                ' otherwise it is the first open form, which can be this form itself.
                If Application.OpenForms.Count = 0 Then Return Me
                Return Application.OpenForms(0)
            End Get
        End Property
End Class
End Namespace
