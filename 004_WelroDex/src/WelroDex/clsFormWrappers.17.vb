' Builds a three-stage staff-counts report wizard on top of the rostered-hours report: sites, then
' a single roster period, then results. LoadSteps swaps the visible group boxes and registers the
' stages, and FormLoad gives the report its own id and title. MakeDataTable lays out one numeric
' column per day of the chosen period, with a week-total column after each week, and records which
' day columns each week total covers. LoadLeaveRolesForSites fills two site-keyed dictionaries
' with leave roles and groups, using the settings and access objects it sets aside first and
' assigns back at the end.
Imports C1.Win.C1FlexGrid
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient

Imports WelroDex
Imports CompilerShims

Namespace WelroDex
Partial Public Class clsFormWrappers
    Partial Public Class frmRGHourlystaffCounts
        Inherits frmRGRosteredHours

#Region "Form Load Code"

        Public Overrides Sub LoadSteps()
            GBStaffSel.Visible = False
            gbName.Visible = False
            chkShowByDept.Visible = True
            GBStaffCounts.Visible = True
            ' The staff-counts box takes the screen position of the hidden staff-selection box.
            GBStaffCounts.Location = GBStaffSel.Location

            Dim ThisStep As Integer = -1
            ThisStep = AddStep("View Parameters", "Stage 1: Select" & vbNewLine & _
            "Sites", 0, Nothing)
            AddCollectorToStep(ThisStep, SRSites, DockStyle.Fill)

            SRPeriodSel = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster, Nothing, False)
            SRPeriodSel.Dock = DockStyle.Fill
            ' Changes to the site selection are routed to SiteGridChanged.
            AddHandler SRSites.GridSelectionChanged, AddressOf SiteGridChanged
            SRPeriodSel.SinglePeriodSelect = True

            ThisStep = AddStep("Select Time Period", "Stage 2: Select" & vbNewLine & _
            "Time Period", 1, Nothing)
            AddCollectorToStep(ThisStep, SRPeriodSel, DockStyle.Fill)

            ThisStep = AddStep("Report Results", "Stage 3: " & vbNewLine & _
            "Results", 2, Me.tpShowNames)
        End Sub

        Public Sub FormLoad(sender As Object, e As EventArgs)

            ' Appending "1" gives this report an id distinct from the base report, and
            ' BaseReportId keeps that new value.
            ReportID = ReportID & "1"
            BaseReportId = ReportID
            ReportTitle = My.Resources.StaffCountsGridItemText
            BaseReportName = ReportTitle
            Me.chkShowSplitDept.Text = My.Resources.StaffCountsGridItemTextSplitter
            ShowingstaffCounts = True

        End Sub

#End Region

#Region "Do the People Select the Item you want"

        'This section will create the datatable that you will use for the subsequent reports.
        Public Overrides Sub MakeDataTable(Optional ByVal WeekEndson As String = "Sun")

            HoursDataTable = New DataTable
            DataTableColumnHeadingsForSideTotals = New System.Collections.Generic.SortedList(Of String, Collections.Generic.List(Of String))
            Dim i As Integer
            Dim dontaddbeforethis As Boolean
            Dim colList As List(Of String)
            With HoursDataTable
                .Columns.Add("Site")
                If chkShowByDept.Checked Then
                    .Columns.Add("Department")
                End If
                .Columns.Add("Time")

                i = 1
                dontaddbeforethis = False
                colList = New List(Of String)

                Dim ColList2 As List(Of String)
                Dim ColText As String
                Dim WeekText As String
                Dim TheDay As Date
                ' The day loop below runs from 0 to TotalDays inclusive, so Mon 1st to Sun 7th
                ' gives TotalDays 6 and seven day columns.
                Dim TotalDays As Long = DateDiff(DateInterval.Day, SRPeriodSel.dtpStart.Value.Date, SRPeriodSel.dtpEnd.Value.Date)

                For DayNo As Long = 0 To TotalDays
                    dontaddbeforethis = False
                    TheDay = SRPeriodSel.dtpStart.Value
                    TheDay = TheDay.Date
                    TheDay = TheDay.AddDays(DayNo)
                    ColText = TheDay.ToString("ddd dd/MM/yyyy")
                    .Columns.Add(ColText, GetType(Single))
                    colList.Add(ColText)

                    ' The match uses the "ddd" abbreviation that starts the heading, so with the
                    ' default "Sun" a Mon–Sun period ends with "Week 1 ending", which covers all
                    ' seven days.
                    If ColText.StartsWith(WeekEndson) Then
                        ' close off the week with a total column for the days collected so far
                        WeekText = "Week " & i.ToString() & " ending"
                        .Columns.Add(WeekText, GetType(Single))
                        i += 1
                        dontaddbeforethis = True
                        ColList2 = New List(Of String)
                        ' The day list is copied before colList is cleared for the next week, so
                        ' the stored week keeps its days.
                        ColList2.AddRange(colList)
                        DataTableColumnHeadingsForSideTotals.Add(WeekText, ColList2)
                        colList.Clear()
                    End If
                Next

                ' If the period does not end on the week-end day, the remaining days get their own
                ' total; for example, Mon–Wed gives "Week 1 ending" over three days.
                If Not dontaddbeforethis Then
                    ' the period did not finish on a week end so add a total for the remaining days
                    WeekText = "Week " & i.ToString() & " ending"
                    .Columns.Add(WeekText, GetType(Single))
                    i += 1
                    dontaddbeforethis = True
                    DataTableColumnHeadingsForSideTotals.Add(WeekText, colList)
                End If

                ' This column is added without a type, so it takes the DataTable default of
                ' String, unlike the Single day and week columns.
                .Columns.Add("Total number of staff")
            End With
        End Sub

