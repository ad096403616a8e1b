' Paints a single split of a shift onto the roster strip. It picks colours by validity, role or
' department, then fills the split's horizontal block bounds with either a gradient or a solid
' colour and draws its border. It then builds the time text: wording driven by the end type for
' one particular shift type, plus department, validity and allowance suffixes. The text is drawn
' on one line, or on two 7pt lines when it does not fit. The per-split IsInvalid text is both read
' and appended here, and the tooltip is refreshed from it. Screen-capture mode changes insets,
' border colour, alignment and font.
Option Explicit On
Option Strict Off

Imports System.Drawing.Drawing2D
Imports ObsaTo.Core

Namespace WelroDex
    Partial Public Class RosterStripAPIv2_0
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' x and y are offsets added to the block bounds. Split indexes the shift's split
        ''' collection, which is read by a property name from the resource lookup. ShowOTIndicators
        ''' enables the overtime indicator pass.
        ''' </summary>
        Private Sub DrawSplit(ByVal gr As Graphics, ByVal Split As Integer, ByVal x As Integer, ByVal y As Integer, ByVal ShowOTIndicators As Boolean)

            Dim isZeroLength As Boolean
            Dim b As clBlocks.Boundary
            Dim CurrentBounds As clBlocks.Boundary
            Dim role As Integer
            Dim dept As Integer
            Dim textColour As Color
            Dim fillColour As Color
            Dim lightColour As Color
            Dim R As Rectangle
            Dim borderPen As Pen
            Dim fmt As StringFormat
            Dim Txt As String
            Dim txt2 As String
            Dim span As clPeriod
            Dim TimeTxt As String
            Dim hasDeptAccess As Boolean
            Dim textRect As Rectangle
            Dim fnt As Font
            Dim allowanceTxt As String
            Dim sz As SizeF
            Dim fullTxt As String
            Dim lineAdj As Integer
            Dim endType As Object
            Dim gradientBrush As LinearGradientBrush

            For i As Integer = 0 To CInt(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) - 1)
                If CallByName(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, i), CStr(LookupResourceObject(304380)), CallType.Get) -
                              CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, Split), CStr(LookupResourceObject(304380)), CallType.Get),
                              CStr(LookupResourceObject(304436)), CallType.Get) > 0 Then
                    Exit For
                End If
            Next

            ' The split is zero-length when the difference of its two time properties, read
            ' through a third property, equals zero. Such splits get their border but no fill and
            ' no text. An out-of-range Split leaves this False.
            isZeroLength = False
            If Split > -1 AndAlso Split < CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) Then
                isZeroLength = (CallByName(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, Split), CStr(LookupResourceObject(304380)), CallType.Get) -
                                           CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, Split), CStr(LookupResourceObject(63434)), CallType.Get),
                                           CStr(LookupResourceObject(304436)), CallType.Get) = 0)
            End If

            ' Bounds gives the horizontal placement of the split's span on mInit.Date. Only Left
            ' and Width are used, each offset by x.
            b = mBlocks.Bounds(GetSpan(Split, mInit.[Date]))
            CurrentBounds = b

            role = Me(Split)         'use the role index to retrieve the appropriate background colour
            dept = DeptIndex(Split)

            textColour = mcolNormText
            fillColour = mcolNormFill

            ' When the stored text is exactly the marker appended by the part-day holiday branch
            ' below, it is cleared on every paint. A split whose only issue is that marker
            ' therefore keeps its normal colours, and the marker is re-added further down.
            If IsInvalid(Split) = CStr(LookupResourceObject(302804)) Then
                IsInvalid(Split) = ""
            End If

            ' Colour precedence: invalid first, then department colours (when there is no role, or
            ' when department colouring is on and departments are in use), otherwise role colours.
            ' If dept is -1 in the department branch, the normal colours stand.
            If IsInvalid(Split) <> "" Then
                textColour = mcolInvalidText
                fillColour = mcolInvalidFill
            ElseIf role = -1 OrElse (_comodFiles.LocOpts.Roster.UseDeptColors AndAlso _comodFiles.Depts.Items.Count > 0 AndAlso _comodFiles.Depts.Use) Then
                If dept <> -1 Then
                    textColour = mcolDeptText(dept)
                    fillColour = mcolDeptFill(dept)
                End If
            Else
                textColour = mcolRoleText(role)
                fillColour = mcolRoleFill(role)
            End If

            ' A Boolean member of this control, evaluated with the split object, overrides every
            ' earlier choice with the inactive-caption system colours.
            If CBool(CallByName(Me, CStr(LookupResourceObject(304474)), CallType.Get, CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, Split))) Then
                textColour = SystemColors.InactiveCaptionText
                fillColour = SystemColors.InactiveCaption
            End If

            lightColour = ControlPaint.LightLight(fillColour)
            ' The gradient spans the whole client rectangle, so its shading follows the control's
            ' height rather than the split. The brush is disposed whether or not it was used.
            gradientBrush = New LinearGradientBrush(Me.ClientRectangle, lightColour, fillColour, LinearGradientMode.Vertical)

            If Not isZeroLength Then
                If _comodFiles.GlobalSettings.Roster.UseGradient AndAlso Not AppSettings.ControlHelpers.CaptureInProgress Then
                    ' The gradient fill is inset one pixel at top and bottom. The solid fill
                    ' depends on the border flags. With Height 30 and neither flag set, it starts
                    ' at y and is 27 high. With NoTopBorder set, it starts at y-1 and is 29 high.
                    gr.FillRectangle(gradientBrush, x + CurrentBounds.Left, y + 1, CurrentBounds.Width, Me.Height - 2)
                Else
                    Using fillBrush As New SolidBrush(fillColour)
                        gr.FillRectangle(fillBrush, x + CurrentBounds.Left, y + If(NoTopBorder, 0, 1) - 1, CurrentBounds.Width, Me.Height - If(NoBottomBorder OrElse NoTopBorder, 0, 2) - 1)
                    End Using
                End If
            End If
            gradientBrush.Dispose()

            ' Width-1 is used because DrawRectangle paints one pixel beyond the width. With Height
            ' 30 outside capture, the outline starts at y+1 and is 27 high. In capture it starts
            ' at y and is 28 high.
            R = New Rectangle(x + CurrentBounds.Left, y + If(AppSettings.ControlHelpers.CaptureInProgress, 0, 1), CurrentBounds.Width - 1, Me.Height - If(AppSettings.ControlHelpers.CaptureInProgress, 2, 3))

            If ShowOTIndicators Then
                ' Overtime indicators are drawn after the fill and before the border, so the
                ' outline sits over them.
                DrawOTIndicatorsForSplit(gr, Split, x, y, b)
            End If

            ' Pens.Black is a shared system pen and must not be disposed. Only the pens created
            ' for capture mode are disposed at the next step.
            borderPen = If(AppSettings.ControlHelpers.CaptureInProgress,
                           If(IsRebrandDarkModeEnabled(), New Pen(GetBrandForeColour()), New Pen(Color.FromArgb(255, 242, 242, 242))),
                           Pens.Black)
            gr.DrawRectangle(borderPen, R)
            If AppSettings.ControlHelpers.CaptureInProgress Then borderPen.Dispose()

            fmt = New StringFormat()
            fmt.Alignment = If(AppSettings.ControlHelpers.CaptureInProgress, StringAlignment.Near, StringAlignment.Center)
            fmt.LineAlignment = StringAlignment.Center

            ' The label is the role name. When that is empty it falls back to a text property of
            ' the split, except for the shift type checked here, whose fallback stays empty.
            Txt = GetRoleName(role)
            txt2 = ""
            If mShiftType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777435)) Then
                txt2 = ""
            Else
                txt2 = CStr(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, Split), CStr(LookupResourceObject(159914)), CallType.Get))
            End If

            If Txt = "" Then
                If txt2 <> "" Then
                    Txt = txt2
                End If
            End If

            span = GetSpan(Split, mInit.[Date])
            ' The formatted period is the default time text. The end-type branch below may replace
            ' it.
            TimeTxt = FormatPeriod(span, True)

            ' For this shift type the end type rewrites the time text. Open-ended kinds show the
            ' start time plus a suffix. "From" kinds show a prefix plus the end time, but only on
            ' split 0.
            If mShiftType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777435)) Then
                endType = CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, Split), CStr(LookupResourceObject(304626)), CallType.Get)

                Select Case endType
                    Case ShiftEndType.UNTIL_CLOSE
                        TimeTxt = span.StartTime.ToString(True, False) & CStr(LookupResourceObject(302912))

                    Case ShiftEndType.UNTIL_REQUIRED
                        TimeTxt = span.StartTime.ToString(True, False) & CStr(LookupResourceObject(302928))

                    Case ShiftEndType.FROM_OPEN
                        If Split = 0 Then
                            TimeTxt = CStr(LookupResourceObject(302950)) & span.EndTime.ToString(True, False)
                        End If

                    Case ShiftEndType.FIRST_PATIENT
                        If Split = 0 Then
                            TimeTxt = CStr(LookupResourceObject(302964)) & span.EndTime.ToString(True, False)
                        End If

                    Case ShiftEndType.FROM_OPEN_UNTIL_REQUIRED
                        If Split = 0 Then
                            TimeTxt = CStr(LookupResourceObject(302950)) & span.EndTime.ToString(True, False)
                        End If
                        ' With several splits, position decides the text. If
                        ' GetNextValidSplitIndex returns 0 while drawing split 0, a fixed text
                        ' replaces everything. If it returns this split, the start time plus the
                        ' until-required suffix is shown. Other splits keep the earlier text. A
                        ' single split always gets the fixed text.
                        If CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) > 1 Then
                            Dim nextSplit As Integer = GetNextValidSplitIndex()
                            If nextSplit = 0 AndAlso Split = 0 Then
                                TimeTxt = CStr(LookupResourceObject(302996))
                            ElseIf nextSplit = Split Then
                                TimeTxt = span.StartTime.ToString(True, False) & CStr(LookupResourceObject(302928))
                            End If
                        Else
                            TimeTxt = CStr(LookupResourceObject(302996))
                        End If

                    Case ShiftEndType.FIRST_PATIENT_UNTIL_REQUIRED
                        If Split = 0 Then
                            TimeTxt = CStr(LookupResourceObject(302964)) & span.EndTime.ToString(True, False)
                        End If
                        If CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) > 1 Then
                            Dim nextSplit As Integer = GetNextValidSplitIndex()
                            If nextSplit = 0 AndAlso Split = 0 Then
                                TimeTxt = CStr(LookupResourceObject(303026))
                            ElseIf nextSplit = Split Then
                                TimeTxt = span.StartTime.ToString(True, False) & CStr(LookupResourceObject(302928))
                            End If
                        Else
                            TimeTxt = CStr(LookupResourceObject(303026))
                        End If

                    Case ShiftEndType.FROM_OPEN_UNTIL_CLOSE
                        If Split = 0 Then
                            TimeTxt = CStr(LookupResourceObject(302950)) & span.EndTime.ToString(True, False)
                        End If
                        ' For until-close combinations, split 0 gets the fixed text and the last
                        ' split gets the start time plus the until-close suffix. For example, with
                        ' three splits, split 1 keeps the plain formatted period.
                        If CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) > 1 Then
                            If Split = 0 Then
                                TimeTxt = CStr(LookupResourceObject(303074))
                            ElseIf Split = CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) - 1 Then
                                TimeTxt = span.StartTime.ToString(True, False) & CStr(LookupResourceObject(302912))
                            End If
                        Else
                            TimeTxt = CStr(LookupResourceObject(303074))
                        End If

                    Case ShiftEndType.FIRST_PATIENT_UNTIL_CLOSE
                        If Split = 0 Then
                            TimeTxt = CStr(LookupResourceObject(302964)) & span.EndTime.ToString(True, False)
                        End If
                        If CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) > 1 Then
                            If Split = 0 Then
                                TimeTxt = CStr(LookupResourceObject(303098))
                            ElseIf Split = CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) - 1 Then
                                TimeTxt = span.StartTime.ToString(True, False) & CStr(LookupResourceObject(302912))
                            End If
                        Else
                            TimeTxt = CStr(LookupResourceObject(303098))
                        End If
                End Select
            End If

            'If they cannot access the department, then we won't show it
            hasDeptAccess = Not GetRestrictDepartments(_comodFiles.Access) OrElse
                            _comodFiles.Access.IsSystemEngineer OrElse
                            _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse
                            _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(GetDeptName(dept))

            ' The department name is appended between two resource strings. Access is granted when
            ' restrictions are off, the user is a system engineer, the user's department list is
            ' empty, or the list contains the name.
            If dept <> -1 AndAlso hasDeptAccess Then
                TimeTxt = TimeTxt & CStr(LookupResourceObject(44902)) & GetDeptName(dept) & CStr(LookupResourceObject(16844))
            End If

            ' The validity suffix is added only when department filtering is off or the split's
            ' department property matches msDefaultDepartment.
            If IsInvalid(Split) <> "" AndAlso (Not ShowShiftsInFilteredDepartmentOnly OrElse msDefaultDepartment = CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, Split), CStr(LookupResourceObject(44968)), CallType.Get)) Then
                ' Any of three markers in the validity text selects the first suffix. Otherwise
                ' the split's length in minutes is compared with MaxSplitMinutes. For example, a
                ' 10-minute split with a limit of 15 gets the second suffix, while a 20-minute
                ' split gets the first.
                If IsInvalid(Split).Contains(CStr(LookupResourceObject(303140))) OrElse
                   IsInvalid(Split).Contains(CStr(LookupResourceObject(303200))) OrElse
                   IsInvalid(Split).Contains(CStr(LookupResourceObject(303272))) Then
                    TimeTxt &= CStr(LookupResourceObject(303302))
                ElseIf DateDiff(DateInterval.Minute,
                                CDate(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, Split), CStr(LookupResourceObject(63434)), CallType.Get)),
                                CDate(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, Split), CStr(LookupResourceObject(304380)), CallType.Get))) <= _comodFiles.GlobalSettings.Roster.MaxSplitMinutes Then
                    TimeTxt &= CStr(LookupResourceObject(303322))
                Else
                    TimeTxt &= CStr(LookupResourceObject(303302))
                End If
            End If

            ' DrawPartDayPHSplitIndicators is called first and always draws. The marker is
            ' appended only when it is absent, which prevents duplicates, and is separated from
            ' any existing text. The tooltip is then reset to the combined text.
            If DrawPartDayPHSplitIndicators(gr, Split, x, y, b) AndAlso Not IsInvalid(Split).Contains(CStr(LookupResourceObject(302804))) AndAlso IsPartDayPublicHoliday() Then
                If IsInvalid(Split) <> "" Then
                    IsInvalid(Split) &= CStr(LookupResourceObject(4824))
                End If
                IsInvalid(Split) &= CStr(LookupResourceObject(302804))
                CType(GetToolTipMain(Me), ToolTip).SetToolTip(Me, IsInvalid(Split))
            End If

            textRect = R
            If AppSettings.ControlHelpers.CaptureInProgress Then
                ' In capture mode the text is inset 5 pixels per side, but only when the rectangle
                ' is wider than 85 pixels.
                If textRect.Left + 5 < textRect.Right - 80 Then
                    textRect = New Rectangle(textRect.Left + 5, textRect.Top, textRect.Width - 10, textRect.Height)
                End If
            End If

            ' The font is cloned so the control's own Font is never altered or disposed. The
            ' capture font adjustment is applied to the clone only.
            fnt = CType(Me.Font.Clone(), Font)
            Dim textBrush As New SolidBrush(textColour)
            If AppSettings.ControlHelpers.CaptureInProgress Then
                AppSettings.ControlHelpers.EnsureMontserratFont(fnt)
            End If

            allowanceTxt = ""
            Try
                ' The allowance list is read from a second collection, indexed by the same split.
                ' Any exception is swallowed, so missing or mismatched data simply leaves no
                ' marker. Appending to Txt means an allowance alone forces the label layout below.
                If CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304410)), CallType.Get, Split), CStr(LookupResourceObject(304426)), CallType.Get) IsNot Nothing AndAlso
                   CType(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304410)), CallType.Get, Split), CStr(LookupResourceObject(304426)), CallType.Get), List(Of OptAllowance.Input)).Count > 0 Then
                    allowanceTxt = CStr(LookupResourceObject(304654))
                    Txt = Txt & allowanceTxt
                End If
            Catch ex As Exception
            End Try

            ' Zero-length splits draw no text.
            If Not isZeroLength Then
                If Txt = "" Then
                    ' A 10000-wide layout size stops MeasureString from wrapping, so the measured
                    ' width can be compared with the rectangle. Without a label, overflowing time
                    ' text stays on one line in a 7pt font.
                    sz = New SizeF(10000.0F, textRect.Height)
                    If Not ForceSmallFont AndAlso gr.MeasureString(TimeTxt, fnt, sz).Width <= textRect.Width Then
                        If Not NoText Then
                            gr.DrawString(TimeTxt, fnt, textBrush, textRect, fmt)
                        End If
                    Else
                        Dim smallFnt As New Font(fnt.FontFamily, 7.0F)
                        ' The clone is disposed before the swap. The 7pt font becomes the only
                        ' font left to dispose at the end.
                        fnt.Dispose()
                        fnt = smallFnt
                        If Not NoText Then
                            gr.DrawString(TimeTxt, fnt, textBrush, textRect, fmt)
                        End If
                    End If
                Else
                    sz = New SizeF(10000.0F, textRect.Height)
                    fullTxt = TimeTxt & CStr(LookupResourceObject(4832)) & Txt
                    ' When the combined text overflows or ForceSmallFont is set, the time and
                    ' label are drawn on two stacked lines in 7pt.
                    If ForceSmallFont OrElse gr.MeasureString(fullTxt, fnt, sz).Width > textRect.Width Then
                        Dim smallFnt As New Font(fnt.FontFamily, 7.0F)
                        fnt.Dispose()
                        fnt = smallFnt
                        ' lineAdj trims the available height for each half. With Height 30 outside
                        ' capture and no border flags it is -3, so each half is CInt(13.5) = 14
                        ' high (VB rounds half to even). With capture and both flags it is 0,
                        ' giving 15.
                        lineAdj = -3
                        If AppSettings.ControlHelpers.CaptureInProgress Then
                            lineAdj += 1
                        End If
                        If NoTopBorder Then
                            lineAdj += 1
                        End If
                        If NoBottomBorder Then
                            lineAdj += 1
                        End If

                        textRect = New Rectangle(textRect.Left, y + If(NoTopBorder, 0, 1), textRect.Width, CInt((Me.Height + lineAdj) / 2))
                        If Not NoText Then
                            gr.DrawString(TimeTxt, fnt, textBrush, textRect, fmt)
                        End If

                        ' The second line starts at the midpoint of the adjusted height, measured
                        ' from y rather than from the first line's top.
                        textRect = New Rectangle(textRect.Left, CInt(y + (Me.Height + lineAdj) / 2), textRect.Width, CInt((Me.Height + lineAdj) / 2))
                        If Not NoText Then
                            gr.DrawString(Txt, fnt, textBrush, textRect, fmt)
                        End If
                    Else
                        ' When the combined text fits, time and label are drawn as a single line
                        ' joined by a resource separator.
                        If Not NoText Then
                            gr.DrawString(fullTxt, fnt, textBrush, textRect, fmt)
                        End If
                    End If
                End If
            End If

            ' NoText suppresses only the DrawString calls, so measuring and font swaps still
            ' happen, and every local GDI object is disposed here.
            textBrush.Dispose()
            fnt.Dispose()
            fmt.Dispose()
            CurrentBounds = Nothing

        End Sub

    End Class
End Namespace
