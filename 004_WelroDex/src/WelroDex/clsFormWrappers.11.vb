' Builds the hourly staff costs report on top of the rostered-hours report, plus an entitlements
' form that only inherits the staff list report. LoadSteps lays out the wizard as a site picker, a
' single timesheet period selector and a date range step. FormLoad sets the report ID and title
' before any report loading. MakeDataTable turns the chosen dates into day columns with weekly
' subtotal columns and records which days each subtotal covers. LoadLeaveRolesForSites fills two
' per-site caches, which the constructor creates once and each load clears.
Imports ObsaTo.Core
Imports SolriNia.Core
Imports MemC.MemCompressor
Imports WelroDex.ProgressBarExtender
Imports System.IO
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class clsFormWrappers
#Region " Reports "
    Partial Public Class frmRGEntitlements
        Inherits frmRGStaffList
    End Class

    Partial Public Class frmRGHourlyStaffCosts
        Inherits frmRGRosteredHours
#Region " Private Declarations - For Reuse "
        ''' <summary>
        ''' Maps a site key to that site's groups; for a repeated site, the first entry is kept.
        ''' </summary>
        Private GroupsByKey As SortedList(Of String, clGroups)
        ''' <summary>
        ''' Maps a site key to that site's leave role list, and is filled alongside GroupsByKey.
        ''' </summary>
        Private LeaveRolesByKey As SortedList(Of String, List(Of String))
#End Region
#Region " Public Constructor"
        ''' <summary>
        ''' a simple initializer that initializes any form scoped variables once for this class
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            GroupsByKey = New SortedList(Of String, clGroups)
            LeaveRolesByKey = New SortedList(Of String, List(Of String))

        End Sub
#End Region
#Region " Public Implementation of clsFormWrapper: LoadReport"

        Public Overloads Overrides Sub LoadSteps()

            ' The base form's rostered and name group boxes are hidden; this report shows the
            ' department option instead.
            gbRostered.Visible = False
            gbname.Visible = False

            chkshowbyDept.Visible = True

            Dim stp As Integer = -1
            ' The step indices 0, 1 and 2 set the step order, and step 0 holds the site grid.
            stp = Me.AddStep("", "", 0, Nothing)
            Me.AddCollectorToStep(stp, SRSites, DockStyle.Fill)

            ' The selector reads periods from timesheets, and with SinglePeriodSelect set below it
            ' allows one period only.
            SRPeriodSel = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet, Nothing, False)
            SRPeriodSel.Dock = DockStyle.Fill

            AddHandler SRSites.GridSelectionChanged, AddressOf SiteGridChanged

            SRPeriodSel.SinglePeriodSelect = True

            stp = Me.AddStep("", "", 1, Nothing)
            Me.AddCollectorToStep(stp, SRPeriodSel, DockStyle.Fill)
            stp = Me.AddStep("Date Range", "Click Here to Fine tune the Date Range", 2, tbRGPeriodSel)

        End Sub
        Public Sub FormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            ' Appending an empty string turns a Nothing ReportID into a string, so BaseReportId
            ' never receives Nothing.
            ReportID &= ""
            Me.BaseReportId = Me.ReportID

            ReportTitle = "Hourly Staff Costs"  ' must be non blank before we start loading reports (or they think we're getting set as a child!)

#If DEBUG Then
            ' The debug suffix also flows into BaseReportName.
            ReportTitle &= " - DEBUG"
#End If
            BaseReportName = ReportTitle

            chkSplitDept.Text = ""

            ShowingstaffCounts = True

        End Sub

#End Region

#Region "Additional functioanlity to original splitreport going bad implemented "
        ''' <summary>
        ''' HoursDataTable and the side-total map are rebuilt on every call, so headings never carry
        ''' over from an earlier date range.
        ''' </summary>
        Public Overrides Sub MakeDataTable(Optional ByVal WeekEndson As String = "Sun")
            Dim dt As DataTable = Nothing

            HoursDataTable = New DataTable

            'reset our column headings
            DataTableColumnHeadingsForSideTotals = New SortedList(Of String, List(Of String))

            dt = HoursDataTable
            dt.Columns.Add("")
            ' With the department breakdown on, an extra leading column goes before the day
            ' columns.
            If chkshowbyDept.Checked Then
                dt.Columns.Add("")
            End If
            dt.Columns.Add("")

            Dim DayCountInWeek As Integer = 1
            Dim _pasEq As Boolean = False

            'we need to hold a copy of this so it can be added to the 'section headings/side totals list for the layout manager to use
            Dim lstColNames As New List(Of String)

            'build our column list from our start and end dates
            Dim NoDays As Long
            Dim YrCount As Long
            Dim colname As String
            Dim columnTotal As String
            Dim LstColTotals As List(Of String)
            Dim lastColumnTotal As String
            With SRPeriodSel

                ' The loop runs from 0 to NoDays inclusive, giving NoDays + 1 day columns; if the
                ' end date is before the start date, no day column is added.
                NoDays = DateDiff(DateInterval.Day, .dtpStart.Value.Date, .dtpEnd.Value.Date, FirstDayOfWeek.Sunday)

                YrCount = 0
                While YrCount <= NoDays

                    ' This is reset for each day, so after the loop it is True only when the last
                    ' day closed a week.
                    _pasEq = False

                    colname = .dtpStart.Value.Date.AddDays(YrCount).ToString("")

                    dt.Columns.Add(colname, GetType(String))
                    lstColNames.Add(colname)

                    ' A day whose name starts with WeekEndson closes a week, and the day columns
                    ' gathered since the previous subtotal are filed under the new subtotal. For
                    ' example, over ten days where only day 3 matches, Wk 1 covers days 1 to 3 and
                    ' the other seven days go to Wk 2 below.
                    If colname.StartsWith(WeekEndson) Then

                        columnTotal = "Subtotal for Wk " & DayCountInWeek.ToString() & ""
                        HoursDataTable.Columns.Add(columnTotal, GetType(String))

                        DayCountInWeek += 1
                        _pasEq = True

                        LstColTotals = New List(Of String)
                        ' The list is copied because lstColNames is cleared next and reused for
                        ' the following week.
                        LstColTotals.AddRange(lstColNames)
                        Me.DataTableColumnHeadingsForSideTotals.Add(columnTotal, LstColTotals)

                        lstColNames.Clear()

                    End If

                    YrCount += 1

                End While

            End With

            ' A trailing partial week gets its own subtotal. With no day columns at all, this
            ' still adds Wk 1 with an empty list.
            If Not _pasEq Then
                lastColumnTotal = "Subtotal for Wk " & DayCountInWeek.ToString() & ""
                HoursDataTable.Columns.Add(lastColumnTotal, GetType(String))

                DayCountInWeek += 1
                _pasEq = True

                Me.DataTableColumnHeadingsForSideTotals.Add(lastColumnTotal, lstColNames)
            End If

            ' One final column is added after all the day and subtotal columns.
            dt.Columns.Add("")
            dt = Nothing

        End Sub
