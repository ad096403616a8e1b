' Builds the deleted-leave report by collecting the chosen sites and staff-selection departments,
' turning them into filters for one query, and adding one report row per returned booking. Each
' row is resolved against the staff list of the site that owns the booking. Rows are dropped when
' the staff member can't be found or falls outside a restricted user's allowed departments. The
' start and end date pickers, site list, staff selection and name-order option must all be set
' before the call, because the method reads them directly.
Namespace WelroDex
Partial Public Class frmRGLeaveReport
    Inherits frmRGBaseReport

#Region "Module Level Declarations"

    ''' <summary>
    ''' Shared helper used below to build the SQL selection lists and to quote the date values.
    ''' </summary>
    Dim myUtils As Utils


#Region "Get Deleted Leave Requests"

    ''' <summary>
    ''' Fills the report through AddLeaveRow. The settings and access objects are only passed on to
    ''' look up each booking site's files.
    ''' </summary>
    Public Sub GetDeletedLeaveBookings(ByVal thisGarviDex As clGarviDexSettings, ByVal thisAccess As clAccess)

        Dim SiteIdList As SortedList(Of String, List(Of String))
        Dim DepartmentSel As String
        Dim SiteSel As List(Of String)
        Dim Sql As String
        Dim sStart As String
        Dim sEnd As String
        Dim DepartmentsList As List(Of String)
        Dim wDataTable As DataTable
        Dim sPeriodDate As Date
        Dim SiteStartIndex As Integer
        Dim SiteEndIndex As Integer
        Dim SiteId As String
        Dim SiteIdStartIndex As Integer
        Dim SiteIdEndIndex As Integer
        Dim DepartmentId As String
        Dim staffId As String
        Dim staffidx As Integer
        Dim StaffList As ObsaTo.Core.StaffList
        Dim thissitefile As clsSiteFiles
        Dim StaffName As String
        Dim thisrow As Object
        Dim StaffListitem As ObsaTo.Core.StaffListItem
        Dim SiteName As String
        Dim SiteSelString As String
        Dim BookingSiteId As String
        Dim AdjustForDummySites As Boolean
        Dim LeaveDate As Date
        Dim DateFrom As Date
        Dim DateTo As Date
        Dim TimeFrom As String
        Dim TimeTo As String
        Dim DeletedBy As String
        Dim TotalMinutes As Single
        Dim DepartmentName As String

        ' Selected staff are grouped by site ID, each with its list of department IDs. An empty
        ' list means no department filter is applied.
        SiteIdList = _staffSelection.SelectedStaff

        SiteSel = New List(Of String)

        DepartmentsList = New List(Of String)

        Sql = ""

        ' Both period bounds are turned into text with the same string-table format, so they match
        ' the format the query compares against.
        sPeriodDate = _dateRangeSelection.dtpStart.Value

        sStart = sPeriodDate.ToString(StringTable.StringTable.GetMessageText(17108))

        sPeriodDate = _dateRangeSelection.dtpEnd.Value

        sEnd = sPeriodDate.ToString(StringTable.StringTable.GetMessageText(17108))

        ' The end index is one less than the value returned for the selected sites, so a result of
        ' zero skips the loop and the site filter is built from an empty list.
        SiteEndIndex = _siteListSelection(False) - 1
        SiteStartIndex = 0

        While SiteStartIndex <= SiteEndIndex

            SiteId = _siteListSelection.SelectedSitesList(True).Keys(SiteStartIndex)

            ' SiteSel is checked first, so a site ID is handled only once and its departments are
            ' never merged twice.
            If Not SiteSel.Contains(SiteId) Then

                SiteSel.Add(SiteId)

                ' Departments are pooled across all sites without duplicates. For example, site A
                ' with departments 1 and 2 and site B with department 2 give the list {1, 2}.
                If SiteIdList.Count > 0 Then

                    If SiteIdList.ContainsKey(SiteId) Then

                        ' We need to loop thru each department for this site

                        SiteIdEndIndex = SiteIdList.Item(SiteId).Count - 1
                        SiteIdStartIndex = 0

                        While SiteIdStartIndex <= SiteIdEndIndex

                            DepartmentId = SiteIdList.Item(SiteId)(SiteIdStartIndex)

                            If Not DepartmentsList.Contains(DepartmentId) Then
                                DepartmentsList.Add(DepartmentId)
                            End If

                            SiteIdStartIndex = SiteIdStartIndex + 1

                        End While

                    End If

                End If

            End If

            SiteStartIndex = SiteStartIndex + 1

        End While

        DepartmentSel = ""

        SiteSelString = myUtils.MakeSel(SiteSel)

        If DepartmentsList.Count > 0 Then
            DepartmentSel = myUtils.MakeSel(DepartmentsList)
        End If

        ' The query is built from string-table fragments in a fixed order: base text, start date,
        ' end date, site list, then an optional department list.
        Sql = StringTable.StringTable.GetMessageText(553576)
        Sql = Sql & StringTable.StringTable.GetMessageText(554324) & myUtils.Squote(sStart)
        Sql = Sql & StringTable.StringTable.GetMessageText(554360) & myUtils.Squote(sEnd)
        Sql = Sql & StringTable.StringTable.GetMessageText(554392) & SiteSelString

        ' The department clause is added only when some selected site carried departments, so an
        ' empty staff selection reports every department.
        If DepartmentsList.Count > 0 Then
            Sql = Sql & StringTable.StringTable.GetMessageText(554430) & DepartmentSel
        End If

        wDataTable = modSportal.Get_SportalTable(Sql)

        If wDataTable IsNot Nothing Then

            If wDataTable.Rows.Count > 0 Then

                For Each thisrow In wDataTable.Rows

                    BookingSiteId = thisrow(StringTable.StringTable.GetMessageText(43298))

                    thissitefile = CompilerShims.RosterHelpers.GetSiteFiles(Me, BookingSiteId, thisGarviDex, thisAccess)

                    StaffList = thissitefile.Site_Stafflist

                    ' Staff are remapped for dummy sites when the sub-site option is ticked and
                    ' the setting allows it. A payroll bureau location under centralised payroll
                    ' always remaps.
                    AdjustForDummySites = _siteListSelection.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty

                    If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                            AdjustForDummySites = True
                        End If
                    End If

                    If AdjustForDummySites Then
                        ' WE HAVE TO adjust for Dummy sites for this report to arrive at the correct name.
                        StaffList = thissitefile.AdjustForDummysites_FromCentralised(StaffList)
                    End If

                    staffId = thisrow(StringTable.StringTable.GetMessageText(537026))

                    ' A negative index means the staff member isn't in the site's list, and the
                    ' booking is left out of the report.
                    staffidx = GetStaffItem(StaffList, staffId, True)
                    If staffidx >= 0 Then

                        StaffListitem = StaffList.Items(staffidx)

                        ' For users with restricted departments, bookings for staff outside the
                        ' allowed departments are skipped before any text is built.
                        If CompilerShims.RosterHelpers.RestrictedDepartmentsUser Then
                            If thissitefile.RestrictDepartments And Not thissitefile.AllDepartmentsAccessible() Then
                                If Not thissitefile.EmployeeInAllowedDepts(StaffListitem) Then
                                    Continue For
                                End If
                            End If
                        End If

                        SiteName = thissitefile.SiteName

                        StaffName = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(BookingSiteId, StaffListitem, rdSurnameFirstName.Checked, False, False, False, False, False, False, False)

                        DepartmentName = ""

                        DeletedBy = thisrow(StringTable.StringTable.GetMessageText(67560))
                        LeaveDate = Format(thisrow(StringTable.StringTable.GetMessageText(67464)), StringTable.StringTable.GetMessageText(17108))
                        DateFrom = thisrow(StringTable.StringTable.GetMessageText(67464))
                        DateTo = thisrow(StringTable.StringTable.GetMessageText(67484))
                        TimeFrom = DateFrom.ToString(StringTable.StringTable.GetMessageText(67500)).ToLower
                        TimeTo = DateTo.ToString(StringTable.StringTable.GetMessageText(67500)).ToLower
                        ' The duration is the whole minutes between the two timestamps. For
                        ' example, 09:00 to 12:30 gives 210.
                        TotalMinutes = DateDiff(DateInterval.Minute, DateFrom, DateTo)

                        ' the Department Name can be any of the staff departments.
                        ' We print the 1st department the staff member is attached to.
                        Try
                            ' If the staff member has no entry for the booking site, or no
                            ' departments there, the lookup throws and the department name stays
                            ' empty.
                            DepartmentName = StaffListitem.SiteInfo.Item(BookingSiteId).Departments(0)
                        Catch ex As Exception
                        End Try

                        ' One row is added per booking that passes the checks, with an empty
                        ' string as the final argument.
                        Call AddLeaveRow(BookingSiteId, staffId, StaffName, SiteName, DepartmentName, LeaveDate, TimeFrom, TimeTo, DeletedBy, TotalMinutes, "")

                    End If

                Next

            End If

        End If

    End Sub
#End Region

#End Region


End Class
End Namespace
