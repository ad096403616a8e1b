' Edits up to five start and end time rows for one staff member's rostered day and hands the
' chosen values back through public members. The constructor fills each row from the matching
' split of a roster row and sets that row's next-day box when a time falls after today. It then
' moves every picker back onto today's date, so the box alone carries the day offset. The OK
' handler runs a fixed chain of validations and stops at the first failure with a message, leaving
' the dialog open. Only when all pass does it copy the pickers and boxes into the result members
' and close with OK; Cancel closes without copying.
Namespace WelroDex
Partial Public Class frmTimePicker
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    Private _anchorPoint As Point = New Point(0, 0)
    Private _isDragging As Boolean = True

    ''' <summary>
    ''' Department and role of splits 1 to 5, copied from the roster row in the constructor; a row
    ''' with no matching split keeps the empty string.
    ''' </summary>
    Public Department1 As String = ""
    Public Department2 As String = ""
    Public Department3 As String = ""
    Public Department4 As String = ""
    Public Department5 As String = ""
    Public Role1 As String = ""
    Public Role2 As String = ""
    Public Role3 As String = ""
    Public Role4 As String = ""
    Public Role5 As String = ""

#End Region

#Region "Form Events"

    ''' <summary>
    ''' ParentForm is kept as the owner, and Staff turns StaffCode into the display name.
    ''' RosterStartDate plus DayIndex gives the day shown in the title, so DayIndex 0 is the start
    ''' date itself. RosterRow may be Nothing, in which case every picker keeps its designer value
    ''' and only the back-shift below applies.
    ''' </summary>
    Public Sub New(ParentForm As Form, RosterStartDate As Date, Staff As clStaff, DayIndex As Integer, StaffCode As String, RosterRow As clRoster.clRow)
        MyBase.New()
        InitializeComponent()

        _ownerForm = ParentForm

        Me.StaffCode = StaffCode

        ' The custom format puts the short weekday first and then day/month/two-digit year in that
        ' fixed order, but the culture still supplies the weekday name, and each / is replaced by
        ' the culture's date separator.
        lblNameAndDate.Text = Staff.FullNameFromCode(StaffCode, False, True, True, False) & " - " & RosterStartDate.AddDays(DayIndex).Date.ToString("ddd dd/MM/yy")

        If RosterRow IsNot Nothing Then

            ' Splits map by position to rows 1 to 5; any split past the fifth has no row and is
            ' ignored.
            If RosterRow.Splits.Count > 0 Then

                ' ToDate anchors the split time to the current date. If either end comes out on a
                ' later date, the row is treated as running into the next day. For example, a
                ' 22:00 to 06:00 split whose end lands on tomorrow gets its box checked.
                If RosterRow.Splits(0).Span.StartTime.ToDate(Now, False).Date > Now.Date OrElse RosterRow.Splits(0).Span.EndTime.ToDate(Now, False).Date > Now.Date Then
                    chkNextDay1.Checked = True
                End If
                dtpStartTime1.Value = RosterRow.Splits(0).Span.StartTime.ToDate(Now, False)
                dtpEndTime1.Value = RosterRow.Splits(0).Span.EndTime.ToDate(Now, False)
                Department1 = RosterRow.Splits(0).Department
                Role1 = RosterRow.Splits(0).RoleType

                ' Rows 2 to 5 repeat the same steps, each guarded by a count check, so a roster
                ' row with fewer splits leaves the later rows untouched.
                If RosterRow.Splits.Count >= 2 Then
                    If RosterRow.Splits(1).Span.StartTime.ToDate(Now, False).Date > Now.Date OrElse RosterRow.Splits(1).Span.EndTime.ToDate(Now, False).Date > Now.Date Then
                        chkNextDay2.Checked = True
                    End If
                    dtpStartTime2.Value = RosterRow.Splits(1).Span.StartTime.ToDate(Now, False)
                    dtpEndTime2.Value = RosterRow.Splits(1).Span.EndTime.ToDate(Now, False)
                    Department2 = RosterRow.Splits(1).Department
                    Role2 = RosterRow.Splits(1).RoleType
                End If

                If RosterRow.Splits.Count >= 3 Then
                    If RosterRow.Splits(2).Span.StartTime.ToDate(Now, False).Date > Now.Date OrElse RosterRow.Splits(2).Span.EndTime.ToDate(Now, False).Date > Now.Date Then
                        chkNextDay3.Checked = True
                    End If
                    dtpStartTime3.Value = RosterRow.Splits(2).Span.StartTime.ToDate(Now, False)
                    dtpEndTime3.Value = RosterRow.Splits(2).Span.EndTime.ToDate(Now, False)
                    Department3 = RosterRow.Splits(2).Department
                    Role3 = RosterRow.Splits(2).RoleType
                End If

                If RosterRow.Splits.Count >= 4 Then
                    If RosterRow.Splits(3).Span.StartTime.ToDate(Now, False).Date > Now.Date OrElse RosterRow.Splits(3).Span.EndTime.ToDate(Now, False).Date > Now.Date Then
                        chkNextDay4.Checked = True
                    End If
                    dtpStartTime4.Value = RosterRow.Splits(3).Span.StartTime.ToDate(Now, False)
                    dtpEndTime4.Value = RosterRow.Splits(3).Span.EndTime.ToDate(Now, False)
                    Department4 = RosterRow.Splits(3).Department
                    Role4 = RosterRow.Splits(3).RoleType
                End If

                If RosterRow.Splits.Count >= 5 Then
                    If RosterRow.Splits(4).Span.StartTime.ToDate(Now, False).Date > Now.Date OrElse RosterRow.Splits(4).Span.EndTime.ToDate(Now, False).Date > Now.Date Then
                        chkNextDay5.Checked = True
                    End If
                    dtpStartTime5.Value = RosterRow.Splits(4).Span.StartTime.ToDate(Now, False)
                    dtpEndTime5.Value = RosterRow.Splits(4).Span.EndTime.ToDate(Now, False)
                    Department5 = RosterRow.Splits(4).Department
                    Role5 = RosterRow.Splits(4).RoleType
                End If
            End If
        End If

        ' Each of the ten pickers is pulled back one day if it sits after today, so the pickers
        ' hold a time on today's date while the next-day boxes hold the offset. Continuing the
        ' example, the 06:00 end moves from tomorrow to today; a value two days ahead would still
        ' end up one day ahead. Rows that got no split go through this step as well.
        If dtpStartTime1.Value.Date > Now.Date Then
            dtpStartTime1.Value = dtpStartTime1.Value.AddDays(-1)
        End If
        If dtpEndTime1.Value.Date > Now.Date Then
            dtpEndTime1.Value = dtpEndTime1.Value.AddDays(-1)
        End If
        If dtpStartTime2.Value.Date > Now.Date Then
            dtpStartTime2.Value = dtpStartTime2.Value.AddDays(-1)
        End If
        If dtpEndTime2.Value.Date > Now.Date Then
            dtpEndTime2.Value = dtpEndTime2.Value.AddDays(-1)
        End If
        If dtpStartTime3.Value.Date > Now.Date Then
            dtpStartTime3.Value = dtpStartTime3.Value.AddDays(-1)
        End If
        If dtpEndTime3.Value.Date > Now.Date Then
            dtpEndTime3.Value = dtpEndTime3.Value.AddDays(-1)
        End If
        If dtpStartTime4.Value.Date > Now.Date Then
            dtpStartTime4.Value = dtpStartTime4.Value.AddDays(-1)
        End If
        If dtpEndTime4.Value.Date > Now.Date Then
            dtpEndTime4.Value = dtpEndTime4.Value.AddDays(-1)
        End If
        If dtpStartTime5.Value.Date > Now.Date Then
            dtpStartTime5.Value = dtpStartTime5.Value.AddDays(-1)
        End If
        If dtpEndTime5.Value.Date > Now.Date Then
            dtpEndTime5.Value = dtpEndTime5.Value.AddDays(-1)
        End If

        ' Puts the cursor on the first start time so the user can edit straight away.
        dtpStartTime1.Focus()
    End Sub

    Private Sub CancelButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validations run in a fixed order, and the first failure shows its message and exits, so the
    ''' dialog stays open and no result member changes.
    ''' </summary>
    Private Sub OkButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim comparedays1 As DateTime
        comparedays1 = dtpStartTime1.Value
        ' Row 1's start and end are compared by their default string form, which drops fractions
        ' of a second, so two values that differ only below one second count as equal. Rows 2 to 5
        ' are not compared by this check.
        Dim comparevalue1 As String = comparedays1.ToString
        comparedays1 = dtpEndTime1.Value
        If comparevalue1 = comparedays1.ToString Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Start and End times cannot be the same", MsgBoxStyle.OkOnly, Nothing)
            dtpStartTime1.Focus()
            Exit Sub
        End If

        If Not ValidateStartTimes() Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(230374), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If Not IsShiftLengthValid() Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Start and End time cannot be more than " & _comodFiles.LocOpts.MinShiftMinutes & " minutes apart", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If Not ValidateStartAndEndTimes() Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(230772), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Unlike the earlier checks, this one rejects the input when CheckTimeRangesValid returns
        ' True.
        If CheckTimeRangesValid() Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(230878), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' All five rows are copied, including rows that got no split, so the caller decides which
        ' rows are in use. The times carry today's date, and the NextDay flags carry any day
        ' offset.
        StartTime1 = dtpStartTime1.Value
        EndTime1 = dtpEndTime1.Value
        NextDay1 = chkNextDay1.Checked

        StartTime2 = dtpStartTime2.Value
        EndTime2 = dtpEndTime2.Value
        NextDay2 = chkNextDay2.Checked

        StartTime3 = dtpStartTime3.Value
        EndTime3 = dtpEndTime3.Value
        NextDay3 = chkNextDay3.Checked

        StartTime4 = dtpStartTime4.Value
        EndTime4 = dtpEndTime4.Value
        NextDay4 = chkNextDay4.Checked

        StartTime5 = dtpStartTime5.Value
        EndTime5 = dtpEndTime5.Value
        NextDay5 = chkNextDay5.Checked

        ' An OK result tells the caller that the result members have been filled.
        DialogResult = DialogResult.OK
        Me.Close()

    End Sub

#End Region

End Class
End Namespace
