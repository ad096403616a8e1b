' Paints a day's splits onto a horizontal strip control, mapping times to pixel positions through
' mBlocks and GetTimeX, and lays indicator bands and public holiday bands over them. Two helpers
' pick split indexes: the last split that has a span, and the end of the first group of splits
' whose gaps stay within the configured break differential. Each drawing routine takes a Graphics
' with an x and y offset, and clips every overlay period to the split's span before converting it
' to pixels. The resize handler rebuilds mBlocks from the new width, so later drawing uses a
' mapping that matches the control's size.
Imports WelroDex
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class RosterStrip
    Inherits UserControl

    Private Function GetLastValidSplitIndex() As Integer
        '
        ' Find the last split index that has a span.
        '
        Dim LastValidSplitIndex As Integer

        ' Walks back from the end past splits with no span; if the list is empty or nothing has a
        ' span, i ends at -1 and 0 is returned, the same result as when only the first split has
        ' one.
        Dim i As Integer = Splits.Count - 1
        While i >= 0 AndAlso Splits(i).Span Is Nothing
            i -= 1
        End While

        If i >= 0 Then
            LastValidSplitIndex = i
        Else
            LastValidSplitIndex = 0
        End If

        Return LastValidSplitIndex
    End Function

    ''' <summary>
    ''' Returns the index of the split that ends the first group of spanned splits chained by gaps
    ''' no larger than SplitBreakDifferential, judging each split against its neighbours; 0 when
    ''' Count is 0 or no case below returns.
    ''' </summary>
    Private Function GetNextValidSplitIndex() As Integer
        Dim NextValidSplitIndex As Integer
        Dim LastValidSplitIndex As Integer
        Dim i As Integer

        If Splits.Count >= 1 Then
            LastValidSplitIndex = Splits.Count - 1

            ' Starts at 1 because each test reads Splits(i - 1). Example with differential 30:
            ' three splits with gaps of 15 then 60 reach i=1, where the next gap of 60 exceeds 30,
            ' so 1 is returned.
            i = 1
            While i <= LastValidSplitIndex
                If Splits(i).Span IsNot Nothing Then
                    '
                    ' Splits whose gap is within SplitBreakDifferential belong together.
                    '
                    If i + 1 >= Splits.Count Then
                        ' Last split: a gap wider than the differential leaves it out of the
                        ' group, so the previous index ends the group.
                        If Splits(i).Span.StartTime - Splits(i - 1).Span.EndTime > _comodFiles.GarviDex.SplitBreakDifferential Then
                            Return i - 1
                        End If
                        Return i
                    ElseIf Splits(i + 1).Span Is Nothing Then
                        ' The next split has no span, so this split ends the group only if it
                        ' chained to its predecessor.
                        If Splits(i).Span.StartTime - Splits(i - 1).Span.EndTime <= _comodFiles.GarviDex.SplitBreakDifferential Then
                            Return i
                        End If
                        Return i - 1
                    ElseIf Splits(i + 1).Span.StartTime - Splits(i).Span.EndTime > _comodFiles.GarviDex.SplitBreakDifferential Then
                        Return i
                    End If
                End If

                i += 1
            End While
        Else
            NextValidSplitIndex = 0
        End If

        Return NextValidSplitIndex
    End Function

    Private Sub DrawFixedSplit(ByVal gr As Graphics, ByVal Split As clPeriod, ByVal x As Integer, ByVal y As Integer)
        '
        ' Draw a 'fixed' split.
        '
        Dim Colour As Color

        With mBlocks.Bounds(Split.StartTime, Split.EndTime)

            Colour = SystemColors.InactiveCaption

            Using FillBrush As New SolidBrush(Colour)
                ' The fill is inset 3 pixels at the top and shortened by 4 unless a border is
                ' suppressed, in which case it reaches the strip edges.
                gr.FillRectangle(FillBrush, x + .Left, y + If(NoTopBorder, 0, 3), .Width, Me.Height - If(NoBottomBorder OrElse NoTopBorder, 0, 4))
            End Using

            ' During capture the outline is not inset and is drawn light grey; otherwise it is
            ' inset one pixel and drawn black.
            Dim Rect As New Rectangle( _
                x + .Left, _
                y + If(AppSettings.ControlHelpers.CaptureInProgress, 0, 1), _
                .Width - If(AppSettings.ControlHelpers.CaptureInProgress, 0, 1), _
                Me.Height - If(AppSettings.ControlHelpers.CaptureInProgress, 0, 3))

            Dim Pen As Pen = If(AppSettings.ControlHelpers.CaptureInProgress, New Pen(Color.FromArgb(255, 232, 232, 232)), Pens.Black)

            ' With a suppressed border the outline is drawn edge by edge, so only the suppressed
            ' sides are left open.
            If NoTopBorder OrElse NoBottomBorder Then
                gr.DrawLine(Pen, New Point(Rect.Left, Rect.Top), New Point(Rect.Left, Rect.Bottom))
                gr.DrawLine(Pen, New Point(Rect.Right, Rect.Top), New Point(Rect.Right, Rect.Bottom))
                If Not NoTopBorder Then gr.DrawLine(Pen, New Point(Rect.Left, Rect.Top), New Point(Rect.Right, Rect.Top))
                If Not NoBottomBorder Then gr.DrawLine(Pen, New Point(Rect.Left, Rect.Bottom), New Point(Rect.Right, Rect.Bottom))
            Else
                gr.DrawRectangle(Pen, Rect)
            End If

            ' Only the pen created here is disposed; the shared Pens.Black must not be.
            If Pen IsNot Pens.Black Then Pen.Dispose()

        End With
    End Sub

    Private Sub DrawOTIndicatorsForSplit(ByVal gr As Graphics, ByVal Split As Integer, ByVal x As Integer, ByVal y As Integer, ByVal Bounds As clBlocks.Boundary)
        Dim x1 As Integer
        Dim Width As Integer
        Dim ValueStart As clTime
        Dim ValueEnd As clTime
        Dim i As Integer
        Dim LastIndicatorIndex As Integer
        Dim j As Integer
        Dim LastValueIndex As Integer

        ' For each indicator, every period that overlaps the split is clipped to the split span
        ' and filled in the lower half of the strip.
        LastIndicatorIndex = mIndicators.Count - 1
        i = 0
        While i <= LastIndicatorIndex
            LastValueIndex = mIndicators(i).Periods.Count - 1
            j = 0
            While j <= LastValueIndex
                If Splits(Split).Span.OverlapMinutes(mIndicators(i).Periods(j)) > 0 Then
                    ' Clipping example: a split of 09:00-17:00 and a period of 16:00-19:00 give
                    ' 16:00-17:00.
                    If mIndicators(i).Periods(j).StartTime >= Splits(Split).Span.StartTime Then
                        ValueStart = mIndicators(i).Periods(j).StartTime
                    Else
                        ValueStart = Splits(Split).Span.StartTime
                    End If

                    If mIndicators(i).Periods(j).EndTime <= Splits(Split).Span.EndTime Then
                        ValueEnd = mIndicators(i).Periods(j).EndTime
                    Else
                        ValueEnd = Splits(Split).Span.EndTime
                    End If

                    x1 = GetTimeX(ValueStart)
                    ' Width stops one pixel short of the end position; a period mapping to under
                    ' two pixels gives Width <= 0 and is not drawn.
                    Width = GetTimeX(ValueEnd) - x1 - 1

                    If Width > 0 Then
                        Using OTBrush As New SolidBrush(mIndicators(i).HighlightColor)
                            ' "/" is floating division and CInt rounds halves to even, so a Height
                            ' of 25 gives 12, and so does a Height of 27.
                            gr.FillRectangle(OTBrush, x1, y + CInt((Height - 2) / 2), Width, CInt((Height - 2) / 2))
                        End Using
                    End If
                End If

                j += 1
            End While

            i += 1
        End While
    End Sub

    ''' <summary>
    ''' Fills the upper half of the strip in maroon for each public holiday part overlapping the
    ''' split, when the employee view is on or any part is a part-day holiday; returns True if
    ''' anything was drawn.
    ''' </summary>
    Private Function DrawPartDayPHSplitIndicators(ByVal gr As Graphics, ByVal Split As Integer, ByVal x As Integer, ByVal y As Integer, ByVal Bounds As clBlocks.Boundary) As Boolean
        Dim x1, Width As Integer
        Dim Before, After As Integer
        Dim ValueStart, ValueEnd As clTime
        Dim TotalPartDayPHSplits As Integer
        Dim TotalPartDayPHs As Integer

        Dim PartDayPHPresent As Boolean

        PartDayPHPresent = False
        ' TotalPartDayPHs holds the last index, and TotalPartDayPHSplits is the loop index over
        ' mDayPHParts.
        TotalPartDayPHs = mDayPHParts.Count - 1

        TotalPartDayPHSplits = 0
        While TotalPartDayPHSplits <= TotalPartDayPHs
            If mbRosterByEmployeeView OrElse IsPartDayPublicHoliday() Then
                If mDayPHParts(TotalPartDayPHSplits).OverlapMinutes(Splits(Split).Span) > 0 Then
                    x1 = 0
                    Width = 0
                    ' Before >= 0 means the holiday part starts inside the split, and After < 0
                    ' means it ends before the split does; together they pick the later start and
                    ' the earlier end.
                    Before = mDayPHParts(TotalPartDayPHSplits).StartTime - Splits(Split).Span.StartTime
                    After = mDayPHParts(TotalPartDayPHSplits).EndTime - Splits(Split).Span.EndTime

                    ValueStart = If(Before >= 0, mDayPHParts(TotalPartDayPHSplits).StartTime, Splits(Split).Span.StartTime)
                    ValueEnd = If(After < 0, mDayPHParts(TotalPartDayPHSplits).EndTime, Splits(Split).Span.EndTime)

                    x1 = GetTimeX(ValueStart)
                    Width = GetTimeX(ValueEnd) - x1 - 1

                    ' The band begins 2 pixels below y, and Width - 1 makes it end two pixels
                    ' short of the end position.
                    gr.FillRectangle(Brushes.Maroon, x1, y + 2, Width - 1, CInt((Height - 4) / 2))

                    PartDayPHPresent = True
                End If
            End If

            TotalPartDayPHSplits += 1
        End While

        Return PartDayPHPresent
    End Function

    ''' <summary>
    ''' Returns True as soon as any holiday part lacks 00:00 or 24:00; an empty list gives False.
    ''' </summary>
    Private Function IsPartDayPublicHoliday() As Boolean
        '
        ' A public holiday part that doesn't cover the whole day
        ' (00:00 to 24:00) is a part-day public holiday.
        '
        For i As Integer = 0 To mDayPHParts.Count - 1
            If (Not mDayPHParts(i).Contains(New clTime(0, 0), True)) OrElse _
               (Not mDayPHParts(i).Contains(New clTime(24, 0), True)) Then

                Return True
            End If
        Next

        Return False
    End Function

    Private Sub RosterStrip_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        '
        ' Resize.
        '
        With mInit
            ' While mInit is inactive, resizing does nothing.
            If .IsActive Then
                ' The block mapping is rebuilt from the new width before clock times are refreshed
                ' and the strip repainted, so time-to-pixel positions match the new size.
                mBlocks = New clBlocks(.Period, .StartMinute, Width)

                RefreshClockTimes()

                Me.Refresh()
            End If
        End With

    End Sub
End Class
End Namespace
