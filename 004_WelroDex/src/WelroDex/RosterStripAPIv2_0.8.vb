' Maps pixel positions and times on a roster strip to its time blocks and shift splits, and paints
' the strip into a supplied Graphics at an offset. The lookups return -1 or an empty string when
' their lists are unset or nothing matches. RenderTo draws nothing unless mBlocks is built, and
' takes the strip width from the last block's Right edge. It then paints the background, borders,
' hour lines, shift splits, fixed previous-day and next-day splits and clock marks, in that order,
' so each layer overlays the ones before it.
Imports ObsaTo
Imports C1.C1Schedule
Imports System.ServiceModel
Imports WelroDex.clsRosterDetail
Imports WelroDex.NewLook

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl

    ''' <summary>
    ''' Negative indices, indices past the end and an unset list all give an empty string rather
    ''' than an error.
    ''' </summary>
    Private Function GetRoleName(ByVal RoleIndex As Integer) As String
        If RoleIndex < 0 Then Return ""
        If msRoleList Is Nothing Then Return ""
        If RoleIndex < msRoleList.Count Then
            GetRoleName = msRoleList(RoleIndex).Name
        Else
            GetRoleName = ""
        End If
    End Function

    Private Function GetDeptName(ByVal DeptIndex As Integer) As String
        If DeptIndex < 0 Then Return ""
        If msDeptList Is Nothing Then Return ""
        If DeptIndex < msDeptList.Count Then
            GetDeptName = msDeptList(DeptIndex)
        Else
            GetDeptName = ""
        End If
    End Function

    ''' <summary>
    ''' Linear scan in which the first block whose PointIsInBlock accepts X wins, so where blocks
    ''' overlap the lower index is returned.
    ''' </summary>
    Private Function BlockContaining(ByVal X As Integer) As Integer
        Dim K As Integer
        BlockContaining = -1
        If mBlocks Is Nothing Then Exit Function
        For K = 0 To mBlocks.Count - 1
            If mBlocks(K).PointIsInBlock(X) Then
                BlockContaining = K
                Exit For
            End If
        Next
    End Function

    'Returns the index of the block whose time-span contains the given time
    '  (or is adjacent, if "CheckLeftSide" is True, then adjacent on the left.)
    Private Function BlockContaining(ByVal CheckTime As clTime, ByVal CheckLeftSide As Boolean) As Integer
        ' Trace with blocks 8:00-10:00 and 10:00-12:00 and CheckTime 10:00. With CheckLeftSide
        ' True the test is Start <= T < End, so index 1 is returned. With False it is Start < T <=
        ' End, so index 0 is returned.
        Dim K As Integer
        BlockContaining = -1
        If mBlocks Is Nothing Then Exit Function
        For K = 0 To mBlocks.Count - 1
            If CheckLeftSide Then
                If CheckTime >= mBlocks(K).Span.StartTime Then
                    If CheckTime < mBlocks(K).Span.EndTime Then
                        BlockContaining = K
                        Exit For
                    End If
                End If
            Else
                If CheckTime > mBlocks(K).Span.StartTime Then
                    If CheckTime <= mBlocks(K).Span.EndTime Then
                        BlockContaining = K
                        Exit For
                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns the first shift time span whose pixel bounds for the init date contain X, counting
    ''' both edges, or -1 when there is no shift.
    ''' </summary>
    Private Function SplitContaining(ByVal X As Integer) As Integer
        Dim K As Integer
        Dim L As clBlocks.Boundary
        SplitContaining = -1
        If ShiftRef Is Nothing Then Exit Function
        For K = 0 To ShiftRef.lsTimeSpans.Count - 1
            L = mBlocks.Bounds(GetSpan(K, mInit.Date))
            ' The jumps to NextK act as a continue for the loop.
            If X < L.Left Then GoTo NextK
            If X > L.Right Then GoTo NextK
            SplitContaining = K
            Exit Function
