Imports ObsaTo.Core.ClockTimes

Namespace ClockTimeOrdering
Module EntrySortingModule


    ''' <summary>
    ''' Sorts the entry's Times list in place; the sorter searches a copy of that list, taken before
    ''' sorting, when two times are equal.
    ''' </summary>
    Public Sub SortTimes(ByRef TimeEntry As ObsaTo.Core.ClockTimes.Entry)
        TimeEntry.Times.Sort(New TimeSorter(TimeEntry))
    End Sub
    ''' <summary>
    ''' Sorter that orders the clock times of an entry by time.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Private Class TimeSorter
        Implements IComparer(Of ClockTime)

        Private mEntry As Entry
        Private mTimes As System.Collections.Generic.List(Of ClockTime)

        Public Sub New(ByVal Entry As Entry)
            mEntry = Entry
            mTimes = New System.Collections.Generic.List(Of ClockTime)(Entry.Times.Cast(Of ClockTime)())
        End Sub

        ''' <summary>
        ''' Orders by Time first. On equal times where both are found in the entry, a clock-out
        ''' comes before a clock-in, and two clock-ins or two clock-outs tie. Any other equal-time
        ''' pair is ordered by API_ID.
        ''' </summary>
        Public Function Compare(ByVal x As ClockTime, ByVal y As ClockTime) As Integer Implements System.Collections.Generic.IComparer(Of ClockTime).Compare
            If x.Time = y.Time Then
                ''Same time: look up both in the entry's list.
                Dim indX As Integer = IndexOf(x)
                Dim indY As Integer = IndexOf(y)
                If indX >= 0 Then
                    If indY >= 0 Then
                        ''A clock-out sorts before a clock-in.
                        If x.IsClockIn = False Then
                            If y.IsClockIn = True Then
                                Return -1
                            End If
                        End If
                        If x.IsClockIn = True Then
                            If y.IsClockIn = True Then
                                Return 0
                            Else
                                ' A clock-in against a clock-out at the same time sorts after it,
                                ' mirroring the branch above.
                                Return 1
                            End If
                        End If
                        Return 0
                    End If
                End If
                ''Compare by API id.
                Dim idX As Long = x.API_ID
                Return idX.CompareTo(y.API_ID)
            Else
                ''Times do not equal. compare by time.
                Dim xi As Integer
                xi = x.Time.CompareTo(y.Time)
                Return xi
            End If
        End Function
        ''' <summary>
        ''' Linear search by API_ID; the first match wins and -1 means no match.
        ''' </summary>
        Private Function IndexOf(ByVal x As ClockTime) As Integer
            Dim stMaxI As Integer
            stMaxI = mTimes.Count - 1
            Dim i As Integer
            For i = 0 To stMaxI
                If mTimes(i).API_ID = x.API_ID Then
                    ''API ids match
                    Return i
                End If
            Next
            Return -1
        End Function
    End Class

End Module
End Namespace