#End Region

        'Go to each site and retrieve the leave roles and the groups. The list is only built once per site.
        Public Sub LoadLeaveRolesForSites()
            Dim Staff As clGroups
            Dim StaffPayGroups As List(Of String)
            Dim keySTaffsite As String
            Dim a As SortedList(Of String, List(Of String))
            Dim wluser As String
            Dim _ls As clGarviDexSettings 'Needed for site by site processing
            Dim _LD As clAccess 'Ditto
            Dim Sitecount As Integer
            Dim Sitetotal As Integer
            Dim SiteFiles As clsSiteFiles

            ' Both dictionaries are emptied, so each call rebuilds them from the current
            ' selection.
            GroupsByName.Clear()
            StaffListsByName.Clear()
            wluser = Cloud.Session.modSession.Username
            _ls = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
            _LD = CType(_comodMain.Clone(_comodFiles.Access), clAccess)
            a = SrStaffSel.SelectedStaff

            ' The value returned here sets how many selected sites the loop visits.
            Sitetotal = SRSites(False)

            For Sitecount = 0 To Sitetotal - 1
                keySTaffsite = SRSites.SelectedSitesList(True).Keys(Sitecount)
                ShowProgress(CLng(Sitecount + 1), CLng(Sitetotal), My.Resources.ProgressReportHeading)

                ' A site is processed when no staff are selected, when the staff selection has
                ' that site as a key, or when a text filter is in use.
                If a.Count = 0 OrElse a.ContainsKey(keySTaffsite) OrElse SrStaffSel.UsingTextFilter Then

                    SiteFiles = RosterHelpers.GetSiteFiles(Me, keySTaffsite, _ls, _LD)

                    ' An empty key skips the lookups, but the form is still unlocked below.
                    If keySTaffsite <> "" Then
                        StaffPayGroups = SiteFiles.Site_LeaveRoles(Me)
                        ' go and get the staff values for their groups.
                        Staff = SiteFiles.Site_Groups_V1(Me)
                        ' The result of this call is not kept.
                        SiteFiles.Site_PayGroups(Me)

                        ' The ContainsKey checks keep the first entry for a repeated site key and
                        ' avoid a duplicate-key error.
                        If Not StaffListsByName.ContainsKey(keySTaffsite) Then
                            StaffListsByName.Add(keySTaffsite, StaffPayGroups)
                        End If

                        If Not GroupsByName.ContainsKey(keySTaffsite) Then
                            GroupsByName.Add(keySTaffsite, Staff)
                        End If
                    End If

                    RosterHelpers.UnlockForm(Nothing, wluser, True, False)
                End If
            Next

            ' The objects taken at the start are assigned back once every site has been processed.
            _comodFiles.Access = _LD
            _comodFiles.GarviDex = _ls
        End Sub

    End Class


End Class
End Namespace
