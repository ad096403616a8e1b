' Looks up a staff member's entry in a day's Entries list by StaffId, adding a new entry when the
' lookup fails. The lookup is a linear scan that returns the first match, or -1.
Imports ObsaTo.Core.ClockTimes

Namespace StaffEntryLookup
Module EntryLookupModule

    Public Function FindOrAddEntry(ByRef DayItem As ObsaTo.Core.ClockTimes.Day, ByVal StaffId As Long) As Entry
        Dim idx As Integer
        idx = FindEntryIndex(DayItem, StaffId)
        Dim NewEntry As Entry
        ' A StaffId of zero or below always gets a new entry added, even when one already exists,
        ' so such ids can appear more than once in the list.
        If idx = -1 Or StaffId <= 0 Then
            NewEntry = New Entry
            NewEntry.StaffId = StaffId
            DayItem.Entries.Add(NewEntry)
            Return NewEntry
        Else
            Return DayItem.Entries(idx)
        End If
    End Function
    Public Function FindEntryIndex(ByVal DayItem As ObsaTo.Core.ClockTimes.Day, ByVal StaffId As Long) As Integer

        Dim i As Integer
        i = 0
        Dim iMaxX As Integer
        iMaxX = DayItem.Entries.Count - 1
        Do While i <= iMaxX
            If DayItem.Entries(i).StaffId = StaffId Then
                ''Found the staff member's entry.
                Return i
            End If
            i = i + 1
        Loop

        Return -1
    End Function

End Module
End Namespace
