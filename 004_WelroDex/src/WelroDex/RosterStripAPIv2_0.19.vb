' Resizes a shift in the roster strip while one of its edges is dragged. ResizeSplit turns the
' pointer position X into a new start or end time, snapping to the block under the pointer and
' keeping a minimum length of mInit.LastSlot, then passes the result through MaxSpanSize. If the
' span changed, it writes the times into ShiftRef entries through late-bound CallByName calls,
' whose member names come from the string table. It then refreshes the allowance inputs and the
' adjoining entry, repaints, and raises SelectionChanged. mAction must already hold the drag
' state.
Imports System.ServiceModel

Imports C1.C1Pdf

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl

#Region "Local Variables"
    'local variables

#End Region

#Region "Operational Procedures"
    'operational procedures
#Region "Resize Procedures"
    'resize procedures
    Private Sub ResizeSplit(X As Integer)
        'if x < 0 then beginning of roster strip
        Dim span As clPeriod = GetSpan(mAction.FirstMinute, mInit.[Date])
        ' lSpan is edited while span keeps the starting value for the comparison that decides
        ' whether anything is written back.
        Dim lSpan As New clPeriod(span)
        ' Slot 0 moves the start edge; any other slot moves the end edge.
        If mAction.SourceSlot = 0 Then
            If X < 0 Then
                lSpan.StartTime = mBlocks.StartTime
            ElseIf X > mBlocks.Right Then
                ' Past the right edge, the start is pulled to LastSlot minutes before the end. For
                ' example, an end of 600 with LastSlot 15 gives a start of 585.
                lSpan.StartTime = lSpan.EndTime - mInit.LastSlot
            Else
                ' A result of -1 from BlockContaining leaves the start where it was, but the
                ' minimum-length check below still applies.
                Dim lIx As Integer = BlockContaining(X)
                If lIx > -1 Then
                    lSpan.StartTime = mBlocks(lIx).Span.StartTime
                End If
                ' This keeps the minimum length. A snap that would leave 5 minutes when LastSlot
                ' is 15 resets the start to end minus 15.
                If GetPeriodMinutes(lSpan) < mInit.LastSlot Then
                    lSpan.StartTime = lSpan.EndTime - mInit.LastSlot
                End If
            End If
        Else
            If X > mBlocks.Right Then
                lSpan.EndTime = mBlocks.EndTime
            ElseIf X < 0 Then
                ' Dragging the end edge left of the strip gives the shortest allowed span from the
                ' current start.
                lSpan.EndTime = lSpan.StartTime + mInit.LastSlot
            Else
                Dim lIx As Integer = BlockContaining(X)
                If lIx > -1 Then
                    lSpan.EndTime = mBlocks(lIx).Span.EndTime
                End If
                If GetPeriodMinutes(lSpan) < mInit.LastSlot Then
                    lSpan.EndTime = lSpan.StartTime + mInit.LastSlot
                End If
            End If
        End If

        'adjust size to min/max/lock
        lSpan = MaxSpanSize(lSpan, False)

        ' Writes and events happen only when sizing actually changed the span.
        If lSpan <> span Then
            ' The entry at FirstMinute gets its start, then its end. Each is converted with ToDate
            ' against mInit.Date.
            CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304364), CallType.Get, mAction.FirstMinute), StringTable.StringTable.GetMessageText(63434), CallType.Let, lSpan.StartTime.ToDate(mInit.[Date], False))
            CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304364), CallType.Get, mAction.FirstMinute), StringTable.StringTable.GetMessageText(304380), CallType.Let, lSpan.EndTime.ToDate(mInit.[Date], False))

            ' The clone serves only as a lookup of each allowance's Ptype by API_ID.
            Dim lAllow As List(Of ObsaTo.Core.OptAllowance) = AllowanceHelpers.AllowanceUtils.CloneAllAllowances(_comodFiles.UserSettings.OptAllow)

            If CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304364), CallType.Get, mAction.FirstMinute), StringTable.StringTable.GetMessageText(304464), CallType.Get) IsNot Nothing Then
                ' The minute count is a difference of two members of the entry, read through a
                ' different string-table key than the one used for writing.
                Dim lMins As Integer = CInt(CallByName(CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304410), CallType.Get, mAction.FirstMinute), StringTable.StringTable.GetMessageText(304380), CallType.Get) - CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304410), CallType.Get, mAction.FirstMinute), StringTable.StringTable.GetMessageText(63434), CallType.Get), StringTable.StringTable.GetMessageText(304436), CallType.Get))
                ' lA is an Object because the upper bound comes from a late-bound call.
                For lA As Object = 0 To CallByName(CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304364), CallType.Get, mAction.FirstMinute), StringTable.StringTable.GetMessageText(304464), CallType.Get), StringTable.StringTable.GetMessageText(29330), CallType.Get) - 1
                    Dim lInput As ObsaTo.Core.OptAllowance.Input = CType(CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304364), CallType.Get, mAction.FirstMinute), StringTable.StringTable.GetMessageText(304464), CallType.Get, lA), ObsaTo.Core.OptAllowance.Input)
                    Dim lOptId As Integer = CInt(lInput.OptId)
                    For lJ As Integer = 0 To lAllow.Count - 1
                        If lAllow(lJ).API_ID = lOptId Then
                            ' Only Ptype 0 inputs take the minute count. Exit For stops at the
                            ' first matching API_ID, so later duplicates are ignored.
                            If lAllow(lJ).Ptype = 0 Then
                                lInput.Val = CStr(lMins)
                            End If
                            Exit For
                        End If
                    Next
                Next
            End If

            ' A LastMinute of -1 means no neighbouring entry shares the dragged edge.
            If mAction.LastMinute <> -1 Then
                ' The neighbour's touching edge follows the new boundary: its start takes the new
                ' end, or its end takes the new start.
                If mAction.TargetSlot = 0 Then
                    CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304364), CallType.Get, mAction.LastMinute), StringTable.StringTable.GetMessageText(63434), CallType.Let, lSpan.EndTime.ToDate(mInit.[Date], False))
                Else
                    CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304364), CallType.Get, mAction.LastMinute), StringTable.StringTable.GetMessageText(304380), CallType.Let, lSpan.StartTime.ToDate(mInit.[Date], False))
                End If

                ' The neighbour's allowance inputs get the same minute update as the first entry.
                If CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304364), CallType.Get, mAction.LastMinute), StringTable.StringTable.GetMessageText(304464), CallType.Get) IsNot Nothing Then
                    Dim lMinsLast As Integer = CInt(CallByName(CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304410), CallType.Get, mAction.LastMinute), StringTable.StringTable.GetMessageText(304380), CallType.Get) - CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304410), CallType.Get, mAction.LastMinute), StringTable.StringTable.GetMessageText(63434), CallType.Get), StringTable.StringTable.GetMessageText(304436), CallType.Get))
                    For lB As Object = 0 To CallByName(CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304364), CallType.Get, mAction.LastMinute), StringTable.StringTable.GetMessageText(304464), CallType.Get), StringTable.StringTable.GetMessageText(29330), CallType.Get) - 1
                        Dim lInputLast As ObsaTo.Core.OptAllowance.Input = CType(CallByName(CallByName(ShiftRef, StringTable.StringTable.GetMessageText(304364), CallType.Get, mAction.LastMinute), StringTable.StringTable.GetMessageText(304464), CallType.Get, lB), ObsaTo.Core.OptAllowance.Input)
                        Dim lOptIdLast As Integer = CInt(lInputLast.OptId)
                        For lK As Integer = 0 To lAllow.Count - 1
                            If lAllow(lK).API_ID = lOptIdLast Then
                                If lAllow(lK).Ptype = 0 Then
                                    lInputLast.Val = CStr(lMinsLast)
                                End If
                                Exit For
                            End If
                        Next
                    Next
                End If
            End If

            ' The strip is repainted before listeners hear of the change.
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
        End If
    End Sub
#End Region

#End Region

End Class
End Namespace
