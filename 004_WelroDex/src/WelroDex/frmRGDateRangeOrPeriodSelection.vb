' Lets the user pick a report date range in one of two ways: by checking listed periods, or by
' setting start and end date pickers. LoadPeriods builds the period list for the year in cmbYear
' from each site's timesheet or roster dates, turning each date into a 7- or 14-day span label.
' Checking a period arms Timer1, whose tick copies the combined span into the pickers. Editing a
' picker by hand clears the checked periods and snaps the date to week or month bounds. Several
' steps detach an event handler while they change a control, so that the change does not re-enter
' that handler.
Option Strict Off
Imports CompilerShims
Imports Helpers2

Namespace WelroDex
Public Class frmRGDateRangeOrPeriodSelection
    Private m_Utils As New ebutils
    ''' <summary>
    ''' Selects which site date query LoadPeriods runs. The default is Roster.
    ''' </summary>
    Private m_PeriodSource As ePeriodSource = ePeriodSource.Roster
    Private m_SiteList As SortedList(Of String, clGarviDexSettings)
    Private m_ShowPeriodSel As Boolean = True
    Private m_ShowDateSel As Boolean = True
    ''' <summary>
    ''' When True, checking one period unchecks all the others, and LoadPeriods hides the select-all
    ''' box.
    ''' </summary>
    Private m_SinglePeriodSelect As Boolean = True
    ''' <summary>
    ''' Sets how hand edits to the pickers are snapped: Day leaves them as typed, while Week and
    ''' Month move them through m_Utils.
    ''' </summary>
    Private m_DatePeriodType As ePeriodType = ePeriodType.Day
    ''' <summary>
    ''' Used by LoadPeriods only for the Timesheet source; the Submitted source always passes True
    ''' instead.
    ''' </summary>
    Private m_IncludeSub As Boolean = False

    Public Enum ePeriodSource
        Roster
        Submitted
        Timesheet
        ClockTimes
    End Enum

    Public Enum ePeriodType
        Day
        Week
        Month
    End Enum

    ''' <summary>
    ''' The title and help of the report step that holds this selection (the texts the reports
    ''' give their period step).
    ''' </summary>
    Public Shared ReadOnly Property ReportTitle As String
        Get
            ' The text is looked up by number from the string table and converted with CStr.
            Return CStr(StringTable.StringTable.GetMessageText(548742))
        End Get
    End Property

    Public Shared ReadOnly Property ReportInstructions As String
        Get
            Return CStr(StringTable.StringTable.GetMessageText(553418))
        End Get
    End Property

    Public Property SiteList() As SortedList(Of String, clGarviDexSettings)
        Get
            Return m_SiteList
        End Get
        Set(ByVal value As SortedList(Of String, clGarviDexSettings))
            m_SiteList = value
        End Set
    End Property

    Public Property ShowPeriodSel() As Boolean
        Get
            Return m_ShowPeriodSel
        End Get
        Set(ByVal value As Boolean)
            m_ShowPeriodSel = value
            ' Hiding the period panel clears its checks so an unseen period no longer drives the
            ' dates; showing it reloads the list under a modal progress dialog that runs
            ' LoadPeriods.
            SplitContainer1.Panel1Collapsed = Not value
            If SplitContainer1.Panel1Collapsed Then
                ClearCheckedPeriods()
            Else
                Dim prgdlg As Form = New ProgressDlg("Loading Periods", AddressOf Me.LoadPeriods, True)
                SkinModule.SkinFormAndFitScreen(prgdlg, True)
                prgdlg.ShowDialog()
            End If
        End Set
    End Property

    Public Property DatePeriodType() As ePeriodType
        Get
            Return m_DatePeriodType
        End Get
        Set(ByVal value As ePeriodType)
            m_DatePeriodType = value

            ' The tooltips are set only for Week and Month, with the type name appended to the
            ' text; Day clears them.
            If value <> ePeriodType.Day Then
                ToolTip1.SetToolTip(Me.dtpStart, "Select date you wish the week to start from" & value.ToString)
            Else
                ToolTip1.SetToolTip(Me.dtpStart, "")
            End If

            If value = ePeriodType.Day Then
                ToolTip1.SetToolTip(Me.dtpEnd, "")
            Else
                ToolTip1.SetToolTip(Me.dtpEnd, "Select Date Range you wish the to report from-to date " & value.ToString)
            End If

        End Set
    End Property

    Public Property ShowDateSel() As Boolean
        Get
            Return m_ShowDateSel
        End Get
        Set(ByVal value As Boolean)
            m_ShowDateSel = value
            ' Collapsing Panel2 hides the date pickers.
            SplitContainer1.Panel2Collapsed = Not value
        End Set
    End Property

    Public Property SinglePeriodSelect() As Boolean
        Get
            Return m_SinglePeriodSelect
        End Get
        Set(ByVal value As Boolean)
            ' Only later ItemCheck events follow the new value; items that are already checked are
            ' left as they are.
            m_SinglePeriodSelect = value
        End Set
    End Property

    ''' <summary>
    ''' Where the periods come from, as PeriodSource(SkipLoad): form(False) = source.
    ''' </summary>
    Default Public Property Item(ByVal SkipLoad As Boolean) As ePeriodSource
        Get
            ' Forwards to PeriodSource, so frm(False) = x stores the source and reloads the list,
            ' while frm(True) = x only stores it.
            Return PeriodSource(SkipLoad)
        End Get
        Set(ByVal value As ePeriodSource)
            PeriodSource(SkipLoad) = value
        End Set
    End Property

    Public Property PeriodSource(Optional ByVal SkipLoad As Boolean = False) As ePeriodSource
        Get
            Return m_PeriodSource
        End Get
        Set(ByVal value As ePeriodSource)
            m_PeriodSource = value
            ' SkipLoad lets a caller set the source without loading, for example before the year
            ' list has been filled.
            If Not SkipLoad Then LoadPeriods()
        End Set
    End Property

    Public Property IncludeSub() As Boolean
        Get
            Return m_IncludeSub
        End Get
        Set(ByVal value As Boolean)
            m_IncludeSub = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Stores the settings without loading anything; the first load happens in the Shown handler.
    ''' </summary>
    Public Sub New(ByVal ShowPeriodsBasedon As ePeriodSource, ByVal SiteList As SortedList(Of String, clGarviDexSettings), Optional ByVal bolIncludeSub As Boolean = False)

        ' This call is required by the designer.
        InitializeComponent()

        m_PeriodSource = ShowPeriodsBasedon
        m_SiteList = SiteList
        m_IncludeSub = bolIncludeSub

    End Sub

    Public Sub LoadYears()

        ' The handler is detached while the list is cleared, filled and selected, so these changes
        ' do not each call LoadPeriods; it is re-attached at the end.
        RemoveHandler cmbYear.SelectedIndexChanged, AddressOf cmbYear_SelectedIndexChanged
        With cmbYear.Items
            .Clear()

            Dim years As Integer
            ' Example: in 2024 the list runs from 2025 down to 2014, which is twelve entries,
            ' newest first.
            Dim yeare As Integer = Now.Year + 1
            ' get 10 years back from current year
            years = Now.Year - 10

            For year As Integer = yeare To years Step -1
                .Add(year.ToString)
            Next
        End With

        ' If selecting the current year throws, the first item (next year) is selected instead.
        Try
            cmbYear.SelectedItem = Now.Year.ToString()
        Catch ex As Exception
            cmbYear.SelectedIndex = 0
        End Try
        AddHandler cmbYear.SelectedIndexChanged, AddressOf cmbYear_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Loads the period list for the one site chosen (the list is shown and filled), or, with no
    ''' single site, collapses it and clears its checked periods.
    ''' </summary>
    Public Sub LoadPeriods(ByVal ForOneSite As Boolean)
        ShowPeriodSel = ForOneSite
    End Sub

    ''' <summary>
    ''' Rebuilds the period list for the chosen year across every site in SiteList, merging
    ''' identical labels. The parent report form is disabled during the load; if the parent is not a
    ''' frmRGBaseReport, the cast error is ignored.
    ''' </summary>
    Public Sub LoadPeriods()
        Dim oldcursor As Cursor
        Dim Periods As List(Of String)
        Dim Dates As List(Of String)
        Dim stSiteName As String
        Dim Year As String
        Dim Filter As String
        Dim Site As clGarviDexSettings
        Dim _locgarvidex As clGarviDexSettings
        Dim afSiteFilesAcc As clsSiteFiles
        Dim tmpAccess As clAccess
        Dim WeekEnd As Integer
        Dim TempPeriod As String
        Dim stUsername As String

        stUsername = Cloud.Session.modSession.Username

        oldcursor = Me.Cursor

        chkSelectall.Visible = Not m_SinglePeriodSelect

        If ShowPeriodSel Then
            Try
                CType(Me.ParentForm, frmRGBaseReport).EnableMe(False)
            Catch ex As Exception
            End Try

            Periods = New List(Of String)

            Using dc As New DelayCursor(Me)
                chkPeriod.Enabled = False

                If ShowPeriodSel Then
                    If SiteList IsNot Nothing Then
                        If SiteList.Count <> 0 Then
                            ' These clones are made once and reused by GetSiteFiles for every site
                            ' in the loop.
                            _locgarvidex = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
                            tmpAccess = _comodMain.Clone(_comodFiles.Access)

                            ' An empty year box, as before LoadYears has run, falls back to the
                            ' current year; Filter is 1 January of that year and is passed as the
                            ' first date argument of each query.
                            If cmbYear.Text = "" Then Year = Now.Year.ToString Else Year = cmbYear.Text
                            Filter = New DateTime(CInt(Year), 1, 1).ToString()

                            For Each stSiteName In SiteList.Keys
                                afSiteFilesAcc = RosterHelpers.GetSiteFiles(Me.ParentForm, stSiteName, _locgarvidex, tmpAccess)

                                ' A site whose account fails to load adds no periods, but
                                ' UnlockForm still runs for it.
                                Dim bolLoaded As Boolean = RosterHelpers.TryLoadAccount(stSiteName)
                                Site = SiteList(stSiteName)
                                If bolLoaded Then
                                    ' Timesheet passes m_IncludeSub, Submitted forces True,
                                    ' ClockTimes passes Now as the second date, and Roster (the
                                    ' default) passes 1 Jan 1900.
                                    If m_PeriodSource = ePeriodSource.Timesheet Then
                                        Dates = afSiteFilesAcc.Site_TimeSheetDates(CDate(Filter), New DateTime(1900, 1, 1), m_IncludeSub)
                                    ElseIf m_PeriodSource = ePeriodSource.Submitted Then
                                        Dates = afSiteFilesAcc.Site_TimeSheetDates(CDate(Filter), New DateTime(1900, 1, 1), True)
                                    ElseIf m_PeriodSource = ePeriodSource.ClockTimes Then
                                        Dates = afSiteFilesAcc.Site_RosterDates(Me, CDate(Filter), Now)
                                    Else
                                        Dates = afSiteFilesAcc.Site_RosterDates(Me, CDate(Filter), New DateTime(1900, 1, 1))
                                    End If

                                    ' Sorts newest first so the latest periods head the list;
                                    ' every string must parse with CDate.
                                    Dates.Sort(Function(d1, d2) CDate(d2).CompareTo(CDate(d1)))

                                    If Dates.Count > 0 Then
                                        For Each day As String In Dates
                                            ' Dates outside the selected year are dropped.
                                            If CDate(day).Year.ToString = Year Then
                                                ' Example: 03 Jun 2024 on a weekly site gives 6, so
                                                ' "03 Jun 2024 - 09 Jun 2024"; on a fortnightly site
                                                ' it gives 13, so "03 Jun 2024 - 16 Jun 2024". Sites
                                                ' with different settings can therefore add two
                                                ' labels for the same start date.
                                                WeekEnd = If(Site.FortnightlyTimesheet, 14, 7)
                                                WeekEnd -= 1

                                                TempPeriod = Format(CDate(day), "dd MMM yyyy") & " - " & Format(CDate(day).AddDays(WeekEnd), "dd MMM yyyy")

                                                ' A label repeated by another site is added once, in
                                                ' first-seen order.
                                                If Not Periods.Contains(TempPeriod) Then
                                                    Periods.Add(TempPeriod)
                                                End If
                                            End If
                                        Next
                                    End If
                                End If

                                RosterHelpers.UnlockForm(Nothing, stUsername, True, False)
                            Next stSiteName

                            ' The items are replaced only when SiteList has entries; otherwise the
                            ' old items stay and chkPeriod stays disabled from the step above.
                            chkPeriod.Items.Clear()
                            For Each stPeriod As String In Periods
                                chkPeriod.Items.Add(stPeriod, False)
                            Next
                            chkPeriod.Enabled = True
                        End If
                    End If
                End If
            End Using
        Else
            ' With the period panel hidden, the week-ends label is cleared.
            lblWeekEnds.Text = ""
        End If

        Try
            CType(Me.ParentForm, frmRGBaseReport).EnableMe(True)
        Catch ex As Exception
        End Try

        Me.Cursor = oldcursor
    End Sub

    ''' <summary>
    ''' Changing the year rebuilds the period list for the new year.
    ''' </summary>
    Private Sub cmbYear_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbYear.SelectedIndexChanged
        LoadPeriods()
    End Sub
#Region "Date Calculation Routines"
    ''' <summary>
    ''' On equal dates, minDate and maxDate both return the first argument.
    ''' </summary>
    Public Function minDate(ByVal D1 As Date, ByVal d2 As Date) As Date
        If D1 <= d2 Then
            minDate = D1
        Else
            minDate = d2
        End If
    End Function
    Public Function maxDate(ByVal D1 As Date, ByVal d2 As Date) As Date
        If D1 >= d2 Then
            maxDate = D1
        Else
            maxDate = d2
        End If
    End Function
