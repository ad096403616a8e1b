' Draws one row of a roster as a horizontal strip. It fills a background chosen by enabled state,
' capture mode, the alt-row flag and rebrand dark mode. It then draws grid lines, hour markers,
' the shift's splits, fixed splits from the previous and next day, and clock-in/out marks. Private
' lookups map list indexes to role and department names, and map pixel positions or times to block
' or split indexes through mBlocks. RenderTo does all drawing against any Graphics at an offset,
' so the Paint handler and other callers share one path; it draws nothing while mBlocks is
' Nothing.
#Region "Imports"

Imports _comodFiles.Colours
Imports SolriNia.Core
Imports WelroDex.NewLook.Colours

#End Region

Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
   Inherits UserControl

#Region "Member Variables"

   'Fixed splits

   'Alt row...

   'Last row

#End Region

#Region "Private Functions"

   ''' <summary>
   ''' Returns the role name at RoleIndex, or an empty string when msRoleList is Nothing or the
   ''' index is out of range, e.g. index 3 on a three-item list gives "".
   ''' </summary>
   Private Function GetRoleName(RoleIndex As Integer) As String
      Dim ret As String

      If RoleIndex >= 0 AndAlso msRoleList IsNot Nothing AndAlso RoleIndex < msRoleList.Count Then
         Return msRoleList(RoleIndex).Name
      End If

      ret = ""

      Return ret
   End Function

   ''' <summary>
   ''' Same bounds rule as GetRoleName, but msDeptList entries are strings and are returned
   ''' directly.
   ''' </summary>
   Private Function GetDeptName(DeptIndex As Integer) As String
      Dim ret As String

      If DeptIndex >= 0 AndAlso msDeptList IsNot Nothing AndAlso DeptIndex < msDeptList.Count Then
         Return msDeptList(DeptIndex)
      End If

      ret = ""

      Return ret
   End Function

   ''' <summary>
   ''' Linear scan for the first block whose PointIsInBlock accepts pixel X; returns -1 when none
   ''' does or mBlocks is Nothing.
   ''' </summary>
   Private Function BlockContaining(X As Integer) As Integer
      Dim st As Integer, en As Integer
      Dim ret As Integer

      ret = -1

      If mBlocks Is Nothing Then
         Return ret
      End If

      st = 0
      en = mBlocks.Count - 1

      While st <= en
         If mBlocks(st).PointIsInBlock(X) Then
            ret = st
            Exit While
         End If

         st += 1
      End While

      Return ret
   End Function

   ''' <summary>
   ''' CheckLeftSide decides which block owns a shared boundary. With True a span is start-inclusive
   ''' and end-exclusive; with False it is start-exclusive and end-inclusive. For blocks 9:00-10:00
   ''' and 10:00-11:00, a CheckTime of 10:00 gives 1 with True and 0 without. Returns -1 when no
   ''' span holds the time.
   ''' </summary>
   Private Function BlockContaining(CheckTime As clTime, CheckLeftSide As Boolean) As Integer
      Dim st As Integer, en As Integer
      Dim ret As Integer

      ret = -1

      If mBlocks Is Nothing Then
         Return ret
      End If

      st = 0
      en = mBlocks.Count - 1

      If Not CheckLeftSide Then
         While st <= en
            If CheckTime > mBlocks(st).Span.StartTime AndAlso CheckTime <= mBlocks(st).Span.EndTime Then
               Return st
            End If

            st += 1
         End While
      Else
         While st <= en
            If CheckTime >= mBlocks(st).Span.StartTime AndAlso CheckTime < mBlocks(st).Span.EndTime Then
               Return st
            End If

            st += 1
         End While
      End If

      Return ret
   End Function

   ''' <summary>
   ''' Converts each split's span on the shift date to pixel bounds through mBlocks.Bounds, with
   ''' both edges inclusive, so a pixel on a shared edge goes to the lower index. Returns -1 when
   ''' ShiftRef is Nothing or no split covers X.
   ''' </summary>
   Private Function SplitContaining(X As Integer) As Integer
      Dim st As Integer, en As Integer
      Dim bounds As clBlocks.Boundary, ret As Integer

      ret = -1
      If ShiftRef Is Nothing Then
         Return ret
      End If

      st = 0
      en = ShiftRef.Splits.Count - 1

      While st <= en
         bounds = mBlocks.Bounds(GetSpan(st, mInit.ShiftDate))

         If X >= bounds.Left AndAlso X <= bounds.Right Then
            Return st
         End If

         st += 1
      End While


      Return ret
   End Function

#End Region

#Region "Public Functions"

   ''' <summary>
   ''' Everything is drawn at offset x,y, and later layers paint over earlier ones: background, grid
   ''' lines, shift splits, fixed splits, then clock marks on top.
   ''' </summary>
   Public Sub RenderTo(ByRef gr As Graphics, x As Integer, y As Integer, ShowOTIndicators As Boolean)
      Dim i As Integer, lhSplit As Integer, rhSplit As Integer
      Dim penLine As Pen, BarWidth As Integer
      Dim altShadeLeft As Color
      Dim NextHour As clTime
      Dim penModified As Pen, penClockIn As Pen, penClockOut As Pen
      Dim colClockIn As Color, colClockOut As Color
      Dim brushClockIn As SolidBrush, brushClockOut As SolidBrush
      Dim ClockItem As Integer
      Dim dept As String, role As String

      If mBlocks Is Nothing Then
         Return
      End If

      ' Strip width is the right edge of the last block, so mBlocks must hold at least one block
      ' here.
      BarWidth = mBlocks(mBlocks.Count - 1).Right

      '
      ' Background of the strip
      '
      If Not Me.Enabled Then
         ' A disabled strip takes its parent's back colour so it blends in.
         Using brBack As New SolidBrush(Me.Parent.BackColor)
            gr.FillRectangle(brBack, x, y, BarWidth, Me.Height)
         End Using
      ElseIf AppSettings.ControlHelpers.CaptureInProgress Then
         ' During capture, alternate rows get the alt shade (the dark alt-row colour under rebrand
         ' dark mode); other rows get the dark background or white.
         If mbIsAltRow Then
            altShadeLeft = ColorFromValue(_comodFiles.Colours.Standard.NewLookAltBackColor)
            If ENABLE_REBRAND AndAlso IsRebrandDarkMode() Then
               altShadeLeft = modNewLookColours.ALT_ROW
            End If
            Using brAlt As New SolidBrush(altShadeLeft)
               gr.FillRectangle(brAlt, x, y, BarWidth, Me.Height)
            End Using
         ElseIf ENABLE_REBRAND AndAlso IsRebrandDarkMode() Then
            Using brDark As New SolidBrush(modNewLookColours.REBRAND_BG)
               gr.FillRectangle(brDark, x, y, BarWidth, Me.Height)
            End Using
         Else
            gr.FillRectangle(Brushes.White, x, y, BarWidth, Me.Height)
         End If
      Else
         gr.FillRectangle(Brushes.White, x, y, BarWidth, Me.Height)
      End If

      ' penLine is either the shared stock pen or one created here; the IsNot Pens.Black checks
      ' dispose only pens created here.
      penLine = If(AppSettings.ControlHelpers.CaptureInProgress, New Pen(Color.FromArgb(255, &HF2, &HF2, &HF2)), Pens.Black)

      If ENABLE_REBRAND AndAlso IsRebrandDarkMode() Then
         If penLine IsNot Pens.Black Then penLine.Dispose()
         penLine = New Pen(GetRebrandForeColor())
      End If

      ' Horizontal lines first
      If Not AppSettings.ControlHelpers.CaptureInProgress Then
         ' Top and bottom borders are skipped during capture, and only the last row draws its
         ' bottom border at the end, so stacked captured rows get single lines.
         gr.DrawLine(penLine, x, y, x + BarWidth, y)
         gr.DrawLine(penLine, x, y + Me.Height - 1, x + BarWidth, y + Me.Height - 1)
      End If

      gr.DrawLine(penLine, x, y, x, y + Me.Height - 1)

      ' Hour marker lines across the span of the displayed roster
      NextHour = New clTime(mBlocks.StartTime.Hour + 1, 0)

      ' Markers start at the first whole hour after StartTime and stop before EndTime, one pixel
      ' left of each hour's position; for example, a start of 8:30 gives lines at 9:00, 10:00 and
      ' onward.
      While NextHour < mBlocks.EndTime
         gr.DrawLine(penLine, x + mBlocks.StartTimePos(NextHour) - 1, y, x + mBlocks.StartTimePos(NextHour) - 1, y + Me.Height - 1)
         NextHour.Hour += 1
      End While

      ' Closing right border at the strip's full width.
      gr.DrawLine(penLine, x + mBlocks(mBlocks.Count - 1).Right, y, x + mBlocks(mBlocks.Count - 1).Right, y + Me.Height - 1)

      '
      ' Now draw out the splits
      '
      If ShiftRef IsNot Nothing Then
         For i = 0 To ShiftRef.Splits.Count - 1
            DrawSplit(gr, i, x, y, ShowOTIndicators)
         Next
      End If

      ' Fixed splits from the neighbouring days are drawn after the shift's own splits, so they
      ' sit on top wherever they overlap.
      For lhSplit = 0 To mFixedPrevDay.Splits.Count - 1
         DrawFixedSplit(gr, mFixedPrevDay.Splits(lhSplit), x, y)
      Next

      For rhSplit = 0 To mFixedNextDay.Splits.Count - 1
         DrawFixedSplit(gr, mFixedNextDay.Splits(rhSplit), x, y)
      Next

      '
      ' Now draw out the clock-in/outs
      '
      If mClockMarks IsNot Nothing Then
         ' Pens and brushes are created once for all marks and disposed after the loop.
         penModified = New Pen(Brushes.Blue, 2)
         colClockIn = ColorFromValue(_comodFiles.Colours.Standard.ClockInLineColor)
         colClockOut = ColorFromValue(_comodFiles.Colours.Standard.ClockOutLineColor)
         penClockIn = New Pen(colClockIn, 2)
         penClockOut = New Pen(colClockOut, 2)
         brushClockIn = New SolidBrush(colClockIn)
         brushClockOut = New SolidBrush(colClockOut)

         For ClockItem = 0 To mClockMarks.Length - 1
            ' A modified mark is always drawn blue; only unmodified marks are coloured by
            ' direction.
            If mClockMarks(ClockItem).Modified Then
               gr.DrawLine(penModified, x + mClockMarks(ClockItem).Offset, y, x + mClockMarks(ClockItem).Offset, y + Me.Height)
            ElseIf mClockMarks(ClockItem).IsClockIn Then
               gr.DrawLine(penClockIn, x + mClockMarks(ClockItem).Offset, y, x + mClockMarks(ClockItem).Offset, y + Me.Height)
            Else
               gr.DrawLine(penClockOut, x + mClockMarks(ClockItem).Offset, y, x + mClockMarks(ClockItem).Offset, y + Me.Height)
            End If

            ' Mobile marks also get a 7-pixel circle near the top of the strip, centred near the
            ' mark's line.
            If mClockMarks(ClockItem).IsMobile Then
               dept = ""
               role = ""

               ' With the proximity setting off, dept and role stay empty for CheckProximity. With
               ' it on, they start from the mark and are passed with the mark list and index to
               ' the neighbour lookup.
               If _comodFiles.SiteSettings.EnableMobileClockProximityCheck Then
                  dept = mClockMarks(ClockItem).Department
                  role = mClockMarks(ClockItem).Role

                  'Try and work out the department...
                  GetDepartmentAndRoleFromPreviousOrNextClockEntry(dept, role, mClockMarks, ClockItem)
               End If

               'Clock marks
               If Not mClockMarks(ClockItem).IsMobileManual AndAlso Math.Abs(mClockMarks(ClockItem).MobileTimeDiffMins) <= 5 AndAlso CheckProximity(mClockMarks(ClockItem), dept, role) = "" Then
                  ' Solid circle only for a non-manual mark within five minutes either way whose
                  ' proximity check returns an empty string; for example, a difference of -6 draws
                  ' an outline instead.
                  If mClockMarks(ClockItem).IsClockIn Then
                     gr.FillEllipse(brushClockIn, x + mClockMarks(ClockItem).Offset - 4, y + 3, 7, 7)
                  Else
                     gr.FillEllipse(brushClockOut, x + mClockMarks(ClockItem).Offset - 4, y + 3, 7, 7)
                  End If
               Else
                  If mClockMarks(ClockItem).IsClockIn Then
                     gr.DrawEllipse(penClockIn, x + mClockMarks(ClockItem).Offset - 4, y + 3, 7, 7)
                  Else
                     gr.DrawEllipse(penClockOut, x + mClockMarks(ClockItem).Offset - 4, y + 3, 7, 7)
                  End If
               End If
            End If
         Next

         penModified.Dispose()
         penClockIn.Dispose()
         penClockOut.Dispose()
         brushClockIn.Dispose()
         brushClockOut.Dispose()
      End If

      ' Supplies the bottom border that was skipped during capture, for the last row only.
      If mbIsLastRow Then
         If AppSettings.ControlHelpers.CaptureInProgress Then
            gr.DrawLine(penLine, x, y + Me.Height - 1, x + BarWidth, y + Me.Height - 1)
         End If
      End If

      If penLine IsNot Pens.Black Then penLine.Dispose()

   End Sub
   ''' <summary>
   ''' The Paint handler renders at the control's own origin with overtime indicators on.
   ''' </summary>
   Private Sub RosterStrip_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)
      RenderTo(e.Graphics, 0, 0, True)

   End Sub

#End Region

End Class
End Namespace
