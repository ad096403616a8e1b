' Paints a row of roster time blocks onto any Graphics at a given offset, and maps pixel
' positions, times and list indices back to blocks, splits, departments and roles. RenderTo draws
' the background first, then borders and hourly grid lines, then the splits, the fixed
' previous-day and next-day splits and the clock marks, so later layers cover earlier ones. The
' helpers read the shared state in mBlocks, Splits, msDeptList, msRoleList and the right-click
' menu. Each lookup returns -1 or "" when its list is Nothing or nothing matches.
Option Explicit On

Imports _comodMain
Imports WelroDex.NewLook.Colours

Namespace WelroDex
    Partial Public Class RosterStrip
        Inherits System.Windows.Forms.UserControl

#Region "Structures"

#End Region

#Region "Paint"
        ''' <summary>
        ''' Draws at (x, y) rather than at the control's origin, so the strip can be painted onto
        ''' another surface. It does nothing when mBlocks is Nothing.
        ''' </summary>
        Public Sub RenderTo(ByRef gr As System.Drawing.Graphics, _
                        ByVal x As Integer, ByVal y As Integer, ByVal ShowOTIndicators As Boolean)
            Dim lSplit, lLastSplit As Integer
            Dim lWidth As Integer
            Dim DarkLine As Pen
            Dim ctr As clTime
            Dim cUseColor As Color
            Dim lPrevDayCtr, lLastPrevDayIndex, lNextDayCtr, lLastNextDayIndex As Integer

            If mBlocks Is Nothing Then
                Exit Sub
            End If

            ' The drawn width is the right edge of the last block, so every fill and horizontal
            ' line stops where the blocks end.
            lWidth = CInt(mBlocks(mBlocks.Count - 1).Right)

            'draw background
            If MyBase.Enabled Then
                ' During capture, alternate rows use the alternate colour, or the dark-mode
                ' alternate colour when rebranding is on. Dark-mode rows use the rebrand
                ' background and other rows use white. Outside capture, an enabled strip is white
                ' and a disabled one takes its parent's BackColor.
                If AppSettings.ControlHelpers.CaptureInProgress Then
                    If mbIsAltRow Then
                        cUseColor = Color.FromArgb(_comodFiles.Colours.Standard.NewLookAltBackColor)
                        If modRebrand.ENABLE_REBRAND AndAlso UseRebrandDarkMode() Then
                            cUseColor = modNewLookColours.ALT_ROW
                        End If
                        Using br As New SolidBrush(cUseColor)
                            gr.FillRectangle(br, x, y, lWidth, Me.Height)
                        End Using
                    ElseIf modRebrand.ENABLE_REBRAND AndAlso _comodFiles.LocOpts.Roster.DarkMode Then
                        Using br As New SolidBrush(modNewLookColours.REBRAND_BG)
                            gr.FillRectangle(br, x, y, lWidth, Me.Height)
                        End Using
                    Else
                        gr.FillRectangle(Brushes.White, x, y, lWidth, Me.Height)
                    End If
                Else
                    gr.FillRectangle(Brushes.White, x, y, lWidth, Me.Height)
                End If
            Else
                If AppSettings.ControlHelpers.CaptureInProgress Then
                    If mbIsAltRow Then
                        Using br As New SolidBrush(modNewLookColours.ALT_ROW)
                            gr.FillRectangle(br, x, y, lWidth, Me.Height)
                        End Using
                    ElseIf modRebrand.ENABLE_REBRAND AndAlso _comodFiles.LocOpts.Roster.DarkMode Then
                        Using br As New SolidBrush(modNewLookColours.REBRAND_BG)
                            gr.FillRectangle(br, x, y, lWidth, Me.Height)
                        End Using
                    Else
                        gr.FillRectangle(Brushes.White, x, y, lWidth, Me.Height)
                    End If
                Else
                    Using br As New SolidBrush(Me.Parent.BackColor)
                        gr.FillRectangle(br, x, y, lWidth, Me.Height)
                    End Using
                End If
            End If

            ' During capture the line pen is a new light grey pen; otherwise it is the shared
            ' stock black pen. Rebrand dark mode replaces either one with a new
            ' foreground-coloured pen.
            DarkLine = If(AppSettings.ControlHelpers.CaptureInProgress, New Pen(Color.FromArgb(255, 232, 232, 232)), Pens.Black)
            If modRebrand.ENABLE_REBRAND AndAlso UseRebrandDarkMode() Then
                ' Only pens created here are disposed; the stock Pens.Black object is shared and
                ' must stay usable.
                If DarkLine IsNot Pens.Black Then DarkLine.Dispose()
                DarkLine = New Pen(modNewLookColours.REBRAND_FG)
            End If

            'draw the borders
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                ' Top and bottom borders are skipped during capture. In that case the bottom line
                ' is drawn only for the last row, further down.
                gr.DrawLine(DarkLine, x, y, x + lWidth, y)
                gr.DrawLine(DarkLine, x, y + Me.Height - 1, x + lWidth, y + Me.Height - 1)
            End If
            gr.DrawLine(DarkLine, x, y - 3, x, y + Me.Height - 3)

            ' Hour lines start at the first whole hour after the start time. For a 7:30 start,
            ' lines fall at 8:00, 9:00 and so on while still before EndTime, each one pixel left
            ' of its mapped position.
            ctr = New clTime(mBlocks.StartTime.Hour + 1, 0)
            While ctr < mBlocks.EndTime
                gr.DrawLine(DarkLine, x + mBlocks.StartTimePos(ctr) - 1, y, x + mBlocks.StartTimePos(ctr) - 1, y + Me.Height - 1)
                ctr.Hour = ctr.Hour + 1
            End While

            ' Closes the strip with a vertical line at the last block's right edge, the same x as
            ' x + lWidth.
            gr.DrawLine(DarkLine, x + CInt(mBlocks(mBlocks.Count - 1).Right), y, x + CInt(mBlocks(mBlocks.Count - 1).Right), y + Me.Height - 1)

            'draw the slots
            lLastSplit = Splits.Count - 1
            ' Ordinary splits are drawn before the fixed previous-day and next-day splits, so
            ' those fixed splits paint over them.
            For lSplit = 0 To lLastSplit
                DrawSplit(gr, lSplit, x, y, ShowOTIndicators)
            Next lSplit

            lLastPrevDayIndex = mFixedPrevDay.Count - 1
            lPrevDayCtr = 0
            While lPrevDayCtr <= lLastPrevDayIndex
                DrawFixedSplit(gr, mFixedPrevDay(lPrevDayCtr), x, y)
                lPrevDayCtr = lPrevDayCtr + 1
            End While

            lLastNextDayIndex = mFixedNextDay.Count - 1
            lNextDayCtr = 0
            While lNextDayCtr <= lLastNextDayIndex
                DrawFixedSplit(gr, mFixedNextDay(lNextDayCtr), x, y)
                lNextDayCtr = lNextDayCtr + 1
            End While

            If Not mClockMarks Is Nothing Then
                'draw grid lines
                RenderClockMarks(gr, x, y, lWidth)
            End If

            If mbIsLastRow Then
                If AppSettings.ControlHelpers.CaptureInProgress Then
                    'draw the base line
                    gr.DrawLine(DarkLine, x, y + Me.Height - 1, x + lWidth, y + Me.Height - 1)
                End If
            End If

            If DarkLine IsNot Pens.Black Then DarkLine.Dispose()

        End Sub
