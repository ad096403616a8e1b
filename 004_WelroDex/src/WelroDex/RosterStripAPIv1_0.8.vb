' Paints one split of a shift as a coloured pillar in a roster strip control, then labels it.
' Colours come from the split's invalid, role and department state, and a locked split overrides
' them all. The pillar is filled across the split's horizontal bounds and outlined, honouring the
' suppressed top and bottom borders. The label is built from the time span, end-type wording,
' department name and invalid markers. While a capture is in progress it draws flat fills, a light
' grey border, near-aligned text and an inset text area. It may also append a part-day public
' holiday message to the split's invalid text and refresh the control tooltip.
Option Strict On
Option Explicit On
Imports C1.Win.C1FlexGrid

Imports WelroDex.modEnums
Imports WelroDex.modGeneralRoutines
Imports SolriNia.Core
Imports AppSettings

Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits UserControl

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' x and y offset every drawing call, Split indexes ShiftRef.Splits, and ShowOTIndicators
    ''' decides whether the overtime indicators are drawn over the fill before the border.
    ''' </summary>
    Private Sub DrawSplit(ByVal gr As Graphics, ByVal Split As Integer, ByVal x As Integer, ByVal y As Integer, ByVal ShowOTIndicators As Boolean)
        Dim EndsLast As Boolean
        Dim cbo As clBlocks.Boundary
        Dim rl, i As Integer
        Dim pillarbo As clBlocks.Boundary
        Dim roleindex, pillarindex As Integer
        Dim pillarnorm, pillarfill, pillarlight As Color
        Dim linfill As System.Drawing.Drawing2D.LinearGradientBrush
        Dim fillrect As Rectangle
        Dim penborders As Pen
        Dim formatText As StringFormat
        Dim texToDraw As String
        Dim thisspan As clPeriod
        Dim toDraw As String
        Dim ShowDept As Boolean
        Dim parentrect As Rectangle
        Dim drawfont, clonefont, basefont As Font
        Dim textbrush As SolidBrush
        Dim ThisEndType As enmSplitEnds
        Dim ThisEndShiftType As SolriNia.Core.ShiftEndType
        Dim NextIndex, NextRequiredIndex As Integer
        Dim size, rectend, layoutsize As SizeF
        Dim moar As String
        Dim RectAdjust As Integer
        Dim tdsf As TimeSpan

        ' Does any other split end later than this one?
        EndsLast = True
        ' A split clears EndsLast only when another split ends strictly later, so splits that end
        ' together each count as last. For example, with splits ending 14:00 and 17:00, only the
        ' 17:00 split keeps EndsLast True.
        rl = ShiftRef.Splits.Count - 1
        For i = 0 To rl
            tdsf = ShiftRef.Splits(i).EndTime - ShiftRef.Splits(Split).EndTime
            If tdsf.TotalMinutes > 0 Then
                EndsLast = False
                Exit For
            End If
        Next

        ' The bounds give Left and Width relative to the strip, so x is added to each when
        ' drawing.
        cbo = mBlocks.Bounds(GetSpan(Split, mInit.ShiftDate))
        pillarbo = cbo

        roleindex = Me(Split)
        pillarindex = Me.DeptIndex(Split)

        pillarnorm = Me.mcolNormText
        pillarfill = Me.mcolNormFill

        ' Colour priority is invalid first, then role colours (only when department colours are
        ' switched off and a role is set), then department colours, then the normal colours. The
        ' locked check runs afterwards and replaces whichever was chosen.
        If Me.IsInvalid(Split) <> "" Then
            pillarnorm = Me.mcolInvalidText
            pillarfill = Me.mcolInvalidFill
        Else
            If roleindex <> -1 AndAlso Not _comodFiles.LocOpts.Roster.UseDeptColors Then
                pillarnorm = Me.mcolRoleText(roleindex)
                pillarfill = Me.mcolRoleFill(roleindex)
            ElseIf pillarindex <> -1 Then
                pillarnorm = Me.mcolDeptText(pillarindex)
                pillarfill = Me.mcolDeptFill(pillarindex)
            End If
        End If

        If IsLocked(ShiftRef.Splits(Split)) Then
            pillarnorm = SystemColors.InactiveCaptionText
            pillarfill = SystemColors.InactiveCaption
        End If

        pillarlight = GetLighterColor(pillarfill)
        ' The gradient spans the whole client rectangle, so every split shades the same way
        ' vertically whatever its horizontal position. It is created even when the solid fill is
        ' used and is disposed straight after.
        linfill = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, pillarlight, pillarfill, System.Drawing.Drawing2D.LinearGradientMode.Vertical)

        If _comodFiles.GlobalSettings.Roster.UseGradient AndAlso Not ControlHelpers.CaptureInProgress Then
            gr.FillRectangle(linfill, x + pillarbo.Left, y + 1, pillarbo.Width, Me.Height - 2)
        Else
            Using fillbrush As New SolidBrush(pillarfill)
                ' With both borders present the solid fill starts at y+1 and is Height-2 tall. If
                ' either border is suppressed the height is not reduced, and if the top border is
                ' suppressed the fill also starts at y.
                gr.FillRectangle(fillbrush, x + pillarbo.Left, y + If(Not NoTopBorder, 1, 0), pillarbo.Width, Me.Height - If(NoBottomBorder OrElse NoTopBorder, 0, 2))
            End Using
        End If
        linfill.Dispose()

        ' Outside capture, the outline rectangle is inset one pixel at the top and is one pixel
        ' narrower and three shorter. This is because DrawRectangle paints one pixel past Width
        ' and Height. For example, with Height 30 the outline runs from y+1 to y+28.
        fillrect = New Rectangle(x + pillarbo.Left, y + If(Not ControlHelpers.CaptureInProgress, 1, 0), pillarbo.Width - If(Not ControlHelpers.CaptureInProgress, 1, 0), Me.Height - If(ControlHelpers.CaptureInProgress, 0, 3))

        If ShowOTIndicators Then DrawOTIndicatorsForSplit(gr, Split, x, y, cbo)

        ' Only the capture pen is created here, so only that pen is disposed, never the shared
        ' Pens.Black.
        penborders = If(ControlHelpers.CaptureInProgress, New Pen(Color.FromArgb(255, 232, 232, 232)), Pens.Black)

        ' When either border is suppressed, the sides are drawn separately and the suppressed edge
        ' is left open.
        If Not NoTopBorder AndAlso Not NoBottomBorder Then
            gr.DrawRectangle(penborders, fillrect)
        Else
            gr.DrawLine(penborders, New Point(fillrect.Left, fillrect.Top), New Point(fillrect.Left, fillrect.Bottom))
            gr.DrawLine(penborders, New Point(fillrect.Right, fillrect.Top), New Point(fillrect.Right, fillrect.Bottom))
            If Not NoTopBorder Then gr.DrawLine(penborders, New Point(fillrect.Left, fillrect.Top), New Point(fillrect.Right, fillrect.Top))
            If Not NoBottomBorder Then gr.DrawLine(penborders, New Point(fillrect.Left, fillrect.Bottom), New Point(fillrect.Right, fillrect.Bottom))
        End If
        If penborders IsNot Pens.Black Then penborders.Dispose()

        formatText = New StringFormat()
        formatText.Alignment = If(ControlHelpers.CaptureInProgress, StringAlignment.Near, StringAlignment.Center)
        formatText.LineAlignment = StringAlignment.Center

        ' The role name becomes a second piece of text, while toDraw holds the time text that the
        ' end-type logic may replace.
        texToDraw = GetRoleName(roleindex)

        thisspan = GetSpan(Split, mInit.ShiftDate)
        toDraw = thisspan.ToString(True)

        ' Under USE_GLOBAL, the split's own EndShiftType picks the wording. Resource text is
        ' appended to the start time, prefixed to the end time, or replaces the span entirely. For
        ' FROM_OPEN and FIRST_PATIENT only split 0 changes, and later splits keep the plain span.
        If Me.SplitEndType = enmSplitEnds.USE_GLOBAL Then
            ThisEndShiftType = ShiftRef.Splits(Split).EndShiftType

            Select Case ThisEndShiftType

                Case ShiftEndType.UNTIL_CLOSE
                    toDraw = thisspan.StartTime.ToString(True, False) & CStr(GetResourceString(302912))

                Case ShiftEndType.UNTIL_REQUIRED
                    toDraw = thisspan.StartTime.ToString(True, False) & CStr(GetResourceString(302928))

                Case ShiftEndType.FROM_OPEN
                    If Split = 0 Then toDraw = CStr(GetResourceString(302950)) & thisspan.EndTime.ToString(True, False)

                Case ShiftEndType.FROM_OPEN_UNTIL_CLOSE
                    If Split = 0 Then toDraw = CStr(GetResourceString(302950)) & thisspan.EndTime.ToString(True, False)
                    ' With several splits, split 0's prefixed text is replaced by a standalone
                    ' message, the last split shows its start time plus the until-close text, and
                    ' middle splits keep the span. A single split gets the standalone message.
                    If ShiftRef.Splits.Count > 1 Then
                        If Split = 0 Then
                            toDraw = CStr(GetResourceString(303074))
                        ElseIf Split = ShiftRef.Splits.Count - 1 Then
                            toDraw = thisspan.StartTime.ToString(True, False) & StringResources2.StringTable.GetMessageText(302912)
                        End If
                    Else
                        toDraw = CStr(GetResourceString(303074))
                    End If

                Case ShiftEndType.FROM_OPEN_UNTIL_REQUIRED
                    If Split = 0 Then toDraw = CStr(GetResourceString(302950)) & thisspan.EndTime.ToString(True, False)
                    If ShiftRef.Splits.Count > 1 Then
                        ' Only the split matching GetNextValidSplitIndex gets the until-required
                        ' wording. If that index is 0, split 0 gets the standalone message
                        ' instead. Otherwise split 0 keeps the prefix set just above.
                        NextIndex = GetNextValidSplitIndex()
                        If NextIndex = 0 AndAlso Split = 0 Then
                            toDraw = StringResources2.StringTable.GetMessageText(302996)
                        ElseIf NextIndex = Split Then
                            toDraw = thisspan.StartTime.ToString(True, False) & StringResources2.StringTable.GetMessageText(302928)
                        End If
                    Else
                        toDraw = StringResources2.StringTable.GetMessageText(302996)
                    End If

                Case ShiftEndType.FIRST_PATIENT
                    If Split = 0 Then toDraw = StringResources2.StringTable.GetMessageText(302964) & thisspan.EndTime.ToString(True, False)

                Case ShiftEndType.FIRST_PATIENT_UNTIL_CLOSE
                    If Split = 0 Then toDraw = StringResources2.StringTable.GetMessageText(302964) & thisspan.EndTime.ToString(True, False)
                    If ShiftRef.Splits.Count > 1 Then
                        If Split = 0 Then
                            toDraw = StringResources2.StringTable.GetMessageText(303098)
                        ElseIf Split = ShiftRef.Splits.Count - 1 Then
                            toDraw = thisspan.StartTime.ToString(True, False) & StringResources2.StringTable.GetMessageText(302912)
                        End If
                    Else
                        toDraw = CStr(GetResourceString(303098))
                    End If

                Case ShiftEndType.FIRST_PATIENT_UNTIL_REQUIRED
                    If Split = 0 Then toDraw = StringResources2.StringTable.GetMessageText(302964) & thisspan.EndTime.ToString(True, False)
                    If ShiftRef.Splits.Count > 1 Then
                        NextRequiredIndex = GetNextValidSplitIndex()
                        If NextRequiredIndex = 0 AndAlso Split = 0 Then
                            toDraw = StringResources2.StringTable.GetMessageText(303026)
                        ElseIf NextRequiredIndex = Split Then
                            toDraw = thisspan.StartTime.ToString(True, False) & CStr(GetResourceString(302928))
                        End If
                    Else
                        toDraw = CStr(GetResourceString(303026))
                    End If

            End Select

        ElseIf EndsLast Then
            ' Outside USE_GLOBAL, the control-level end type rewrites only the split(s) that end
            ' last.
            ThisEndType = Me.SplitEndType
            If ThisEndType = enmSplitEnds.UNTIL_CLOSE Then
                toDraw = thisspan.StartTime.ToString(True, False) & CStr(GetResourceString(302912))
            ElseIf ThisEndType = enmSplitEnds.UNTIL_REQUIRED Then
                toDraw = thisspan.StartTime.ToString(True, False) & CStr(GetResourceString(302928))
            End If
        End If

        ' The department is shown when restriction is off, for system engineer users, when the
        ' logged-in user has an empty accessible-department list, or when that list contains this
        ' department's name.
        ShowDept = Not GetRestrictDepartments(_comodFiles.Access) OrElse IsSystemEngineerUser(_comodFiles.Access) OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(GetDeptName(pillarindex))

        If pillarindex <> -1 AndAlso ShowDept Then
            toDraw = toDraw & CStr(GetResourceString(44902)) & GetDeptName(pillarindex) & CStr(GetResourceString(16844))
        End If

        ' One suffix is used when the invalid text contains any of three specific messages, or
        ' when the split is longer than MaxSplitMinutes. For example, with a limit of 600, a
        ' 08:00–19:00 split is 660 minutes and takes that suffix. All other invalid splits take
        ' the other suffix.
        If Me.IsInvalid(Split) <> "" Then
            If Me.IsInvalid(Split).Contains(CStr(GetResourceString(303140))) OrElse Me.IsInvalid(Split).Contains(CStr(GetResourceString(303200))) OrElse Me.IsInvalid(Split).Contains(CStr(GetResourceString(303272))) Then
                toDraw = toDraw & CStr(GetResourceString(303302))
            ElseIf DateDiff(DateInterval.Minute, ShiftRef.Splits(Split).StartTime, ShiftRef.Splits(Split).EndTime) > _comodFiles.GlobalSettings.Roster.MaxSplitMinutes Then
                toDraw &= CStr(GetResourceString(303302))
            Else
                toDraw = toDraw & CStr(GetResourceString(303322))
            End If
        End If

        ' The indicator call comes first so it always runs and draws. The Contains check stops the
        ' holiday message being appended again on each repaint, and a separator is added only when
        ' invalid text already exists.
        If DrawPartDayPHSplitIndicators(gr, Split, x, y, cbo) AndAlso Not Me.IsInvalid(Split).Contains(StringResources2.StringTable.GetMessageText(302804)) AndAlso IsPartDayPublicHoliday() Then
            If Me.IsInvalid(Split) <> "" Then Me.IsInvalid(Split) &= CStr(GetResourceString(4824))
            Me.IsInvalid(Split) &= CStr(GetResourceString(302804))
            SetToolTipText(GetTipMain(Me), Me, Me.IsInvalid(Split))
        End If

        parentrect = fillrect

        ' The capture inset of 5 pixels per side applies only when the rectangle is wider than 85.
        ' For example, a width of 100 becomes 90, starting 5 pixels further right.
        If ControlHelpers.CaptureInProgress AndAlso parentrect.Left + 5 < parentrect.Right - 80 Then
            parentrect = New Rectangle(parentrect.Left + 5, parentrect.Top, parentrect.Width - 10, parentrect.Height)
        End If

        ' The cloned font keeps font changes away from Me.Font. clonefont holds the clone for
        ' disposal, and basefont records the font before any 7-point font is created so that only
        ' fonts created here are disposed.
        drawfont = CType(Me.Font.Clone(), Font)
        clonefont = drawfont
        If ControlHelpers.CaptureInProgress Then ControlHelpers.EnsureMontserratFont(drawfont)
        basefont = drawfont
        textbrush = New SolidBrush(pillarnorm)

        ' The measuring width of 10000 stops wrapping, so the measured width is the full
        ' single-line width. If that exceeds the rectangle, the font drops to 7 points.
        If texToDraw = "" Then
            size = New SizeF(10000, parentrect.Height)
            If ForceSmallFont Then
                drawfont = New Font(drawfont.FontFamily, 7)
            Else
                rectend = gr.MeasureString(toDraw, drawfont, size)
                If rectend.Width > parentrect.Width Then drawfont = New Font(drawfont.FontFamily, 7)
            End If
            If Not NoText Then gr.DrawString(toDraw, drawfont, textbrush, parentrect, formatText)
        Else
            ' The time text and role name are first tried on one line joined by a separator. If
            ' forced small or too wide, they are drawn on two half-height lines at 7 points
            ' instead.
            layoutsize = New SizeF(10000, parentrect.Height)
            moar = toDraw & CStr(GetResourceString(4832)) & texToDraw
            If Not ForceSmallFont Then rectend = gr.MeasureString(moar, drawfont, layoutsize)

            ' When ForceSmallFont is set, OrElse skips the comparison, so the unmeasured rectend
            ' is never read.
            If ForceSmallFont OrElse rectend.Width > parentrect.Width Then
                drawfont = New Font(drawfont.FontFamily, 7)
                ' RectAdjust starts at -3 and gains one for capture and one for each suppressed
                ' border. For example, with Height 30, y 0 and normal borders, (30-3)/2 = 13.5
                ' rounds to 14, so the first line occupies y+1 with height 14 and the second
                ' starts at y+14.
                RectAdjust = -3
                If ControlHelpers.CaptureInProgress Then RectAdjust = RectAdjust + 1
                If NoTopBorder Then RectAdjust = RectAdjust + 1
                If NoBottomBorder Then RectAdjust = RectAdjust + 1

                parentrect = New Rectangle(parentrect.Left, y + If(Not NoTopBorder, 1, 0), parentrect.Width, CInt((Me.Height + RectAdjust) / 2))
                If Not NoText Then gr.DrawString(toDraw, drawfont, textbrush, parentrect, formatText)

                parentrect = New Rectangle(parentrect.Left, CInt(y + (Me.Height + RectAdjust) / 2), parentrect.Width, CInt((Me.Height + RectAdjust) / 2))
                If Not NoText Then gr.DrawString(texToDraw, drawfont, textbrush, parentrect, formatText)
            ElseIf Not NoText Then
                gr.DrawString(moar, drawfont, textbrush, parentrect, formatText)
            End If
        End If

        textbrush.Dispose()
        ' Only a 7-point font created here differs from basefont, so only that font is disposed
        ' before the clone itself.
        If drawfont IsNot basefont Then drawfont.Dispose()
        clonefont.Dispose()

        pillarbo = Nothing

    End Sub

#End Region


End Class
End Namespace