#End Region

    ''' <summary>
    ''' The years are filled before the load so LoadPeriods reads a real year; the VisibleChanged
    ''' handler is attached last, so showing the form does not clear any checks.
    ''' </summary>
    Private Sub frmRGDateRangeOrPeriodSelection_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        LoadYears()
        LoadPeriods()
        AddHandler SplitContainer1.Panel1.VisibleChanged, AddressOf SplitContainer1_Panel1_VisibleChanged
    End Sub

    Private Sub chkSelectall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectall.CheckedChanged
        ' Each SetItemChecked call raises chkPeriod_ItemCheck, which re-arms Timer1.
        For ctr As Integer = 0 To chkPeriod.Items.Count - 1
            chkPeriod.SetItemChecked(ctr, chkSelectall.Checked)
        Next
    End Sub

    Private Sub chkPeriod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPeriod.Click

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the new state is applied, so reading the checked items is left to
    ''' Timer1's tick, which sees the updated CheckedItems.
    ''' </summary>
    Private Sub chkPeriod_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkPeriod.ItemCheck
        If SinglePeriodSelect Then
            ' Detached so the SetItemChecked calls below do not re-enter this handler for each
            ' item.
            RemoveHandler chkPeriod.ItemCheck, AddressOf chkPeriod_ItemCheck
            For ctr As Integer = 0 To chkPeriod.Items.Count - 1
                If e.Index <> ctr Then
                    chkPeriod.SetItemChecked(ctr, False)
                End If
            Next
            AddHandler chkPeriod.ItemCheck, AddressOf chkPeriod_ItemCheck
        End If

        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Works out one range covering every checked period: the earliest start and the latest end.
    ''' Example: "03 Jun 2024 - 09 Jun 2024" and "17 Jun 2024 - 23 Jun 2024" give 03 Jun to 23 Jun
    ''' 2024.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim Startdate As Date
        Dim Enddate As Date
        Dim IsDate As Boolean
        Dim startrange As String
        Dim endrange As String

        ' One-shot: the timer stops itself so each burst of checks is handled once.
        Timer1.Enabled = False

        IsDate = False
        ' These seeds lie outside any real period, so the first checked item replaces both.
        Startdate = Now.AddYears(200)
        Enddate = New Date(1900, 1, 1)

        For ctr As Integer = 0 To chkPeriod.CheckedItems.Count - 1
            Dim item As Object = chkPeriod.CheckedItems(ctr)
            ' Splitting on "-" works because "dd MMM yyyy" labels contain no hyphen, so parts 0
            ' and 1 are the two ends.
            startrange = Split(CStr(item), "-")(0).Trim
            endrange = Split(CStr(item), "-")(1).Trim
            Startdate = Me.minDate(Startdate, CDate(startrange))
            Enddate = Me.maxDate(Enddate, CDate(endrange))
            IsDate = True
        Next

        ' With nothing checked, the pickers keep their values.
        If IsDate Then
            ' Detached so setting the pickers here neither clears the checks nor snaps the dates.
            RemoveHandler dtpStart.ValueChanged, AddressOf dtpStart_ValueChanged
            RemoveHandler dtpEnd.ValueChanged, AddressOf dtpend_ValueChanged

            dtpStart.Value = Startdate
            dtpEnd.Value = Enddate

            lblWeekEnds.Text = "Week Ends" & Format(Enddate, "")

            AddHandler dtpStart.ValueChanged, AddressOf dtpStart_ValueChanged
            AddHandler dtpEnd.ValueChanged, AddressOf dtpend_ValueChanged
        End If

        If SplitContainer1.Panel1Collapsed Then
            lblWeekEnds.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Detaches ItemCheck so clearing neither re-runs the single-select loop nor starts Timer1.
    ''' </summary>
    Public Sub ClearCheckedPeriods()
        RemoveHandler chkPeriod.ItemCheck, AddressOf chkPeriod_ItemCheck

        For ctr As Integer = 0 To chkPeriod.Items.Count - 1
            chkPeriod.SetItemChecked(ctr, False)
        Next

        AddHandler chkPeriod.ItemCheck, AddressOf chkPeriod_ItemCheck
    End Sub

    ''' <summary>
    ''' A hand change to the end date clears the checked periods so the list and the pickers cannot
    ''' disagree, then snaps the value by m_DatePeriodType. The handler is detached while the
    ''' snapped value is written back.
    ''' </summary>
    Private Sub dtpend_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpEnd.ValueChanged
        Dim QuickfixDatePeriod As Date
        Me.ClearCheckedPeriods()
        RemoveHandler dtpEnd.ValueChanged, AddressOf dtpend_ValueChanged
        Select Case m_DatePeriodType
            Case ePeriodType.Day
            Case ePeriodType.Week
                QuickfixDatePeriod = m_Utils.EOWDate(Me.dtpEnd.Value)
                dtpEnd.Value = QuickfixDatePeriod
            Case ePeriodType.Month
                QuickfixDatePeriod = m_Utils.EOMDate(Me.dtpEnd.Value)
                dtpEnd.Value = QuickfixDatePeriod
        End Select
        AddHandler dtpEnd.ValueChanged, AddressOf dtpend_ValueChanged
    End Sub

    Private Sub dtpStart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpStart.ValueChanged
        Dim QuickfixDatePeriod As Date
        Me.ClearCheckedPeriods()
        RemoveHandler dtpStart.ValueChanged, AddressOf dtpStart_ValueChanged
        Select Case m_DatePeriodType
            Case ePeriodType.Day
            Case ePeriodType.Week
                ' For Week, the start becomes six days before the date returned by
                ' m_Utils.EOWDate.
                QuickfixDatePeriod = m_Utils.EOWDate(Me.dtpStart.Value)
                QuickfixDatePeriod = QuickfixDatePeriod.AddDays(-6)
                dtpStart.Value = QuickfixDatePeriod
            Case ePeriodType.Month
                ' For Month, the start becomes the day after m_Utils.EOMDate applied to the date
                ' one month earlier.
                QuickfixDatePeriod = m_Utils.EOMDate(Me.dtpStart.Value.AddMonths(-1))
                QuickfixDatePeriod = QuickfixDatePeriod.AddDays(1)
                dtpStart.Value = QuickfixDatePeriod
        End Select
        AddHandler dtpStart.ValueChanged, AddressOf dtpStart_ValueChanged
    End Sub

    Private Sub SplitContainer1_Panel1_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' When the period panel is collapsed, its checks are cleared.
        If sender Is SplitContainer1.Panel1 Then
            If SplitContainer1.Panel1Collapsed Then
                Call ClearCheckedPeriods()
            End If
        End If
    End Sub
End Class


End Namespace
