' Clamps a proposed shift span on a roster strip so it does not overlap neighbouring spans.
' MaxSpanSize narrows it in stages: against a linked span, then against the day's other spans,
' then against the last span of the fixed previous day and the first span of the fixed next day.
' Each stage keeps a spacing of mInit.SlotCount plus any linked-span gap. It reads the current
' drag state from mAction and mInit, so that state must be set before it is called.
Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits System.Windows.Forms.UserControl

#Region "Shift Span"

    ''' <summary>
    ''' The side being dragged, mAction.SourceSlot, picks which bound can change: a Left drag can
    ''' only push the start later, and any other drag can only pull the end earlier.
    ''' ForceCheckBothSides also lets both adjacent days constrain the span.
    ''' </summary>
    Private Function MaxSpanSize(ByVal NewSpan As clPeriod, Optional ByVal ForceCheckBothSides As Boolean = False) As clPeriod
        ' These working bounds only ever tighten. The later adjacent-day tests still compare
        ' against the untouched NewSpan times.
        Dim newStart As clTime = New clTime(NewSpan.StartTime)
        Dim newEnd As clTime = New clTime(NewSpan.EndTime)
        Dim endGap As Integer = 0
        Dim startGap As Integer = 0
        Dim linkedSpan As clPeriod
        Dim lastIndex As Integer
        Dim span As clPeriod
        Dim prevDaySpan As Object
        Dim prevPeriod As clPeriod
        Dim nextDaySpan As Object
        Dim nextPeriod As clPeriod

        ' A value of -1 means there is no linked span. Otherwise a gap of mInit.LastSlot is kept
        ' from the linked span's end (TargetSlot 0) or its start. For example, a linked end E with
        ' LastSlot 2 caps newEnd at E - 2. The same gap is then added to every later spacing on
        ' that side.
        If mAction.LastMinute <> -1 Then
            linkedSpan = GetSpan(mAction.LastMinute, mInit.Date)
            If mAction.TargetSlot = 0 Then
                endGap = mInit.LastSlot
                If newEnd > linkedSpan.EndTime - endGap Then
                    newEnd = linkedSpan.EndTime - endGap
                End If
            Else
                startGap = mInit.LastSlot
                If newStart < linkedSpan.StartTime + startGap Then
                    newStart = linkedSpan.StartTime + startGap
                End If
            End If
        End If

        ' The upper bound is read through two late-bound property lookups on ShiftRef, minus one,
        ' so a zero result gives an empty loop.
        lastIndex = CInt(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) - 1)
        For index As Integer = 0 To lastIndex
            ' The dragged span (FirstMinute) and the linked span (LastMinute) are skipped, so
            ' neither can block itself.
            If index <> mAction.FirstMinute Then
                If index <> mAction.LastMinute Then
                    span = GetSpan(index, mInit.Date)
                    If mAction.SourceSlot = ClickMode.Left Then
                        ' For a Left drag, only spans ending before the new end push the start.
                        ' For example, a span ending at 8 with SlotCount 1 and startGap 0 raises
                        ' newStart to at least 9.
                        If span.EndTime < newEnd Then
                            If newStart < span.EndTime + mInit.SlotCount + startGap Then
                                newStart = span.EndTime + mInit.SlotCount + startGap
                            End If
                        End If
                    Else
                        If span.StartTime > newStart Then
                            If newEnd > span.StartTime - mInit.SlotCount - endGap Then
                                newEnd = span.StartTime - mInit.SlotCount - endGap
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' The previous day counts only if it holds any spans and either both sides are forced or
        ' the drag is from the left. Its last entry is the one nearest this day.
        If CallByName(CallByName(mFixedPrevDay, StringTable.StringTable.GetMessageText(304364), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) > 0 Then
            If ForceCheckBothSides OrElse mAction.SourceSlot = ClickMode.Left Then
                prevDaySpan = CallByName(mFixedPrevDay, CStr(LookupResourceObject(304364)), CallType.Get, CallByName(CallByName(mFixedPrevDay, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) - 1)
                ' Only an entry whose difference of the two time properties is positive is treated
                ' as a real span.
                If CallByName(CallByName(prevDaySpan, CStr(LookupResourceObject(304380)), CallType.Get) - CallByName(prevDaySpan, CStr(LookupResourceObject(63434)), CallType.Get), StringTable.StringTable.GetMessageText(304436), CallType.Get) > 0 Then
                    prevPeriod = New clPeriod(mInit.Date, CDate(CallByName(prevDaySpan, CStr(LookupResourceObject(63434)), CallType.Get)), CDate(CallByName(prevDaySpan, StringTable.StringTable.GetMessageText(304380), CallType.Get)))
                    ' The previous-day span limits the start only when the requested start reaches
                    ' into or before its end.
                    If NewSpan.StartTime <= prevPeriod.EndTime Then
                        If newStart < prevPeriod.EndTime + mInit.SlotCount + startGap Then
                            newStart = prevPeriod.EndTime + mInit.SlotCount + startGap
                        End If
                    End If
                End If
                prevDaySpan = Nothing
            End If
        End If

        ' This mirrors the previous-day check, using the next day's first entry (index 0) to cap
        ' the end for right drags.
        If CallByName(CallByName(mFixedNextDay, StringTable.StringTable.GetMessageText(304364), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) > 0 Then
            If ForceCheckBothSides OrElse mAction.SourceSlot = ClickMode.Right Then
                nextDaySpan = CallByName(mFixedNextDay, CStr(LookupResourceObject(304364)), CallType.Get, 0)
                If CallByName(CallByName(nextDaySpan, CStr(LookupResourceObject(304380)), CallType.Get) - CallByName(nextDaySpan, StringTable.StringTable.GetMessageText(63434), CallType.Get), StringTable.StringTable.GetMessageText(304436), CallType.Get) > 0 Then
                    nextPeriod = New clPeriod(mInit.Date, CDate(CallByName(nextDaySpan, CStr(LookupResourceObject(63434)), CallType.Get)), CDate(CallByName(nextDaySpan, CStr(LookupResourceObject(304380)), CallType.Get)))
                    If NewSpan.EndTime >= nextPeriod.StartTime Then
                        If newEnd > nextPeriod.StartTime - mInit.SlotCount - endGap Then
                            newEnd = nextPeriod.StartTime - mInit.SlotCount - endGap
                        End If
                    End If
                End If
                nextDaySpan = Nothing
            End If
        End If

        ' The result is a new period built from the tightened start and end.
        Return New clPeriod(newStart, newEnd)
    End Function

#End Region

#Region "Private Controls"

#End Region

#Region "Public Structures and Enums"

#End Region
End Class
End Namespace
