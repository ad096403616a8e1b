' Builds staff display names, weekly clock-time lists and clock-in location lists for the site,
' and snapshots or reads the shared global configuration objects held in _comodFiles. The two
' clock-time readers gather records into ClockTimes buckets that each cover seven days, then keep
' those overlapping the requested dates using DatesIntersect. Site_ListOfClockTimes uses the
' shared ClockTimeEntries filled by _GetClockTimes_ForSite, while Site_ListOfMobileOnlyClockTimes
' queries SipadMobileAudit directly. Location lookups pass through TryLoadAccount, the pure API
' reader and UnlockForm in that order. SaveStateOfGlobals copies the globals into member fields,
' and GetCurrentGlobalsValue returns them on request.
Namespace WelroDex
Partial Public Class clsSiteFiles

    ''' <summary>
    ''' Snapshot of the global settings, written only by SaveStateOfGlobals.
    ''' </summary>
    Private GlobalSettingsFile As clGlobalSettings
    ''' <summary>
    ''' Snapshot of the batches configuration, written only by SaveStateOfGlobals.
    ''' </summary>
    Private BatchFile As clBatches

    ''' <summary>
    ''' Looks up the site staff list first and uses the optional timesheet list only when the code
    ''' is not found there. A timesheet-only match is returned as the Clone result, with a
    ''' termination date of Now and a "~(Terminated) " prefix on the first name.
    ''' </summary>
    Public Function FullStaffName(StaffCode As String, SurnameFirst As Boolean, Optional TimeSheetStaffList As List(Of ObsaTo.Core.StaffListItem) = Nothing) As String
        Dim idx As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(Site_Stafflist, StaffCode, True)
        Dim stf As ObsaTo.Core.StaffListItem = Nothing
        If idx < 0 AndAlso TimeSheetStaffList IsNot Nothing Then
            idx = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(TimeSheetStaffList, StaffCode, True)
            If idx >= 0 Then
                stf = Clone(TimeSheetStaffList(idx))
                stf.TerminationDate.Set = True
                stf.TerminationDate.Value = Now
                stf.FirstName = "~(Terminated) " & stf.FirstName
            End If
        ElseIf idx >= 0 Then
            stf = Site_Stafflist.Items(idx)
        End If

        Dim res As String = ""
        ' idx may now come from the timesheet list, and in either branch it is non-negative only
        ' when stf was set.
        If idx >= 0 Then
            res = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(Me.SiteCode, stf, SurnameFirst, False, False, False, False, False, False, False)
        Else
            ' An unknown code with no match in either list still yields a label, for example
            ' "~(Terminated) " followed by the code itself.
            res = "~(Terminated) " & StaffCode
        End If

        Return res
    End Function

    ''' <summary>
    ''' Fills ClockTimeEntries through _GetClockTimes_ForSite and returns it through Clone, without
    ''' any date filtering.
    ''' </summary>
    Public Function Site_ListOfClockTimes() As List(Of ObsaTo.Core.ClockTimes)

        If ClockTimeEntries Is Nothing Then
            _GetClockTimes_ForSite()
        End If
        _GetClockTimes_ForSite()

        Return Clone(ClockTimeEntries)
    End Function

    ''' <summary>
    ''' Compares only the .Date parts, so the time of day is ignored. Example: 1–5 against 3–10
    ''' passes the first test, 4–6 against 1–10 passes the second, and 11–12 against 1–10 fails all
    ''' three.
    ''' </summary>
    Public Shared Function DatesIntersect(Range1FromDate As Date, Range1ToDate As Date, Range2FromDate As Date, Range2ToDate As Date) As Boolean
        If Range1FromDate.Date <= Range2FromDate.Date AndAlso Range1ToDate.Date >= Range2FromDate.Date Then
            Return True
        ElseIf Range1FromDate.Date >= Range2FromDate.Date AndAlso Range1FromDate.Date <= Range2ToDate.Date Then
            Return True
        ElseIf Range1ToDate.Date >= Range2FromDate.Date AndAlso Range1ToDate.Date <= Range2ToDate.Date Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds one ClockTimes bucket for each seven days of the widened range, then adds each audit
    ''' row as a ClockTime on its staff member's entry for that day. It returns only the buckets
    ''' that overlap FromDate–ToDate, sorted ascending by end date.
    ''' </summary>
    Public Function Site_ListOfMobileOnlyClockTimes(FromDate As Date, ToDate As Date) As List(Of ObsaTo.Core.ClockTimes)

        Dim utls As New Utils
        ' Both ends are shifted back by their GetDayIndex value, so buckets line up with day index
        ' zero. For example, an index of 2 moves FromDate back two days, and rangeend is ToDate's
        ' bucket start plus six.
        Dim rangestart As Date = FromDate.AddDays(-GetDayIndex(FromDate))
        Dim rangeend As Date = ToDate.AddDays(-GetDayIndex(ToDate)).AddDays(6)
        Dim tbl As DataTable = Get_SportalTable("select * from SipadMobileAudit " & _
                                            "where Sitecode=" & utls.Squote(Me.SiteCode) & " and " & _
                                            "ClockInOut>=" & utls.Squote(Format(rangestart, "yyyy-MM-dd")) & " and " & _
                                            "ClockInOut<=" & utls.Squote(Format(rangeend, "yyyy-MM-dd")) & " order by StaffCode, ClockInOut")
        Dim sorted As New SortedList(Of Date, ObsaTo.Core.ClockTimes)

        Dim cnt As Integer = DateDiff(DateInterval.Day, rangestart, rangeend)
        ' With a 20-day span, i takes the values 0, 7 and 14, which gives three buckets keyed by
        ' their start dates.
        For i As Integer = 0 To cnt Step 7
            Dim dated As Date = rangestart.AddDays(i).Date
            Dim ct As New ObsaTo.Core.ClockTimes(dated, dated.AddDays(6))
            If Not sorted.ContainsKey(dated) Then
                sorted.Add(dated, ct)
            End If
        Next

        If tbl IsNot Nothing Then
            For Each r In tbl.Rows
                Dim StaffCode As String = r("StaffCode")
                Dim CINO As Date = r("ClockInOut")
                ' The row is placed in the bucket whose key equals its ClockInOut moved back by
                ' its day index. Rows that match no key are skipped at the ContainsKey test.
                Dim CINoMins As Date = CINO.AddDays(-GetDayIndex(CINO))
                Dim dcinoMins As Date = r("ClockInOut") + " " + r("DayIndex")
                Dim StaffId As String = GetStaffIDFromOldCode(StaffCode)
                If sorted.ContainsKey(CINoMins) Then
                    Dim ct As ObsaTo.Core.ClockTimes = sorted(CINoMins)
                    Dim dayidx As Integer = DateDiff(DateInterval.Day, CINoMins, CINO)
                    Dim dayEntries As ObsaTo.Core.APIIDList(Of ObsaTo.Core.ClockTimes.Entry) = ct.Days(CINO).Entries
                    Dim FoundEntry As Boolean = False
                    Dim SearchEntry As ObsaTo.Core.ClockTimes.Entry = Nothing
                    ' Reuses the first entry for this StaffId on that day. Otherwise a new entry
                    ' with an empty Times list is added, so each staff member has one entry per
                    ' day.
                    For i As Integer = 0 To dayEntries.Count - 1
                        If dayEntries(i).StaffId = StaffId Then
                            SearchEntry = dayEntries(i)
                            FoundEntry = True
                            Exit For
                        End If
                    Next
                    If Not FoundEntry Then
                        SearchEntry = New ObsaTo.Core.ClockTimes.Entry
                        SearchEntry.StaffId = StaffId
                        SearchEntry.Times = New ObsaTo.Core.APIIDList(Of ObsaTo.Core.ClockTimes.ClockTime)
                        dayEntries.Add(SearchEntry)
                    End If
                    Dim newproc As New ObsaTo.Core.ClockTimes.ClockTime
                    ' A BreakOut value starting with "MANUAL " in any letter case marks the
                    ' location as typed in by hand rather than as a GPS fix.
                    Dim locationismanual As Boolean = utls.DBValue(r("BreakOut")).ToString.ToUpper.StartsWith("MANUAL ".ToUpper)
                    With newproc
                        .ClockedIntoRole = utls.DBValue(r("BreakIn"))
                        .Department = utls.DBValue(r("Department"))
                        Dim LocationD As String = utls.DBValue(r("Location"))
                        If Not locationismanual Then
                            ' A non-manual location of the form "x,y" with two numeric parts is
                            ' stored as scaled integers, so "1.5, 2.25" becomes 150000 and 225000.
                            ' Any other text is kept as MobileManualLocation.
                            Dim strs As String() = LocationD.Split(",")
                            If strs.Length = 2 Then
                                If IsNumeric(strs(0).Trim) AndAlso IsNumeric(strs(1).Trim) Then
                                    .GPSxTimes100000 = CLng(Val(strs(0).Trim) * 100000)
                                    .GPSyTimes100000 = CLng(Val(strs(1).Trim) * 100000)
                                Else
                                    .MobileManualLocation = LocationD
                                End If
                            Else
                                .MobileManualLocation = LocationD
                            End If
                        Else
                            .MobileManualLocation = LocationD
                            .IsMobileManual = True
                        End If
                        .MobileTimeDiffMins = 0
                        .Time = dcinoMins
                        .IsMobile = True
                        ' A clock-in is recognised by ClockInOut ending in "IN", ignoring letter
                        ' case, and everything else counts as a clock-out.
                        .IsClockIn = utls.DBValue(r("ClockInOut")).ToString.ToUpper.EndsWith("IN")
                    End With
                    SearchEntry.Times.Add(newproc)

                End If
            Next

        End If

        Dim listtobe As New List(Of ObsaTo.Core.ClockTimes)

        For i As Integer = 0 To sorted.Count - 1
            Dim key As Date = sorted.Keys(i)
            listtobe.Add(sorted(key))
        Next

        Dim returnvalue As New List(Of ObsaTo.Core.ClockTimes)

        ' Sorting by descending end date lets the loop stop at the first bucket that ends before
        ' FromDate, because every later bucket ends even earlier.
        listtobe.Sort(AddressOf ObsaTo.Core.ClockTimes.SortByEndDate_Descending)

        For i As Integer = 0 To listtobe.Count - 1
            Dim c As ObsaTo.Core.ClockTimes = listtobe(i)
            If c.EndDate.Date < FromDate.Date Then
                Exit For
            End If
            If DatesIntersect(FromDate, ToDate, c.StartDate, c.EndDate) Then
                returnvalue.Add(c)
            End If

        Next

        ' The kept buckets are put back into ascending end-date order before being returned.
        returnvalue.Sort(AddressOf ObsaTo.Core.ClockTimes.SortByEndDate)

        Return Clone(returnvalue)
    End Function

    ''' <summary>
    ''' Loads ClockTimeEntries for the date range, then filters it with the same descending scan and
    ''' ascending re-sort used for mobile clock times. The shared list itself is left in descending
    ''' order.
    ''' </summary>
    Public Function Site_ListOfClockTimes(FromDate As Date, ToDate As Date) As List(Of ObsaTo.Core.ClockTimes)

        _GetClockTimes_ForSite(, FromDate, ToDate)

        Dim rangetobereturned As New List(Of ObsaTo.Core.ClockTimes)

        ClockTimeEntries.Sort(AddressOf ObsaTo.Core.ClockTimes.SortByEndDate_Descending)

        For i As Integer = 0 To ClockTimeEntries.Count - 1
            Dim c As ObsaTo.Core.ClockTimes = ClockTimeEntries(i)
            If c.EndDate.Date < FromDate.Date Then
                Exit For
            End If
            If DatesIntersect(FromDate, ToDate, c.StartDate, c.EndDate) Then
                rangetobereturned.Add(c)
            End If

        Next

        rangetobereturned.Sort(AddressOf ObsaTo.Core.ClockTimes.SortByEndDate)

        Return Clone(rangetobereturned)
    End Function

    Public Function Site_ClockinLocations() As SortedList(Of String, String)
        ' Because MappingIndex is cleared first, the location map is rebuilt on every call and the
        ' field holds the latest result.
        MappingIndex = Nothing
        If MappingIndex Is Nothing Then
            MappingIndex = _GetClockinLocationsForCurrentSite()
        End If
        Return MappingIndex
    End Function

    Public Function _GetClockinLocationsForCurrentSite_PureAPI() As SortedList(Of String, String)

        Dim retvalues As List(Of ObsaTo.Core.LocationOptions) = Nothing
        Dim rtList As New SortedList(Of String, String)

        ' Requests the site's location options with the ClockInName and ClockOutName fields. If
        ' the call returns False, the map stays empty.
        If WelroDex.LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.List(Nothing, Me.SiteCode, (New String() {"ClockInName", "ClockOutName"}).ToList(), retvalues, False, False) Then

            For i As Integer = 0 To retvalues.Count - 1
                Dim id As String = retvalues(i).Mongo_Id
                Dim nm As String = retvalues(i).LocationName
                ' Location names are keyed by Mongo_Id, and when an id repeats, the first name
                ' read is the one kept.
                If Not rtList.ContainsKey(id) Then
                    rtList.Add(id, nm)
                End If
            Next

        End If

        Return rtList


    End Function

    Public Function _GetClockinLocationsForCurrentSite() As SortedList(Of String, String)
        Dim tmpList As New SortedList(Of String, String)

        ' The account is loaded before the API read, and the parent form is unlocked afterwards
        ' using ProgressCaption.
        CompilerShims.RosterHelpers.TryLoadAccount(SiteCode)

        tmpList = _GetClockinLocationsForCurrentSite_PureAPI()

        CompilerShims.RosterHelpers.UnlockForm(Me.ParentForm, Me.ProgressCaption, True, False)
        Return tmpList
    End Function

    ''' <summary>
    ''' Copies each non-null global from _comodFiles through Clone into its matching member field. A
    ''' null global leaves the earlier snapshot in place.
    ''' </summary>
    Public Sub SaveStateOfGlobals()
        ' An empty ProgressCaption takes the session username.
        If ProgressCaption = "" Then
            ProgressCaption = Cloud.Session.modSession.Username
        End If
        CompilerShims.RosterHelpers.UnlockForm(Me.ParentForm, Cloud.Session.modSession.Username, True, False)
        If _comodFiles.GarviDex IsNot Nothing Then
            GarviDexConfig = Clone(_comodFiles.GarviDex)
        End If
        If _comodFiles.GlobalSettings IsNot Nothing Then
            GlobalSettingsFile = Clone(_comodFiles.GlobalSettings)
        End If
        If _comodFiles.SiteSettings IsNot Nothing Then
            SiteConfig = Clone(_comodFiles.SiteSettings)
        End If
        If _comodFiles.Access IsNot Nothing Then
            AccessConfig = Clone(_comodFiles.Access)
        End If
        If _comodFiles.Groups IsNot Nothing Then
            GroupsConfig = Clone(_comodFiles.Groups)
        End If
        If _comodFiles.PubHols IsNot Nothing Then
            PublicHolidaysConfig = Clone(_comodFiles.PubHols)
        End If
        If _comodFiles.Batches IsNot Nothing Then
            BatchFile = Clone(_comodFiles.Batches)
        End If
        If _comodFiles.Depts IsNot Nothing Then
            DepartmentsConfig = Clone(_comodFiles.Depts)
        End If
        If _comodFiles.Avail IsNot Nothing Then
            AvailabilityConfig = Clone(_comodFiles.Avail)
        End If
        If _comodFiles.PayLevels IsNot Nothing Then
            PayLevelsConfig = Clone(_comodFiles.PayLevels)
        End If
    End Sub

    ''' <summary>
    ''' Returns the current value from _comodFiles through Clone. Accruals, Availability and Depts
    ''' have no branch and yield Nothing, and CustomisedAward returns CustomisedAwardData without
    ''' Clone.
    ''' </summary>
    Public Function GetCurrentGlobalsValue(whichglobal As eGlobalFiles) As Object
        Dim returnvalue As Object = Nothing

        Select Case whichglobal
            Case eGlobalFiles.Batches
                returnvalue = Clone(_comodFiles.Batches)
            Case eGlobalFiles.Accruals
            Case eGlobalFiles.Availability
            Case eGlobalFiles.Depts
            Case eGlobalFiles.GlobalSettings
                returnvalue = Clone(_comodFiles.GlobalSettings)
            Case eGlobalFiles.SiteSettings
                returnvalue = Clone(_comodFiles.SiteSettings)
            Case eGlobalFiles.GarviDex
                returnvalue = Clone(_comodFiles.GarviDex)
            Case eGlobalFiles.CustomisedAward
                returnvalue = CustomisedAwardData
            Case eGlobalFiles.Access
                returnvalue = Clone(_comodFiles.Access)
            Case eGlobalFiles.Groups
                returnvalue = Clone(_comodFiles.Groups)
            Case eGlobalFiles.PubHols
                returnvalue = Clone(_comodFiles.PubHols)
        End Select

        Return returnvalue

    End Function

End Class
End Namespace