#End Region

#Region "Utility"
        ''' <summary>
        ''' Linear search by exact string match; the first matching index wins.
        ''' </summary>
        Private Function GetDeptIndex(ByVal Department As String) As Integer
            Dim i As Integer

            If msDeptList IsNot Nothing Then
                For i = 0 To msDeptList.Count - 1
                    If msDeptList(i) = Department Then
                        GetDeptIndex = i
                        Exit Function
                    End If
                Next i
            End If

            GetDeptIndex = -1
        End Function
        Private Function GetFirstVisibleDeptIndex() As Integer
            Dim i As Integer

            ' Department items are the menu items whose name begins with vbLf. Their Tag holds
            ' the index into mbDeptVisible, and that index is what is returned.
            For i = 0 To mnuRightClick.Items.Count - 1
                If TypeOf mnuRightClick.Items.Item(i) Is ToolStripMenuItem Then
                    ' The empty-name check guards Substring(0, 1), which would throw on an empty
                    ' name. Items are checked in menu order, and the first visible department's
                    ' Tag is returned.
                    If mnuRightClick.Items(i).Name <> "" AndAlso mnuRightClick.Items(i).Name.Substring(0, 1) = vbLf Then
                        If mbDeptVisible(CInt(mnuRightClick.Items(i).Tag)) Then
                            Return CInt(CType(Me.mnuRightClick.Items(i), ToolStripMenuItem).Tag)
                        End If
                    End If
                End If
            Next i

            Return -1
        End Function
        ''' <summary>
        ''' Any index outside 0 to Count - 1, or a missing list, yields "" instead of an exception.
        ''' </summary>
        Private Function GetRoleName(ByVal RoleIndex As Integer) As String
            If msRoleList IsNot Nothing Then
                If RoleIndex >= 0 Then
                    If RoleIndex < msRoleList.Count Then
                        Return msRoleList(RoleIndex).Name
                    End If
                End If
            End If
            Return ""
        End Function
        ''' <summary>
        ''' Same bounds rule as GetRoleName: a bad index or a missing list gives "".
        ''' </summary>
        Private Function GetDeptName(ByVal DeptIndex As Integer) As String
            If msDeptList IsNot Nothing Then
                If DeptIndex >= 0 Then
                    If DeptIndex < msDeptList.Count Then
                        Return msDeptList(DeptIndex)
                    End If
                End If
            End If
            Return ""
        End Function
        ''' <summary>
        ''' Asks each block, through its default indexed member, whether it covers pixel X. The
        ''' first block that answers True is returned.
        ''' </summary>
        Private Function BlockContaining(ByVal X As Integer) As Integer
            Dim lBlock As Integer

            BlockContaining = -1
            If Not mBlocks Is Nothing Then
                For lBlock = 0 To mBlocks.Count - 1
                    If mBlocks(lBlock)(X) Then
                        Return lBlock
                    End If
                Next lBlock
            End If

        End Function

        ''' <summary>
        ''' With CheckLeftSide True, both ends of a block's span count as inside. With False, a time
        ''' equal to a block's start is outside that block. For example, for blocks 8:00–10:00 and
        ''' 11:00–13:00, 11:00 gives 1 when True and -1 when False. In both modes 10:00 gives 0.
        ''' </summary>
        Private Function BlockContaining(ByVal CheckTime As clTime, ByVal CheckLeftSide As Boolean) As Integer
            Dim lInd, lBlock As Integer

            BlockContaining = -1
            If Not mBlocks Is Nothing Then
                lInd = mBlocks.Count - 1
                For lBlock = 0 To lInd
                    If CheckLeftSide Then
                        If CheckTime >= mBlocks(lBlock).Span.StartTime Then
                            If CheckTime <= mBlocks(lBlock).Span.EndTime Then
                                Return lBlock
                            End If
                        End If
                    Else
                        If CheckTime > mBlocks(lBlock).Span.StartTime Then
                            If CheckTime <= mBlocks(lBlock).Span.EndTime Then
                                Return lBlock
                            End If
                        End If
                    End If
                Next lBlock
            End If

        End Function

        ''' <summary>
        ''' Splits with no Span are skipped. Each remaining span is converted to pixel bounds
        ''' through mBlocks.Bounds, and X matches when it lies between Left and Right inclusive. The
        ''' lowest matching split index is returned.
        ''' </summary>
        Private Function SplitContaining(ByVal X As Integer) As Integer
            Dim I As Integer
            Dim B As clBlocks.Boundary

            SplitContaining = -1
            For I = 0 To Splits.Count - 1
                If Not Splits(I).Span Is Nothing Then
                    With mBlocks
                        B = .Bounds(Splits(I).Span)
                    End With
                    If X >= B.Left Then
                        If X <= B.Right Then
                            Return I
                        End If
                    End If
                End If
            Next I
        End Function
#End Region
    End Class

End Namespace
