' Adds blank shift rows to the roster day on screen and handles the hours/times view, the
' per-shift cost display and themed colours. A new row creates a Shift in the current day's list,
' binds it to a shift selector control, refreshes the next control as an empty row and moves the
' last-row marker onto it. The view toggles act only once mbInitialised is set. Each toggle saves
' its choice by reading the local options, changing one field and writing them back.
Imports ObsaTo

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl


    Private Sub AddNewRowToRoster(ByVal ControlIndex As Integer)
        Dim newShift As Core.Roster.Shift

        miFilteredRowCount += 1

        newShift = New Core.Roster.Shift
        ' The day is found by adding the current day index to the roster date, and the same lookup
        ' is repeated on the next line to read the new count.
        mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts.Add(newShift)
        mroShift(ControlIndex).ShiftRef = newShift
        ' Tag holds the new shift's position in that day's list: if the day had 3 shifts, Count
        ' becomes 4 and Tag is 3.
        mroShift(ControlIndex).Tag = mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts.Count - 1

        ' If another selector control exists it is refreshed as an empty row for the next entry;
        ' otherwise only the scroll range is recalculated.
        If ControlIndex + 1 < Me.SHIFT_SELECTOR_COUNT Then
            RefreshShiftControlFromRoster(ControlIndex + 1, True, New List(Of String))
        Else
            RecalcScrollMax()
        End If

        MAX_SHIFTS_FOR_DAY = ControlIndex + 1

        ' This moves the last-row flag on by one. For ControlIndex 2, control 2 loses the flag and
        ' control 3 gets it, but only if the array has more than 3 controls.
        If MAX_SHIFTS_FOR_DAY > 0 Then
            mroShift(MAX_SHIFTS_FOR_DAY - 1).mbIsLastRow = False
            mroShift(MAX_SHIFTS_FOR_DAY - 1).Refresh()
        End If

        If MAX_SHIFTS_FOR_DAY > -1 Then
            If MAX_SHIFTS_FOR_DAY < mroShift.Length Then
                mroShift(MAX_SHIFTS_FOR_DAY).mbIsLastRow = True
                mroShift(MAX_SHIFTS_FOR_DAY).Refresh()
            End If
        End If

        UpdateDailyHours()

    End Sub

    Private Sub radHours_CheckedChanged(sender As Object, e As EventArgs)
        If mbInitialised Then
            If Me.radHours.Checked Then
                Me.RefreshHours()

                ' The options are reloaded first so that writing them back changes only this one
                ' setting.
                ReadLocOpts(Me.ParentForm, "", "")
                LocOpts.Roster.LastSelectedViewtimesOnHoursTab = False
                WriteLocOpts(Me.ParentForm)
            End If
        End If
    End Sub

    Private Sub radTimes_CheckedChanged(sender As Object, e As EventArgs)
        If mbInitialised Then
            If radTimes.Checked Then
                RefreshHours()

                ReadLocOpts(Me.ParentForm, "", "")
                LocOpts.Roster.LastSelectedViewtimesOnHoursTab = True
                WriteLocOpts(Me.ParentForm)
            End If
        End If
    End Sub

    Private Sub chkCostPerShift_CheckedChanged(sender As Object, e As EventArgs)
        ' Without permission nothing changes, and the preference is not saved.
        If Not Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then Exit Sub

        ' This must run before mbCostsShowing is updated, because it compares the checkbox with
        ' the old display state.
        If mbInitialised Then
            RefreshHoursAndCostLabelPositions()
        End If

        mbCostsShowing = chkCostPerShift.Checked

        If mbInitialised Then
            RefreshMe(chkCostPerShift.Checked, 0, Nothing)
        End If

        ReadLocOpts(Me.ParentForm, "", "")
        ' The setting is stored inverted, so a ticked box saves HideCosts as False.
        LocOpts.Roster.HideCosts = Not Me.chkCostPerShift.Checked
        WriteLocOpts(Me.ParentForm)

    End Sub

    ''' <summary>
    ''' Moves labels only when the checkbox and mbCostsShowing disagree, so repeated calls do not
    ''' shift them again. Showing costs shrinks the hours labels to 7pt and raises them 6 pixels to
    ''' make room for the cost labels. Hiding costs restores 8.25pt and lowers them 6 pixels.
    ''' </summary>
    Private Sub RefreshHoursAndCostLabelPositions()
        Dim liShiftHoursIndex As Integer
        Dim RightmostRelevantHoursLable As Integer

        Dim liShiftCostIndex As Integer
        Dim RightmostRelevantCostLable As Integer

        If chkCostPerShift.Checked Then
            If Not mbCostsShowing Then
                RightmostRelevantHoursLable = mlblShiftHours.Length - 1
                For liShiftHoursIndex = 0 To RightmostRelevantHoursLable
                    If mlblShiftHours(liShiftHoursIndex) IsNot Nothing Then
                        mlblShiftHours(liShiftHoursIndex).Font = _
                            New Font(mlblShiftHours(liShiftHoursIndex).Font.Name, 7.0F, FontStyle.Regular)
                        mlblShiftHours(liShiftHoursIndex).Top -= 6
                    End If
                Next

                RightmostRelevantCostLable = mlblShiftCost.Length - 1
                For liShiftCostIndex = 0 To RightmostRelevantCostLable
                    If mlblShiftCost(liShiftCostIndex) IsNot Nothing Then
                        mlblShiftCost(liShiftCostIndex).Visible = True
                        mlblShiftCost(liShiftCostIndex).BringToFront()
                    End If
                Next
            End If
        Else
            If mbCostsShowing Then
                RightmostRelevantHoursLable = mlblShiftHours.Length - 1
                For liShiftHoursIndex = 0 To RightmostRelevantHoursLable
                    If mlblShiftHours(liShiftHoursIndex) IsNot Nothing Then
                        mlblShiftHours(liShiftHoursIndex).Font = _
                            New Font(mlblShiftHours(liShiftHoursIndex).Font.Name, 8.25F, FontStyle.Regular)
                        mlblShiftHours(liShiftHoursIndex).Top += 6
                    End If
                Next

                RightmostRelevantCostLable = mlblShiftCost.Length - 1
                For liShiftCostIndex = 0 To RightmostRelevantCostLable
                    If mlblShiftCost(liShiftCostIndex) IsNot Nothing Then
                        mlblShiftCost(liShiftCostIndex).Visible = False
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub uctRoster_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        If Not Me.DesignMode AndAlso Helpers2.SkinModule.IsSkinReady Then
            Dim themepers As clsSkin2.clTheme
            ' The theme is rebuilt from the active skin colours on every paint.
            themepers = New clsSkin2(Helpers2.SkinModule.ReadActiveColors(), Helpers2.SkinModule.DisplayStyle, False).CurrentTheme
            With Me.tbcRoster
                For Each p1 As TabPage In Me.tbcRoster.TabPages
                    p1.ForeColor = SystemColors.ControlText
                Next
            End With

            Me.radHours.BackColor = themepers.FormBody.BackColor.Value
            Me.radTimes.BackColor = themepers.FormBody.BackColor.Value

            Me.radHours.ForeColor = themepers.FormBody.ForeColor.Value
            Me.radTimes.ForeColor = themepers.FormBody.ForeColor.Value

        End If

    End Sub
End Class
End Namespace
