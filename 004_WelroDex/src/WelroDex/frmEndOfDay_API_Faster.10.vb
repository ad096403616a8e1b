' Paints each visible roster strip's clock events onto the times panel as vertical lines with time
' labels, and runs the end-of-day confirmation. DrawClockTimes handles painting: for each shift
' selector slot that maps to a visible line, it gets that slot's events from GetClockTimes and
' converts each event time to an x position through the strip. It then draws a coloured line and a
' label whose alignment depends on clock-in versus clock-out and the flip checkbox. Depending on
' settings, the label can also carry a location abbreviation and role or department text.
' RunEndOfDay hands its flags and empty timesheet variables to ConfirmDay and closes the form only
' when that call returns True.
Imports ClockOn.Rules
Imports RosterSerialisation

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

    Private Sub DrawClockTimes(sender As Object, e As PaintEventArgs)
        Dim g As Graphics
        Dim i As Integer
        Dim j As Integer
        Dim Clocks As List(Of clClockTimes.clClock)
        Dim addedpen As Pen
        Dim incolour As Color
        Dim linecolour As Color
        Dim manualcolour As Color
        Dim inpen As Pen
        Dim linepen As Pen
        Dim manualpen As Pen
        Dim inbrush As SolidBrush
        Dim linebrush As SolidBrush
        Dim manualbrush As SolidBrush
        Dim X As Integer
        Dim Time As String
        Dim Role As String
        Dim LastEventRole As String
        Dim LastEventDept As String
        Dim sf As StringFormat

        ' Drawing goes through a new Graphics from CreateGraphics rather than e.Graphics, so it is
        ' disposed at the end of the method; clearing first wipes lines left by earlier paints.
        g = _pnlTimes.CreateGraphics

        g.Clear(Me._pnlTimes.BackColor)

        For i = 0 To Me.SHIFT_SELECTOR_COUNT - 1

            If Me.miTopVisibleLine + i < Me.VisibleLineCount Then

                Clocks = GetClockTimes(i)

                ' Pens and brushes are built for each drawn slot and disposed once that slot's
                ' events are done.
                addedpen = New Pen(Brushes.Blue, 2)
                incolour = Color.FromArgb(_comodFiles.Colours.Standard.ClockInLineColor)
                linecolour = Color.FromArgb(_comodFiles.Colours.Standard.ClockOutLineColor)
                manualcolour = Color.FromArgb(_comodFiles.Colours.Standard.ManualClockLineColor)
                inpen = New Pen(incolour, 2)
                linepen = New Pen(linecolour, 2)
                inbrush = New SolidBrush(incolour)
                linebrush = New SolidBrush(linecolour)
                manualpen = New Pen(manualcolour, 2)
                manualbrush = New SolidBrush(manualcolour)

                For j = 0 To Clocks.Count - 1

                    ' The strip's Left plus the offset GetTimeX returns puts the line in panel
                    ' coordinates rather than strip coordinates.
                    X = Me._rosterStrips(i).Left + Me._rosterStrips(i).GetTimeX(Clocks(j).Time)

                    ' Added events are tested first, so an added clock-in still gets the blue line
                    ' and not the clock-in colour.
                    If Clocks(j).IsAdded Then
                        g.DrawLine(addedpen, X, Me._rosterStrips(i).Top, X, Me._rosterStrips(i).Bottom)
                    ElseIf Clocks(j).IsClockIn Then
                        g.DrawLine(inpen, X, Me._rosterStrips(i).Top, X, Me._rosterStrips(i).Bottom)
                    Else
                        g.DrawLine(linepen, X, Me._rosterStrips(i).Top, X, Me._rosterStrips(i).Bottom)
                    End If

                    Time = Clocks(j).Time.ToString(True, False)

                    sf = New StringFormat
                    ' Without flipping, a clock-in label ends at the line (Far) and a clock-out
                    ' label starts at it (Near); the checkbox swaps both.
                    If Clocks(j).IsClockIn Then
                        sf.Alignment = If(Me.chkFlipTimes.Checked, StringAlignment.Near, StringAlignment.Far)
                    Else
                        sf.Alignment = If(Me.chkFlipTimes.Checked, StringAlignment.Far, StringAlignment.Near)
                    End If

                    If _comodFiles.UserSettings.Clock.UseLocations Then
                        If _comodFiles.UserSettings.Clock.ShowLocAbbrev Then
                            Role = ""
                            ' The abbreviation lookup only runs for a non-empty department, and a
                            ' blank abbreviation leaves the time unchanged.
                            If Clocks(j).Department <> "" Then
                                Role = _comodFiles.UserSettings.Clock.LocAbbrevs.Item(Clocks(j).Department)
                            End If

                            If Role <> "" Then
                                Time = Time & LookupById(25248) & Role
                            End If
                        End If
                    End If

                    LastEventDept = ""
                    LastEventRole = ""

                    If _comodFiles.LocOpts.Time.HideRoleDept = False Then

                        If Global.ClockOn.Rules.ClockOnHelpers.IsRolePromptEnabled() Then

                            ' The role is chosen by index parity: when prompting at clock-out, it
                            ' shows on odd indices with a non-empty role, e.g. j = 3 but not j =
                            ' 2. Otherwise it shows on every even index, even if the role is
                            ' empty.
                            If (Not String.IsNullOrEmpty(Clocks(j).ClockedIntoRole) AndAlso _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept AndAlso j Mod 2 <> 0) OrElse (Not _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept AndAlso j Mod 2 = 0) Then
                                LastEventRole = String.Concat(LookupById(4832), Clocks(j).ClockedIntoRole)
                            End If

                        ElseIf ClockOnHelpers.IsDeptPromptEnabled() Then

                            If (Not String.IsNullOrEmpty(Clocks(j).Department) AndAlso _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept AndAlso j Mod 2 <> 0) OrElse (Not _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept AndAlso j Mod 2 = 0) Then

                                ' A department filter is active when the combo index is above 0;
                                ' events from other departments lose both time and role text,
                                ' leaving only their line.
                                If Me.cmbShowDept.SelectedIndex > 0 Then
                                    If Clocks(j).Department <> Me.cmbShowDept.Text Then
                                        LastEventRole = ""
                                        Time = ""
                                    Else
                                        If LastEventDept = Clocks(j).Department Then
                                            LastEventRole = ""
                                            LastEventRole = String.Concat(LookupById(4832), Clocks(j).Department)
                                        Else
                                            LastEventRole = String.Concat(LookupById(4832), Clocks(j).Department)
                                        End If
                                        LastEventDept = Clocks(j).Department
                                    End If
                                Else
                                    LastEventRole = String.Concat(LookupById(4832), Clocks(j).Department)
                                End If

                            Else

                                ' For events that fail the parity test, the label is blanked when
                                ' the previous event's department is set and differs from the
                                ' filter.
                                If j > 0 Then
                                    If Me.cmbShowDept.SelectedIndex > 0 Then
                                        If Not String.IsNullOrEmpty(Clocks(j - 1).Department) Then
                                            If Clocks(j - 1).Department <> Me.cmbShowDept.Text Then
                                                LastEventRole = ""
                                                Time = ""
                                            End If
                                        End If
                                    End If
                                End If

                            End If

                        End If

                    End If

                    If Clocks(j).IsAdded Then
                        ' Labels sit at the strip's bottom edge, below the line, in the matching
                        ' colour; added events use the manual colour.
                        g.DrawString(Time & LastEventRole, Me.Font, manualbrush, X, Me._rosterStrips(i).Bottom, sf)
                    ElseIf Clocks(j).IsClockIn Then
                        g.DrawString(Time & LastEventRole, Me.Font, inbrush, X, Me._rosterStrips(i).Bottom, sf)
                    Else
                        g.DrawString(Time & LastEventRole, Me.Font, linebrush, X, Me._rosterStrips(i).Bottom, sf)
                    End If
                    sf.Dispose()

                Next

                addedpen.Dispose()
                inpen.Dispose()
                linepen.Dispose()
                manualpen.Dispose()
                inbrush.Dispose()
                linebrush.Dispose()
                manualbrush.Dispose()

            End If

        Next

        g.Dispose()

    End Sub

    Private Sub RunEndOfDay(sender As Object, e As EventArgs)
        Dim TimesheetToProcess As ObsaTo.Core.Timesheet
        Dim ReversalTimesheet As ObsaTo.Core.Timesheet
        Dim WarningRaised As Boolean
        Dim Closing As Boolean

        WarningRaised = False
        ' Closing is True only when RosterBridge supports the current session user.
        Closing = RosterBridge.IsSupported(Cloud.Session.modSession.Username)
        TimesheetToProcess = Nothing
        ReversalTimesheet = Nothing

        ' The timesheet variables start as Nothing and are passed to ConfirmDay along with the
        ' flags. If ConfirmDay returns False, the form stays open and Cancelled is left unchanged.
        If ConfirmDay(WarningRaised, Closing, TimesheetToProcess, ReversalTimesheet) Then
            Me.Cancelled = False
            Me.Close()
        End If

    End Sub

End Class
End Namespace
