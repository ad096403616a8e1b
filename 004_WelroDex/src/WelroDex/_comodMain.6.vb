' Merges clock times from a second clock file into an original one, day by day and staff entry by
' staff entry, and returns the original. It does this in two parallel forms: one matches days by
' index and staff by code, and the other matches days by date and staff by id. Both forms skip
' staff that the staff lookup does not know. A cloning helper supports the id-based merge. A split
' routine inserts one time split into a list and trims or divides the existing splits it overlaps.
Imports ObsaTo.Core
Imports APIv1 = SolriNia.Core

Namespace WelroDex
Partial Public Module _comodMain

    ''' <summary>
    ''' An entry whose staff has no match in the original is appended whole. A matched entry gains
    ''' only the clocks whose Time it does not already hold, and its times are then re-sorted.
    ''' </summary>
    Public Function MergeClockTimes(Staff As clStaff, ByVal OrigClockFile As clClockTimes, ByVal ClockFileToMerge As clClockTimes) As clClockTimes
        Dim z As Boolean = False
        For d As Integer = 0 To ClockFileToMerge.Days.Count - 1
            For ee As Integer = 0 To ClockFileToMerge.Days(d).Entries.Count - 1
                ' This check sits inside the entry loop, so each entry of a day beyond the
                ' original's day count is skipped.
                If d >= OrigClockFile.Days.Count Then Continue For
                Dim r As Boolean = False
                ' Duplicates are removed from this copy so that the merge file's own entry is left
                ' unchanged.
                Dim NewClocks As List(Of clClockTimes.clClock) = Clone(Of List(Of clClockTimes.clClock))(ClockFileToMerge.Days(d).Entries(ee).ClockTimes)
                Dim ix As Integer = -1
                For s As Integer = 0 To OrigClockFile.Days(d).Entries.Count - 1
                    If OrigClockFile.Days(d).Entries(s).StaffCode = ClockFileToMerge.Days(d).Entries(ee).StaffCode Then
                        r = True
                        ix = s
                        Exit For
                    End If
                Next
                ' Unknown staff are skipped even when a matching entry was found.
                If IndexOf(Staff, ClockFileToMerge.Days(d).Entries(ee).StaffCode, True) < 0 Then Continue For
                If r = False Then
                    ' The merge file's entry is added as it is, so its clocks are not
                    ' deduplicated.
                    OrigClockFile.Days(d).Entries.Add(ClockFileToMerge.Days(d).Entries(ee))
                    Continue For
                End If
                ' The loop walks backwards so that RemoveAt does not shift items not yet checked.
                ' For example, if the original holds 08:00 and 12:00 and the merge holds 08:00 and
                ' 13:00, then 08:00 is removed and only 13:00 is added.
                Dim k As Integer = NewClocks.Count - 1
                Do While k >= 0
                    Dim c As clClockTimes.clClock = NewClocks(k)
                    For tt As Integer = 0 To OrigClockFile.Days(d).Entries(ix).ClockTimes.Count - 1
                        If OrigClockFile.Days(d).Entries(ix).ClockTimes(tt).Time = c.Time Then
                            NewClocks.RemoveAt(k)
                            Exit For
                        End If
                    Next
                    k -= 1
                Loop
                z = False
                For k = 0 To NewClocks.Count - 1
                    z = True
                    OrigClockFile.Days(d).Entries(ix).ClockTimes.Add(NewClocks(k))
                Next
                ' The list is sorted only when at least one clock was added.
                If z Then OrigClockFile.Days(d).Entries(ix).ClockTimes.Sort(AddressOf SortTime)
            Next
        Next
        Return OrigClockFile
    End Function

    ''' <summary>
    ''' Nothing is returned as Nothing. When FASTER is set, the item is cloned through APIClone;
    ''' otherwise it is cloned by a JSON round trip using the item's runtime type.
    ''' </summary>
    Public Function BridatoAPIClone(Of T)(item As T) As T
        If item Is Nothing Then Return Nothing
        If FASTER = True Then
            Return APIClone(Of Object)(item)
        Else
            Return JSONDeserialise(JSONSerialise(item), item.GetType)
        End If
    End Function

    ''' <summary>
    ''' This uses the same algorithm as the overload above, but days are looked up by date key and
    ''' staff by StaffId, checked as a string against the staff list.
    ''' </summary>
    Public Function MergeClockTimes(ByVal OrigClockFile As ClockTimes, ByVal ClockFileToMerge As ClockTimes) As ClockTimes

        Dim z As Boolean = False
        For i As Integer = 0 To ClockFileToMerge.Days.Count - 1
            Dim d As Date = ClockFileToMerge.Days.Keys(i)
            For ee As Integer = 0 To ClockFileToMerge.Days(d).Entries.Count - 1
                ' Dates that the original file lacks are skipped.
                If Not OrigClockFile.Days.Items.ContainsKey(d) Then Continue For

                Dim r As Boolean = False

                Dim NewClocks As APIIDList(Of ClockTimes.ClockTime) = BridatoAPIClone(Of APIIDList(Of ClockTimes.ClockTime))(ClockFileToMerge.Days(d).Entries(ee).Times)
                Dim ix As Integer = -1
                For s As Integer = 0 To OrigClockFile.Days(d).Entries.Count - 1
                    If OrigClockFile.Days(d).Entries(s).StaffId = ClockFileToMerge.Days(d).Entries(ee).StaffId Then
                        r = True
                        ix = s
                        Exit For
                    End If
                Next
                If StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_comodFiles.StaffAPI, CStr(ClockFileToMerge.Days(d).Entries(ee).StaffId), True) < 0 Then Continue For
                If r = False Then
                    OrigClockFile.Days(d).Entries.Add(ClockFileToMerge.Days(d).Entries(ee))
                    Continue For
                End If
                Dim k As Integer = NewClocks.Count - 1
                Do While k >= 0
                    Dim c As ClockTimes.ClockTime = NewClocks(k)
                    For tt As Integer = 0 To OrigClockFile.Days(d).Entries(ix).Times.Count - 1
                        If OrigClockFile.Days(d).Entries(ix).Times(tt).Time = c.Time Then
                            NewClocks.RemoveAt(k)
                            Exit For
                        End If
                    Next
                    k -= 1
                Loop
                z = False
                For k = 0 To NewClocks.Count - 1
                    z = True
                    OrigClockFile.Days(d).Entries(ix).Times.Add(NewClocks(k))
                Next
                If z Then OrigClockFile.Days(d).Entries(ix).Times.Sort(AddressOf SortTime)
            Next
        Next
        Return OrigClockFile
    End Function

    ''' <summary>
    ''' If an existing split has the same times and role, the list is left untouched, because the
    ''' method exits before the assignment. If the role differs, that existing split is dropped. For
    ''' example, an existing 08:00–17:00 split with a new 12:00–13:00 split becomes 08:00–12:00 and
    ''' 13:00–17:00.
    ''' </summary>
    Public Sub CombineSplitAPI(ByRef SplitList As APIv1.APIIDGroupList(Of APIv1.Split), ByVal Split As APIv1.Split)

        'Work out goes first then deduct goes second
        Dim NewSplit As APIv1.APIIDGroupList(Of APIv1.Split) = Clone(Of APIv1.APIIDGroupList(Of APIv1.Split))(SplitList)
        ' The cloned list is cleared to give an empty list of the same kind.
        NewSplit.Clear()
        NewSplit.Add(Split)
        For j As Integer = 0 To SplitList.Count - 1
            Dim NewWork As APIv1.Split = Clone(Of APIv1.Split)(SplitList(j))
            If NewWork.StartTime = Split.StartTime And NewWork.EndTime = Split.EndTime Then
                If NewWork.Role <> Split.Role Then Continue For
                'Same Time, same Role - do nothing
                Exit Sub
            ElseIf NewWork.StartTime > Split.StartTime Then
                ' An existing split lying wholly inside the new one is dropped.
                If NewWork.EndTime < Split.EndTime Then
                    Continue For
                Else
                    ' A split that starts after the new one has its start moved to the new one's
                    ' end. It is kept unchanged if it starts at or after that end.
                    If NewWork.StartTime < Split.EndTime Then NewWork.StartTime = Split.EndTime
                    If NewWork.StartTime = NewWork.EndTime Then Continue For
                    NewSplit.Add(NewWork)
                End If
            ElseIf NewWork.EndTime > Split.StartTime Then
                ' A split that covers the whole new one is divided into a piece before and a piece
                ' after.
                If NewWork.EndTime > Split.EndTime Then
                    Dim TempSplit As APIv1.Split = Clone(Of APIv1.Split)(NewWork)
                    TempSplit.EndTime = Split.StartTime
                    NewWork.StartTime = Split.EndTime
                    NewSplit.Add(NewWork)
                    ' The earlier piece is left out when it has zero length.
                    If TempSplit.StartTime <> TempSplit.EndTime Then NewSplit.Add(TempSplit)
                Else
                    NewWork.EndTime = Split.StartTime
                    If NewWork.StartTime = NewWork.EndTime Then Continue For
                    NewSplit.Add(NewWork)
                End If
            Else
                NewSplit.Add(NewWork)
            End If
        Next

        NewSplit.Sort(AddressOf SortStartTime)
        ' The ByRef list is replaced only at the end, after the result has been sorted.
        SplitList = NewSplit
    End Sub

End Module
End Namespace
