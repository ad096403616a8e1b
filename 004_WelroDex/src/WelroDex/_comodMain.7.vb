' Merges one new roster split into a day's list of splits so that the new split takes over its
' time range and existing splits are trimmed, cut in two or dropped around it. Two overloads work
' on API split lists, one taking an API split and one converting a roster split onto a given date.
' A third does the same on roster split collections. Each builds a fresh list, fills it with the
' new split plus the surviving pieces, sorts it and only then assigns it back through the ByRef
' argument. A separate routine hands leave dates to the portal submission.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Module _comodMain

    ''' <summary>
    ''' Works on a cloned copy, so the caller's SplitList is only replaced at the very end, and not
    ''' at all when an identical split already exists.
    ''' </summary>
    Public Sub CombineSplitAPI(ByRef SplitList As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split), ByVal Split As ObsaTo.Core.Roster.Split)

        Dim NewSplitList As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split) = Clone(SplitList)
        ClearSplits(NewSplitList)

        Dim i As Integer = 0
        Dim S As ObsaTo.Core.Roster.Split
        Dim ModS As ObsaTo.Core.Roster.Split

        ' The new split goes in first; surviving pieces of the existing splits are added around it
        ' and ordered by the sort at the end.
        NewSplitList.Add(Split)

        For i = 0 To SplitList.Count - 1
            S = Clone(SplitList(i))
            ' An exact time match with a different role is not re-added, so the new split replaces
            ' it.
            If S.StartTime = Split.StartTime And S.EndTime = Split.EndTime Then
                'EXACT MATCH
                If S.Role = Split.Role Then
                    ' Returning here skips the final assignment, so the caller's list stays
                    ' exactly as it was.
                    Return
                End If
            ElseIf S.StartTime > Split.StartTime Then
                ' A segment that starts later and ends at or after the new one is pushed to start
                ' at the new end. For example, new 09:00-12:00 with existing 10:00-14:00 gives
                ' 12:00-14:00. A zero-length result, or a segment inside the new one, is dropped.
                If S.EndTime >= Split.EndTime Then
                    If S.StartTime < Split.EndTime Then
                        S.StartTime = Split.EndTime
                    End If
                    If S.StartTime <> S.EndTime Then
                        NewSplitList.Add(S)
                    End If
                End If
            ElseIf S.EndTime > Split.StartTime Then
                ' The segment starts at or before the new one and ends inside it, so only its tail
                ' is cut back to the new start.
                If S.EndTime <= Split.EndTime Then
                    S.EndTime = Split.StartTime
                    If S.StartTime <> S.EndTime Then
                        NewSplitList.Add(S)
                    End If
                Else
                    ' The segment covers the new one on both sides and is cut in two. For example,
                    ' existing 08:00-17:00 with new 12:00-13:00 gives 08:00-12:00 and 13:00-17:00.
                    ModS = Clone(S)
                    ModS.EndTime = Split.StartTime
                    S.StartTime = Split.EndTime
                    ' The later piece is added without a length check because its end is strictly
                    ' after the new end.
                    NewSplitList.Add(S)
                    If ModS.StartTime <> ModS.EndTime Then
                        NewSplitList.Add(ModS)
                    End If
                End If
            Else
                ' This segment ends at or before the new start, so it does not overlap and is kept
                ' unchanged.
                NewSplitList.Add(S)
            End If
        Next

        ' Sorting by start time restores time order after the pieces were appended in loop order.
        NewSplitList.Sort(Function(x, y) x.StartTime.CompareTo(y.StartTime))
        SplitList = NewSplitList
    End Sub

    ''' <summary>
    ''' Converts the roster split to an API split on OnDate, copying department and role, then
    ''' applies the same trimming rules as the overload above.
    ''' </summary>
    Public Sub CombineSplitAPI(OnDate As Date, ByRef SplitList As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split), Split As clRoster.clSplit)

        Dim NewSplitList As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split) = Clone(SplitList)
        ClearSplits(NewSplitList)

        Dim i As Integer = 0
        Dim S As ObsaTo.Core.Roster.Split
        Dim ModS As ObsaTo.Core.Roster.Split
        Dim NewS As New ObsaTo.Core.Roster.Split

        With Split
            NewS.StartTime = .Span.StartTime.ToDate(OnDate, False)
            NewS.EndTime = .Span.EndTime.ToDate(OnDate, False)
            NewS.Department = .Department
            NewS.Role = .RoleType
        End With

        NewSplitList.Add(NewS)

        For i = 0 To GetSplitCount(SplitList) - 1
            S = Clone(SplitList.Item(i))
            ' Each comparison converts the split's span to a date on OnDate again, using the same
            ' arguments as the conversion used to build NewS.
            If S.StartTime = Split.Span.StartTime.ToDate(OnDate, False) And S.EndTime = Split.Span.EndTime.ToDate(OnDate, False) Then
                'EXACT MATCH
                If S.Role = Split.RoleType Then
                    Return
                End If
            ElseIf S.StartTime > Split.Span.StartTime.ToDate(OnDate, False) Then
                If S.EndTime >= Split.Span.EndTime.ToDate(OnDate, False) Then
                    If S.StartTime < Split.Span.EndTime.ToDate(OnDate, False) Then
                        S.StartTime = Split.Span.EndTime.ToDate(OnDate, False)
                    End If
                    If S.StartTime <> S.EndTime Then
                        NewSplitList.Add(S)
                    End If
                End If
            ElseIf S.EndTime > Split.Span.StartTime.ToDate(OnDate, False) Then
                If S.EndTime <= Split.Span.EndTime.ToDate(OnDate, False) Then
                    S.EndTime = Split.Span.StartTime.ToDate(OnDate, False)
                    If S.StartTime <> S.EndTime Then
                        NewSplitList.Add(S)
                    End If
                Else
                    ModS = Clone(S)
                    ModS.EndTime = Split.Span.StartTime.ToDate(OnDate, False)
                    S.StartTime = Split.Span.EndTime.ToDate(OnDate, False)
                    NewSplitList.Add(S)
                    If ModS.StartTime <> ModS.EndTime Then
                        NewSplitList.Add(ModS)
                    End If
                End If
            Else
                NewSplitList.Add(S)
            End If
        Next

        NewSplitList.Sort(Function(x, y) x.StartTime.CompareTo(y.StartTime))
        SplitList = NewSplitList
    End Sub

    ''' <summary>
    ''' Merges into a roster split collection instead of an API list, starting from an empty
    ''' collection rather than a cleared clone.
    ''' </summary>
    Public Sub CombineSplitNonAPI(ByRef SplitList As clRoster.clSplits, Split As clRoster.clSplit, StaffCode As String)
        Dim NewSplitList As clRoster.clSplits = New clRoster.clSplits
        Dim i As Integer = 0
        Dim S As clRoster.clSplit
        Dim ModS As clRoster.clSplit

        NewSplitList.Add(Split)

        For i = 0 To GetRosterSplitCount(SplitList) - 1
            S = Clone(SplitList.Item(i))

            ' A split with a blank department gets the staff member's home department before it is
            ' compared and re-added.
            If S.Department = "" Then
                S.Department = modSession.Username.GetStaffHomeDepartment(StaffCode)
            End If

            If S.Span.StartTime = Split.Span.StartTime And S.Span.EndTime = Split.Span.EndTime Then
                'EXACT MATCH
                If S.RoleType = Split.RoleType Then
                    ' As in the API versions, the caller's collection is left untouched, including
                    ' any department filled in above.
                    Return
                End If
            ElseIf S.Span.StartTime > Split.Span.StartTime Then
                If S.Span.EndTime >= Split.Span.EndTime Then
                    If S.Span.StartTime < Split.Span.EndTime Then
                        S.Span.StartTime = Split.Span.EndTime
                    End If
                    If S.Span.StartTime <> S.Span.EndTime Then
                        ' Trimmed pieces are added through AddSplit, while an untouched split
                        ' further down is added directly.
                        AddSplit(NewSplitList, S)
                    End If
                End If
            ElseIf S.Span.EndTime > Split.Span.StartTime Then
                If S.Span.EndTime <= Split.Span.EndTime Then
                    S.Span.EndTime = Split.Span.StartTime
                    If S.Span.StartTime <> S.Span.EndTime Then
                        AddSplit(NewSplitList, S)
                    End If
                Else
                    ModS = Clone(S)
                    ModS.Span.EndTime = Split.Span.StartTime
                    S.Span.StartTime = Split.Span.EndTime
                    AddSplit(NewSplitList, S)
                    If ModS.Span.StartTime <> ModS.Span.EndTime Then
                        AddSplit(NewSplitList, ModS)
                    End If
                End If
            Else
                NewSplitList.Add(S)
            End If
        Next

        ' SortSplits3 orders the new collection before it replaces the caller's.
        SortSplits3(NewSplitList)
        SplitList = NewSplitList
    End Sub


    Sub SaveLeaveDates(ForYear As String, Optional WhichForm As Form = Nothing, Optional MergeThisList As clsLeaveDates = Nothing)
        Dim DataList As clsLeaveDates = Nothing

        If MergeThisList Is Nothing Then
            ' Without a merge list, a clone of gLeaveDates is submitted rather than the shared
            ' global instance itself.
            DataList = Clone(gLeaveDates)
        Else
            DataList = MergeThisList
        End If

        ' MergeThisList is passed through as given, so it is Nothing here whenever the global
        ' dates were cloned.
        SubmitLeaveDatesToPortal(DataList, WhichForm, MergeThisList)
    End Sub
End Module
End Namespace
