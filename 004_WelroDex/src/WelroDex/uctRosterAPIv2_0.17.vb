' Handles the action button on a roster strip, which deletes a shift from the current day or
' strips only the filtered staff from it. The strip's Tag holds its shift's index in the day's
' shift list. ResetRSTags rebuilds those tags after a removal so later strips still point at the
' right shifts. The filtered row count and the visible rows are then refreshed, and Changed is
' raised.
Imports ObsaTo.Core
Imports ObsaTo.BridaToDAL

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl
    Implements frmStaffSelect_API.iParent
    Implements RosterForms.RosterForm.ILeaveView
    Implements RosterDayPicker.DayPickerForm.IDayCopyTarget
    Implements ReportLibrary.DayRosterForm.IRosterCopier

    ' Repeats Changed of uctRosterAPIv2_0.vb (line 36), the copy that is built.
#If False Then
    Public Event Changed As RosterForms.RosterForm.ILeaveView.ChangedHandler Implements RosterForms.RosterForm.ILeaveView.Changed
#End If

    Private Sub RosterStrip_ActionClicked(ByVal Sender As Object)

        Dim rs As RosterStripAPIv2_0 = DirectCast(Sender, RosterStripAPIv2_0)
        ' The strip's position comes from the text after the first underscore in its name, so
        ' "Strip_3" gives 3.
        Dim riCurrentControlIndex As Integer = Val(rs.Name.Split("_")(1))
        Dim rbAllStaffInFilter As Boolean
        Dim rdDate As Date
        Dim roShift As Object
        Dim rsShiftID As String
        Dim riStaffShiftIndex As Integer
        Dim riLoop As Integer
        Dim riStaffIndex As Integer

        ' The action is refused when the strip's row, offset by the top visible line, equals the
        ' filtered row count.
        If miTopVisibleLine + riCurrentControlIndex = miFilteredRowCount Then

            MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "This action is only available on the last shift for the day.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub

        End If

        rbAllStaffInFilter = True
        rdDate = App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())
        roShift = rs.ShiftRef

        ' Stops at the first staff name not in the filter, so a single outsider is enough to keep
        ' the shift.
        For riLoop = 0 To roShift.Staff.Count - 1

            ' EMPLOYEE FILTER
            If Not Me.msNewDepartmentFilter.Contains(CStr(roShift.Staff(riLoop).Name)) Then
                rbAllStaffInFilter = False
                Exit For
            End If

        Next riLoop

        If Me.msNewDepartmentFilter.Count = 0 OrElse rbAllStaffInFilter Then

            If DialogResult.Cancel = MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "Continue with this action?",
                               MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2, Nothing) Then Exit Sub

            ' The ID is read before the removal and used to find the matching cost shift. Nothing
            ' is removed from the cost day if no match is found.
            rsShiftID = CStr(rs.ShiftRef.ShiftID)
            ' Tag is the shift's index in the day's list, kept current by ResetRSTags.
            mRoster.Days(rdDate).Shifts.RemoveAt(CInt(rs.Tag))

            riStaffShiftIndex = mtshCost.Days(rdDate).IndexOf_NameOfShift(rsShiftID)

            If riStaffShiftIndex <> -1 Then
                mtshCost.Days(rdDate).Shifts.RemoveAt(riStaffShiftIndex)
            End If

            populateLeave()

        Else

            If DialogResult.Cancel = MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "Some Shift Types have been removed by the Employee Filter." & ControlChars.NewLine &
                               "Continue with Shift Type in focus or cancel to include the other Shift Types?",
                               MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2, Nothing) Then Exit Sub

            ' Runs backwards so that RemoveAt does not shift the staff still to be checked.
            For riStaffIndex = roShift.Staff.Count - 1 To 0 Step -1

                ' EMPLOYEE FILTER
                If Me.msNewDepartmentFilter.Contains(CStr(roShift.Staff(riStaffIndex).Name)) Then
                    roShift.Staff.RemoveAt(riStaffIndex)
                End If

            Next riStaffIndex

            populateLeave()

        End If

        roShift = Nothing
        ' The row count is refreshed before the redraw, and tags are rebuilt from the clicked
        ' strip onward because only later indices moved.
        RefreshFilteredRowCount()
        RefreshMe(False, riCurrentControlIndex, Nothing)
        ResetRSTags(riCurrentControlIndex)

        UpdateAlertButton()

        RaiseEvent Changed()

    End Sub

    Private Sub ResetRSTags(ByVal StartAtControlIndex As Integer)

        ' Reference the Roster tags to the shift.

        Dim riRSTag As Integer

        For riRSTag = StartAtControlIndex To mroShift.Count - 1

            ' Strips with no shift are skipped and keep their old Tag.
            If mroShift(riRSTag).ShiftRef Is Nothing Then
                GoTo incRTag1
            End If

            mroShift(riRSTag).Tag = mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts.IndexOf(DirectCast(mroShift(riRSTag).ShiftRef, ObsaTo.Core.Roster.Shift))
incRTag1:

        Next riRSTag

    End Sub
End Class
End Namespace
