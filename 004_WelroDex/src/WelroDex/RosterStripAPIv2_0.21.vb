Imports System.Drawing.Drawing2D

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl

#Region "MouseEvents"

    Private Sub MicroResizeSplit(ByVal X As Integer)
        Dim m As clPeriod
        Dim old As clPeriod = GetSpan(mAction.FirstMinute, mInit.Date)

        m = New clPeriod(old)
        Dim mouseDiff As Integer = mAction.OriginIndex - X

        With m
            If mAction.SourceSlot = 0 Then
                ' The mouse offset is divided by 15 and truncated toward zero. For example,
                ' dragging 40 pixels left gives mouseDiff 40, and Fix(40/15) is 2, so the start
                ' becomes Time2 - 2.
                .StartTime = mAction.Time2 - CInt(Fix(mouseDiff / 15))
                If .StartTime < mBlocks.StartTime Then
                    .StartTime = mBlocks.StartTime
                ' ElseIf means the minimum length is not enforced when the start was clamped to
                ' the strip's start.
                ElseIf .Minutes < mInit.LastSlot Then
                    .StartTime = .EndTime - mInit.LastSlot
                End If
            Else
                .EndTime = mAction.Time2 - CInt(Fix(mouseDiff / 15))
                If .EndTime > mBlocks.EndTime Then
                    .EndTime = mBlocks.EndTime
                ElseIf .Minutes < mInit.LastSlot Then
                    .EndTime = .StartTime + mInit.LastSlot
                End If
            End If
        End With

        m = MaxSpanSize(m, False)
        ' Nothing is written, redrawn or raised when clamping leaves the span unchanged.
        If m <> old Then
            CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, mAction.FirstMinute), CStr(LookupResourceObject(63434)), CallType.Let, m.StartTime.ToDate(mInit.Date, False))
            CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, mAction.FirstMinute), CStr(LookupResourceObject(304380)), CallType.Let, m.EndTime.ToDate(mInit.Date, False))

            ' The cloned list is only read here, for ApiId and Ptype lookups.
            Dim lv As List(Of ObsaTo.Core.OptAllowance) = AllowanceHelpers.AllowanceUtils.CloneAllAllowances(_comodFiles.UserSettings.OptAllow)
            Dim minutes As Integer
            Dim otherMinutes As Integer
            Dim input As ObsaTo.Core.OptAllowance.Input
            Dim otherInput As ObsaTo.Core.OptAllowance.Input
            Dim optId As Integer
            Dim otherOptId As Integer

            If CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, mAction.FirstMinute), CStr(LookupResourceObject(304464)), CallType.Get) IsNot Nothing Then
                ' Minutes come from the difference between the segment's end and start. Only
                ' allowances of type Segment receive this value.
                minutes = CInt(CallByName(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304410)), CallType.Get, mAction.FirstMinute), CStr(LookupResourceObject(304380)), CallType.Get) - CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304410)), CallType.Get, mAction.FirstMinute), CStr(LookupResourceObject(63434)), CallType.Get), CStr(LookupResourceObject(304436)), CallType.Get))

                For s As Object = 0 To CallByName(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, mAction.FirstMinute), CStr(LookupResourceObject(304464)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) - 1
                    input = CType(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, mAction.FirstMinute), CStr(LookupResourceObject(304464)), CallType.Get, s), ObsaTo.Core.OptAllowance.Input)
                    optId = CInt(input.OptId)

                    ' The first allowance with a matching ApiId decides. Inputs with no match keep
                    ' their value.
                    For n As Integer = 0 To lv.Count - 1
                        If lv(n).API_ID = optId Then
                            If lv(n).Ptype = ObsaTo.Core.AllowancePromptType.Duration Then
                                input.Val = CStr(minutes)
                            End If
                            Exit For
                        End If
                    Next
                Next
            End If

            ' A LastMinute of -1 means there is no neighbouring segment, so only the dragged
            ' segment is changed.
            If mAction.LastMinute <> -1 Then
                ' The neighbour's edge is set to the dragged segment's new edge so the two stay
                ' adjacent. With TargetSlot 0 its start follows the new end; otherwise its end
                ' follows the new start.
                If mAction.TargetSlot = 0 Then
                    CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, mAction.LastMinute), CStr(LookupResourceObject(63434)), CallType.Let, m.EndTime.ToDate(mInit.Date, False))
                Else
                    CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, mAction.LastMinute), CStr(LookupResourceObject(304380)), CallType.Let, m.StartTime.ToDate(mInit.Date, False))
                End If

                If CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, mAction.LastMinute), CStr(LookupResourceObject(304464)), CallType.Get) IsNot Nothing Then
                    otherMinutes = CInt(CallByName(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304410)), CallType.Get, mAction.LastMinute), CStr(LookupResourceObject(304380)), CallType.Get) - CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304410)), CallType.Get, mAction.LastMinute), CStr(LookupResourceObject(63434)), CallType.Get), CStr(LookupResourceObject(304436)), CallType.Get))

                    For ds As Object = 0 To CallByName(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, mAction.LastMinute), CStr(LookupResourceObject(304464)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) - 1
                        otherInput = CType(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, mAction.LastMinute), CStr(LookupResourceObject(304464)), CallType.Get, ds), ObsaTo.Core.OptAllowance.Input)
                        otherOptId = CInt(otherInput.OptId)

                        For k As Integer = 0 To lv.Count - 1
                            If lv(k).API_ID = otherOptId Then
                                If lv(k).Ptype = ObsaTo.Core.AllowancePromptType.Duration Then
                                    otherInput.Val = CStr(otherMinutes)
                                End If
                                Exit For
                            End If
                        Next
                    Next
                End If
            End If

            ' The redraw and the event come after both segments and their allowances are updated,
            ' so listeners see the final state.
            Refresh()
            RaiseEvent SelectionChanged(Me)
        Else
            Exit Sub
        End If
    End Sub

#Region "Editor"

    Private Sub tsmiCopy_Click(sender As Object, e As EventArgs)
        CopyToClipboard()
    End Sub

#End Region

#End Region

#Region "Control Events"

    Private Sub RosterStrip_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Without a parent, BackColor is left as it is.
            If Me.Parent IsNot Nothing Then
                Me.BackColor = Me.Parent.BackColor
            Else
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
End Namespace
