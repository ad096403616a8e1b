' Handles the time picker's next-day logic and dragging. GreaterThanMidnightEnd tests whether a
' chosen time falls past the business-hours end time. UpdateNextDayVisibility shows the next-day
' checkboxes when that end time runs past midnight. StartDrag records a grab point that DragForm
' then uses to move the form inside the screen's working area.
Imports _comodFiles.GarviDex

Namespace WelroDex
Partial Public Class frmTimePicker
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Check the time is outside midnight start and end time
    ''' </summary>
    Public Function GreaterThanMidnightEnd(ByVal Time As DateTime, NextDay As Boolean) As Boolean
        ' With NextDay set, a time dated today or earlier moves one day forward, e.g. today 01:30
        ' becomes tomorrow 01:30.
        Dim T1 As DateTime = Time
        If NextDay Then
            If T1.Date <= Date.Now.Date Then
                T1 = T1.AddDays(1)
            End If
        End If
        If T1.Date > Date.Now.Date Then
            ' DateDiff is end minus T1 in minutes, so a negative result means T1 is later: end
            ' tomorrow 02:00 with T1 tomorrow 02:30 gives -30 and returns True.
            If DateDiff(DateInterval.Minute, T1, GarviDex.BusinessHours.Span.EndTime.ToDate(Date.Now, False)) < 0 Then
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub UpdateNextDayVisibility(ByVal sender As Object, ByVal e As EventArgs)
        ' 1440 minutes is midnight. This only shows the controls and never hides them.
        If GarviDex.BusinessHours.Span.EndTime.MinutesSinceMidnight > (24 * 60) Then
            Me.chkNextDay1.Visible = True
            Me.chkNextDay2.Visible = True
            Me.chkNextDay3.Visible = True
            Me.chkNextDay4.Visible = True
            Me.chkNextDay5.Visible = True
            Me.lblNextDay.Visible = True
            Me.Width = 267
        End If
    End Sub

    Private Sub DragForm(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblNameAndDate.MouseMove
        If _isDragging Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If Me.Left >= 0 AndAlso Me.Top >= 0 AndAlso Me.Bottom <= Screen.FromControl(Me).WorkingArea.Bottom AndAlso Me.Right <= Screen.FromControl(Me).WorkingArea.Right Then
                    Dim p As Point = PointToScreen(e.Location)
                    ' Subtracting the anchor keeps the grabbed point under the cursor.
                    Me.Location = New Point(p.X - _anchorPoint.X, p.Y - _anchorPoint.Y)
                Else
                    ' Leaving the area ends the drag and clamps the form back, e.g. a Top of -5
                    ' becomes 0. A new press is needed to drag again.
                    _isDragging = False
                    If (Me.Left < 0) Then Me.Left = 0
                    If (Me.Top < 0) Then Me.Top = 0
                    If (Me.Bottom > Screen.FromControl(Me).WorkingArea.Bottom) Then
                        Me.Top = Screen.FromControl(Me).WorkingArea.Bottom - Me.Height
                    End If
                    If (Me.Right > Screen.FromControl(Me).WorkingArea.Right) Then
                        Me.Left = Screen.FromControl(Me).WorkingArea.Right - Me.Width
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub StartDrag(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            _isDragging = True
            _anchorPoint = New Point(e.X, e.Y)
        End If
    End Sub

End Class


End Namespace
