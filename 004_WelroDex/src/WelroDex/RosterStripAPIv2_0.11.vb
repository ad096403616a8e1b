' Paints the parts of a roster strip that belong to one shift split, and picks which split to use
' from the break gaps between them. It draws the grey split background and frame, overtime bands
' clipped to the split in the lower half, and maroon part-day public holiday bands in the upper
' half. The shared state is ShiftRef.mSplits, mInit, mBlocks, mIndicators and mDayPHParts. mBlocks
' maps split periods to pixel bounds and is rebuilt on resize, so it must match the current width
' before painting.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports System.Drawing.Drawing2D
Imports ObsaTo.WebAPIv2
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl

#Region " Private Constants & Classes "

#End Region

#Region " Private Functions "

    Private Function GetNextValidSplitIndex() As Integer
        Dim Last As Integer
        Dim I As Integer

        If ShiftRef.mSplits.Count >= 1 Then
            Last = CInt(ShiftRef.mSplits.Count - 1)
            For I = 1 To Last

                ' The last split has no successor, so it is compared with the split before it.
                ' With two splits and a small gap, 1 is returned; with a large gap, 0 is returned.
                If I + 1 < ShiftRef.mSplits.Count Then
                    ' Gap is the next split's start minus this split's end. A gap at or under the
                    ' differential counts as the same break, so the search moves on.
                    If GetSpan(I + 1, CDate(ShiftRef.mSplits(I + 1).StartDate)).StartTime - GetSpan(I, CDate(ShiftRef.mSplits(I).EndDate)).EndTime <= _comodFiles.GarviDex.SplitBreakDifferential Then
                        Continue For
                    End If
                    Return I
                Else
                    If GetSpan(I, CDate(ShiftRef.mSplits(I).StartDate)).StartTime - GetSpan(I - 1, CDate(ShiftRef.mSplits(I - 1).EndDate)).EndTime <= _comodFiles.GarviDex.SplitBreakDifferential Then
                        Return I
                    End If
                    Return I - 1
                End If

            Next
        End If

        Return 0

    End Function

    Private Sub DrawFixedSplit(ByVal gr As Graphics, ByVal Split As Object, ByVal x As Integer, ByVal y As Integer)
        Dim Period As clPeriod
        Dim Bounds As clBlocks.Boundary
        Dim ARect As Rectangle
        Dim FrameColour As Color
        Dim BackColour As Color
        Dim FramePen As Pen

        ' The split's start and end become a period on the init date, and mBlocks turns it into
        ' the pixel left and width.
        Period = New clPeriod(mInit.[Date], CDate(Split.StartDate), CDate(Split.EndDate))
        Bounds = mBlocks.Bounds(Period)

        FrameColour = SystemColors.InactiveCaptionText
        BackColour = SystemColors.InactiveCaption

        With gr
            Using BackBrush As New SolidBrush(BackColour)
                ' The fill is inset one pixel at the top unless the top border is suppressed. It
                ' is shortened by two pixels only when both borders are kept.
                .FillRectangle(BackBrush, x + Bounds.Left, y + If(NoTopBorder, 0, 1), Bounds.Width, Me.Height - If(NoBottomBorder OrElse NoTopBorder, 0, 2))
            End Using
        End With

        ' During a capture the frame fills the full strip in a light grey; otherwise it is inset
        ' one pixel and drawn in black.
        ARect = New Rectangle(x + Bounds.Left, y + If(AppSettings.ControlHelpers.CaptureInProgress, 0, 1), Bounds.Width - If(AppSettings.ControlHelpers.CaptureInProgress, 0, 1), Me.Height - If(AppSettings.ControlHelpers.CaptureInProgress, 0, 3))

        If AppSettings.ControlHelpers.CaptureInProgress Then
            FramePen = New Pen(Color.FromArgb(255, 232, 232, 232))
        Else
            FramePen = Pens.Black
        End If

        ' When either border is suppressed, the sides are drawn one by one so the suppressed edge
        ' is left open.
        If NoTopBorder OrElse NoBottomBorder Then
            gr.DrawLine(FramePen, New Point(ARect.Left, ARect.Top), New Point(ARect.Left, ARect.Bottom))
            gr.DrawLine(FramePen, New Point(ARect.Right, ARect.Top), New Point(ARect.Right, ARect.Bottom))

            If NoTopBorder = False Then
                gr.DrawLine(FramePen, New Point(ARect.Left, ARect.Top), New Point(ARect.Right, ARect.Top))
            End If

            If NoBottomBorder = False Then
                gr.DrawLine(FramePen, New Point(ARect.Left, ARect.Bottom), New Point(ARect.Right, ARect.Bottom))
            End If
        Else
            gr.DrawRectangle(FramePen, ARect)
        End If

        ' Only a pen created here is disposed; the shared Pens.Black must not be disposed.
        If FramePen IsNot Pens.Black Then
            FramePen.Dispose()
        End If

        Bounds = Nothing

    End Sub

    ''' <summary>
    ''' Draws every overtime span of every indicator that touches the given split, clipped to the
    ''' split's start and end, in the indicator's tint.
    ''' </summary>
    Private Sub DrawOTIndicatorsForSplit(ByVal gr As Graphics, ByVal Split As Integer, ByVal x As Integer, ByVal y As Integer, ByVal Bounds As clBlocks.Boundary)
        Dim MaxIdx As Integer
        Dim I As Integer
        Dim SplitStart As Date
        Dim SplitEnd As Date
        Dim OTStart As Date
        Dim OTEnd As Date
        Dim DrawStart As Date
        Dim DrawEnd As Date
        Dim Width As Integer
        Dim OTIdx As Integer
        Dim XOTStart As Integer
        Dim MaxOTIdx As Integer

        MaxIdx = mIndicators.Count - 1
        For I = 0 To MaxIdx

            MaxOTIdx = mIndicators(I).Spans.Count - 1
            For OTIdx = 0 To MaxOTIdx

                SplitStart = CDate(ShiftRef.mSplits(Split).StartDate)
                SplitEnd = CDate(ShiftRef.mSplits(Split).EndDate)
                OTStart = mIndicators(I).Spans(OTIdx).StartTime
                OTEnd = mIndicators(I).Spans(OTIdx).EndTime

                ' A span qualifies if it crosses or reaches the split end, or ends inside the
                ' split. For a 09:00–13:00 split, a 12:00–15:00 span passes.
                If (OTEnd >= SplitEnd AndAlso OTStart <= SplitEnd) OrElse (OTEnd <= SplitEnd AndAlso OTEnd >= SplitStart) Then

                    ' Clips the span to the split, so the 12:00–15:00 example is drawn from 12:00
                    ' to 13:00.
                    If OTStart < SplitStart Then
                        DrawStart = SplitStart
                    Else
                        DrawStart = OTStart
                    End If

                    If OTEnd <= SplitEnd Then
                        DrawEnd = OTEnd
                    Else
                        DrawEnd = SplitEnd
                    End If

                    XOTStart = GetTimeX(DrawStart)
                    ' One pixel is taken off the width to leave a gap before the next block. Spans
                    ' that clip to zero or negative width are skipped.
                    Width = GetTimeX(DrawEnd) - XOTStart - 1

                    If Width > 0 Then
                        Using OTBrush As New SolidBrush(mIndicators(I).Tint)
                            gr.FillRectangle(OTBrush, XOTStart, y + (CInt((Height - 2) / 2)), Width, CInt((Me.Height - 2) / 2))
                        End Using
                    End If

                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Draws a maroon band in the upper half of the strip wherever a public holiday part overlaps
    ''' the split. Returns True if at least one band was drawn.
    ''' </summary>
    Private Function DrawPartDayPHSplitIndicators(ByVal gr As Graphics, ByVal Split As Integer, ByVal x As Integer, ByVal y As Integer, ByVal Bounds As clBlocks.Boundary) As Boolean
        Dim MaxPart As Integer
        Dim I As Integer
        Dim PHPUnSplit As clPeriod
        Dim SplitPeriod As clPeriod
        Dim XStart As Integer
        Dim XEnd As Integer
        Dim Diff As Integer
        Dim StartParam As clTime
        Dim EndParam As clTime

        DrawPartDayPHSplitIndicators = False

        MaxPart = mDayPHParts.Count - 1
        For I = 0 To MaxPart

            ' Parts are drawn only in the roster-by-employee view, or when some part is a part-day
            ' holiday.
            If Not (mbRosterByEmployeeView OrElse IsPartDayPublicHoliday()) Then
                Continue For
            End If

            PHPUnSplit = New clPeriod()

            PHPUnSplit.StartTime = New clTime(mInit.[Date], mDayPHParts(I).StartDate)
            PHPUnSplit.EndTime = New clTime(mInit.[Date], mDayPHParts(I).EndDate)
            SplitPeriod = GetSpan(Split, mInit.[Date])

            ' Parts that do not overlap the split by a positive number of minutes are skipped.
            If PHPUnSplit.OverlapMinutes(SplitPeriod) <= 0 Then
                Continue For
            End If

            XStart = 0
            XEnd = 0

            ' The band runs from the later of the two starts to the earlier of the two ends.
            Diff = PHPUnSplit.StartTime - SplitPeriod.StartTime
            If Diff < 0 Then
                StartParam = SplitPeriod.StartTime
            Else
                StartParam = PHPUnSplit.StartTime
            End If

            Diff = PHPUnSplit.EndTime - SplitPeriod.EndTime
            If Diff < 0 Then
                EndParam = PHPUnSplit.EndTime
            Else
                EndParam = SplitPeriod.EndTime
            End If

            XStart = GetTimeX(StartParam.ToDate(mInit.[Date], False))
            XEnd = GetTimeX(EndParam.ToDate(mInit.[Date], False))

            gr.FillRectangle(Brushes.Maroon, XStart, y + 2, XEnd - XStart - 1, CInt((Me.Height - 4) / 2))
            DrawPartDayPHSplitIndicators = True

        Next

    End Function

    ''' <summary>
    ''' A part counts as part-day when neither its start hour nor its end hour is 0. A 12:00–17:00
    ''' part qualifies; a part that starts at 00:00 does not.
    ''' </summary>
    Private Function IsPartDayPublicHoliday() As Boolean
        Dim MaxIdx As Integer
        Dim I As Integer

        MaxIdx = mDayPHParts.Count - 1

        For I = 0 To MaxIdx

            If mDayPHParts(I).StartDate.Hour <> 0 AndAlso mDayPHParts(I).EndDate.Hour <> 0 Then
                Return True
            End If

        Next

        Return False

    End Function

#End Region

#Region " GUI Control Procedures "

    ''' <summary>
    ''' Once the init data is locked, the blocks are rebuilt for the new width before the clock
    ''' times and the repaint, so split bounds follow the resized control.
    ''' </summary>
    Private Sub RosterStrip_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

        With mInit
            If .IsLocked2 Then
                mBlocks = New clBlocks(.Period, .FirstSlot, Me.Width)
                RefreshClockTimes()
                Me.Refresh()
            End If
        End With

    End Sub

#End Region

End Class
End Namespace
