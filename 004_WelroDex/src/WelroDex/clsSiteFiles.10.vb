' Loads availability, rosters and sales figures for the current site into per-instance state. Each
' loader refreshes the parent form through RosterHelpers.UnlockForm and calls EnsureSiteSettings
' before it reads shared data through the _comod modules. It then filters that data to a
' FromDate–ToDate window. Staff codes on availability entries and roster shifts pass through
' GetStaffIDFromOldCode before they are kept. Sales loading uses StoreDailyValues to spread each
' department's per-day value lists over dates, building SalesByDeptCache keyed by department and
' then by date.
Imports ObsaTo.Core
Imports CompilerShims

Namespace WelroDex
  Partial Public Class clsSiteFiles

    ' !!!!!!!!!!!!!!!!!!!!!!!!! WARNING  !!!!!!!!!!!!!!!!!!!!!!!!!!! 
    ' Adding/ deleting a property of this class. Will mean that the Binary Serialisation will FAIL. Unless you also add OnDeserialized() & OnDeserializing()

#Region "Private varibles of this class instance"

#End Region


    ''' <summary>
    ''' Rebuilds AvailabilityV1 from freshly read availability. When ToDate is left at the 1900
    ''' default, it becomes a thousand years ahead, so there is in effect no upper bound. A default
    ''' FromDate admits every entry that ends before ToDate.
    ''' </summary>
    Public Sub _GetAvailability_V1_ForSite(Optional FromDate As DateTime = #1/1/1900#, Optional ToDate As DateTime = #1/1/1900#)

      AvailabilityV1 = New clAvailability

      RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
      EnsureSiteSettings()
      RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

      FromDate = FromDate.Date

      If ToDate = #1/1/1900# Then ToDate = Now.AddYears(1000)

      CheckSiteCode(SiteCode)

      ' If the read fails, nothing is added and AvailabilityV1 stays the empty instance created
      ' above.
      If _comodSerialise.ReadAvailability(ParentForm, False, True, True) Then

        Dim AvailCopy As clAvailability = _comodMain.Clone(Of clAvailability)(_comodFiles.Avail)

        Dim Staff As clAvailability.Entry

        ' Entries are visited from last to first, so AddAvailabilityEntry receives them in reverse
        ' order.
        For v = AvailabilityEntryCount(AvailCopy) - 1 To 0 Step -1

          'skips all avail data not in the relevant dates.
          Staff = AvailCopy(v)
          Staff.StaffCode = GetStaffIDFromOldCode(Staff.StaffCode)

          Dim InDates As Boolean = False

          ' Formatting to yyyy-MM-dd and parsing back drops the time of day, so start and end
          ' compare as whole dates.
          Dim LastDateInEntry As Date = CDate(Format(Staff.StartDate, "yyyy-MM-dd"))
          Dim EndDateInEntry As Date = CDate(Format(Staff.EndDate, "yyyy-MM-dd"))

          ' An entry is kept if it spans ToDate or ends inside the window. For example, with a
          ' window of the 1st to the 31st, an entry from the 25th of the prior month to the 10th
          ' passes the second test. One from the 5th to the following 10th passes the first test,
          ' and one starting after the 31st passes neither.
          If EndDateInEntry >= ToDate AndAlso LastDateInEntry <= ToDate Then
            InDates = True
          ElseIf EndDateInEntry <= ToDate AndAlso EndDateInEntry >= FromDate Then
            InDates = True
          End If

          If InDates Then AddAvailabilityEntry(AvailabilityV1, Staff)

        Next

      End If

      RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
      ' The shared _comodFiles.Avail is overwritten with a clone of AvailabilityConfig, so
      ' afterwards it no longer holds what ReadAvailability loaded.
      _comodFiles.Avail = _comodMain.Clone(Of clAvailability)(AvailabilityConfig)

    End Sub

    ''' <summary>
    ''' Caches every ROSTER-type roster that overlaps the window for the site's payroll code and
    ''' remaps the staff code on each shift. The GarviDex and Groups globals are captured here and
    ''' written back at the end.
    ''' </summary>
    Public Sub _GetRosters_ForSite(Form As Form, Optional FromDate As DateTime = #1/1/1900#, Optional ToDate As DateTime = #1/1/1900#)

      RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
      EnsureSiteSettings()
      RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

      Dim Stafflist As Object = GetCurrentGlobalsValue(eGlobalFiles.GarviDex)
      Dim Groups As Object = GetCurrentGlobalsValue(eGlobalFiles.Groups)

      Dim AllRostLs As New List(Of Roster)

      ' Without a site staff list, the roster calls are skipped and RosterCache keeps its previous
      ' value.
      If Site_Stafflist() IsNot Nothing Then

        If CurrentPayGroups Is Nothing Then
          _GetPayGroups_ForSite(Form)
          RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        End If

        RosterHelpers.TryLoadAccount(SiteCode)

        Dim Rosters As RosterList = Nothing

        ' A site found in GarviDex with a non-empty SeparatePayrollForMainSite lists and reads
        ' rosters under that main site's code. Otherwise, including when IndexOf returns -1, its
        ' own SiteCode is used.
        Dim SiteIndexInGarviDex As Integer = _comodFiles.GarviDex.Sites.IndexOf(SiteCode)
        Dim DataForSeperatePayrollStr As String = SiteCode
        If SiteIndexInGarviDex >= 0 AndAlso _comodFiles.GarviDex.Sites(SiteIndexInGarviDex).SeparatePayrollForMainSite <> "" Then
          DataForSeperatePayrollStr = _comodFiles.GarviDex.Sites(SiteIndexInGarviDex).SeparatePayrollForMainSite
        End If

        RosterUtilsv2_0.modAPIRosterv2_0.List(Nothing, DataForSeperatePayrollStr, Rosters, True)

        Dim RefForThisDayOfRoster As Roster = Nothing
        Dim RosterDetailsForThisDayOfRoster As Roster = Nothing

        ' Here the default upper bound is a hundred years ahead, and FromDate keeps any time of
        ' day it was given.
        If ToDate = #1/1/1900# Then ToDate = Now.AddYears(100)

        For Readingkeysfromrosters As Integer = 0 To Rosters.Count - 1

          ' A roster is kept when its EndDate reaches ToDate and its detail start is on or before
          ' ToDate, or when its EndDate reaches FromDate and its detail end is on or before
          ' ToDate. In both cases its detail type must be ROSTER.
          If ((Rosters(Readingkeysfromrosters).EndDate >= ToDate AndAlso GetRosterDetailStartDate(Rosters(Readingkeysfromrosters)) <= ToDate) Or (Rosters(Readingkeysfromrosters).EndDate >= FromDate AndAlso GetRosterDetailEndDate(Rosters(Readingkeysfromrosters)) <= ToDate)) AndAlso GetRosterDetailType(Rosters(Readingkeysfromrosters)) = RosterType.ROSTER Then

            ' Read fills the reference and details rosters for this span. The details are cached
            ' and remapped, and the reference is consolidated and validated afterwards.
            If RosterUtilsv2_0.modAPIRosterv2_0.Read(Nothing, DataForSeperatePayrollStr, GetRosterDetailStartDate(Rosters(Readingkeysfromrosters)), GetRosterDetailEndDate(Rosters(Readingkeysfromrosters)), AllStaff, RefForThisDayOfRoster, RosterDetailsForThisDayOfRoster, True, False) Then

              AllRostLs.Add(RosterDetailsForThisDayOfRoster)

              Dim DayDate As DateTime = RosterDetailsForThisDayOfRoster.StartDate

              For selectroster = 0 To RosterDayCount(RosterDetailsForThisDayOfRoster.Days) - 1

                DayDate = GetRosterDayKey(RosterDetailsForThisDayOfRoster.Days, selectroster)

                Dim GetDayInRos As Roster.Day = RosterDetailsForThisDayOfRoster.Days(DayDate)

                For skipnonCurW1 = 0 To GetDayInRos.Shifts.Count - 1

                  ' Codes are rewritten in place on the cached details, so RosterCache holds the
                  ' mapped IDs.
                  GetDayInRos.Shifts(skipnonCurW1).StaffCode = GetStaffIDFromOldCode(GetDayInRos.Shifts(skipnonCurW1).StaffCode)

                Next

                GetDayInRos = Nothing

              Next

              RosterUtilsv2_0.modAPIRosterv2_0.ConsolidateValidateRoster(RefForThisDayOfRoster, SiteName(), AllStaff, _comodFiles.GarviDex.GetAllDepartmentNames(), GetRosterDetailStartDate(Rosters(Readingkeysfromrosters)), False)

            End If

          End If

        Next

        RosterCache = AllRostLs

      End If

      RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

      SetGlobalsToValue(eGlobalFiles.Groups, Groups)
      SetGlobalsToValue(eGlobalFiles.GarviDex, Stafflist)

    End Sub

    ''' <summary>
    ''' Fills SalesByDeptCache with per-day sales, wages, wage percentages, hours and sales per
    ''' labour hour for each permitted department, across the roster dates from FromDate to toDate.
    ''' </summary>
    Public Sub _GetSalesData_ForSite_V1(Form As Form, FromDate As Date, toDate As Date)

      Dim GetDatesAll As List(Of String) = LoadAccessibleDepartments(Access2)

      RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
      EnsureSiteSettings()
      RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

      'Needed: This Removes old and unused data from the cache.  From MEMORY only.
      If SalesByDeptCache Is Nothing Then SalesByDeptCache = New SortedList(Of String, SortedList(Of DateTime, clSalesInfo))
      ' The cache is replaced on every call, so figures from an earlier call never mix with these.
      SalesByDeptCache = New SortedList(Of String, SortedList(Of DateTime, clSalesInfo))

#Region "Trace Whether or not settings should be fortnightly/weekly roster by default"
      Dim FortnightlyRoster = GarviDexSettings.FortnightlyRoster
#End Region

      'This loads the sites settings for generating the roster.
      _GetSiteSettings_V1_ForSite()

      Dim date_ As List(Of String) = Site_RosterDates(Form, FromDate, toDate)

      For Each RosterDate As String In date_

        ' The parsed roster date is the first day of each value list that StoreDailyValues spreads
        ' out.
        Dim SiteName As DateTime = CDate(RosterDate)

        Dim sales As List(Of clRosterSales) = _GetSalesGridData_ForSite(Form, SiteName, GetDatesAll)

        For departments = 0 To sales.Count - 1

          Dim DepartmentName As String = CStr(GetSalesDepartmentName(sales(departments)))

          ' A department is stored if it is in the accessible list, if that list is empty, if it
          ' matches the looked-up value, or if its name is blank.
          If GetDatesAll.Contains(DepartmentName) OrElse GetDatesAll.Count = 0 OrElse DepartmentName = CStr(LookupFunctionValue(248014)) OrElse DepartmentName = "" Then

            If Not SalesByDeptCache.ContainsKey(DepartmentName) Then SalesByDeptCache.Add(DepartmentName, New SortedList(Of DateTime, clSalesInfo))

            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).ProjectedSales, clSalesInfo.eSalesCols.Projected_Sales, SiteName, FromDate, toDate)
            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).ActualSales, clSalesInfo.eSalesCols.Actual_Sales, SiteName, FromDate, toDate)
            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).SalesVariance, clSalesInfo.eSalesCols.Sales_Variance, SiteName, FromDate, toDate)

            'Wages and hours

            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).ProjectedWages, clSalesInfo.eSalesCols.Projected_Wages, SiteName, FromDate, toDate)
            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).ActualWages, clSalesInfo.eSalesCols.Actual_Wages, SiteName, FromDate, toDate)
            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).WagesVariance, clSalesInfo.eSalesCols.Wage_Variance, SiteName, FromDate, toDate)
            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).ProjectedWagePercent, clSalesInfo.eSalesCols.Projected_Wage_PercTimes100, SiteName, FromDate, toDate)
            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).ActualWagePercent, clSalesInfo.eSalesCols.Actual_Wage_PercTimes100, SiteName, FromDate, toDate)
            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).WagePercentVariance, clSalesInfo.eSalesCols.Wage_Pcnt_Variance, SiteName, FromDate, toDate)
            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).RosteredHours, clSalesInfo.eSalesCols.Roster_Hours, SiteName, FromDate, toDate)
            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).ActualHours, clSalesInfo.eSalesCols.Actual_Hours, SiteName, FromDate, toDate)
            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).HoursVariance, clSalesInfo.eSalesCols.Hours_Variance, SiteName, FromDate, toDate)
            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).ProjectedSalesPerLabourHour, clSalesInfo.eSalesCols.Projected_Sales_Divided_By_Labour_Hour, SiteName, FromDate, toDate)
            StoreDailyValues(SalesByDeptCache(DepartmentName), sales(departments).ActualSalesPerLabourHour, clSalesInfo.eSalesCols.Actual_Sales_Divided_By_Labour_Hour, SiteName, FromDate, toDate)

          End If

        Next

      Next

    End Sub

    ''' <summary>
    ''' Writes one clSalesInfo column for consecutive days: value i goes to CurrentDay plus i days,
    ''' and only when that date lies between ForDate_w and ForDate_W2 inclusive. For example, seven
    ''' values starting on a Monday with the window ending on Wednesday store indices 0 to 2 and
    ''' drop 3 to 6. An existing entry for a date is reused, so each call sets only its own column,
    ''' and a later write to the same date and column overwrites it.
    ''' </summary>
    Private Sub StoreDailyValues(ByRef WeekItem As SortedList(Of DateTime, clSalesInfo), DayOfShiftChanged As List(Of Double), Sale As clSalesInfo.eSalesCols, CurrentDay As Date, ForDate_w As DateTime, ForDate_W2 As DateTime)

      For Day7W1 = 0 To DayOfShiftChanged.Count - 1

        Dim DayW2 As Date = CurrentDay.AddDays(Day7W1)

        If DayW2 >= ForDate_w And DayW2 <= ForDate_W2 Then

          If WeekItem.ContainsKey(DayW2) = False Then WeekItem.Add(DayW2, New clSalesInfo)

          WeekItem(DayW2)(Sale) = DayOfShiftChanged(Day7W1)

        End If

      Next

    End Sub


  End Class
End Namespace
