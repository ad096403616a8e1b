' Holds one submitted timesheet: columns and rows, per-day flags, notes, signatures, bookmarks and
' public-holiday parts for fourteen days, plus wage rates, terminations, staff, pay groups and an
' audit. Per-day data lives in public fields named raw..., one inner list per day, and is reached
' through indexed properties that rebuild a missing list to fourteen day slots before reading or
' writing it. Lookups by department scan the day's list in order and take the first match, and the
' setters update that match or append a new entry. The shared Friend helpers at the end hand their
' arguments straight to other classes and modules, adding at most a cast.
Imports System.Xml
Imports WelroDex.clGroups
Imports WelroDex.clPayGroups

Namespace WelroDex
<Serializable>
Partial Public Class clSubmitted
    Public TimeSheetStartDate As Date
    Public AccrualsProcessed As Boolean
    Public SoftwareVersion As String
    Public Columns As clColumns, Rows As clRows
    Public AllReallocatedToAnotherStore As Boolean
    ''' <summary>
    ''' The constructor sizes each of these arrays to fourteen elements, indexed 0 to 13, one per
    ''' day of the timesheet.
    ''' </summary>
    Public DayIsConfirmed() As Boolean, DayIsLocked() As Boolean, DayIsPublicHoliday() As Boolean
    ''' <summary>
    ''' One list of periods per day; DayPHParts and GetDayPHParts replace a day's list with the
    ''' single period clPeriod(0, 0, 24, 0) whenever that day's DayIsPublicHoliday flag is set.
    ''' </summary>
    Public rawDayPHParts As List(Of List(Of clPeriod))
    Public DayNotes() As String
    ''' <summary>
    ''' Who signed each confirmed day, as shown when a signature is about to be erased.
    ''' </summary>
    Public DayAuthor() As String
    Public rawDailySales As List(Of clDailySales)
    Private miTotalRowCount As Integer, miRowsProcessed As Integer
    Public WageRates As List(Of clWageRate)
    Public Terminations As List(Of clTerm)
    Public rawDeptsConfirmed As List(Of List(Of String))
    ''' <summary>
    ''' One inner list per day; each clDeptNotes pairs a department with its notes, and
    ''' DepartmentNotes pads this list to fourteen days before using it.
    ''' </summary>
    Public rawDeptNotes As List(Of List(Of clDeptNotes))
    Public rawBookmarks As List(Of List(Of clBookmark))
    Public AllowancesSavedAtLeastOnce As Boolean
    Public Audit As clAudit
    Private ReallocatedSiteCodes As List(Of String)
    Private SiteCode As String
    Public rawBookmarkStaffCode As List(Of clBookmark)
    Public OptAllow As List(Of clOptAllowance)
    ''' <summary>
    ''' The XML serializer writes PayGroups in the namespace PayGroupNS and Staff in StaffNS, so
    ''' stored data must use those same namespaces to be read back into these fields.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(Namespace:="PayGroupNS")>
    Public PayGroups As clPayGroup
    <System.Xml.Serialization.XmlElement(Namespace:="StaffNS")>
    Public Staff As clStaff
    Public IsSubmitted As Boolean
    Public CustomisedAward As ObsaTo.Core.CustomisedAward
    Public Event ProgressChanged As ProgressChangedEventHandler

    ''' <summary>
    ''' An empty timesheet: no columns or rows yet, fourteen unconfirmed days, and empty lists for
    ''' everything that is added later.
    ''' </summary>
    Public Sub New()
        Columns = New clColumns
        Rows = New clRows
        ' ReDim with an upper bound of 13 gives fourteen elements, indices 0 through 13.
        ReDim DayIsConfirmed(13)
        ReDim DayIsLocked(13)
        ReDim DayIsPublicHoliday(13)
        ReDim DayNotes(13)
        ReDim DayAuthor(13)
        ' The raw per-day lists start with a count of 0; the properties below add the fourteen day
        ' slots on first use.
        rawDayPHParts = New List(Of List(Of clPeriod))
        rawDailySales = New List(Of clDailySales)
        WageRates = New List(Of clWageRate)
        Terminations = New List(Of clTerm)
        rawDeptsConfirmed = New List(Of List(Of String))
        rawDeptNotes = New List(Of List(Of clDeptNotes))
        rawBookmarks = New List(Of List(Of clBookmark))
        Audit = New clAudit
        ReallocatedSiteCodes = New List(Of String)
        rawBookmarkStaffCode = New List(Of clBookmark)
        OptAllow = New List(Of clOptAllowance)
    End Sub

    ''' <summary>The notes of one day for one department ("" for the whole day).</summary>
    Public ReadOnly Property Item(ByVal DayIndex As Integer, ByVal Department As String) As String
        Get
            ' Read-only alias of the default property, so Item(3, "") gives the same text as the
            ' whole-day notes of day 3.
            Return DepartmentNotes(DayIndex, Department)
        End Get
    End Property

    ''' <summary>
    ''' Default property, so a timesheet can be indexed directly as s(day, department). DayIndex
    ''' must be below the list's count, which is at least 14 after padding, or the list indexer
    ''' throws ArgumentOutOfRangeException. If a department appears twice in a day, only the first
    ''' entry is read or written.
    ''' </summary>
    Default Public Property DepartmentNotes(ByVal DayIndex As Integer, ByVal Department As String) As String
        Get
            If rawDeptNotes Is Nothing Then
                rawDeptNotes = New List(Of List(Of clDeptNotes))
            End If
            ' Padding only appends, so a stored list with fewer days keeps its existing days at
            ' the same indices, and a longer list is left as it is.
            Do While rawDeptNotes.Count < 14
                rawDeptNotes.Add(New List(Of clDeptNotes))
            Loop
            For i As Integer = 0 To rawDeptNotes(DayIndex).Count - 1
                If rawDeptNotes(DayIndex)(i).Department = Department Then
                    Return rawDeptNotes(DayIndex)(i).Notes
                End If
            Next
            ' A department with no notes reads as "" and no entry is added, so reading never grows
            ' the list.
            Return ""
        End Get
        Set(ByVal value As String)
            If rawDeptNotes Is Nothing Then
                rawDeptNotes = New List(Of List(Of clDeptNotes))
            End If
            Do While rawDeptNotes.Count < 14
                rawDeptNotes.Add(New List(Of clDeptNotes))
            Loop
            For i As Integer = 0 To rawDeptNotes(DayIndex).Count - 1
                If rawDeptNotes(DayIndex)(i).Department = Department Then
                    rawDeptNotes(DayIndex)(i).Notes = value
                    Exit Property
                End If
            Next
            ' No entry matched, so one is appended; through this setter each department gets at
            ' most one entry per day.
            Dim note As New clDeptNotes
            note.Department = Department
            note.Notes = value
            rawDeptNotes(DayIndex).Add(note)
        End Set
    End Property

    ''' <summary>
    ''' One bookmarked staff code per department for the whole timesheet, not per day; it reads as
    ''' "" when the department has none, and setting it updates the first match or appends.
    ''' </summary>
    Public Property BookmarkStaffCode(ByVal Department As String) As String
        Get
            If rawBookmarkStaffCode Is Nothing Then
                rawBookmarkStaffCode = New List(Of clBookmark)
            End If
            For i As Integer = 0 To rawBookmarkStaffCode.Count - 1
                If rawBookmarkStaffCode(i).Department = Department Then
                    Return rawBookmarkStaffCode(i).StaffCode
                End If
            Next
            Return ""
        End Get
        Set(ByVal value As String)
            If rawBookmarkStaffCode Is Nothing Then
                rawBookmarkStaffCode = New List(Of clBookmark)
            End If
            For i As Integer = 0 To rawBookmarkStaffCode.Count - 1
                If rawBookmarkStaffCode(i).Department = Department Then
                    rawBookmarkStaffCode(i).StaffCode = value
                    Exit Property
                End If
            Next
            Dim bookmark As New clBookmark
            bookmark.Department = Department
            bookmark.StaffCode = value
            rawBookmarkStaffCode.Add(bookmark)
        End Set
    End Property

    Public Property Bookmark(ByVal DayIndex As Integer, ByVal Department As String) As clBookmark
        Get
            ' Unlike DepartmentNotes, the list is rebuilt only when it is missing or empty; a
            ' non-empty list shorter than fourteen is not padded, so a DayIndex past its count
            ' throws.
            If rawBookmarks Is Nothing OrElse rawBookmarks.Count = 0 Then
                rawBookmarks = New List(Of List(Of clBookmark))
                For i As Integer = 0 To 13
                    rawBookmarks.Add(New List(Of clBookmark))
                Next
            End If
            For i As Integer = 0 To rawBookmarks(DayIndex).Count - 1
                If rawBookmarks(DayIndex)(i).Department = Department Then
                    Return rawBookmarks(DayIndex)(i)
                End If
            Next
            ' Reading a department with no bookmark adds a new one and returns that stored object.
            ' Changes made to the returned bookmark therefore change the timesheet itself.
            Dim newBookmark As New clBookmark
            newBookmark.Department = Department
            rawBookmarks(DayIndex).Add(newBookmark)
            Return newBookmark
        End Get
        Set(ByVal value As clBookmark)
            If rawBookmarks Is Nothing OrElse rawBookmarks.Count = 0 Then
                rawBookmarks = New List(Of List(Of clBookmark))
                For i As Integer = 0 To 13
                    rawBookmarks.Add(New List(Of clBookmark))
                Next
            End If
            For i As Integer = 0 To rawBookmarks(DayIndex).Count - 1
                If rawBookmarks(DayIndex)(i).Department = Department Then
                    ' The matched entry is replaced by value as given; the match uses the
                    ' Department argument, and value keeps whatever Department it already holds.
                    rawBookmarks(DayIndex)(i) = value
                    Exit Property
                End If
            Next
            rawBookmarks(DayIndex).Add(value)
        End Set
    End Property

    Public Property DayPHParts(ByVal Index As Integer) As List(Of clPeriod)
        Get
            If rawDayPHParts Is Nothing OrElse rawDayPHParts.Count = 0 Then
                rawDayPHParts = New List(Of List(Of clPeriod))
                For i As Integer = 0 To 13
                    rawDayPHParts.Add(New List(Of clPeriod))
                Next
            End If
            ' On a public holiday the day's stored list is replaced on every read, so periods
            ' stored earlier for that day are discarded.
            If DayIsPublicHoliday(Index) Then
                rawDayPHParts(Index) = New List(Of clPeriod)
                rawDayPHParts(Index).Add(New clPeriod(0, 0, 24, 0))
            End If
            Return rawDayPHParts(Index)
        End Get
        Set(ByVal value As List(Of clPeriod))
            If rawDayPHParts Is Nothing OrElse rawDayPHParts.Count = 0 Then
                rawDayPHParts = New List(Of List(Of clPeriod))
                For i As Integer = 0 To 13
                    rawDayPHParts.Add(New List(Of clPeriod))
                Next
            End If
            If DayIsPublicHoliday(Index) Then
                rawDayPHParts(Index) = New List(Of clPeriod)
                rawDayPHParts(Index).Add(New clPeriod(0, 0, 24, 0))
            End If
            ' value is stored exactly as passed, so it is what the day holds afterwards. An empty
            ' list clears the flag: setting day 5 to an empty list makes DayIsPublicHoliday(5)
            ' False, while a non-empty list never sets the flag. Passing Nothing throws at the
            ' Count check.
            rawDayPHParts(Index) = value
            If rawDayPHParts(Index).Count = 0 Then
                DayIsPublicHoliday(Index) = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Applies the public-holiday rule to all fourteen days and returns the stored list itself
    ''' rather than a copy, so a caller's changes alter this timesheet. A flagged day whose index is
    ''' past the count of a short non-empty list throws.
    ''' </summary>
    Public Function GetDayPHParts() As List(Of List(Of clPeriod))
        Dim i As Integer
        If rawDayPHParts Is Nothing OrElse rawDayPHParts.Count = 0 Then
            rawDayPHParts = New List(Of List(Of clPeriod))
            For i = 0 To 13
                rawDayPHParts.Add(New List(Of clPeriod))
            Next
        End If
        For dayIndex As Integer = 0 To 13
            If DayIsPublicHoliday(dayIndex) Then
                rawDayPHParts(dayIndex) = New List(Of clPeriod)
                rawDayPHParts(dayIndex).Add(New clPeriod(0, 0, 24, 0))
            End If
        Next
        Return rawDayPHParts
    End Function

    Public Function GetHourlyCosts(ByVal DayIndex As Integer, ByVal ByDepartment As Boolean) As TimeCosts
        ' Method form of HourlyCosts, called with the same two arguments.
        Return HourlyCosts(DayIndex, ByDepartment)
    End Function

    ''' <summary>
    ''' The shared helpers from here on take their arguments as Object and pass them on unchanged. A
    ''' wrong argument type fails inside the callee, or, for the DirectCast helpers, with
    ''' InvalidCastException at the cast.
    ''' </summary>
    Friend Shared Function CountStrings(ByVal a As Object) As Integer
        Return Global.WelroDex.AccrualUtilsv2_0.modAPIAccrualv2_0.CountStrings(a)
    End Function

    Friend Shared Function GetOverlapMinutes(ByVal a As Object, ByVal b As Object) As Integer
        Return Global.WelroDex.RosterStripAPIv1_0.GetOverlapMinutes(a, b)
    End Function

    Friend Shared Function GetSplitBreakDifferential(ByVal a As Object) As Integer
        Return Global.WelroDex.RosterStripAPIv1_0.GetSplitBreakDifferential(a)
    End Function

    Friend Shared Function IndexOfAllowance(ByVal a As Object, ByVal b As Object) As Integer
        Return Global.WelroDex.RosterStripAPIv1_0.IndexOfAllowance(a, b)
    End Function

    Friend Shared Function IsEntryTerminated(ByVal entry As Object) As Boolean
        Return Global.RosterPrinting2.RosterPrintHelper.IsEntryTerminated(entry)
    End Function

    Friend Shared Function GetPeriodCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clPeriod)).Count
    End Function

    Friend Shared Function GetPubHolCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clPubHols.Entry)).Count
    End Function

    Friend Shared Function CountRows(ByVal list As Object) As Integer
        ' Counts any ICollection, not just rows; Nothing throws NullReferenceException.
        Return DirectCast(list, ICollection).Count
    End Function

    Friend Shared Function IndexOfStaff(ByVal staff As Object, ByVal staffCode As Object, ByVal includeTerminated As Boolean) As Integer
        ' staffCode is converted with CStr before the lookup; includeTerminated goes through
        ' unchanged.
        Return DirectCast(staff, Global.WelroDex.clStaff).IndexOf(CStr(staffCode), includeTerminated)
    End Function

    Friend Shared Function GetPathValue(ByVal paths As Object, ByVal firstKey As Object, ByVal secondKey As Object) As Object
        Return Global.WelroDex.frmMultiSiteTimeSheets.GetPathByKeys(paths, firstKey, secondKey)
    End Function

    Friend Shared Function IndexOfSite(ByVal sites As Object, ByVal siteName As Object) As Integer
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function

    ''' <summary>Money with two decimal places, as the split's description shows it.</summary>
    Friend Const gc2FigureCurrency As String = "0.00"

    ''' <summary>
    ''' The hourly rate a pay column pays the staff member at: the column's fixed rate when it
    ''' has one (GetFixedRate gives -1 when not), else the staff member's base rate at the date.
    ''' </summary>
    Friend Shared Function ResolveBaseRate(ByVal column As clGroups.clColumn, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward, ByVal staffEntry As clStaff.Entry, ByVal atDate As Date, ByVal regardlessIfNonAdmin As Boolean) As Single
        ' -1 is compared exactly: a fixed rate of 25.5 is returned as it is, while -1 falls back
        ' to the staff member's base rate at atDate, with regardlessIfNonAdmin passed through.
        Dim fixedRate As Single = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(column, siteCustomisedAward)
        If fixedRate <> -1 Then Return fixedRate
        Return staffEntry.GetBaseHourlyRate(atDate, regardlessIfNonAdmin)
    End Function

    Friend Shared Function ResolveMultiplier(ByVal column As clGroups.clColumn, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        Return AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(column, siteCustomisedAward)
    End Function

    ''' <summary>
    ''' Same body as ResolveMultiplier; only the way its parameter type is written differs, clColumn
    ''' being resolved through the file's imports.
    ''' </summary>
    Friend Shared Function ResolveColumnMultiplier(ByVal column As clColumn, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        Return AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(column, siteCustomisedAward)
    End Function

    Friend Shared Function ResolveLoadedHourlyRate(ByVal baseRate As Single, ByVal multiplier As Single, ByVal casLoad As clGroups.clCasLoad, ByVal noCasLoad As Boolean) As Single
        ' All four arguments go unchanged to GetHourlyRateLoadedAndMultiplied on _comodMain, which
        ' computes the rate.
        Return _comodMain.GetHourlyRateLoadedAndMultiplied(baseRate, multiplier, casLoad, noCasLoad)
    End Function

    Friend Shared Sub FillPaySpread(ByVal paySpread As clPaySpread, ByVal roster As clRoster, ByVal submitted As clSubmitted)
        ' The pay spread fills itself from the roster and the timesheet passed in.
        paySpread.Fill(roster, submitted)
    End Sub

    Friend Shared Function IsTerminatedBefore(ByVal staffEntry As clStaff.Entry, ByVal beforeDate As Date) As Boolean
        Return staffEntry.WasTerminatedBefore(beforeDate)
    End Function

    Friend Shared Function IsStartingAfter(ByVal staffEntry As clStaff.Entry, ByVal afterDate As Date) As Boolean
        Return staffEntry.WillStartAfter(afterDate)
    End Function

    Friend Shared Function PeriodContainsTime(ByVal period As clPeriod, ByVal time As clTime, ByVal includeBounds As Boolean) As Boolean
        Return period.Contains(time, includeBounds)
    End Function

    Friend Shared Function IsTimeAtOrAfter(ByVal time As clTime, ByVal other As clTime) As Boolean
        ' These four comparisons use clTime's own operators; IsTimeAtOrAfter and
        ' IsTimeGreaterOrEqual give the same result for the same arguments.
        Return time >= other
    End Function

    Friend Shared Function IsTimeAtOrBefore(ByVal time As clTime, ByVal other As clTime) As Boolean
        Return time <= other
    End Function

    Friend Shared Function IsTimeGreaterOrEqual(ByVal time As clTime, ByVal other As clTime) As Boolean
        Return time >= other
    End Function

    Friend Shared Function IsTimeLessThan(ByVal time As clTime, ByVal other As clTime) As Boolean
        Return time < other
    End Function

    Friend Shared Function RowHasPaidSplit(ByVal row As clRow) As Boolean
        Return row.HasAtLeastOnePaidSplit()
    End Function

    Friend Shared Function RowUsesFixedHours(ByVal row As clRow, ByVal stfUse As clStaff, ByVal payUse As clGroups.clPayGroup) As Boolean
        Return row.UsesFixedHours(stfUse, payUse)
    End Function

    Friend Shared Function CountColumns(ByVal columns As Object) As Integer
        Return DirectCast(columns, System.Collections.ICollection).Count
    End Function

    Friend Shared Sub RowFixDepartments(ByVal row As clRow, ByVal stfUse As clStaff)
        row.FixInvalidDepartments(stfUse)
    End Sub

    ''' <summary>The staff member's group in the pay group; Nothing when there is none.</summary>
    Friend Shared Function GetPayGroupByCode(ByVal stfUse As clStaff, ByVal staffCode As String, ByVal payUse As clGroups.clPayGroup) As clGroups.clGroup
        Return stfUse.GetPayGroupInfo(staffCode, payUse).Group
    End Function

    ''' <summary>
    ''' The part of Span that falls inside Window; an empty period (0 minutes) when they do not
    ''' overlap.
    ''' </summary>
    Friend Shared Function MarkOffRta(ByVal span As clPeriod, ByVal window As clPeriod) As clPeriod
        ' Both ends are taken as minutes since midnight. Span 8:00–17:00 (480–1020) and window
        ' 12:00–20:00 (720–1200) give start 720 and end 1020, so the result is 12:00–17:00.
        Dim startMinutes As Integer = Math.Max(span.StartTime.MinutesSinceMidnight, window.StartTime.MinutesSinceMidnight)
        Dim endMinutes As Integer = Math.Min(span.EndTime.MinutesSinceMidnight, window.EndTime.MinutesSinceMidnight)
        ' With no overlap the end is raised to the start, so the empty result sits at the later
        ' start time and not at midnight: span 480–600 and window 720–900 give 720–720.
        If endMinutes < startMinutes Then endMinutes = startMinutes
        Return New clPeriod(New clTime(startMinutes), New clTime(endMinutes))
    End Function

    Friend Shared Function GetMinutesBeforeTime(ByVal span As clPeriod, ByVal time As clTime) As Integer
        ' This and the next two helpers call the clPeriod method of the same meaning on span.
        Return span.MinutesBefore(time)
    End Function

    Friend Shared Function GetMinutesAfterTime(ByVal span As clPeriod, ByVal time As clTime) As Integer
        Return span.MinutesAfter(time)
    End Function

    Friend Shared Function GetPeriodOverlapMinutes(ByVal span As clPeriod, ByVal period As clPeriod) As Integer
        Return span.OverlapMinutes(period)
    End Function

    ''' <summary>Empties the list of reallocated site codes (a list not yet made needs no emptying).</summary>
    Private Shared Sub ClearStrings(ByVal list As List(Of String))
        ' Calling Clear keeps the same list object and only removes its items.
        If list IsNot Nothing Then list.Clear()
    End Sub
End Class
End Namespace
