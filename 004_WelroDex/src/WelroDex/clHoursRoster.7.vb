' Sums the Span.Minutes values of the roster splits on a row's days, either for days 0–6, for days
' 7–13, or for day 0 up to a given index. Each sum can count only the splits flagged SendOnSMS.
' All three properties use the same loop and only read the Days collection, so they can be read in
' any order.
Imports System.Math

Namespace WelroDex
Partial Public Class clHoursRoster


    Partial Public Class clRow


        ''' <summary>
        ''' Covers Days(0) to Days(6). With a 30-minute split marked SendOnSMS and a 45-minute split
        ''' not marked on one day, ForSMSOnly True returns 30 and False returns 75.
        ''' </summary>
        ReadOnly Property MinutesRosteredForWeek1(ByVal ForSMSOnly As Boolean) As Long
            Get
                Dim i As Integer
                Dim j As Integer
                Dim ItemCount As Integer
                Dim TotalMinutes As Long

                TotalMinutes = 0
                For i = 0 To 6
                    ' A day with no split list adds nothing, and Count is never read on Nothing.
                    If Days(i).RosterSplits Is Nothing Then Continue For

                    ' An empty split list gives -1 here, so the inner loop does not run for that
                    ' day.
                    ItemCount = Days(i).RosterSplits.Count - 1
                    For j = 0 To ItemCount
                        If ForSMSOnly Then
                            If Days(i).RosterSplits(j).SendOnSMS Then
                                TotalMinutes += Days(i).RosterSplits(j).Span.Minutes
                            Else
                            End If
                        Else
                            TotalMinutes += Days(i).RosterSplits(j).Span.Minutes
                        End If
                    Next j
                Next i
                MinutesRosteredForWeek1 = TotalMinutes

            End Get
        End Property


        ''' <summary>
        ''' Same sum over Days(7) to Days(13), so Days needs at least 14 entries before this is
        ''' read.
        ''' </summary>
        ReadOnly Property MinutesRosteredForWeek2(ByVal ForSMSOnly As Boolean) As Long
            Get
                Dim i As Integer
                Dim j As Integer
                Dim ItemCount As Integer
                Dim TotalMinutes As Long

                TotalMinutes = 0
                For i = 7 To 13
                    If Days(i).RosterSplits Is Nothing Then Continue For


                    ItemCount = Days(i).RosterSplits.Count - 1
                    For j = 0 To ItemCount
                        If ForSMSOnly Then
                            If Days(i).RosterSplits(j).SendOnSMS Then
                                TotalMinutes += Days(i).RosterSplits(j).Span.Minutes
                            Else
                            End If
                        Else
                            TotalMinutes += Days(i).RosterSplits(j).Span.Minutes
                        End If
                    Next j
                Next i

                MinutesRosteredForWeek2 = TotalMinutes

            End Get
        End Property

        ''' <summary>
        ''' DayCnt is inclusive. DayCnt 13 sums the 14 days Days(0) to Days(13), and a negative
        ''' DayCnt returns 0 without reading Days.
        ''' </summary>
        ReadOnly Property MinutesRosteredTotal(ByVal ForSMSOnly As Boolean, ByVal DayCnt As Integer) As Long
            Get
                Dim i As Integer
                Dim j As Integer
                Dim ItemCount As Integer
                Dim TotalMinutes As Long

                TotalMinutes = 0
                For i = 0 To DayCnt
                    If Days(i).RosterSplits Is Nothing Then Continue For


                    ItemCount = Days(i).RosterSplits.Count - 1
                    For j = 0 To ItemCount
                        If ForSMSOnly Then
                            If Days(i).RosterSplits(j).SendOnSMS Then
                                TotalMinutes += Days(i).RosterSplits(j).Span.Minutes
                            Else
                            End If
                        Else
                            TotalMinutes += Days(i).RosterSplits(j).Span.Minutes
                        End If
                    Next j
                Next i

                MinutesRosteredTotal = TotalMinutes

            End Get
        End Property

    End Class

End Class
End Namespace
