' Builds the per-site, per-day sales and wages table behind the sales-and-wages graphs, and keeps
' the report title in step with the chosen date range. BuildWagesTable walks each selected site
' and each day in the range. For each day it sums timesheet sales and wages, then lets positive
' rostered override sales replace the timesheet sales. TitleValuesChanged appends the formatted
' start and end dates to the base report name. OnTabsPaint re-cycles the chart tabs so they resize
' when the tab control paints.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmRGSalesAndWagesGraphs
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Returns one row per site per day, from StartDate to EndDate inclusive, in the columns that
    ''' BuildGraphColumns creates. GroupByDay chooses which column set is filled: the actual columns
    ''' "Sales", "Wages" and "Wages %", or the "Forcast" columns.
    ''' </summary>
    Private Function BuildWagesTable(ByVal StartDate As Date, ByVal EndDate As Date, ByVal GroupByDay As Boolean) As DataTable
        Dim dtSalesAndWages As DataTable
        Dim I2 As Integer
        Dim SiteName As String
        Dim SiteData As clsSiteFiles
        Dim SiteSettings As GarviDexSettings
        Dim GlobalSettings As clGlobalSettings
        Dim SpreadOn As Single
        Dim Rosters As List(Of Roster)
        Dim Roster As Roster
        Dim Sheets As List(Of Timesheet)
        Dim Sheet As Timesheet
        Dim StaffList As StaffList
        Dim CustomisedAward As CustomisedAward
        Dim SheetAward As CustomisedAward
        Dim RunSpan As TimeSpan
        Dim RunThrough As Integer
        Dim I As Integer
        Dim RunningDate As Date
        Dim YearLaterDate As Date
        Dim DisplayDate As String
        Dim NewRowForWages As DataRow
        Dim ActualSales As Single
        Dim SpreadAmountPerDay As Single
        Dim NumberOfWagesDays As Integer
        Dim WagesForTheDay As Single
        Dim BudgetedSales As Single
        Dim Y As Integer
        Dim Departs As List(Of String)
        Dim NotWorkedDeparts As List(Of String)
        Dim RosterRun As Integer
        Dim PayGroup As PayGroup
        Dim Z As Integer
        Dim SheetDeptName As String
        Dim RosterDeptName As String
        Dim HeightOfScaleDay As Single
        Dim VarianceFromLastDay As Integer
        Dim SiteCurrentScoreCount As Integer

        dtSalesAndWages = BuildGraphColumns(GroupByDay)

        ' Sites are read by position from the keys of the selected-sites dictionary, so every site
        ' gets its own full run of dated rows.
        For SiteCurrentScoreCount = 0 To _siteSelection.SelectedSitesList(False).Count - 1
            SiteName = _siteSelection.SelectedSitesList(False).Keys(SiteCurrentScoreCount)
            SiteData = New clsSiteFiles(SiteName, GarviDex, Access, Nothing)
            SiteSettings = SiteData.Site_GarviDex
            GlobalSettings = SiteData.Site_GlobalSettings_V1
            SpreadAmountPerDay = 0
            ' Spreads the fixed roster amount evenly over 14 days for fortnightly rosters and 7
            ' days otherwise. When the amount is zero, the per-day share stays 0.
            If GlobalSettings.Roster.SpreadAmountAcrossBudgets <> 0 Then
                SpreadAmountPerDay = GlobalSettings.Roster.SpreadAmountAcrossBudgets / If(SiteSettings.FortnightlyRoster, 14, 7)
            End If

            ' Gives the last day whatever is left after 13 or 6 even shares, so the days add up to
            ' the whole amount despite Single rounding. For example, 700 on a weekly roster gives
            ' 100 per day, and 700 - 600 leaves 100 for the last day.
            HeightOfScaleDay = GlobalSettings.Roster.SpreadAmountAcrossBudgets - (SpreadAmountPerDay * If(SiteSettings.FortnightlyRoster, 13, 6))

            Rosters = SiteData.Site_ListOfRosters(Nothing, StartDate, EndDate)
            Sheets = SiteData.Site_ListOfTimeSheets(Nothing, StartDate, EndDate, False, False, True)
            StaffList = SiteData.Site_StaffList
            CustomisedAward = SiteData.Site_CustomisedAward(Me)
            RunSpan = EndDate.Subtract(StartDate)
            ' TimeSpan.Days counts whole days, and the loop runs from 0 to that count. A range
            ' from the 1st to the 7th gives 6 and therefore 7 rows.
            RunThrough = RunSpan.Days

            For I = 0 To RunThrough
                ' Resets the daily share for each day. Once a timesheet's end day switches
                ' SpreadOn to the remainder, later sheets on that same day also use the remainder.
                SpreadOn = SpreadAmountPerDay
                RunningDate = StartDate.AddDays(I)
                NewRowForWages = dtSalesAndWages.NewRow
                ' The row is added to the table before its cells are set. It stays in the table
                ' even if no timesheet or roster covers the day, with zero sales and wages.
                dtSalesAndWages.Rows.Add(NewRowForWages)
                NewRowForWages(StringTable.StringTable.GetMessageText(43298)) = SiteName
                NewRowForWages(StringTable.StringTable.GetMessageText(46654)) = SiteData.SiteName()
                DisplayDate = RunningDate.ToString(StringTable.StringTable.GetMessageText(12760))
                If GroupByDay Then
                    ' In day-grouped mode, the label shows the date one year after the day that
                    ' the data comes from.
                    YearLaterDate = RunningDate.AddYears(1)
                    DisplayDate = YearLaterDate.ToString(StringTable.StringTable.GetMessageText(12760))
                End If
                NewRowForWages(StringTable.StringTable.GetMessageText(581380)) = DisplayDate
                WagesForTheDay = 0
                ActualSales = 0

                ' Only timesheets that hold an entry for the running day contribute. Sales from
                ' all departments and wages from every matching sheet accumulate into the day's
                ' totals.
                For I2 = 0 To Sheets.Count - 1
                    Sheet = Sheets(I2)
                    SheetAward = UseCustomisedAwardFromTimesheetOrServer(Sheet, CustomisedAward)
                    If Sheet.Days.Items.ContainsKey(RunningDate) Then
                        Departs = New List(Of String)
                        NotWorkedDeparts = New List(Of String)
                        PayGroup = Sheet.PayGroups
                        For RosterRun = 0 To PayGroup.Roles.Count - 1
                            If PayGroup.Roles(RosterRun).IsWorked Then
                                Departs.Add(PayGroup.Roles(RosterRun).Name)
                            Else
                                NotWorkedDeparts.Add(PayGroup.Roles(RosterRun).Name)
                            End If
                        Next
                        ' A difference of zero days means the running day is the sheet's end date,
                        ' which takes the remainder spread instead of the even share.
                        RunSpan = RunningDate.Subtract(GetTimesheetEndDate(Sheet))
                        If RunSpan.Days = 0 Then
                            SpreadOn = HeightOfScaleDay
                        End If
                        For Z = 0 To Sheet.Days(RunningDate).DepartmentInfo.Count - 1
                            SheetDeptName = Sheet.Days(RunningDate).DepartmentInfo.Keys(Z)
                            ActualSales = ActualSales + Sheet.Days(RunningDate).DepartmentInfo(SheetDeptName).ActualSales
                        Next
                        ActualSales = Math.Round(ActualSales, 2)
                        WagesForTheDay = WagesForTheDay + TimesheetUtilsv2_0._Day.modAPIDay.ActualWages(Sheet.Days(RunningDate), SiteName, Sheet.PayGroups.Columns, StaffList, "",
                            GlobalSettings.Roster.PercentageBudgetLoading, SpreadOn, SheetAward, "")
                        WagesForTheDay = Math.Round(WagesForTheDay, 2)
                    End If
                Next

                For Y = 0 To Rosters.Count - 1
                    Roster = Rosters(Y)
                    ' When rostered override sales total more than zero, they replace the
                    ' timesheet sales for the day. Wages always come from the timesheets.
                    If Roster.Days.Items.ContainsKey(RunningDate) Then
                        BudgetedSales = 0
                        NumberOfWagesDays = Roster.Days(RunningDate).DepartmentInfo.Count - 1
                        For VarianceFromLastDay = 0 To NumberOfWagesDays
                            RosterDeptName = Roster.Days(RunningDate).DepartmentInfo.Keys(VarianceFromLastDay)
                            BudgetedSales = BudgetedSales + Roster.Days(RunningDate).DepartmentInfo(RosterDeptName).OverrideActualSales
                        Next
                        If BudgetedSales > 0 Then
                            ActualSales = Math.Round(BudgetedSales, 2)
                        End If
                    End If
                Next

                NewRowForWages(If(GroupByDay, "Sales", "Forcast Sales")) = ActualSales
                NewRowForWages(If(GroupByDay, "Wages", "Forcast Wages")) = WagesForTheDay
                ' The wages percentage is written only when sales are positive, which avoids
                ' dividing by zero. When sales are zero or negative, that cell is left empty.
                If Not ActualSales <= 0 Then
                    NewRowForWages(If(GroupByDay, "Wages %", "Forcast Wages %")) = Format(100 * WagesForTheDay / ActualSales, StringTable.StringTable.GetMessageText(34454))
                End If
            Next
        Next
        Return dtSalesAndWages

    End Function

    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim ReportName As String

        Dim StartDate As Date
        Dim EndDate As Date
        Dim SlaceDateStart As String
        Dim SlaceDateEnd As String

        ReportName = BaseReportName

        StartDate = _dateRangeSelection.dtpStart.Value
        ' Both dates use the same format string. They go on a second line of the title, separated
        ' by a spaced separator character.
        SlaceDateStart = StartDate.ToString(StringTable.StringTable.GetMessageText(17108))
        EndDate = _dateRangeSelection.dtpEnd.Value
        SlaceDateEnd = EndDate.ToString(StringTable.StringTable.GetMessageText(17108))
        ReportName += vbCrLf & SlaceDateStart & Chr(32) + Chr(150) + Chr(32) & SlaceDateEnd
        ReportTitle = ReportName

    End Sub

    Private Sub OnPlaceholderEvent(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub OnSecondPlaceholderEvent(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub OnTabsPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Try
            ' Exceptions from the resize cycle are swallowed so that painting carries on.
            CycleChartTabsToForceResize(_tabControl)
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
