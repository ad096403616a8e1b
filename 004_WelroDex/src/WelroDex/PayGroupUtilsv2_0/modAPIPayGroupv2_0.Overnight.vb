Namespace WelroDex.PayGroupUtilsv2_0
Partial Public Module modAPIPayGroupv2_0

    ''' <summary>
    ''' Removes from Splits the time already covered by the neighbouring day's splits (Overlap),
    ''' so a shift running past midnight is not counted on both days. The overlapped part is cut
    ''' off the start or end of a split, a split wholly covered is dropped, and one with the overlap
    ''' in its middle is cut in two. Overlap is left as it is; Nothing on either side does nothing.
    ''' </summary>
    Public Sub UseOverlapSplitsToFixOverNightShift(ByVal Splits As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split),
                                                   ByVal Overlap As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split))
        If Splits Is Nothing OrElse Overlap Is Nothing OrElse Object.ReferenceEquals(Splits, Overlap) Then Exit Sub

        For o As Integer = 0 To Overlap.Count - 1
            Dim cover As ObsaTo.Core.Roster.Split = Overlap(o)
            For i As Integer = Splits.Count - 1 To 0 Step -1
                Dim s As ObsaTo.Core.Roster.Split = Splits(i)
                If cover.StartTime >= s.EndTime OrElse cover.EndTime <= s.StartTime Then Continue For

                If cover.StartTime <= s.StartTime AndAlso cover.EndTime >= s.EndTime Then
                    Splits.RemoveAt(i)
                ElseIf cover.StartTime <= s.StartTime Then
                    s.StartTime = cover.EndTime
                ElseIf cover.EndTime >= s.EndTime Then
                    s.EndTime = cover.StartTime
                Else
                    Dim tail As New ObsaTo.Core.Roster.Split
                    tail.StartTime = cover.EndTime
                    tail.EndTime = s.EndTime
                    tail.Department = s.Department
                    tail.Role = s.Role
                    tail.EndShiftType = s.EndShiftType
                    tail.Opt = s.Opt
                    s.EndTime = cover.StartTime
                    Splits.Insert(i + 1, tail)
                End If
            Next
        Next
    End Sub

End Module
End Namespace
