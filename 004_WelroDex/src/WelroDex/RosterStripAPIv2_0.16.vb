' Creates and resizes one split of the shift shown on the strip. CreateSplit builds a period from
' a block index, rejects it near an existing split, and clamps it to keep clear of the adjacent
' fixed days. It then appends a roster or timesheet split to ShiftRef through late-bound calls,
' assigns role and department, and sorts. Finally it stores the sorted index in
' mAction.FirstMinute and the block in mAction.OriginIndex. SizeSplit depends on both values, so
' it must follow CreateSplit.
Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl

#Region " Non Code Generated Members "

#Region "Events"

#End Region

#End Region

#Region " Sub Components "

#Region " Split Context Menu Items "

    Private Sub CreateSplit(ByVal BlockClicked As Integer)
        Dim loNewShift As clTime
        Dim loNewEnd As clTime
        Dim loNewSplit As Object
        Dim x As Integer = 0
        Dim liPrevLastSplit As Integer
        Dim i As Integer
        Dim loPeriod As clPeriod
        Dim loTest As clPeriod
        Dim loSearchPeriod As clPeriod
        Dim loDayShift As Object
        Dim loDayPeriod As clPeriod
        Dim loNextDayShift As Object
        Dim loNextDayPeriod As clPeriod
        Dim liLastSplit As Integer
        Dim liSplit As Integer

        If ReadOnlySplit Then
            Exit Sub
        End If

        ' The new period starts at the block's start and lasts mInit.Index. If it would pass
        ' mBlocks.EndTime, it is moved back so it ends there and keeps its length: with start
        ' 1410, Index 60 and EndTime 1440, it becomes 1380 to 1440.
        loNewShift = New clTime(mBlocks.Items(BlockClicked).Span.StartTime)
        loNewEnd = New clTime(mBlocks.Items(BlockClicked).Span.StartTime + mInit.Index)

        If loNewEnd > mBlocks.EndTime Then
            loNewEnd = mBlocks.EndTime
            loNewShift = mBlocks.EndTime - mInit.Index
        End If

        'Do not create a split over an existing split
        If ShiftRef IsNot Nothing Then
            ' The index of the last existing split is the collection count minus one. Property
            ' names here come from resource lookups.
            liPrevLastSplit = CInt(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), _
                CStr(LookupResourceObject(29330)), CallType.Get) - 1)

            For i = 0 To liPrevLastSplit
                loPeriod = New clPeriod(mInit.Date, _
                    CDate(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, i), _
                        CStr(LookupResourceObject(63434)), CallType.Get)), _
                    CDate(CallByName(CallByName(ShiftRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get, i), _
                        CStr(LookupResourceObject(304380)), CallType.Get)))

                ' The start is tested against a window widened by SlotCount on each side, and the
                ' end against the same window moved one later. With an existing split of 100 to
                ' 200 and SlotCount 15, the start is tested against 85 to 214 and the end against
                ' 86 to 215.
                loTest = New clPeriod(loPeriod.StartTime - mInit.SlotCount, (loPeriod.EndTime + mInit.SlotCount) - 1)
                loSearchPeriod = New clPeriod((loPeriod.StartTime - mInit.SlotCount) + 1, loPeriod.EndTime + mInit.SlotCount)

                If loTest.Contains(loNewShift, True) Then
                    Exit Sub
                End If

                If loSearchPeriod.Contains(loNewEnd, True) Then
                    Exit Sub
                End If
            Next
        End If

        'Keep clear of the last split of the previous day
        If CallByName(CallByName(mFixedPrevDay, CStr(LookupResourceObject(304364)), CallType.Get), _
            CStr(LookupResourceObject(29330)), CallType.Get) > 0 Then

            ' Takes the previous day's last split, at index count minus one.
            loDayShift = CallByName(mFixedPrevDay, CStr(LookupResourceObject(304364)), CallType.Get, _
                CallByName(CallByName(mFixedPrevDay, CStr(LookupResourceObject(304364)), CallType.Get), _
                    StringResources2.StringTable.GetMessageText(29330), CallType.Get) - 1)

            loDayPeriod = New clPeriod(mInit.Date, _
                CDate(CallByName(loDayShift, StringResources2.StringTable.GetMessageText(63434), CallType.Get)), _
                CDate(CallByName(loDayShift, CStr(LookupResourceObject(304380)), CallType.Get)))

            ' Pushes the start later so at least SlotCount separates it from the end of that
            ' split.
            If loNewShift < loDayPeriod.EndTime + mInit.SlotCount Then
                loNewShift = loDayPeriod.EndTime + mInit.SlotCount
            End If

            loDayShift = Nothing
        End If

        'Keep clear of the first split of the next day
        If CallByName(CallByName(mFixedNextDay, CStr(LookupResourceObject(304364)), CallType.Get), _
            StringResources2.StringTable.GetMessageText(29330), CallType.Get) > 0 Then

            ' The next day's first split is at index 0.
            loNextDayShift = CallByName(mFixedNextDay, CStr(LookupResourceObject(304364)), CallType.Get, 0)

            loNextDayPeriod = New clPeriod(mInit.Date, _
                CDate(CallByName(loNextDayShift, CStr(LookupResourceObject(63434)), CallType.Get)), _
                CDate(CallByName(loNextDayShift, CStr(LookupResourceObject(304380)), CallType.Get)))

            ' Pulls the end earlier so at least SlotCount separates it from the start of that
            ' split.
            If loNewEnd > loNextDayPeriod.StartTime - mInit.SlotCount Then
                loNewEnd = loNextDayPeriod.StartTime - mInit.SlotCount
            End If

            loNextDayShift = Nothing
        End If

        ' Clamping can leave no room, or too little, and then nothing is created.
        If loNewEnd <= loNewShift OrElse loNewEnd - loNewShift < Math.Min(mInit.LastSlot, mInit.Index) Then
            Exit Sub
        End If

        ' A roster split is created only when mShiftType is exactly the roster Shift type; any
        ' other type gets a timesheet split.
        If mShiftType = GetType(ObsaTo.Core.Roster.Shift) Then
            loNewSplit = New ObsaTo.Core.Roster.Split()
        Else
            loNewSplit = New ObsaTo.Core.Timesheet.Split()
        End If

        CallByName(loNewSplit, CStr(LookupResourceObject(63434)), CallType.Let, loNewShift.ToDate(mInit.Date, False))
        CallByName(loNewSplit, CStr(LookupResourceObject(304380)), CallType.Let, loNewEnd.ToDate(mInit.Date, False))

        ' Records where the action began so SizeSplit can stretch this split from the same block.
        mAction.Origin = ActionState.ActionStateValue.NewSplit
        mAction.OriginIndex = BlockClicked
        mAction.SourceSlot = ClickMode.SizeSplit

        ' The calls below dereference ShiftRef, so a handler of GetNewShiftRef has to supply it
        ' when none exists.
        If ShiftRef Is Nothing Then
            RaiseEvent GetNewShiftRef(Me, ShiftRef)
        End If

        CallByName(CallByName(ShiftRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get), _
            CStr(LookupResourceObject(29900)), CallType.Method, loNewSplit)

        ' The split was just appended, so before sorting its index is the count minus one.
        x = CInt(CallByName(CallByName(ShiftRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get), _
            CStr(LookupResourceObject(29330)), CallType.Get) - 1)

        ' Starts with the forced role, which a non-empty msDefaultRole overrides.
        Me(x) = GetRoleIndexForForcedRole()

        If msDefaultRole <> "" Then
            Me(x) = GetRoleIndex(msDefaultRole)
        End If

        ' Department precedence runs from msDeptForNewSplits, to the default department, to the
        ' sole department, to the first visible one.
        If msDeptForNewSplits <> "" Then
            DeptIndex(x) = GetDeptIndex(msDeptForNewSplits)
        ElseIf msDefaultDepartment <> "" Then
            DeptIndex(x) = GetDeptIndex(msDefaultDepartment)
        ElseIf msSoleDepartment <> "" Then
            DeptIndex(x) = GetDeptIndex(msSoleDepartment)
        Else
            DeptIndex(x) = GetFirstVisibleDeptIndex()
        End If

        ' Sorting can move the new split, so it is found again afterwards by matching its start
        ' time.
        SortSplits()

        liLastSplit = CInt(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), _
            CStr(LookupResourceObject(29330)), CallType.Get) - 1)

        For liSplit = 0 To liLastSplit
            If GetSpan(liSplit, mInit.Date).StartTime = loNewShift Then
                mAction.FirstMinute = liSplit
                Exit For
            End If
        Next

        SetShiftEndType()

        Refresh()

        RaiseEvent SelectionChanged(Me)

    End Sub


    ''' <summary>
    ''' Extends the split at mAction.FirstMinute from the origin block's start to the end of
    ''' CurrentBlock. Blocks before the origin are ignored.
    ''' </summary>
    Private Sub SizeSplit(ByVal CurrentBlock As Integer)

        Dim loPeriod As clPeriod

        If CurrentBlock < mAction.OriginIndex Then
            Exit Sub
        End If

        loPeriod = New clPeriod(mBlocks.Items(mAction.OriginIndex).Span)

        loPeriod.EndTime = _
           mBlocks.Items(CurrentBlock).Span.EndTime

        loPeriod = MaxSpanSize(loPeriod, False)

        ' Exits when MaxSpanSize leaves the span equal to the split's current span, which avoids a
        ' needless write and redraw.
        If Not loPeriod <> GetSpan(mAction.FirstMinute, mInit.Date) Then
            Exit Sub
        End If

        'too small
        If loPeriod.Minutes < mInit.Index Then
            Exit Sub
        End If

        ' Writes the new start and end to the split index that CreateSplit located after sorting.
        CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, mAction.FirstMinute), _
            CStr(LookupResourceObject(63434)), CallType.Let, loPeriod.StartTime.ToDate(mInit.Date, False))

        CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, mAction.FirstMinute), _
            StringResources2.StringTable.GetMessageText(304380), CallType.Let, loPeriod.EndTime.ToDate(mInit.Date, False))

        Refresh()

        RaiseEvent SelectionChanged(Me)

    End Sub


#End Region


#End Region

End Class
End Namespace
