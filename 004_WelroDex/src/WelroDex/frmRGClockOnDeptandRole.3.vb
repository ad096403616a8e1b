' Builds the list of leave-booking records for the report from the chosen period, sites and staff,
' and adds one report row per record through AddLeaveRow. The date range comes from the period
' pickers, and the selected sites and their selected staff become distinct code lists. These are
' turned into IN-style selections and appended to SQL assembled from string-table fragments. Each
' returned row is matched to its site's staff list to build the staff name, department, times and
' duration.
Imports System.Data.SqlClient
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmRGClockOnDeptandRole
  Inherits frmRGBaseReport

  Public Sub GetDeletedLeaveBookings(thisGarviDex As clGarviDexSettings, thisAccess As clAccess)
    Dim lcStaffSel As SortedList(Of String, List(Of String)) = SRStaffSel.SelectedStaff
    Dim lcSiteSel = SRSites.SelectedSitesList(True)
    Dim lcSites As New List(Of String)
    Dim lcrosters As New List(Of String)
    Dim lcStaffListStr As String
    Dim lcRostListStr As String
    Dim lcSQL As String
    Dim lcDT As DataTable
    Dim lcStartDate As Date
    Dim lcStartDtStr As String
    Dim lcEndDate As Date
    Dim lcEndDtStr As String
    Dim ldt As clsSiteFiles
    Dim llStaffList As ObsaTo.Core.StaffList
    Dim llStaffListItem As ObsaTo.Core.StaffListItem
    Dim llStaffIdx As Integer
    Dim llRow As Object
    Dim llLocCode As String
    Dim llStaffcode As String
    Dim llStaffName As String
    Dim llSiteName As String
    Dim llDepartment As String
    Dim llAssmtDT As Date
    Dim llFromDT As Date
    Dim llToDT As Date
    Dim llFromStr As String
    Dim llToStr As String
    Dim llUser As String
    Dim llHours As Single
    Dim llAdjustStaffList As Boolean

    Dim lcStaffCounter As Integer
    Dim lcSiteCounter As Integer
    Dim lcSiteCode As String
    Dim lcStaffcode As String

    lcSQL = ""
    lcStartDate = GetStartPicker(SrPeriodSel).Value
    lcStartDtStr = lcStartDate.ToString(StringTable.StringTable.GetMessageText(17108))
    lcEndDate = GetEndPicker(SrPeriodSel).Value
    lcEndDtStr = lcEndDate.ToString(StringTable.StringTable.GetMessageText(17108))

    ' Site codes are collected once each. Staff codes are gathered only for sites present in the
    ' staff selection and are also de-duplicated across sites, so a code picked at two sites
    ' appears once.
    For lcSiteCounter = 0 To SRSites(False) - 1 Step 1
      lcSiteCode = SRSites.SelectedSitesList(True).Keys(lcSiteCounter)
      If Not lcSites.Contains(lcSiteCode) Then
        lcSites.Add(lcSiteCode)
        If lcStaffSel.Count > 0 Then
          If lcStaffSel.ContainsKey(lcSiteCode) Then
            For lcStaffCounter = 0 To lcStaffSel(lcSiteCode).Count - 1 Step 1
              lcStaffcode = lcStaffSel(lcSiteCode)(lcStaffCounter)
              If Not lcrosters.Contains(lcStaffcode) Then
                lcrosters.Add(lcStaffcode)
              End If
            Next
          End If
        End If
      End If
    Next

    lcStaffListStr = ""
    lcRostListStr = _dataUtils.MakeSel(lcSites)
    If lcrosters.Count > 0 Then
      lcStaffListStr = _dataUtils.MakeSel(lcrosters)
    End If

    ' The staff filter is appended only when at least one staff code was gathered. With no staff
    ' selected, the query covers every staff member at the selected sites.
    lcSQL = StringTable.StringTable.GetMessageText(553576)
    lcSQL = lcSQL & StringTable.StringTable.GetMessageText(554324) & _dataUtils.Squote(lcStartDtStr)
    lcSQL = lcSQL & StringTable.StringTable.GetMessageText(554360) & _dataUtils.Squote(lcEndDtStr)
    lcSQL = lcSQL & StringTable.StringTable.GetMessageText(554392) & lcRostListStr
    If lcrosters.Count > 0 Then
      lcSQL = lcSQL & StringTable.StringTable.GetMessageText(554430) & lcStaffListStr
    End If
    lcDT = modSportal.Get_SportalTable(lcSQL)

    ' A Nothing or empty result adds no rows.
    If lcDT IsNot Nothing Then
      If lcDT.Rows.Count > 0 Then
        For Each llRow In lcDT.Rows
          llLocCode = CStr(llRow(StringTable.StringTable.GetMessageText(43298)))

          ' Site files and the staff list are fetched per row, not cached per site, so rows for
          ' the same site repeat this lookup.
          ldt = CompilerShims.RosterHelpers.GetSiteFiles(Me, llLocCode, thisGarviDex, thisAccess)
          llStaffList = ldt.Site_Stafflist()
          ' The staff list is adjusted for dummy sites when sub-sites are reported separately with
          ' the checkbox ticked, or always at the payroll bureau location under centralised
          ' payroll.
          llAdjustStaffList = GetReportAsSubsitesBox(SRSites).Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
          If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
              llAdjustStaffList = True
            End If
          End If
          If llAdjustStaffList Then
            llStaffList = ldt.AdjustForDummysites_FromCentralised(llStaffList)
          End If

          llStaffcode = CStr(llRow(StringTable.StringTable.GetMessageText(537026)))
          ' Rows whose staff code gives a negative index in the adjusted list are skipped without
          ' a report row.
          llStaffIdx = FindStaffIndex(llStaffList, llStaffcode, True)
          If llStaffIdx >= 0 Then
            llStaffListItem = llStaffList.Items(llStaffIdx)
            llSiteName = ldt.SiteName()

            llStaffName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(llLocCode, llStaffListItem, GetSurnameFirstNameRadio(Me).Checked, False, False, False, False, False, False, False)
            llDepartment = ""
            llUser = CStr(llRow(StringTable.StringTable.GetMessageText(67560)))
            ' The start value is formatted with the same format text used for the period dates and
            ' parsed back.
            llAssmtDT = CDate(Format(llRow(StringTable.StringTable.GetMessageText(67464)), StringTable.StringTable.GetMessageText(17108)))
            llFromDT = CDate(llRow(StringTable.StringTable.GetMessageText(67464)))
            llToDT = CDate(llRow(StringTable.StringTable.GetMessageText(67484)))
            llFromStr = llFromDT.ToString(StringTable.StringTable.GetMessageText(67500)).ToLower()
            llToStr = llToDT.ToString(StringTable.StringTable.GetMessageText(67500)).ToLower()
            ' DateDiff counts whole minutes, so 09:00 to 10:30 stores 90.
            llHours = DateDiff(DateInterval.Minute, llFromDT, llToDT)
            ' A staff member with no department for this site leaves the department blank instead
            ' of stopping the report.
            Try
              llDepartment = CStr(llStaffListItem.SiteInfo(llLocCode).Departments(0))
            Catch ex As Exception
            End Try
            AddLeaveRow(llLocCode, llStaffcode, llStaffName, llSiteName, llDepartment, llAssmtDT, llFromStr, llToStr, llUser, llHours)
          End If
        Next
      End If
    End If
  End Sub

End Class
End Namespace