NextK:
        Next
    End Function

    Public Sub RenderTo(ByRef gr As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal ShowOTIndicators As Boolean)
        Dim J As Integer
        Dim K As Integer
        Dim L As Integer
        Dim Wide As Integer
        Dim Col As Drawing.Color
        Dim Pen As Pen
        Dim T As clTime

        If mBlocks Is Nothing Then Exit Sub
        ' The total width comes from the last block, so blocks are assumed to be ordered left to
        ' right.
        Wide = mBlocks(mBlocks.Count - 1).Right

        If Me.Enabled Then
            ' The background is white outside capture. During capture, alternate rows get the
            ' alternate colour and other rows the rebrand background in dark mode. A disabled
            ' strip takes its parent's back colour.
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                gr.FillRectangle(Brushes.White, x, y, Wide, Me.Height)
            ElseIf mbIsAltRow Then
                Col = Color.FromArgb(Colours.Standard.NewLookAltBackColor)
                If modRebrand.ENABLE_REBRAND AndAlso UseRebrandDarkMode() Then
                    Col = Colours.BACK_COLOUR
                End If
                Using Fill As New SolidBrush(Col)
                    gr.FillRectangle(Fill, x, y, Wide, Me.Height)
                End Using
            ElseIf modRebrand.ENABLE_REBRAND AndAlso UseRebrandDarkMode() Then
                Using Fill As New System.Drawing.SolidBrush(NewLook.Colours.modNewLookColours.REBRAND_BG)
                    gr.FillRectangle(Fill, x, y, Wide, Me.Height)
                End Using
            Else
                gr.FillRectangle(Brushes.White, x, y, Wide, Me.Height)
            End If
        Else
            Using Fill As New SolidBrush(Me.Parent.BackColor)
                gr.FillRectangle(Fill, x, y, Wide, Me.Height)
            End Using
        End If

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            Pen = Pens.Black
        Else
            Pen = New Pen(Color.FromArgb(255, 242, 242, 242))
        End If
        If modRebrand.ENABLE_REBRAND AndAlso UseRebrandDarkMode() Then
            ' Pens.Black is a shared system pen and is never disposed. Only the grey pen created
            ' for capture is released before it is replaced.
            If Pen IsNot Pens.Black Then Pen.Dispose()
            Pen = New Pen(Colours.FORE_COLOUR)
        End If

        ' Top and bottom borders are drawn only outside capture; the left edge is always drawn.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            gr.DrawLine(Pen, x, y, x + Wide, y)
            gr.DrawLine(Pen, x, y + Me.Height - 1, x + Wide, y + Me.Height - 1)
        End If
        gr.DrawLine(Pen, x, y, x, y + Me.Height - 1)

        ' Hour lines start at the next whole hour, one pixel left of its position. With a
        ' StartTime of 7:30, lines fall at 8:00, 9:00 and so on, while still before EndTime.
        T = New clTime(mBlocks.StartTime.Hour + 1, 0)
        Do While T < mBlocks.EndTime
            gr.DrawLine(Pen, x + mBlocks.StartTimePos(T) - 1, y, x + mBlocks.StartTimePos(T) - 1, y + Me.Height - 1)
            T.Hour += 1
        Loop

        gr.DrawLine(Pen, x + mBlocks(mBlocks.Count - 1).Right, y, x + mBlocks(mBlocks.Count - 1).Right, y + Me.Height - 1)

        If ShiftRef IsNot Nothing Then
            For J = 0 To ShiftRef.lsTimeSpans.Count - 1
                DrawSplit(gr, J, x, y, ShowOTIndicators)
            Next
        End If

        For K = 0 To mFixedPrevDay.lsTimeSpans.Count - 1
            DrawFixedSplit(gr, mFixedPrevDay.lsTimeSpans(K), x, y)
        Next

        'Draw the fixed Next day end of shift split
        For L = 0 To mFixedNextDay.lsTimeSpans.Count - 1
            DrawFixedSplit(gr, mFixedNextDay.lsTimeSpans(L), x, y)
        Next

        If mClockMarks IsNot Nothing Then
            RenderClockMarks(gr, x, y)
        End If

        If mbIsLastRow Then
            If AppSettings.ControlHelpers.CaptureInProgress Then
                ' During capture the row borders are skipped, so only the last row draws a bottom
                ' line to close the grid.
                gr.DrawLine(Pen, x, y + Me.Height - 1, x + Wide, y + Me.Height - 1)
            End If
        End If
        If Pen IsNot Pens.Black Then Pen.Dispose()
    End Sub

End Class
End Namespace
