' Sets up a wizard-style staff cost report that extends the rostered hours report. LoadSteps
' builds four wizard steps (sites, period, a names tab and staff selection) and wires their change
' events, and FormLoad sets the report's identity. MakeDataTable rebuilds HoursDataTable with one
' block of decimal columns per group plus totals. LoadLeaveRolesForSites walks the selected sites
' on cloned settings and access objects, filling Groups and ColumnsByGroup, then makes the clones
' current.
Namespace WelroDex
Partial Public Class clsFormWrappers

    Partial Public Class frmRGAvgHourlyStaffCosts
        Inherits frmRGRosteredHours

#Region "Page Structure"


        Public Overrides Sub LoadSteps()
            Dim stp As Integer

            ' The group box, group name control and show-by-department check are switched so this
            ' report only offers the department option, not grouping.
            gb.Visible = False
            CType(GetGroupName(Me), Control).Visible = False
            CType(GetShowByDeptCheck(Me), Control).Visible = True
            ' AddStep returns the index of the new step, which AddCollectorToStep then uses to
            ' attach the matching control, so stp is reassigned after each step.
            stp = -1
            stp = AddStep(CStr(LookupString(548636)), CStr(LookupString(548664)), 0, Nothing)
            AddCollectorToStep(stp, SRSites, DockStyle.Fill)
            ' The period selector is built here, not reused, and limited to a single period before
            ' it is attached to step 1.
            SRPeriodSel = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet, Nothing, False)
            SRPeriodSel.Dock = DockStyle.Fill
            AddHandler SRSites.GridSelectionChanged, AddressOf SiteGridChanged
            SetSinglePeriodSelect(SRPeriodSel, True)
            stp = AddStep(CStr(LookupString(548742)), CStr(LookupString(553418)), 1, Nothing)
            AddCollectorToStep(stp, SRPeriodSel, DockStyle.Fill)
            ' This step shows an existing tab page from the form instead of a collector control,
            ' so nothing is added to it afterwards.
            stp = AddStep(CStr(LookupString(551304)), CStr(LookupString(551346)), 2, CType(GetShowNamesTab(Me), C1.Win.C1Command.C1DockingTabPage))
            stp = AddStep(CStr(LookupString(552512)), CStr(GetReportItemValue(CType(2, CompilerShims.RosterHelpers.ListIndex))), 3, Nothing)
            AddCollectorToStep(stp, SrStaffSel, DockStyle.Fill)
            AddHandler SrStaffSel.ucchkSelStaff.CheckedChanged, AddressOf LoadStaffSel
        End Sub
        Public Sub FormLoad(sender As Object, e As EventArgs)
            ReportID = ReportID & "RG_Penalties"
            BaseReportId = ReportID
            ReportTitle = "Average Hourly Staff Costs"
            BaseReportName = ReportTitle
            CType(GetShowSplitDeptCheck(Me), Control).Text = My.Resources.ReportDef_Average_Hourly_Staff_Costs_Range_Report_tt
            ShowingstaffCounts = True
        End Sub

        Public Overrides Sub MakeDataTable(Optional WeekEndson As String = "Sun")
            Dim lst As List(Of String)
            Dim Gpcnt, ln As Integer
            Dim Gph As String
            Dim cols As String
            Dim dt As DataTable
            ' A fresh table and heading list are created on each call, so columns never pile up
            ' from an earlier run.
            HoursDataTable = New DataTable
            DataTableColumnHeadingsForSideTotals = New SortedList(Of String, List(Of String))
            lst = CStr(LookupString(1037944)).Split(","c).ToList()

            dt = HoursDataTable
            dt.Columns.Add(CStr(LookupString(319492)))
            ' The department column exists only when the check box is ticked, so the position of
            ' every later column shifts by one with it.
            If chkshowbyDept.Checked Then
                dt.Columns.Add(CStr(LookupString(44968)))
            End If
            dt.Columns.Add(CStr(LookupString(272256)))
            dt.Columns.Add(CStr(LookupString(1038002)))
            dt.Columns.Add(CStr(LookupString(441094)))
            dt.Columns.Add(CStr(LookupString(1038034)))

            ' Each group name yields three decimal columns, each defaulting to 0; for example a
            ' list of two names gives six columns.
            Gpcnt = lst.Count - 1

            'Write column headings to table
            For ln = 0 To Gpcnt
                Gph = lst(ln)
                HoursDataTable.Columns.Add(Gph, GetType(Decimal)).DefaultValue = 0
                cols = Gph & StringResources2.StringTable.GetMessageText(1038058)
                HoursDataTable.Columns.Add(cols, GetType(Decimal)).DefaultValue = 0
                cols = Gph & CStr(LookupString(1038074))
                HoursDataTable.Columns.Add(cols, GetType(Decimal)).DefaultValue = 0
            Next

            HoursDataTable.Columns.Add(StringResources2.StringTable.GetMessageText(158660), GetType(Decimal)).DefaultValue = 0
            HoursDataTable.Columns.Add(CStr(LookupString(1038096)), GetType(Decimal)).DefaultValue = 0
            HoursDataTable.Columns.Add(CStr(LookupString(1038124)), GetType(Decimal)).DefaultValue = 0
            HoursDataTable.Columns.Add(CStr(LookupString(1038158)), GetType(Decimal)).DefaultValue = 0
            HoursDataTable.Columns.Add(CStr(LookupString(1038176)), GetType(Decimal)).DefaultValue = 0
            HoursDataTable.Columns.Add(StringResources2.StringTable.GetMessageText(1038206), GetType(Decimal)).DefaultValue = 0

            ' These two text columns are added after all the decimal columns, so they always come
            ' last.
            dt.Columns.Add(CStr(LookupString(67442)))
            dt.Columns.Add(CStr(LookupString(43298)))

            ' Only the local alias is cleared; the table itself stays reachable through
            ' HoursDataTable.
            dt = Nothing

        End Sub


        Public Sub LoadLeaveRolesForSites()
            Dim stf, r, cnt As Integer
            Dim sit As String
            Dim lchsftcpy As clGarviDexSettings
            Dim acccpy As clAccess
            Dim stfTbl As SortedList(Of String, List(Of String))
            Dim sitFiles As clsSiteFiles
            Dim ls11 As List(Of String)
            Dim grpsLvRolsThisSite As clGroups

            ' Both collections are emptied first so they hold only the sites in the current
            ' selection.
            Groups.Clear()
            ColumnsByGroup.Clear()
            Dim usr As String = Cloud.Session.modSession.Username

            'Loop through each site , create a temp settings record and each staff get roles that
            'are relevant
            lchsftcpy = Clone(GarviDex)
            acccpy = Clone(Access)
            stfTbl = SrStaffSel.SelectedStaff
            cnt = SRSites(False)
            r = cnt - 1
            stf = 0

            ' The loop runs stf from 0 to cnt - 1, and progress reports stf + 1 of cnt, so three
            ' sites show 1, 2 and 3.
            Do While stf <= r
                sit = SRSites.SelectedSitesList(True).Keys(stf)
                ShowProgress(stf + 1, cnt, My.Resources.RosterData_Loading_all_Employee_Details)

                ' An empty staff selection lets every site through; otherwise only sites that
                ' appear as keys in the selected staff list are processed.
                If stfTbl.Count = 0 OrElse stfTbl.ContainsKey(sit) Then
                    sitFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, sit, lchsftcpy, acccpy)
                    If IsBlankText(sit) Then
                        'This uses the timesheet entry data so need to load timesheet data into this cpy
                        'of settings record
                        ls11 = sitFiles.Site_LeaveRoles(Me)
                        grpsLvRolsThisSite = CType(GetSiteGroups(sitFiles, Me), clGroups)
                        GetSitePayGroups(sitFiles, Me)
                        ' The ContainsKey checks ensure a site key is added only once to each
                        ' collection.
                        If Not ColumnsByGroup.ContainsKey(sit) Then
                            ColumnsByGroup.Add(sit, ls11)
                        End If
                        If Not Groups.ContainsKey(sit) Then
                            Groups.Add(sit, grpsLvRolsThisSite)
                        End If
                    End If
                    ' The unlock call runs for every site that passes the staff filter, whether or
                    ' not any data was loaded for it.
                    CompilerShims.RosterHelpers.UnlockForm(Nothing, usr, True, False)
                End If

                stf += 1
            Loop

            ' The cloned access and settings objects, as changed by the site loads, now replace
            ' the form's originals.
            Access = acccpy
            GarviDex = lchsftcpy
            'For each site get leave roles for that site.
            'the list is now full of staff and leave roles to work off when processing data
        End Sub


#End Region


    End Class
End Class
End Namespace
