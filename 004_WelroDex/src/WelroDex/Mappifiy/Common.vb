' Serializable classes hold an address result with its coordinates and distance, and a module
' builds lookup tables of roster shifts and clock times keyed by date and then staff key. The
' module also decides whether a staff member is visible from filter text or group membership. The
' index builders read the same FortnightlyRoster setting, so both cover the same 7 or 14 days from
' each start date.
Imports System.Windows.Forms
Imports ObsaTo
Imports ObsaTo.Core
Imports System.Reflection

Namespace WelroDex.Mappifiy
    <Serializable>
    Public Class Location
        ''' <summary>
        ''' Coordinates are stored as two separate Double values.
        ''' </summary>
        Public Property lat As Double
        Public Property lon As Double
    End Class

    <Serializable>
    Public Class Result
        Public Property buildingName As Object
        Public Property numberFirst As Integer
        Public Property numberFirstPrefix As Object
        Public Property numberFirstSuffix As Object
        Public Property numberLast As Object
        Public Property numberLastPrefix As Object
        Public Property numberLastSuffix As Object
        Public Property streetName As String
        Public Property streetType As String
        Public Property streetSuffixCode As Object
        Public Property suburb As String
        Public Property state As String
        Public Property postCode As String
        Public Property location As Location
        Public Property streetAddress As String
    End Class

    <Serializable>
    Public Class RootObject
        Public Property type As String
        ''' <summary>
        ''' The result is held as a nested Result object, so its location is reached through
        ''' result.location.
        ''' </summary>
        Public Property result As Result
        Public Property distanceInMetres As Double
    End Class
End Namespace

Namespace RosterQueries
    Friend Module RosterQueryHelpers

        ''' <summary>
        ''' Each roster is walked from its StartDate for 7 days, or 14 when FortnightlyRoster is
        ''' set, giving offsets 0 to 13. A date gets an entry only when that day has at least one
        ''' shift.
        ''' </summary>
        Public Function BuildRosterShiftIndex(rosters As List(Of Roster), settings As GarviDexSettings) As SortedList(Of Date, SortedList(Of String, Roster.Shift))
            Dim index As New SortedList(Of Date, SortedList(Of String, Roster.Shift))()
            For Each currentRoster As Roster In rosters
                Dim startDate As Date = currentRoster.StartDate
                For dayOffset As Integer = 0 To If(settings.FortnightlyRoster, 13, 6)
                    Dim rosterDate As Date = startDate.AddDays(dayOffset)
                    ' Every date in the walked range is expected to be present in Days, because it
                    ' is read directly without a key check.
                    With currentRoster.Days(rosterDate)
                        For shiftIndex As Integer = 0 To .Shifts.Count - 1
                            If Not index.ContainsKey(rosterDate) Then
                                index.Add(rosterDate, New SortedList(Of String, Roster.Shift)())
                            End If
                            ' The first shift seen for a staff code on a date is kept, and later
                            ' shifts for the same code are dropped, even when they come from
                            ' another roster.
                            If Not index(rosterDate).ContainsKey(.Shifts(shiftIndex).StaffCode) Then
                                index(rosterDate).Add(.Shifts(shiftIndex).StaffCode, .Shifts(shiftIndex))
                            End If
                        Next
                    End With
                Next
            Next
            Return index
        End Function

        ''' <summary>
        ''' Times are grouped by date, then by StaffId converted to a string. Unlike shifts, all
        ''' times are kept in the order they are met.
        ''' </summary>
        Public Function BuildClockTimeIndex(clockTimesList As List(Of ClockTimes), settings As GarviDexSettings) As SortedList(Of Date, SortedList(Of String, List(Of ClockTimes.ClockTime)))
            Dim index As New SortedList(Of Date, SortedList(Of String, List(Of ClockTimes.ClockTime)))()
            For Each weekTimes As ClockTimes In clockTimesList
                Dim startDate As Date = weekTimes.StartDate
                For dayOffset As Integer = 0 To If(settings.FortnightlyRoster, 13, 6)
                    Dim clockDate As Date = startDate.AddDays(dayOffset)
                    ' Dates missing from Days are skipped, so gaps in the clock data produce no
                    ' index entry.
                    If weekTimes.Days.Items.ContainsKey(clockDate) Then
                        With weekTimes.Days(clockDate)
                            For entryIndex As Integer = 0 To .Entries.Count - 1
                                If Not index.ContainsKey(clockDate) Then
                                    index.Add(clockDate, New SortedList(Of String, List(Of ClockTimes.ClockTime))())
                                End If
                                ' Two entries for the same staff on one date share one list, so
                                ' their times are merged.
                                If Not index(clockDate).ContainsKey(CStr(.Entries(entryIndex).StaffId)) Then
                                    index(clockDate).Add(CStr(.Entries(entryIndex).StaffId), New List(Of ClockTimes.ClockTime)())
                                End If
                                For timeIndex As Integer = 0 To .Entries(entryIndex).Times.Count - 1
                                    index(clockDate)(CStr(.Entries(entryIndex).StaffId)).Add(.Entries(entryIndex).Times(timeIndex))
                                Next
                            Next
                        End With
                    End If
                Next
            Next
            Return index
        End Function

        ''' <summary>
        ''' A non-empty filter overrides the group check entirely. With an empty filter and an empty
        ''' staffByGroup, every staff member is visible. Otherwise the staff code must appear in the
        ''' list stored under groupKey.
        ''' </summary>
        Public Function IsStaffVisible(groupKey As String, staff As StaffListItem, filterText As String, staffByGroup As SortedList(Of String, List(Of String))) As Boolean
            Dim visible As Boolean
            Dim staffCode As String = staff.Code
            If filterText <> "" Then
                visible = MatchesStaffFilter(staff, filterText)
            Else
                visible = staffByGroup.Count = 0 OrElse (staffByGroup.ContainsKey(groupKey) AndAlso staffByGroup(groupKey).Contains(staffCode))
            End If
            Return visible
        End Function

        Public Function MatchesStaffFilter(staff As StaffListItem, filterText As String) As Boolean
            If filterText <> "" Then
                ' The match is a case-insensitive substring test against first name, a table text,
                ' and surname. A filter of only spaces passes the non-empty test but trims to
                ' empty, and Contains of an empty string is True, so it matches everyone.
                Return (staff.FirstName.ToLower() & StringTable.StringTable.GetMessageText(4832) & staff.Surname.ToLower()).Contains(filterText.Trim().ToLower())
            End If
            Return True
        End Function

    End Module
End Namespace
