' Keeps staff availability entries as a list, each entry holding a one- or two-week pattern of
' daily rules between a start and an end date, and answers whether a person can work a given
' period. A per-staff index (_CurrentAvailabilityByStaff) shadows the list: Add, Remove and
' RemoveAt keep it in step, and CurrentAvailabilityByStaff tops it up from the list on each call.
' Available reads that index for recent dates and scans the whole list for older ones. It then
' picks a day slot through the week rotation and Entry.GetIndex, and turns that day's rule into a
' warning message or an empty string.
Imports RosterComparisons

Namespace WelroDex
<Serializable()>
Public Class clAvailability
    Inherits List(Of clAvailability.Entry)

#Region "Variables/Properties/Enums"

    ''' <summary>
    ''' Orders entries by StartDate, ascending; with Reverse set the arguments are swapped so the
    ''' latest start comes first.
    ''' </summary>
    Public Class AvailSorter : Implements IComparer(Of Entry)
        Private SortReverse As Boolean
        Public Sub New(ByVal Reverse As Boolean)
            SortReverse = Reverse
        End Sub

        Public Function Compare(ByVal x As Entry, ByVal y As Entry) As Integer _
                            Implements IComparer(Of Entry).Compare
            If SortReverse Then
                Return (y.StartDate.CompareTo(x.StartDate))
            Else
                Return (x.StartDate.CompareTo(y.StartDate))
            End If
        End Function

    End Class

    ''' <summary>
    ''' Orders entries ascending by the date RosterComparison.GetLastSportalDate returns for each
    ''' entry and the site code given at construction.
    ''' </summary>
    Public Class SportalSorter : Implements IComparer(Of Entry)
        Private SiteCode As String
        Public Sub New(ByVal SiteCode As String)
            Me.SiteCode = SiteCode
        End Sub

        Public Function Compare(ByVal x As Entry, ByVal y As Entry) As Integer _
                            Implements IComparer(Of Entry).Compare

            Return Date.Compare(RosterComparison.GetLastSportalDate(x, SiteCode), RosterComparison.GetLastSportalDate(y, SiteCode))

        End Function

    End Class

    ''' <summary>
    ''' One availability rule set for one staff code over an inclusive date range, with a day slot
    ''' per weekday.
    ''' </summary>
    <Serializable()>
    Public Class Entry
        Public StaffCode As String
        Public StartDate As Date
        Public EndDate As Date
        Public FortnightlyCycle As Boolean = False
        ''' <summary>
        ''' -1 marks "not set"; the constructor replaces it with
        ''' _comodFiles.GarviDex.StartingWeekDayIndex.
        ''' </summary>
        Public StartingWeekDayIndex As Integer = -1
        ''' <summary>
        ''' Fourteen slots (0 to 13), enough for a fortnightly cycle; a weekly pattern uses 0 to 6.
        ''' </summary>
        Public rawDays(13) As clDay
        ''' <summary>
        ''' Reading maps the index through GetIndex, while writing stores into the raw slot as
        ''' given, so both refer to the same slot only when the GetIndex offset is zero.
        ''' </summary>
        Default Public Property Days(Index As Integer) As clDay
            Get
                Return rawDays(GetIndex(Index))
            End Get
            Set(ByVal value As clDay)
                rawDays(Index) = value
            End Set
        End Property
        ''' <summary>
        ''' Shifts a day index by the difference between this entry's week start and
        ''' _comodFiles.GarviDex's, wrapping by 14 for fortnightly rosters or entries and by 7
        ''' otherwise. Example: entry start 0, GarviDex start 3, weekly, Index 1 gives (1 - 3) Mod 7
        ''' = -2, and adding 7 gives slot 5.
        ''' </summary>
        Public Function GetIndex(ByVal Index As Integer) As Integer
            Dim ValdatoIndex As Integer = StartingWeekDayIndex - _comodFiles.GarviDex.StartingWeekDayIndex
            Dim CheckIndex As Integer = (Index + ValdatoIndex) Mod (If(GarviDex.FortnightlyRoster OrElse FortnightlyCycle, 14, 7))
            ' VB Mod keeps the sign of the dividend, so a negative offset can give a negative
            ' result that needs one modulus added back.
            If CheckIndex >= 0 Then Return CheckIndex
            Return (CheckIndex + If(GarviDex.FortnightlyRoster, 14, If(FortnightlyCycle, 14, 7)))
        End Function

        Public Sub New()
            For IDX As Integer = 0 To rawDays.Length - 1
                rawDays(IDX) = New clDay
            Next
            ' Field initialisers run before this line, so the check always passes here and the
            ' offset used by GetIndex starts at zero.
            If StartingWeekDayIndex = -1 Then StartingWeekDayIndex = _comodFiles.GarviDex.StartingWeekDayIndex
        End Sub
    End Class

    <Serializable()>
    Public Class clDay
        ''' <summary>
        ''' A new day allows any time; Span.StartTime is the limit for BEFORE and AFTER, and both
        ''' ends of Span bound BETWEEN and OUTSIDE.
        ''' </summary>
        Public AvailabilityType As enmAvailTypes = enmAvailTypes.ANY_TIME
        Public Span As New clPeriod(0, 0, 0, 0)
    End Class

#End Region '----------------------------------------------------------------------------------------------

    Public Sub New()
        Audit = New clAudit
    End Sub
    Public Audit As clAudit

    Public Sub SortByStartDate(ByVal Reverse As Boolean)
        MyBase.Sort(New AvailSorter(Reverse))
    End Sub
    Public Sub SortByRequestDate(ByVal SiteCode As String)
        MyBase.Sort(New SportalSorter(SiteCode))
    End Sub

    Public Function Add(ByVal StaffCode As String) As Entry
        Dim NewItem As New Entry
        NewItem.StaffCode = StaffCode
        MyBase.Add(NewItem)
        AddToCurrentList(NewItem)
        Return NewItem
    End Function
    ''' <summary>
    ''' The list and the index hold the entry returned by Clone, so callers that want to edit the
    ''' stored entry must use the return value.
    ''' </summary>
    Public Function Add(ByVal Avail As Entry) As Entry
        Dim NewItem As New Entry
        NewItem = Clone(Of Entry)(Avail)
        MyBase.Add(NewItem)
        AddToCurrentList(NewItem)
        Return NewItem
    End Function

    ''' <summary>
    ''' Returns the list's own result, but also tries the index, which does nothing if the staff
    ''' code has no key there.
    ''' </summary>
    Public Shadows Function Remove(ByVal ThisItem As Entry) As Boolean
        Remove = MyBase.Remove(ThisItem)
        RemoveFromCurrentList(ThisItem)
    End Function
    Public Overloads Sub RemoveAt(ByVal Index As Integer)
        ' An index outside the list makes Item throw; the empty Catch swallows it, so nothing is
        ' removed and no error reaches the caller.
        Try
            Dim ThisItem As Entry = Item(Index)
            MyBase.RemoveAt(Index)
            RemoveFromCurrentList(ThisItem)
        Catch
        End Try
    End Sub
    Private Sub RemoveFromCurrentList(ByVal ThisItem As Entry)
        If _CurrentAvailabilityByStaff Is Nothing Then _CurrentAvailabilityByStaff = New SortedList(Of String, List(Of Entry))
        ' Matches the same entry by reference, as the list removal does (Entry does not override
        ' Equals). Only the first match is removed.
        If _CurrentAvailabilityByStaff.ContainsKey(ThisItem.StaffCode) Then
            _CurrentAvailabilityByStaff(ThisItem.StaffCode).Remove(ThisItem)
        End If
    End Sub
    Private Sub AddToCurrentList(ByVal ThisItem As Entry)
        If _CurrentAvailabilityByStaff Is Nothing Then
            _CurrentAvailabilityByStaff = New SortedList(Of String, List(Of Entry))
        End If
        If Not _CurrentAvailabilityByStaff.ContainsKey(ThisItem.StaffCode) Then _
                        _CurrentAvailabilityByStaff.Add(ThisItem.StaffCode, New List(Of Entry))
        ' The Contains check keeps each entry at most once per staff, which matters because
        ' CurrentAvailabilityByStaff re-adds every qualifying entry on each call.
        If Not _CurrentAvailabilityByStaff(ThisItem.StaffCode).Contains(ThisItem) Then _CurrentAvailabilityByStaff(ThisItem.StaffCode).Add(ThisItem)
    End Sub

    ''' <summary>
    ''' Maps staff code to that person's entries. It is created lazily by whichever method runs
    ''' first, and keys stay even when their list becomes empty.
    ''' </summary>
    Private _CurrentAvailabilityByStaff As SortedList(Of String, List(Of Entry))
    ''' <summary>
    ''' Rescans the whole list on each call, adding entries whose EndDate is no earlier than one
    ''' month before today. The stored list is returned directly, so changes by the caller change
    ''' the index. An unknown code gets a new empty list that is not stored.
    ''' </summary>
    Public Function CurrentAvailabilityByStaff(ByVal StaffCode As String) As List(Of Entry)
        If _CurrentAvailabilityByStaff Is Nothing Then _CurrentAvailabilityByStaff = New SortedList(Of String, List(Of Entry))
        For X As Integer = 0 To Count - 1
            If Item(X).EndDate >= Now.Date.AddMonths(-1) Then AddToCurrentList(Item(X))
        Next
        If _CurrentAvailabilityByStaff.ContainsKey(StaffCode) Then Return _CurrentAvailabilityByStaff(StaffCode)
        Return New List(Of Entry)
    End Function

    Public Function Available(ByVal CheckDate As Date,
                              ByVal CheckDayIndex As Integer,
                              ByVal CheckSpan As clPeriod,
                              ByVal StaffCode As String,
                              ByVal StaffName As String) As String

        If StaffCode = "" Then Return ""
        ' Formatting and reparsing drops the time of day, so range checks compare whole days.
        Dim thisDate As Date = CDate(Format(CheckDate, "yyyy/MM/dd"))
        Dim Result As String = ""

        ' The index is only topped up with entries ending within the last month, so older dates
        ' scan the full list instead.
        If thisDate >= Now.AddMonths(-1) Then
            Dim AvailsForStaff As List(Of Entry) = CurrentAvailabilityByStaff(StaffCode)
            For Pos As Integer = 0 To AvailsForStaff.Count - 1

                '--- skip if staff codes are not the same...
                With AvailsForStaff(Pos)
                    If .StaffCode = StaffCode Then
                        ' Both ends are inclusive: a date equal to StartDate or EndDate counts as
                        ' inside the range.
                        If (DateDiff(DateInterval.Day, CDate(Format(.StartDate, "yyyy/MM/dd")), thisDate) >= 0) And
                           (DateDiff(DateInterval.Day, thisDate, CDate(Format(.EndDate, "yyyy/MM/dd"))) >= 0) Then
                            Dim DayIndexRotation As Integer = CheckDayIndex Mod (If(.FortnightlyCycle, 14, 7))
                            If Not GarviDex.FortnightlyRoster AndAlso .FortnightlyCycle Then
                                Dim dtDayA As Date = .StartDate
                                ' Counts whole weeks from StartDate, and odd weeks use the second
                                ' half of the cycle. Example: StartDate the 1st, date the 10th,
                                ' gives 9 \ 7 = 1, then 1 Mod 2 + 1 = 2, so CheckDayIndex 2
                                ' becomes slot 9.
                                If (CInt(DateDiff(DateInterval.Day, dtDayA, thisDate)) \ 7) Mod 2 + 1 = 2 Then DayIndexRotation += 7
                            End If
                            ' Days runs the rotated index through GetIndex as well, so the entry's
                            ' week-start offset also applies.
                            With .Days(DayIndexRotation)
                                ' Each covering entry overwrites Result in list order. The Case
                                ' Else branch clears it, and a rule that is met leaves it
                                ' unchanged, so the last entry that sets or clears Result decides.
                                Select Case .AvailabilityType
                                    Case enmAvailTypes.NOT_AT_ALL
                                        Result = StaffName & " is NOT available on this day."
                                    Case enmAvailTypes.BEFORE
                                        ' A conflict occurs if the period ends after the limit: a
                                        ' limit of 12:00 against a shift of 09:00 to 13:00
                                        ' triggers the message.
                                        If CheckSpan.EndTime > .Span.StartTime Then
                                            Result = StaffName & " is only available before " & .Span.StartTime.ToString(False, False) & "."
                                        End If
                                    Case enmAvailTypes.AFTER
                                        If CheckSpan.StartTime < .Span.StartTime Then
                                            Result = StaffName & " is only available after " & .Span.StartTime.ToString(False, False) & "."
                                        End If
                                    Case enmAvailTypes.BETWEEN
                                        ' A conflict occurs when the period is not wholly inside
                                        ' the allowed span. Example: allowed 09:00 to 17:00, shift
                                        ' 16:00 to 18:00, overlap 60 minutes is less than 120.
                                        If CheckSpan.OverlapMinutes(.Span) < CheckSpan.Minutes Then
                                            Result = StaffName & " is only available between " & .Span.StartTime.ToString(False, False) & " and " & .Span.EndTime.ToString(False, False) & "."
                                        End If
                                    Case enmAvailTypes.OUTSIDE
                                        ' Any overlap at all with the excluded span is a conflict.
                                        If CheckSpan.OverlapMinutes(.Span) > 0 Then
                                            Result = StaffName & " is NOT available between " & .Span.StartTime.ToString(False, False) & " and " & .Span.EndTime.ToString(False, False) & "."
                                        End If
                                    Case Else
                                        Result = ""
                                End Select
                            End With
                        End If
                    End If
                End With

            Next
        Else
            For Pos As Integer = 0 To Count - 1

                '--- skip if staff codes are not the same...
                With Item(Pos)
                    If .StaffCode = StaffCode Then
                        If (thisDate >= Format(.StartDate, "yyyy/MM/dd")) And (thisDate <= Format(.EndDate, "yyyy/MM/dd")) Then
                            ' A weekly roster with a fortnightly entry uses odd weeks from
                            ' StartDate for days 7 to 13, as in the path above.
                            Dim DayIndexRotation As Integer = CheckDayIndex Mod (If(.FortnightlyCycle, 14, 7))
                            If Not GarviDex.FortnightlyRoster AndAlso .FortnightlyCycle Then
                                Dim dtDayA As Date = .StartDate
                                If (CInt(DateDiff(DateInterval.Day, dtDayA, thisDate)) \ 7) Mod 2 + 1 = 2 Then DayIndexRotation += 7
                            End If
                            With .Days(DayIndexRotation)
                                Select Case .AvailabilityType
                                    Case enmAvailTypes.NOT_AT_ALL
                                        Result = StaffName & " is NOT available on this day."
                                    Case enmAvailTypes.BEFORE
                                        If CheckSpan.EndTime > .Span.StartTime Then
                                            Result = StaffName & " is only available before " & .Span.StartTime.ToString(False, False) & "."
                                        End If
                                    Case enmAvailTypes.AFTER
                                        If CheckSpan.StartTime < .Span.StartTime Then
                                            Result = StaffName & " is only available after " & .Span.StartTime.ToString(False, False) & "."
                                        End If
                                    Case enmAvailTypes.BETWEEN
                                        If CheckSpan.OverlapMinutes(.Span) < CheckSpan.Minutes Then
                                            Result = StaffName & " is only available between " & .Span.StartTime.ToString(False, False) & " and " & .Span.EndTime.ToString(False, False) & "."
                                        End If
                                    Case enmAvailTypes.OUTSIDE
                                        If CheckSpan.OverlapMinutes(.Span) > 0 Then
                                            Result = StaffName & " is NOT available between " & .Span.StartTime.ToString(False, False) & " and " & .Span.EndTime.ToString(False, False) & "."
                                        End If
                                    Case Else
                                        Result = ""
                                End Select
                            End With
                        End If
                    End If
                End With

            Next
        End If

        ' An empty string means a blank staff code, no covering entry, or no broken rule.
        If Result = "" Then Return ""
        Return Result
    End Function

End Class '--- clAvailability...
End Namespace
