Imports SolriNia.Core
Imports _comodFiles

Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits UserControl

    ' Blocks and Splits
    ' Single shift display object
#Region " Calculate Shift Figures "

    '********************************************************************************
    ' Procedure:        GetNextValidSplitIndex
    ' Purpose:          Gets the next split that can be used as the split anchor.
    '                   For the CleanUp (Auto-Format) function, any back-to-back 
    '                   splits must treated as a group. The group anchor is the 
    '                   first split. This function returns the first split of the 
    '                   next non-backtoback group.
    ' Date:             August 2015
    ' Parameters:
    '   Name                    Type    Description
    '   none
    ' Returns:
    '   Integer                 The next valid split index
    '********************************************************************************
    Private Function GetNextValidSplitIndex() As Integer
        Dim i As Integer
        ' FIND END OF LAST BACK-TO-BACK SPLIT GROUP
        If ShiftRef.Splits.Count >= 1 Then
            For i = 1 To ShiftRef.Splits.Count - 1
                If i + 1 < ShiftRef.Splits.Count Then
                    ' A gap wider than SplitBreakDifferential between split i and split i+1 ends
                    ' the group, so i is returned. The loop starts at 1, and with zero or one
                    ' split it never runs and 0 is returned.
                    If GetSpan(i + 1, ShiftRef.Splits(i + 1).StartTime).StartTime - GetSpan(i, ShiftRef.Splits(i).EndTime).EndTime > GarviDex.SplitBreakDifferential Then
                        Return i
                    End If
                Else
                    ' The last split is only compared with the one before it: within the
                    ' differential it joins that group and i is returned, otherwise i - 1.
                    If GetSpan(i, ShiftRef.Splits(i).StartTime).StartTime - GetSpan(i - 1, ShiftRef.Splits(i - 1).EndTime).EndTime <= GarviDex.SplitBreakDifferential Then
                        ' THIS SPLIT IS THE CONTINUATION OF A BACK-TO-BACK SPLIT GROUP
                        Return i
                    Else
                        Return i - 1
                    End If
                End If
            Next
        End If
        Return 0
    End Function

#End Region

