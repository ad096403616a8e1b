' Partial form class that draws recorded clock times over the visible roster strips and finishes
' the end-of-day step. PaintClockTimes walks the strips from the current top visible line. For
' each clock it draws a coloured vertical marker and a label below the strip, with optional
' location, role or department text. ResetScroll moves the view back to the first line.
' RunEndOfDay closes the form only after ConfirmDay succeeds.
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session
Imports WelroDex.Timesheets
Imports System.Drawing.Drawing2D

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form

#Region "Timesheet Strips"

#End Region

    Private Sub ResetScroll()
        miTopVisibleLine = 0
        ' The flag is true only while the scrollbar value is set here, so code that reads
        ' mbIgnoreScroll can tell this reset apart from a user scroll.
        mbIgnoreScroll = True
        vscMain.Value = 0
        mbIgnoreScroll = False
    End Sub

    Private Sub PaintClockTimes(ByVal sender As Object, ByVal e As PaintEventArgs)

        ' Drawing goes onto a Graphics made from _pnlTimes, not e.Graphics, so it is cleared first
        ' and disposed at the end.
        Dim g As Graphics = _pnlTimes.CreateGraphics

        g.Clear(_pnlTimes.BackColor)

        Dim iEndTime As Integer = SHIFT_SELECTOR_COUNT - 1

        Dim iStrip As Integer

        Dim clocks As List(Of clClockTimes.clClock)

        Dim sText As String
        Dim sTextSecondLine As String

        Dim sCheckDepartment As String
        Dim sCheckLocAbbrev As String

        Dim iClockCount As Integer
        Dim iClock As Integer

        Dim X As Integer

        Dim sf As StringFormat

        For iStrip = 0 To iEndTime

            If (miTopVisibleLine + iStrip) >= _visibleLineCount Then Continue For

            clocks = GetClockEntriesForStrip(iStrip)

            ' Pens and brushes are made for each strip and disposed after that strip's clocks are
            ' drawn.
            Dim pAddedClock As New Pen(Brushes.Blue, 2)

            Dim cClockIn As Color = Color.FromArgb(_comodFiles.Colours.Standard.ClockInLineColor)
            Dim cClockOut As Color = Color.FromArgb(_comodFiles.Colours.Standard.ClockOutLineColor)
            Dim cManualClock As Color = Color.FromArgb(_comodFiles.Colours.Standard.ManualClockLineColor)

            Dim pClockInLine As New Pen(cClockIn, 2)
            Dim pClockOutLine As New Pen(cClockOut, 2)

            Dim bClockIn As New SolidBrush(cClockIn)
            Dim bClockOut As New SolidBrush(cClockOut)

            Dim pManualClock As New Pen(cManualClock, 2)
            Dim bManualClock As New SolidBrush(cManualClock)

            iClockCount = clocks.Count - 1

            For iClock = 0 To iClockCount

                ' The screen X is the strip's Left plus the offset GetTimeX gives for the clock
                ' time within that strip.
                X = _rosterStrips(iStrip).Left + _rosterStrips(iStrip).GetTimeX(clocks(iClock).Time)

                ' Added clocks are checked first, so an added clock-in still gets the blue line
                ' rather than the clock-in colour.
                If clocks(iClock).IsAdded Then
                    g.DrawLine(pAddedClock, X, _rosterStrips(iStrip).Top, X, _rosterStrips(iStrip).Bottom)

                ElseIf clocks(iClock).IsClockIn Then
                    g.DrawLine(pClockInLine, X, _rosterStrips(iStrip).Top, X, _rosterStrips(iStrip).Bottom)

                Else
                    g.DrawLine(pClockOutLine, X, _rosterStrips(iStrip).Top, X, _rosterStrips(iStrip).Bottom)

                End If

                sText = clocks(iClock).Time.ToString(True, False)

                sf = New StringFormat

                ' Far alignment puts a label's text to the left of X and Near puts it to the
                ' right. Clock-in and clock-out labels therefore sit on opposite sides of their
                ' lines, and chkFlipTimes swaps the sides.
                If clocks(iClock).IsClockIn Then
                    sf.Alignment = If(chkFlipTimes.Checked, StringAlignment.Near, StringAlignment.Far)
                Else
                    sf.Alignment = If(chkFlipTimes.Checked, StringAlignment.Far, StringAlignment.Near)
                End If

                If _comodFiles.UserSettings.Clock.UseLocations Then
                    If _comodFiles.UserSettings.Clock.ShowLocAbbrev Then
                        ' The abbreviation is appended only when both location settings are on and
                        ' the department lookup yields non-empty text.
                        sCheckLocAbbrev = ""

                        If clocks(iClock).Department <> "" Then
                            sCheckLocAbbrev = _comodFiles.UserSettings.Clock.LocAbbrevs.Item(clocks(iClock).Department)

                        End If

                        If sCheckLocAbbrev <> "" Then
                            sText = sText & StringTable.StringTable.GetMessageText(25248) & sCheckLocAbbrev

                        End If
                    End If
                End If

                sCheckDepartment = ""
                sTextSecondLine = ""

                If Not _comodFiles.LocOpts.Time.HideRoleDept Then

                    If Global.ClockOn.Rules.ClockOnHelpers.IsRolePromptEnabled() Then

                        ' Index parity picks which clocks get the role line. With
                        ' PromptAtClockOutForRoleOrDept set, only odd-indexed clocks with a role
                        ' get it (index 1 of 0 and 1). Otherwise every even index gets it, even
                        ' with an empty role.
                        If (Not String.IsNullOrEmpty(clocks(iClock).ClockedIntoRole) AndAlso _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept AndAlso iClock Mod 2 <> 0) OrElse (Not _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept AndAlso iClock Mod 2 = 0) Then
                            sTextSecondLine = StringTable.StringTable.GetMessageText(4832) & clocks(iClock).ClockedIntoRole
                        End If

                    ElseIf Global.ClockOn.Rules.ClockOnHelpers.IsDeptPromptEnabled() Then

                        If (Not String.IsNullOrEmpty(clocks(iClock).Department) AndAlso _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept AndAlso iClock Mod 2 <> 0) OrElse (Not _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept AndAlso iClock Mod 2 = 0) Then

                            ' Index 0 or none selected means no department filter. A different
                            ' department blanks both the time and the second line, so only the
                            ' chosen department's labels show.
                            If cmbShowDept.SelectedIndex <= 0 Then
                                sTextSecondLine = StringTable.StringTable.GetMessageText(4832) & clocks(iClock).Department

                            ElseIf clocks(iClock).Department <> cmbShowDept.Text Then
                                sTextSecondLine = ""
                                sText = ""

                            Else
                                If sCheckDepartment = clocks(iClock).Department Then
                                    sTextSecondLine = ""
                                    sTextSecondLine = StringTable.StringTable.GetMessageText(4832) & clocks(iClock).Department
                                Else
                                    sTextSecondLine = StringTable.StringTable.GetMessageText(4832) & clocks(iClock).Department
                                End If

                                ' The department of the last labelled clock is kept for the next
                                ' comparison on this strip.
                                sCheckDepartment = clocks(iClock).Department

                            End If

                        ElseIf iClock > 0 AndAlso cmbShowDept.SelectedIndex > 0 AndAlso Not String.IsNullOrEmpty(clocks(iClock - 1).Department) AndAlso clocks(iClock - 1).Department <> cmbShowDept.Text Then
                            ' A clock that fails the parity test loses its label when the previous
                            ' clock's department is outside the filter, so it follows the clock
                            ' before it.
                            sTextSecondLine = ""
                            sText = ""

                        End If

                    End If

                End If

                If clocks(iClock).IsAdded Then
                    ' Labels are drawn at the strip's Bottom, just below the marker line, in the
                    ' manual clock colour for added clocks.
                    g.DrawString(sText & sTextSecondLine, Me.Font, bManualClock, X, _rosterStrips(iStrip).Bottom, sf)

                ElseIf clocks(iClock).IsClockIn Then
                    g.DrawString(sText & sTextSecondLine, Me.Font, bClockIn, X, _rosterStrips(iStrip).Bottom, sf)

                Else
                    g.DrawString(sText & sTextSecondLine, Me.Font, bClockOut, X, _rosterStrips(iStrip).Bottom, sf)

                End If

                ' Each StringFormat is made per clock and disposed once its label is drawn.
                sf.Dispose()
            Next

            pAddedClock.Dispose()
            pClockInLine.Dispose()
            pClockOutLine.Dispose()
            pManualClock.Dispose()
            bClockIn.Dispose()
            bClockOut.Dispose()
            bManualClock.Dispose()

        Next

        g.Dispose()

    End Sub

    Private Sub RunEndOfDay(sender As Object, e As EventArgs)
        Dim oTimesheet As Timesheet = Nothing
        Dim oOtherTimesheet As Timesheet = Nothing

        ' ConfirmDay fills both timesheets by reference. A False result leaves the form open with
        ' Cancelled unchanged.
        If Not ConfirmDay(False, RosterSerialisation.RosterBridge.IsSupported(modSession.Username), oTimesheet, oOtherTimesheet) Then Exit Sub

        Cancelled = False

        Me.Close()

    End Sub
End Class
End Namespace
