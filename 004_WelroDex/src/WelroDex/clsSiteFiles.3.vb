' Resolves display names for the current SiteCode and returns rosters, roster dates, timesheet
' dates, sales and timesheets for that site. Each list function first asks its own FunctionCache
' object whether the stored date range (plus two flags for timesheets) still matches. Only on a
' miss does it clear the matching class-level cache field and call a _Get..._ForSite loader, then
' it writes the key and result back before returning. Both Site_ListOfRosters overloads share
' FunctionCacheTwo and RosterCache. The date functions load the site's account between paired
' UnlockForm calls, and Site_RosterDates also swaps the global GarviDex and Groups data, restoring
' the earlier values at the end.
Option Strict Off
Option Explicit On

Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clsSiteFiles


#Region "Cache functions"

#End Region

    Public Function SiteName() As String
        ' In a centralised bureau that is also this location, the bureau's global site list is
        ' checked first, then the cached site list, and the bare SiteCode is returned when neither
        ' has a match.
        If GlobalSettings2.CentralisedPayrollBureau = True And GlobalSettings2.ThisLocationIsPayrollBureau = True Then
            If GlobalSettings2.Sites.IndexOf(SiteCode) >= 0 Then
                Return GlobalSettings2.Sites(GlobalSettings2.Sites.IndexOf(SiteCode)).FullSiteName.Trim
            End If

            If CoreGarviDexCache Is Nothing Then Return SiteCode

            Dim SiteCount As Integer

            ' Any exception while scanning the cached sites is swallowed, so the SiteCode fallback
            ' below is used instead.
            Try
                For SiteCount = 0 To CoreGarviDexCache.Sites.Count - 1
                    If CoreGarviDexCache.Sites.Item(SiteCount).SiteName = SiteCode Then
                        Return Trim(CoreGarviDexCache.Sites.Item(SiteCount).FullSiteName)
                    End If
                Next
            Catch ex As Exception

            End Try

            Return SiteCode
        End If

        ' Outside the bureau path, a failed lookup returns an empty string rather than SiteCode.
        Dim SiteIndex As Integer

        If Not CoreGarviDexCache Is Nothing Then
            If CoreGarviDexCache.Sites.Count > 1 Then
                ' This code will find the main (payroll bureau) first in the list of sites
                For SiteIndex = 0 To CoreGarviDexCache.Sites.Count - 1
                    ' With several cached sites, an entry is accepted only if it matches SiteCode
                    ' and also names a separate payroll main site; a matching entry without that
                    ' value is skipped, and the function ends with "".
                    If CoreGarviDexCache.Sites.Item(SiteIndex).SeparatePayrollForMainSite <> "" And CoreGarviDexCache.Sites.Item(SiteIndex).SiteName = SiteCode Then
                        Return Trim(CoreGarviDexCache.Sites.Item(SiteIndex).FullSiteName)
                    End If
                Next
            ElseIf CoreGarviDexCache.Sites.Count = 1 Then
                ' With exactly one cached site, its untrimmed name is returned whatever SiteCode
                ' is.
                Return CoreGarviDexCache.Sites(0).FullSiteName
            ElseIf GlobalSettings2.Sites.IndexOf(SiteCode) >= 0 Then
                Return GlobalSettings2.Sites(GlobalSettings2.Sites.IndexOf(SiteCode)).FullSiteName.Trim
            End If
        End If

        Return ""
    End Function

    Public Function ShortSiteName() As String
        ' A non-empty MainSiteCode is returned as-is, before any site list is examined.
        If MainSiteCode <> "" Then
            Return MainSiteCode
        End If
        If CoreGarviDexCache Is Nothing Then Return ""
        If CoreGarviDexCache.Sites.Count > 1 Then
            ' This code will find the main (payroll bureau) first in the list of sites
            Dim SiteIndex As Integer
            For SiteIndex = 0 To CoreGarviDexCache.Sites.Count - 1
                If CoreGarviDexCache.Sites.Item(SiteIndex).SeparatePayrollForMainSite <> "" And CoreGarviDexCache.Sites.Item(SiteIndex).SiteName = SiteCode Then
                    Return CoreGarviDexCache.Sites.Item(SiteIndex).FullSiteName
                End If
            Next
            ' With several sites and no qualifying match, the first cached site's full name is the
            ' fallback.
            Return CoreGarviDexCache.Sites(0).FullSiteName
        End If

        ' Reached with zero or one cached site; the global list takes precedence over the single
        ' cached entry.
        If GlobalSettings2.Sites.IndexOf(SiteCode) >= 0 Then
            Return GlobalSettings2.Sites(GlobalSettings2.Sites.IndexOf(SiteCode)).FullSiteName
        ElseIf CoreGarviDexCache.Sites.Count > 0 Then
            Return CoreGarviDexCache.Sites(0).FullSiteName
        End If
        Return ""
    End Function

    Public Function Site_ListOfRosters(ByVal Form As Form) As List(Of Roster)
        Dim FromDate As Date
        Dim ToDate As Date

        ' FromDate and ToDate are never assigned, so they hold the Date default, and that pair is
        ' this overload's cache key. A hit also needs RosterCache to be non-null.
        If Not RosterCache Is Nothing Then If FunctionCacheTwo.CacheDirty(FromDate, ToDate) = False Then Return Clone(FunctionCacheTwo.FunctionResult)
        RosterCache = Nothing

        ' Rosters load with the 1 Jan 1900 sentinel only when nothing is cached; the RosterCache
        ' is cleared above whenever the cached range does not match.
        If RosterCache Is Nothing Then _GetRosters_ForSite(Form, #1/1/1900#, #1/1/1900#)

        ' The key is written to the first and last parameter slots, matching the two values given
        ' to CacheDirty.
        FunctionCacheTwo.CacheParameters(0) = FromDate
        FunctionCacheTwo.CacheParameters(FunctionCacheTwo.CacheParameters.Count - 1) = ToDate
        FunctionCacheTwo.FunctionResult = RosterCache
        Return Clone(RosterCache)
    End Function

    ''' <summary>
    ''' The cached list is returned directly on a hit, without going through Clone as the roster and
    ''' sales lists do.
    ''' </summary>
    Public Function Site_TimeSheetDates(ByVal fromdate As Date, Optional ByVal todate As Date = #1/1/1900#, Optional ByVal bolIncludeSub As Boolean = False) As List(Of String)
        If FunctionCacheThree.CacheDirty(fromdate, todate) = False Then
            Return CType(FunctionCacheThree.FunctionResult, List(Of String))
        End If

        Dim TheseTimeSheetDates As New List(Of String)
        Dim ThisStringList As New List(Of String)
        Dim DatesList As New List(Of String)


        Dim GarviDexTemp As Object = GetCurrentGlobalsValue(eGlobalFiles.GarviDex)
        Dim GroupsTemp As Object = GetCurrentGlobalsValue(eGlobalFiles.Groups)

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        ' The default todate becomes the latest possible date before the range test, and this
        ' substituted value is what is stored as the cache range below.
        If Todate = #1/1/1900# Then Todate = Date.MaxValue

        Dim dtFromdateTemp As Date = fromdate, dtTodateTemp As Date = todate

        If CompilerShims.RosterHelpers.TryLoadAccount(SiteCode) = True Then
            ' Pull dates from each site folder and bung in a list.
            Dim V5_Timesheets As TimesheetList = Nothing
            Dim intV5SiteIndex As Integer = -1
            Dim SiteToRead As String = SiteCode
            ' A site whose global entry names a separate payroll main site has that site's
            ' timesheets read instead of its own.
            intV5SiteIndex = GlobalSettings2.Sites.IndexOf(SiteCode)
            If intV5SiteIndex >= 0 Then
                If GlobalSettings2.Sites(intV5SiteIndex).SeparatePayrollForMainSite <> "" Then SiteToRead = GlobalSettings2.Sites(intV5SiteIndex).SeparatePayrollForMainSite
            End If

            ' Only ORIGINAL timesheets are listed. If listing fails or the account does not load,
            ' the empty list is cached and returned.
            If TimesheetUtilsv2_0.modAPITimesheetv2_0.List(Nothing, SiteToRead, TimesheetType.ORIGINAL, V5_Timesheets, True) Then
                DatesList.Clear()
                For intX As Integer = 0 To V5_Timesheets.Count - 1
                    Dim dtStartDate As Date = V5_Timesheets(intX).StartDate
                    Dim dtEndDate As Date = V5_Timesheets(intX).EndDate
                    ' A timesheet qualifies if it spans todate or ends inside the range. For a
                    ' range from the 1st to the 31st, a sheet running from the 25th to the 7th of
                    ' the next month passes the first test, and one from the 20th of the previous
                    ' month to the 5th passes the second. One that ends before the 1st fails both.
                    If ((dtEndDate >= dtTodateTemp And dtStartDate <= dtTodateTemp) OrElse (dtEndDate <= dtTodateTemp And dtEndDate >= dtFromdateTemp)) = True Then
                        ' Unsubmitted timesheets are kept only when bolIncludeSub is True.
                        If bolIncludeSub = True OrElse V5_Timesheets(intX).IsSubmitted = True Then DatesList.Add(dtStartDate.ToString("ddd d MMM yyyy"))
                    End If
                Next

                ' The formatted strings are parsed back with the same pattern so they sort oldest
                ' first by date rather than alphabetically.
                DatesList.Sort(Function(x As String, y As String) Date.ParseExact(x, "ddd d MMM yyyy", Nothing).CompareTo(Date.ParseExact(y, "ddd d MMM yyyy", Nothing)))
                TheseTimeSheetDates = DatesList
            End If

        End If

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        FunctionCacheThree.CacheParameters(0) = fromdate
        FunctionCacheThree.CacheParameters(FunctionCacheThree.CacheParameters.Count - 1) = todate

        FunctionCacheThree.FunctionResult = TheseTimeSheetDates

        Return TheseTimeSheetDates
    End Function

    Public Function Site_RosterDates(ByVal Form As Form, ByVal FromDate As Date, Optional ByVal toDate As Date = #1/1/1900#) As List(Of String)
        If FunctionCacheFour.CacheDirty(FromDate, toDate) = False Then
            Return CType(FunctionCacheFour.FunctionResult, List(Of String))
        End If

        Dim TheseRosterDates As New List(Of String)

        ' The current global GarviDex and Groups values are saved here and restored after the
        ' work, whether or not the account loaded.
        Dim GarviDexTemp As Object = GetCurrentGlobalsValue(eGlobalFiles.GarviDex)
        Dim GroupsTemp As Object = GetCurrentGlobalsValue(eGlobalFiles.Groups)

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        ' Try to read the oldest date in the roster for remote sites (Pre-roster v5.2)
        If CompilerShims.RosterHelpers.TryLoadAccount(SiteCode) = True Then
            ' Need to reread the cached information first.
            Call _GetPayGroups_ForSite(Form)
            ' The pay groups and award are reread so the GarviDexSettings and GroupsV1 values
            ' pushed into the globals below belong to this site.
            Call _GetCustomisedAward_ForSite(Form)

            ' Pull dates from each site folder and bung in a list.
            Call CompilerShims.RosterHelpers.TryLoadAccount(SiteCode)

            ' restore the master datafiles for this (new) sitecode
            Call SetGlobalsToValue(eGlobalFiles.GarviDex, GarviDexSettings)
            Call SetGlobalsToValue(eGlobalFiles.Groups, GroupsV1)

            Dim NewDatesList As List(Of String) = _comodMain.GetRosterFileDates(Nothing, FromDate, False, False, False, True, Nothing, True, False, Nothing)

            ' put newer folders at the front.
            If NewDatesList.Count = 0 Then
                TheseRosterDates = NewDatesList
            Else
                ' CDate parses the date strings, and comparing y to x sorts newest first.
                NewDatesList.Sort(Function(x As String, y As String) CDate(y).CompareTo(CDate(x)))

                ' Each roster covers 7 days, or 14 when the site's GarviDex settings mark rosters
                ' as fortnightly.
                Dim Fortnightly As Integer = 7
                If _comodFiles.GarviDex.FortnightlyRoster = True Then Fortnightly = 14

                ' The list is sorted newest first here, so the first entry is the newest roster
                ' date.
                If toDate = #1/1/1900# Then toDate = NewDatesList(0)
                Dim ListOfDatesFromNewDatesList As List(Of String) = New List(Of String)

                ' Every day from FromDate to toDate inclusive is mapped to the roster whose period
                ' contains it. For weekly rosters starting on the 1st and 8th, with FromDate on
                ' the 3rd and toDate on the 9th, days 3 to 7 add the 1st once and days 8 and 9 add
                ' the 8th. If FromDate is after toDate, the loop does not run and the result is
                ' empty.
                For Toffset As Long = 0 To DateDiff(DateInterval.Day, FromDate, toDate)
                    Dim ThisDateToCheck As Date = FromDate.AddDays(Toffset)

                    ' Scanning from the end of a newest-first list starts at the oldest roster, so
                    ' where periods overlap the older roster is chosen.
                    For x As Integer = NewDatesList.Count - 1 To 0 Step -1
                        Dim ThisRosterTotallingEntry As String = NewDatesList(x)

                        If ThisDateToCheck >= CType(ThisRosterTotallingEntry, Date) And ThisDateToCheck <= CType(ThisRosterTotallingEntry, Date).AddDays(Fortnightly - 1) Then
                            ' Either way the scan stops at the first covering roster, so each day
                            ' contributes at most one date and a roster is never listed twice.
                            If ListOfDatesFromNewDatesList.Contains(ThisRosterTotallingEntry) = True Then
                                Exit For
                            Else
                                ListOfDatesFromNewDatesList.Add(ThisRosterTotallingEntry)
                                Exit For
                            End If
                        End If

                    Next

                Next

                NewDatesList = ListOfDatesFromNewDatesList

                ' put newer folders at the front.
                NewDatesList.Sort(Function(x As String, y As String) CDate(y).CompareTo(CDate(x)))
                TheseRosterDates = NewDatesList
            End If
        End If

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        SetGlobalsToValue(eGlobalFiles.GarviDex, GarviDexTemp)
        SetGlobalsToValue(eGlobalFiles.Groups, GroupsTemp)

        FunctionCacheFour.CacheParameters(0) = FromDate
        ' When toDate was defaulted and rosters exist, the stored key is the newest roster date
        ' rather than the default.
        FunctionCacheFour.CacheParameters(FunctionCacheFour.CacheParameters.Count - 1) = toDate

        FunctionCacheFour.FunctionResult = TheseRosterDates

        Return TheseRosterDates
    End Function

    Public Function Site_ListOfRosters(ByVal Form As Form, ByVal FromDate As Date, ByVal ToDate As Date) As List(Of Roster)
        ' Uses the same FunctionCacheTwo and RosterCache as the parameterless overload, so the two
        ' overloads overwrite each other's cached key and result.
        If Not RosterCache Is Nothing Then If FunctionCacheTwo.CacheDirty(FromDate, ToDate) = False Then Return Clone(FunctionCacheTwo.FunctionResult)
        RosterCache = Nothing

        _GetRosters_ForSite(Form, FromDate, ToDate)

        FunctionCacheTwo.CacheParameters(0) = FromDate
        FunctionCacheTwo.CacheParameters(FunctionCacheTwo.CacheParameters.Count - 1) = ToDate
        FunctionCacheTwo.FunctionResult = RosterCache
        Return Clone(RosterCache)
    End Function

    Public Function Site_ListOfSalesByDept_V1(ByVal Form As Form, ByVal Fromdate As Date, ByVal ToDate As Date) As SortedList(Of String, SortedList(Of Date, clSalesInfo))
        If FunctionCacheFive.CacheDirty(Fromdate, ToDate) = False Then Return Clone(FunctionCacheFive.FunctionResult)
        SalesByDeptCache = Nothing ' This is actually a primitive caching function.

        ' SalesByDeptCache was just set to Nothing, so the loader always runs on a cache miss.
        If SalesByDeptCache Is Nothing Then _GetSalesData_ForSite_V1(Form, Fromdate, ToDate)

        FunctionCacheFive.CacheParameters(0) = Fromdate
        FunctionCacheFive.CacheParameters(FunctionCacheFive.CacheParameters.Count - 1) = ToDate
        FunctionCacheFive.FunctionResult = SalesByDeptCache
        Return Clone(SalesByDeptCache)
    End Function

    Public Function Site_ListOfTimeSheets(ByVal Form As Form, ByVal FromDate As Date, ByVal ToDate As Date, Optional ByVal MostRecentOnly As Boolean = False, Optional ByVal DoNotReadCentralPayrollTS As Boolean = False, Optional ByVal bolIncludeSub As Boolean = False) As List(Of Timesheet)
        ' MostRecentOnly is not part of the cache key; it only picks the last timesheet, when the
        ' list holds any.
        If FunctionCacheSix.CacheDirty(FromDate, ToDate, DoNotReadCentralPayrollTS, bolIncludeSub) = False Then
            ' On a hit, MostRecentOnly yields a list of at most one item: the last element of the
            ' cached list, or nothing if that list is empty.
            If MostRecentOnly = True Then
                Dim TheseTimesheets As New List(Of Timesheet)
                If FunctionCacheSix.FunctionResult.Count > 0 Then TheseTimesheets.Add(Clone(CType(FunctionCacheSix.FunctionResult(FunctionCacheSix.FunctionResult.Count - 1), Timesheet)))
                Return TheseTimesheets
            Else
                Return Clone(FunctionCacheSix.FunctionResult)
            End If
        End If

        TimesheetCache = Nothing

        _GetTimeSheets_ForSite(Form, FromDate, ToDate, DoNotReadCentralPayrollTS, bolIncludeSub)

        FunctionCacheSix.CacheParameters(0) = FromDate
        ' All four key values go into fixed slots 0 to 3, in the same order as the CacheDirty call
        ' above.
        FunctionCacheSix.CacheParameters(1) = ToDate
        FunctionCacheSix.CacheParameters(2) = DoNotReadCentralPayrollTS
        FunctionCacheSix.CacheParameters(3) = bolIncludeSub

        ' The full list is cached even when MostRecentOnly is set, so a later call with the same
        ' four keys can be answered from the cache either way.
        FunctionCacheSix.FunctionResult = TimesheetCache

        If MostRecentOnly = True Then
            Dim TheseTimesheets As New List(Of Timesheet)
            If TimesheetCache.Count > 0 Then TheseTimesheets.Add(Clone(TimesheetCache(TimesheetCache.Count - 1)))
            Return TheseTimesheets
        Else
            Return Clone(TimesheetCache)
        End If
    End Function

    Public Function StaffRecord(ByVal StaffCode As String) As StaffListItem
        Dim StaffIndex As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(Site_Stafflist, StaffCode, True)
        Dim StaffMember As StaffListItem = Nothing

        ' An unknown code returns a new record with an empty FirstName instead of Nothing, so
        ' callers can test FirstName rather than null.
        If StaffIndex < 0 Then
            StaffMember = New StaffListItem
            StaffMember.FirstName = ""
            Return StaffMember
        End If
        ' The list's own item is returned without going through Clone, unlike the list functions
        ' above.
        StaffMember = Site_Stafflist.Items(StaffIndex)

        Return StaffMember
    End Function

End Class
End Namespace