#Region " SHIFT REPRESENTATION "

    Private Sub DrawFixedSplit(ByVal gr As Graphics, ByVal Split As Split, ByVal x As Integer, ByVal y As Integer)
        Dim iSplit As clPeriod = New clPeriod(mInit.ShiftDate, Split.StartTime, Split.EndTime)
        Dim BlkBounds As clBlocks.Boundary
        Dim Color As Color = SystemColors.InactiveCaption
        Dim Bounds As Rectangle
        Dim LPen As Pen
        BlkBounds = mBlocks.Bounds(iSplit)
        ' Periods with no boundary in mBlocks are not drawn at all.
        If BlkBounds Is Nothing Then Exit Sub
        ' FILL SPLIT
        Using FillBrush As New SolidBrush(Color)
            gr.FillRectangle(FillBrush, x + BlkBounds.Left, y + If(NoTopBorder, 0, 1), BlkBounds.Width, Height - If(NoBottomBorder, 0, 2))
        End Using
        ' Outside capture the rectangle is inset one pixel and shrunk by one, because
        ' DrawRectangle paints the right and bottom edges one pixel past Width and Height.
        Bounds = New Rectangle(x + BlkBounds.Left, y + If(AppSettings.ControlHelpers.CaptureInProgress, 0, 1), BlkBounds.Width - If(AppSettings.ControlHelpers.CaptureInProgress, 0, 1), Height - If(AppSettings.ControlHelpers.CaptureInProgress, 0, 3))
        'PAYROLL SET COLOR IS ALWAYS SOLID NOW
        If AppSettings.ControlHelpers.CaptureInProgress Then
            LPen = New Pen(Color.FromArgb(255, 232, 232, 232))
        Else
            ' Pens.Black is a shared system pen; only the capture pen is created here.
            LPen = Pens.Black
        End If
        ' DRAW BORDER
        If NoTopBorder OrElse NoBottomBorder Then
            gr.DrawLine(LPen, New Point(Bounds.Left, Bounds.Top), New Point(Bounds.Left, Bounds.Bottom))
            gr.DrawLine(LPen, New Point(Bounds.Right, Bounds.Top), New Point(Bounds.Right, Bounds.Bottom))
            If Not NoTopBorder Then
                gr.DrawLine(LPen, New Point(Bounds.Left, Bounds.Top), New Point(Bounds.Right, Bounds.Top))
            End If
            If Not NoBottomBorder Then
                gr.DrawLine(LPen, New Point(Bounds.Left, Bounds.Bottom), New Point(Bounds.Right, Bounds.Bottom))
            End If
        Else
            gr.DrawRectangle(LPen, Bounds)
        End If
        If LPen IsNot Pens.Black Then LPen.Dispose()
    End Sub

    Private Sub DrawOTIndicatorsForSplit(ByVal gr As Graphics, ByVal Split As Integer, ByVal x As Integer, ByVal y As Integer, ByVal Bounds As clBlocks.Boundary)
        Dim x1 As Integer
        Dim Index As Integer
        Dim wid As Integer
        Dim sp As clPeriod
        Dim iEnd As Integer
        sp = GetSpan(Split, mInit.ShiftDate)
        For iEnd = 0 To mIndicators.Count - 1
            For Index = 0 To mIndicators(iEnd).Periods.Count - 1
                If sp.Contains(mIndicators(iEnd).Periods(Index), True) Then
                    x1 = GetTimeX(mIndicators(iEnd).Periods(Index).StartTime)
                    ' One pixel is taken off so adjacent indicators stay apart; overtime narrower
                    ' than that gives a width of zero or less and is skipped.
                    wid = GetTimeX(mIndicators(iEnd).Periods(Index).EndTime) - x1 - 1
                    If wid > 0 Then
                        ' Overtime fills the lower half, e.g. Height 22 puts it at y + 10 with
                        ' height 10.
                        Using OTBrush As New SolidBrush(mIndicators(iEnd).Colour)
                            gr.FillRectangle(OTBrush, x1, y + CInt((Me.Height - 2) / 2), wid, CInt((Me.Height - 2) / 2))
                        End Using
                    End If
                End If
            Next
        Next
    End Sub

    Private Function DrawPartDayPHSplitIndicators(ByVal gr As Graphics, ByVal Split As Integer, ByVal x As Integer, ByVal y As Integer, ByVal Bounds As clBlocks.Boundary) As Boolean
        ' PART DAY PH HIGHLIGHTING AS BACKGROUND FOR PH OF EMPLOYEE
        ' RETURNS TRUE IF SPLIT COVERD BY PART DAY PH
        Dim i As Integer, pi As Integer
        Dim startOffset As Integer
        Dim widthOffset As Integer
        Dim sp As clPeriod
        Dim osa As clTime, oea As clTime
        Dim IsHO As Boolean
        ' Is a public holiday
        IsHO = False
        For pi = 0 To mDayPHParts.Count - 1
            ' In the by-employee view holiday parts are drawn even when they cover the whole day.
            If mbRosterByEmployeeView OrElse IsPartDayPublicHoliday() Then
                sp = GetSpan(Split, mInit.ShiftDate)
                If mDayPHParts(pi).OverlapMinutes(sp) > 0 Then
                    startOffset = 0
                    widthOffset = 0
                    ' The holiday part is clipped to the split: the later start and the earlier
                    ' end are drawn.
                    i = mDayPHParts(pi).StartTime - sp.StartTime
                    If i >= 0 Then osa = mDayPHParts(pi).StartTime Else osa = sp.StartTime
                    If mDayPHParts(pi).EndTime - sp.EndTime < 0 Then oea = mDayPHParts(pi).EndTime Else oea = sp.EndTime
                    startOffset = GetTimeX(osa.ToDate(mInit.ShiftDate, False))
                    widthOffset = GetTimeX(oea.ToDate(mInit.ShiftDate, False)) - startOffset - 1
                    ' The holiday band sits in the upper half, e.g. Height 22 gives a band 9
                    ' pixels high at y + 2.
                    gr.FillRectangle(Brushes.Maroon, startOffset, y + 2, widthOffset, CInt((Me.Height - 4) / 2))
                    IsHO = True
                End If
            End If
        Next
        Return IsHO
    End Function

    Private Function IsPartDayPublicHoliday() As Boolean
        Dim LastAtCode As Integer
        Dim x As Integer
        ' Scan to confirm entire day is covered by PH segments
        LastAtCode = mDayPHParts.Count - 1
        For x = 0 To LastAtCode
            ' Any part not covering both 00:00 and 24:00 makes the day a part-day holiday; an
            ' empty list returns False.
            If Not mDayPHParts(x).Contains(New clTime(0, 0), True) Then Return True
            If Not mDayPHParts(x).Contains(New clTime(24, 0), True) Then Return True
        Next
        ' All hours covered by Public Holidays
        Return False
    End Function

#End Region

    Private Sub RosterStrip_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs)
        With mInit
            If .IsValid Then
                ' Blocks are rebuilt for the new width before clock times and repaint use their x
                ' positions.
                mBlocks = New clBlocks(.Period, .StartX, Me.Width)
                ' CLOCKTIMES LOCATIONS ARE SET IN THIS.LAYOUT() EVENT
                RefreshClockTimes()
                ' SEE: PRIVATE SUB LAYOUT() EVENT
                Refresh()
            End If
        End With
    End Sub

End Class
End Namespace