#End Region
#Region "Members to Load Tabular data"
        ''' <summary>
        ''' Logins found to be associated with each selected staff role
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub LoadLeaveRolesForSites()
            ' Both caches are emptied so that sites deselected since the last call drop out.
            GroupsByKey.Clear()
            LeaveRolesByKey.Clear()

            Dim strUser As String = Cloud.Session.modSession.Username

            ' These working copies are passed to every GetSiteFiles call and written back to
            ' _comodFiles after the loop.
            Dim _computerGarviDexSettings As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)

            Dim _compFiles As clAccess = CType(_comodMain.Clone(_comodFiles.Access), clAccess)

            Dim Tmpd As SortedList(Of String, List(Of String))

            'stores all info from screen in variable for ease of use.
            Tmpd = SrStaffSel.SelectedStaff

            ' This value bounds the loop and the progress total, and it indexes the keys of
            ' SelectedSitesList(True).
            Dim lastRow As Integer = SRSites(False)
            Dim cnt As Integer
            Dim site As String
            Dim dirSites As clsSiteFiles
            Dim lstLogins As List(Of String)
            Dim grp As clGroups

            For cnt = 0 To lastRow - 1

                'get the directory
                site = SRSites.SelectedSitesList(True).Keys(cnt)

                Me.ShowProgress(cnt + 1, lastRow, "Cached Sites")

                'only sites of the selected staff, or all sites if no staff are selected
                If Tmpd.Count = 0 OrElse Tmpd.ContainsKey(site) Then

                    dirSites = CompilerShims.RosterHelpers.GetSiteFiles(Me, site, _computerGarviDexSettings, _compFiles)

                    ' An empty site key skips the lookups, but the form is still unlocked below.
                    If Not String.IsNullOrEmpty(site) Then

                        lstLogins = dirSites.Site_LeaveRoles(Me)
                        grp = dirSites.Site_Groups_V1(Me)

                        'Obtain Departments including the user into the collection
                        dirSites.Site_PayGroups(Me)

                        ' Only the first entry per site is kept, so a repeated key never throws
                        ' from SortedList.Add.
                        If Not LeaveRolesByKey.ContainsKey(site) Then
                            LeaveRolesByKey.Add(site, lstLogins)
                        End If

                        If Not GroupsByKey.ContainsKey(site) Then
                            GroupsByKey.Add(site, grp)
                        End If

                    End If

                    ' This runs for each site that passed the staff filter, once its files have
                    ' been read.
                    CompilerShims.RosterHelpers.UnlockForm(Nothing, strUser, True, False)

                End If

            Next

            ' The working copies replace the objects that were cloned at the start.
            _comodFiles.Access = _compFiles
            _comodFiles.GarviDex = _computerGarviDexSettings

        End Sub
#End Region

        ''' <summary>
        ''' Returns the message text for a string table ID.
        ''' </summary>
        Friend Shared Function LookupText(ByVal id As Integer) As Object
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function

        ''' <summary>
        ''' Forwards to the frmRGClockOnDepartmentandRoleMobileOnly version, so this form exposes
        ''' the same shared helper.
        ''' </summary>
        Friend Shared Function AdjustForDummySites(ByVal siteFiles As Object, ByVal value As Object) As Object
            Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.AdjustForDummySites(siteFiles, value)
        End Function

        ''' <summary>
        ''' This and UseCustomisedAward forward to RosterHelpers with untyped arguments and results.
        ''' </summary>
        Friend Shared Function GetDayByDate(ByVal days As Object, ByVal day As Date) As Object
            Return Global.CompilerShims.RosterHelpers.GetDayByDate(days, day)
        End Function

        Friend Shared Function UseCustomisedAward(ByVal sheet As Object, ByVal award As Object) As Object
            Return Global.CompilerShims.RosterHelpers.UseCustomisedAward(sheet, award)
        End Function
    End Class
#End Region
End Class
End Namespace
