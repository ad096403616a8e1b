' Builds the step wizard for a timesheet hours-by-date report and wires its selectors so that each
' choice narrows the next. Site changes refresh the periods, departments and staff; department
' changes refresh staff; the roster and timesheet radio buttons switch the period source. After
' the handlers are attached, the user's last-run settings are restored and the leave-code list
' boxes are re-checked from their CSV text boxes. Helpers also total numeric columns per
' department and apply named grid styles.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
    Partial Public Class frmRGTimeSheetHoursByDate
        Inherits frmRGBaseReport

        ''' <summary>
        ''' Steps and collectors are added first, then handlers, then saved values, and the
        ''' leave-code list boxes are synced from their CSV text boxes only at the end so they match
        ''' the restored text.
        ''' </summary>
        Public Overrides Sub LoadSteps()
            Dim PageAdd As Integer = -1
            LoadLeaveRolesAndPHRoles()
            PageAdd = Me.AddStep("Sites", "Enter Sites to report on", 0, Nothing)
            Me.AddCollectorToStep(PageAdd, SRSites, DockStyle.Fill)
            PageAdd = Me.AddStep("Columns", "Specify which columns are to be used", 1, tpSelectectionPreferences)
            PageAdd = Me.AddStep("Period", "Select the period on which you wish to report", 2, Nothing)
            SrPeriodSel(True) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet
            Me.AddCollectorToStep(PageAdd, SrPeriodSel, DockStyle.Fill)
            PageAdd = Me.AddStep("Departments", String.Empty, 3, Nothing)
            Me.AddCollectorToStep(PageAdd, SrDepts, DockStyle.Fill)
            PageAdd = Me.AddStep("Staff", "Select Staff", 4, Nothing)
            Me.AddCollectorToStep(PageAdd, SrStaffSel, DockStyle.Fill)

            SrStaffSel.chkMatchbyText.Visible = True
            AddHandler SrStaffSel.ucchkSelStaff.CheckedChanged, AddressOf LoadStaffSel
            ' Site selection raises both LoadDepts and SiteGridChanged, and SiteGridChanged calls
            ' LoadDepts again, so departments reload twice on each site change.
            AddHandler SRSites.GridSelectionChanged, AddressOf LoadDepts
            AddHandler SRSites.GridSelectionChanged, AddressOf Me.SiteGridChanged
            AddHandler SrDepts.ucchkSelDept.CheckedChanged, AddressOf LoadDepts
            AddHandler SrDepts.GridSelectionChanged, AddressOf LoadStaffSelByDepts
            AddHandler ReportReady, AddressOf FixHeadings
            AddHandler rdRoster.CheckedChanged, AddressOf LoadPeriodsWhenReady
            AddHandler rdTimeSheet.CheckedChanged, AddressOf LoadPeriodsWhenReady

            AddLBHandlers()
            LoadLastRunSettingsForUser()
            If ControlValues.Count > 0 Then
                SetValuesForControls(Me, ControlValues)
            End If

            TBToLBChecked(Me.lbSickLeaveCodes, Me.txtSLCodesCSV)
            TBToLBChecked(Me.lbAnnualLeaveCodes, Me.txtAlCodesCSV)
        End Sub

        ''' <summary>
        ''' Each handler is removed before it is added, so repeated calls leave one subscription per
        ''' list box; a delegate built from the same method on the same instance compares equal for
        ''' RemoveHandler.
        ''' </summary>
        Public Sub AddLBHandlers()
            Dim ALChanged As ItemCheckedEventHandler = AddressOf CopyAnnualLeaveCodesToText
            Dim SLChanged As ItemCheckedEventHandler = AddressOf CopySickLeaveCodesToText
            Dim ToilBankedChanged As ItemCheckedEventHandler = AddressOf CopyToilBankedToText
            Dim ToilPaidChanged As ItemCheckedEventHandler = AddressOf CopyToilPaidRolesToText

            RemoveHandler lbAnnualLeaveCodes.ItemChecked, ALChanged
            RemoveHandler lbSickLeaveCodes.ItemChecked, SLChanged
            RemoveHandler lbToilBanked.ItemChecked, ToilBankedChanged
            RemoveHandler lbToilPaidRoles.ItemChecked, ToilPaidChanged

            AddHandler lbAnnualLeaveCodes.ItemChecked, ALChanged
            AddHandler lbSickLeaveCodes.ItemChecked, SLChanged
            AddHandler lbToilBanked.ItemChecked, ToilBankedChanged
            AddHandler lbToilPaidRoles.ItemChecked, ToilPaidChanged
        End Sub

        ''' <summary>
        ''' The site list is passed before the source is chosen: Roster when rdRoster is checked,
        ''' otherwise Submitted, so unchecking the roster option falls back to submitted timesheets.
        ''' </summary>
        Public Sub Loadperiods()
            SrPeriodSel.ShowPeriodSel = True
            SrPeriodSel.SiteList = SRSites.SelectedSitesGarviDexList
            If rdRoster.Checked Then
                SrPeriodSel(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Roster
            Else
                SrPeriodSel(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Submitted
            End If
            SrPeriodSel.SplitContainer1.Panel2Collapsed = False
        End Sub

        Public Sub SiteGridChanged(ByVal sender As Object, ByVal e As EventArgs)
            Loadperiods()
            LoadDepts(sender, e)
            LoadStaffSel(sender, e)
        End Sub

        ''' <summary>
        ''' The department list is always pushed to the staff selector, but the site list is only
        ''' pushed when the staff check reports that an update is needed.
        ''' </summary>
        Public Sub LoadStaffSel(ByVal Sender As Object, ByVal e As EventArgs)
            SrStaffSel.DeptList = SrDepts.SelectedDept
            SrStaffSel.UpdateNeeded = SrStaffSel.ucchkSelStaff(False)
            If SrStaffSel.UpdateNeeded Then
                SrStaffSel.SiteList = SRSites.SelectedSitesGarviDexList
            End If
        End Sub

        ''' <summary>
        ''' Unlike LoadStaffSel, this leaves the site list alone and pushes departments only when
        ''' the staff check asks for an update.
        ''' </summary>
        Public Sub LoadStaffSelByDepts(ByVal Sender As Object, ByVal e As EventArgs)
            SrStaffSel.UpdateNeeded = SrStaffSel.ucchkSelStaff(False)
            If SrStaffSel.UpdateNeeded Then
                SrStaffSel.DeptList = SrDepts.SelectedDept
            End If
        End Sub

        ''' <summary>
        ''' The new group CSV is not used here; the grid routine reads the groups from ReportGroup
        ''' itself.
        ''' </summary>
        Public Sub GroupsChanged(ByVal Sender As Object, ByVal NewGroupsAsCSV As String)
            C1ReportGridLoaded(Sender, Nothing)
        End Sub

        Public Sub C1ReportGridLoaded(ByVal sender As Object, ByVal e As EventArgs)
            Dim GroupCount As Integer = ReportGroup.Groups.Split(","c).ToList.Count
            For i As Integer = 0 To ReportGrid.Cols.Count - 1
            Next
        End Sub

        ''' <summary>
        ''' Builds a sorted list per department, each holding a sorted running total per column,
        ''' filled row by row from the report table.
        ''' </summary>
        Public Sub AddTotalsByDeptIntoGrid()
            Dim DeptTotals As New SortedList(Of String, SortedList(Of String, Single))
            Dim FirstCol As Integer = _reportTable.Columns.IndexOf("") + 1
            Dim LastCol As Integer = _reportTable.Columns.IndexOf("") - 1
            For Each dr As Object In _reportTable.Rows
                Dim Dept As String = CStr(dr(""))
                If Not DeptTotals.ContainsKey(Dept) Then
                    DeptTotals.Add(Dept, New SortedList(Of String, Single))
                End If
                For i As Integer = FirstCol To LastCol
                    Dim ColName As String = _reportTable.Columns(i).ColumnName
                    If Not DeptTotals(Dept).ContainsKey(ColName) Then
                        ' A column's total starts at zero the first time a department meets it, so
                        ' every column in range gets an entry even if all its cells are null.
                        DeptTotals(Dept).Add(ColName, 0.0F)
                    End If
                    ' Null cells are skipped rather than added; two rows for one department
                    ' holding 1.5 and 2 in a column give 3.5.
                    If Not IsDBNull(dr(ColName)) Then
                        DeptTotals(Dept)(ColName) = CSng(DeptTotals(Dept)(ColName) + dr(ColName))
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Runs on ReportReady (wired in LoadSteps) and passes the report grid to the shared
        ''' heading routine.
        ''' </summary>
        Public Sub FixHeadings()
            FixHeadings3(ReportGrid)
        End Sub

        Public Sub SetCellStyle(ByVal UseGrid As C1FlexGrid, ByVal Row As Integer, ByVal Col As Integer, ByVal StyleName As String)
            ' An unknown style name leaves the cell's current style unchanged rather than raising
            ' an error.
            If UseGrid.Styles.Contains(StyleName) Then
                UseGrid.SetCellStyle(Row, Col, UseGrid.Styles(StyleName))
            End If
        End Sub
    End Class
End Namespace
