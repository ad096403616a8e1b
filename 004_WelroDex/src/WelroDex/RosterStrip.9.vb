' Paints one roster split onto the strip. It picks fill and text colours from the split's state,
' role or department, fills and outlines the split's column, then builds a caption and draws it on
' one line or two. The caption is made from the period, the end-type wording, the department and
' any validity notes. The column comes from mBlocks.Bounds for the split's span, shifted by the x
' and y passed in. Screen capture mode (ControlHelpers.CaptureInProgress) changes the fill, pen,
' alignment, padding and font. Drawing also writes back to the split: it can clear or add a note
' in Invalid and set the control's tooltip.
#Region "Imports"

Imports System.Drawing.Drawing2D
Imports System.ServiceModel
Imports System.Data.SqlClient
Imports WelroDex.NewLook.Colours
Imports WelroDex.SolriNia
Imports WelroDex.wsRoster.clsSSAT
Imports System.Web.Script.Serialization
Imports WelroDex.NewLook
Imports WelroDex.modEnums
Imports AppSettings

#End Region

Namespace WelroDex
Partial Public Class RosterStrip
    Inherits UserControl

#Region "Methods"

    ''' <summary>
    ''' Draws Splits(Split) at offset x, y. ShowOTIndicators only decides whether
    ''' DrawOTIndicatorsForSplit runs over the same bounds. Several steps change
    ''' Splits(Split).Invalid, so repeated paints rely on the clear and re-add steps below staying
    ''' balanced.
    ''' </summary>
    Private Sub DrawSplit(gr As Graphics, Split As Integer, x As Integer, y As Integer, ShowOTIndicators As Boolean)

        Dim lcIsLast As Boolean

        Dim bounds As clBlocks.Boundary

        Dim c As Integer, e As Integer
        Dim border As clBlocks.Boundary
        Dim Text As Color
        Dim BColA As Color
        Dim BColB As Color

        Dim RectA As Rectangle
        Dim PenA As Pen

        Dim f As StringFormat

        Dim s1 As String, s2 As String

        Dim r As Rectangle

        Dim d As Font

        Dim el As enmSplitEnds

        Dim lcNextIndex As Integer
        Dim lcLastIndex As Integer
        Dim j As Integer
        Dim lcSize As SizeF
        Dim lcLineSize As SizeF
        Dim lcMaxSize As SizeF
        Dim lcText As String

        Dim lcOffset As Integer
        Dim k As Integer

        Dim lrBrush As LinearGradientBrush

        Dim ElType As enmSplitEnds

        ' A split with no span has no bounds or times, so nothing at all is drawn for it.
        If Splits(Split).Span Is Nothing Then
            Exit Sub
        End If

        If GetSplitInfoCount(Splits) > 0 Then
            If Splits(0).Span IsNot Nothing Then
                IsTimeEqual(Splits(0).Span.EndTime, Splits(Split).Span.EndTime)
            End If
        End If

        ' A split counts as last unless some other split with a span ends after it. Equal end
        ' times keep it last, and splits with no span are ignored. This is only used for the
        ' strip-wide end wording when SplitEndType is not 0.
        lcIsLast = True
        c = GetSplitInfoCount(Splits) - 1
        For e = 0 To c
            If Splits(e).Span IsNot Nothing Then
                If IsTimeAfter(Splits(e).Span.EndTime, Splits(Split).Span.EndTime) Then
                    lcIsLast = False
                    Exit For
                End If
            End If
        Next

        ' The outline and fills share the same column. The unchanged bounds are also passed to the
        ' indicator helpers.
        bounds = mBlocks.Bounds(Splits(Split).Span)
        border = bounds

        Text = mcolNormText
        BColA = mcolNormFill

        ' An Invalid that holds nothing but the resource 302804 text is cleared before the colours
        ' are chosen, so the split keeps normal colours. The part-day holiday step further down
        ' adds that text back when it still applies.
        If Splits(Split).Invalid = CStr(GetResourceString(302804)) Then
            Splits(Split).Invalid = ""
        End If

        ' Colour priority: invalid first, then department colours (when the split has no role or
        ' the location option asks for them), then role colours. A split with role -1 and
        ' department -1 stays at the normal colours.
        If Splits(Split).Invalid <> "" Then
            Text = mcolInvalidText
            BColA = mcolInvalidFill
        ElseIf Splits(Split).RoleIndex = -1 OrElse _comodFiles.LocOpts.Roster.UseDeptColors Then
            If Splits(Split).DeptIndex <> -1 Then
                Text = mcolDeptText(Splits(Split).DeptIndex)
                BColA = mcolDeptFill(Splits(Split).DeptIndex)
            End If
        Else
            Text = mcolRoleText(Splits(Split).RoleIndex)
            BColA = mcolRoleFill(Splits(Split).RoleIndex)
        End If

        ' A locked split overrides every earlier colour choice with the inactive caption colours.
        If Splits(Split).SplitLocked Then
            Text = GetInactiveCaptionTextColor()
            BColA = GetInactiveCaptionColor()
        End If

        ' The gradient spans the whole client rectangle rather than the split's own column. Every
        ' split therefore shades at the same vertical rate.
        BColB = GetLightLightColor(BColA)
        lrBrush = New LinearGradientBrush(Me.ClientRectangle, BColB, BColA, LinearGradientMode.Vertical)

        ' The gradient is skipped during capture. The solid fill drops the one-pixel top and
        ' bottom margins when NoTopBorder or NoBottomBorder is set. The gradient brush is disposed
        ' whichever fill is used.
        If _comodFiles.GlobalSettings.Roster.UseGradient AndAlso Not ControlHelpers.CaptureInProgress Then
            gr.FillRectangle(lrBrush, x + border.Left, y + 1, border.Width, Me.Height - 2)
        Else
            Using lcFill As New SolidBrush(BColA)
                gr.FillRectangle(lcFill, x + border.Left, y + If(NoTopBorder, 0, 1), border.Width, Me.Height - If(NoBottomBorder OrElse NoTopBorder, 0, 2))
            End Using
        End If
        lrBrush.Dispose()

        ' The outline is one pixel narrower than the column, and 3 pixels shorter than the control
        ' (2 during capture).
        RectA = New Rectangle(x + border.Left, y, GetBoundaryWidth(border) - 1, GetControlHeight(Me) - If(ControlHelpers.CaptureInProgress, 2, 3))

        If ShowOTIndicators Then
            DrawOTIndicatorsForSplit(gr, Split, x, y, bounds)
        End If

        ' Only the pens created here for capture are disposed afterwards. The pen from GetBlackPen
        ' is left as it is.
        If ControlHelpers.CaptureInProgress Then
            If _comodMain.UseRebrandDarkMode() Then
                PenA = New Pen(modNewLookColours.REBRAND_FG)
            Else
                PenA = New Pen(Color.FromArgb(255, 242, 242, 242))
            End If
        Else
            PenA = GetBlackPen()
        End If

        DrawRectangleOutline(gr, PenA, RectA)
        If ControlHelpers.CaptureInProgress Then
            PenA.Dispose()
        End If

        ' Capture mode left-aligns the caption and normal mode centres it. Both modes centre it
        ' vertically.
        f = New StringFormat()
        SetStringAlignment(f, If(ControlHelpers.CaptureInProgress, StringAlignment.Near, StringAlignment.Center))
        f.LineAlignment = StringAlignment.Center

        ' s2 is the role name and s1 the period. s1 is then replaced by end-type wording where a
        ' case below applies.
        s2 = GetRoleName(Splits(Split).RoleIndex)
        s1 = CStr(PeriodToString(Splits(Split).Span, True))

        ' When SplitEndType is 0, each split's own EndShiftType picks the wording. Cases that mark
        ' opening or first patient rewrite only split 0. Their close or required variants also
        ' rewrite the last or next valid split.
        If SplitEndType = 0 Then
            ElType = Splits(Split).EndShiftType

            Select Case ElType
                Case enmSplitEnds.UNTIL_CLOSE
                    s1 = Splits(Split).Span.StartTime.ToString(True, False) & StringTable.StringTable.GetMessageText(302912)

                Case enmSplitEnds.UNTIL_REQUIRED
                    s1 = CStr(ConcatTwoStrings(Splits(Split).Span.StartTime.ToString(True, False), GetResourceString(302928)))

                Case enmSplitEnds.FROM_OPEN
                    If Split = 0 Then
                        s1 = CStr(ConcatTwoStrings(GetResourceString(302950), Splits(Split).Span.EndTime.ToString(True, False)))
                    End If

                ' With more than one split, the text is decided by the index returned by
                ' GetLastValidSplitIndex. Index 0 on split 0 gets the single whole-period message,
                ' and the split at that index gets its start time plus the until-close text. With
                ' one split or fewer, the whole-period message is always used.
                Case enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                    If Split = 0 Then
                        s1 = CStr(GetResourceString(302950)) & Splits(Split).Span.EndTime.ToString(True, False)
                    End If

                    If GetSplitInfoCount(Splits) > 1 Then
                        lcLastIndex = GetLastValidSplitIndex()

                        If lcLastIndex = 0 AndAlso Split = 0 Then
                            s1 = StringTable.StringTable.GetMessageText(303074)
                        ElseIf lcLastIndex = Split Then
                            s1 = Splits(Split).Span.StartTime.ToString(True, False) & StringTable.StringTable.GetMessageText(302912)
                        End If
                    Else
                        s1 = CStr(GetResourceString(303074))
                    End If

                ' Same pattern as the until-close case, but it uses GetNextValidSplitIndex and the
                ' until-required texts.
                Case enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                    If Split = 0 Then
                        s1 = CStr(ConcatTwoStrings(GetResourceString(302950), Splits(Split).Span.EndTime.ToString(True, False)))
                    End If

                    If GetSplitInfoCount(Splits) > 1 Then
                        lcNextIndex = GetNextValidSplitIndex()

                        If lcNextIndex = 0 AndAlso Split = 0 Then
                            s1 = CStr(GetResourceString(302996))
                        ElseIf lcNextIndex = Split Then
                            s1 = CStr(ConcatTwoStrings(Splits(Split).Span.StartTime.ToString(True, False), GetResourceString(302928)))
                        End If
                    Else
                        s1 = CStr(GetResourceString(302996))
                    End If

                ' The first-patient cases mirror the open cases with their own resource texts.
                Case enmSplitEnds.FIRST_PATIENT
                    If Split = 0 Then
                        s1 = CStr(GetResourceString(302964)) & Splits(Split).Span.EndTime.ToString(True, False)
                    End If

                Case enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                    If Split = 0 Then
                        s1 = CStr(ConcatTwoStrings(StringTable.StringTable.GetMessageText(302964), Splits(Split).Span.EndTime.ToString(True, False)))
                    End If

                    If GetSplitInfoCount(Splits) > 1 Then
                        j = GetLastValidSplitIndex()

                        If j = 0 AndAlso Split = 0 Then
                            s1 = StringTable.StringTable.GetMessageText(303098)
                        ElseIf j = Split Then
                            s1 = Splits(Split).Span.StartTime.ToString(True, False) & CStr(GetResourceString(302912))
                        End If
                    Else
                        s1 = StringTable.StringTable.GetMessageText(303098)
                    End If

                Case enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                    If Split = 0 Then
                        s1 = StringTable.StringTable.GetMessageText(302964) & Splits(Split).Span.EndTime.ToString(True, False)
                    End If

                    If GetSplitInfoCount(Splits) > 1 Then
                        k = GetNextValidSplitIndex()

                        If k = 0 AndAlso Split = 0 Then
                            s1 = CStr(GetResourceString(303026))
                        ElseIf k = Split Then
                            s1 = CStr(ConcatTwoStrings(Splits(Split).Span.StartTime.ToString(True, False), StringTable.StringTable.GetMessageText(302928)))
                        End If
                    Else
                        s1 = StringTable.StringTable.GetMessageText(303026)
                    End If
            End Select
        ElseIf lcIsLast Then
            ' A strip-wide end type only changes the wording of the split that ends last. Other
            ' values of SplitEndType leave s1 as the period.
            el = SplitEndType

            If el = enmSplitEnds.UNTIL_CLOSE Then
                s1 = CStr(ConcatTwoStrings(Splits(Split).Span.StartTime.ToString(True, False), StringTable.StringTable.GetMessageText(302912)))
            ElseIf el = enmSplitEnds.UNTIL_REQUIRED Then
                s1 = Splits(Split).Span.StartTime.ToString(True, False) & CStr(GetResourceString(302928))
            End If
        End If

        ' The department name is added only when that department is flagged visible in
        ' mbDeptVisible.
        If Splits(Split).DeptIndex <> -1 Then
            If mbDeptVisible(Splits(Split).DeptIndex) Then
                s1 = s1 & CStr(GetResourceString(44902)) & GetDeptName(Splits(Split).DeptIndex) & StringTable.StringTable.GetMessageText(16844)
            End If
        End If

        ' One suffix is used when Invalid contains any of three specific texts or the span is
        ' longer than MaxSplitMinutes. Any other invalid reason gets the resource 303322 suffix.
        If Splits(Split).Invalid <> "" Then
            If ContainsText(Splits(Split).Invalid, StringTable.StringTable.GetMessageText(303140)) OrElse Splits(Split).Invalid.Contains(CStr(GetResourceString(303200))) OrElse ContainsText(Splits(Split).Invalid, StringTable.StringTable.GetMessageText(303272)) Then
                s1 = CStr(ConcatTwoStrings(s1, StringTable.StringTable.GetMessageText(303302)))
            ElseIf GetPeriodMinutes(Splits(Split).Span) > _comodFiles.GlobalSettings.Roster.MaxSplitMinutes Then
                s1 = CStr(ConcatTwoStrings(s1, StringTable.StringTable.GetMessageText(303302)))
            Else
                s1 &= CStr(GetResourceString(303322))
            End If
        End If

        ' The note is only added while Invalid does not already contain it. If Invalid holds other
        ' reasons, a separator goes in first. Because the earlier step clears a note that stands
        ' alone, this adds it back on each paint without duplicating it.
        If DrawPartDayPHSplitIndicators(gr, Split, x, y, bounds) Then
            If Splits(Split).Invalid Is Nothing OrElse Not ContainsText(Splits(Split).Invalid, GetResourceString(302804)) Then
                If IsPartDayPublicHoliday() Then
                    If Splits(Split).Invalid <> "" Then
                        Splits(Split).Invalid = CStr(ConcatTwoStrings(Splits(Split).Invalid, StringTable.StringTable.GetMessageText(4824)))
                    End If

                    Splits(Split).Invalid = CStr(ConcatTwoStrings(Splits(Split).Invalid, StringTable.StringTable.GetMessageText(302804)))
                    SetControlToolTip(GetTipMain(Me), Me, Splits(Split).Invalid)
                End If
            End If
        End If

        r = RectA

        ' The 5-pixel inset on each side is applied only when the rectangle is wider than 85
        ' pixels. For example, a width of 100 becomes 90 starting 5 pixels in, and a width of 80
        ' is left unchanged.
        If ControlHelpers.CaptureInProgress Then
            If r.Left + 5 < r.Right - 80 Then
                r = New Rectangle(r.Left + 5, r.Top, r.Width - 10, r.Height)
            End If
        End If

        ' The font is cloned so it can be swapped or disposed without touching Me.Font. The brush
        ' and clone are released at the end of the method.
        d = CType(CloneFont(Me.Font), Font)
        Dim lcTextBrush As New SolidBrush(Text)
        If ControlHelpers.CaptureInProgress Then
            ControlHelpers.EnsureMontserratFont(d)
        End If

        ' With no role name, a single line is drawn. The 10000 width lets MeasureTextSize report
        ' the unwrapped width, which is then compared with the rectangle.
        If s2 = "" Then
            lcSize = New SizeF(10000, r.Height)

            If Not ForceSmallFont Then
                lcLineSize = MeasureTextSize(gr, s1, d, lcSize)
            End If

            ' When ForceSmallFont is set, no measurement is taken and OrElse skips the stale size.
            ' The Using disposes the clone as it is replaced by a 7-point font of the same family.
            If ForceSmallFont OrElse lcLineSize.Width > r.Width Then
                Using lcClone As Font = d
                    d = New Font(lcClone.FontFamily, 7)
                End Using

                If Not NoText Then
                    gr.DrawString(s1, d, lcTextBrush, ToRectangleF(r), f)
                End If
            ElseIf Not NoText Then
                DrawTextInRectangle(gr, s1, d, lcTextBrush, ToRectangleF(r), f)
            End If
        Else
            ' With a role name, the period and role are joined with the resource 4832 separator
            ' and measured as one string first.
            lcMaxSize = New SizeF(10000, r.Height)
            lcText = CStr(ConcatThreeStrings(s1, GetResourceString(4832), s2))

            If Not ForceSmallFont Then
                lcLineSize = gr.MeasureString(lcText, d, lcMaxSize)
            End If

            If ForceSmallFont OrElse lcLineSize.Width > r.Width Then
                Using lcClone As Font = d
                    d = New Font(CType(GetFontFamily(lcClone), FontFamily), 7)
                End Using

                ' If they do not fit, the period and role are split into two stacked bands in the
                ' 7-point font. Each of capture, NoTopBorder and NoBottomBorder adds 1 to the -3
                ' height offset.
                lcOffset = -3
                If ControlHelpers.CaptureInProgress Then
                    lcOffset += 1
                End If
                If NoTopBorder Then
                    lcOffset += 1
                End If
                If NoBottomBorder Then
                    lcOffset += 1
                End If

                ' For example, with a height of 31 and no flags, the offset is -3. The top band
                ' starts at y + 1 with height 14, and the second band starts at y + 14.
                r = New Rectangle(r.Left, y + If(NoTopBorder, 0, 1), r.Width, CInt(RoundValue((GetControlHeight(Me) + lcOffset) / 2)))

                If Not NoText Then
                    gr.DrawString(s1, d, lcTextBrush, ToRectangleF(r), f)
                End If

                r = New Rectangle(r.Left, CInt(RoundValue(y + (Me.Height + lcOffset) / 2)), r.Width, CInt(RoundValue((GetControlHeight(Me) + lcOffset) / 2)))

                If Not NoText Then
                    gr.DrawString(s2, d, lcTextBrush, ToRectangleF(r), f)
                End If
            ElseIf Not NoText Then
                ' When it fits, the combined text is drawn in one piece in the full rectangle.
                gr.DrawString(lcText, d, lcTextBrush, r, f)
            End If
        End If

        ' d may be the 7-point replacement rather than the clone, so disposing it here releases
        ' whichever font was used last.
        lcTextBrush.Dispose()
        d.Dispose()
        f.Dispose()
    End Sub
#End Region

End Class
End Namespace
