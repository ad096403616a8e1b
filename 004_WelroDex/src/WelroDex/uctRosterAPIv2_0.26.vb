' Clears and copies roster days in the roster control. The clear handler has two modes. In the
' by-employee mode it strips one employee's splits across the whole roster period. Otherwise it
' clears the current day under the department filter, after a confirmation prompt. The week
' operations copy, swap or duplicate days between the two weeks of a fortnight through
' CopyRosterDayToDay. Each operation that is not cancelled ends in RefreshCopiedRoster, which
' redraws the view, raises Changed and saves a snapshot.
Imports C1.Win.C1Command
Imports ObsaTo
Imports C1.C1Report
Imports C1.Win.C1Schedule
Imports C1.Win.C1SuperTooltip


Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl
    Implements frmStaffSelect_API.iParent, RosterForms.RosterForm.ILeaveView, RosterDayPicker.DayPickerForm.IDayCopyTarget, ReportLibrary.DayRosterForm.IRosterCopier

    ''' <summary>
    ''' Works in one of two modes chosen by mbRosterByEmployee: clear the selected employee over the
    ''' period, or clear the current day for the departments in msNewDepartmentFilter.
    ''' </summary>
    Private Sub btnClearDay_Click(sender As Object, e As EventArgs)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim sStaffCode As String
        Dim sDepartment As String
        Dim sDepartments As String
        Dim dtDay As DateTime
        Dim dCurrentDay As ObsaTo.Core.Roster.Day
        Dim nShift As Integer
        Dim bCleared As Boolean

        If mbRosterByEmployee Then
            sStaffCode = GetStaffCodeForRosterByEmployee()

            ' Choosing Cancel leaves the method before anything is removed.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, StringTable.StringTable.GetMessageText(1007204) & App.RosterHelpers.CurrentStaff.FullNameFromCode(sStaffCode, False, _comodFiles.LocOpts.ShowSurnameLast, True, False) & CStr(LookupByIndex(17374)), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub

            ' A fortnightly roster covers days 0 to 13 from RosterDate; otherwise it covers days 0
            ' to 6.
            For i = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                dtDay = App.RosterHelpers.RosterDate.AddDays(i)
                dCurrentDay = mRoster.Days(dtDay)
                ' A result of -1 means the employee has no shift on that day, so the day is
                ' skipped.
                nShift = Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(dCurrentDay, sStaffCode)

                If nShift <> -1 Then
                    bCleared = False

                    ' j will start high and slide down
                    ' the issue is when say i have day split 0..4 and clear from
                    ' split 1 if i start at 0 when i clear it the split that was 4
                    ' will move down to 1 and 4 will not be cleared
                    For j = dCurrentDay.Shifts(nShift).Splits.Count - 1 To 0 Step -1
                        sDepartment = dCurrentDay.Shifts(nShift).Splits(j).Department

                        ' A split is removed only if access control is off, the user has engineer
                        ' access, the user has no department restriction (an empty list), or the
                        ' split's department is in the user's list. Splits in other departments
                        ' stay on the shift.
                        If Not IsAccessControlEnabled(_comodFiles.Access) OrElse IsSystemEngineerAccess(_comodFiles.Access) OrElse _comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments.Count = 0 OrElse _comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments.Contains(sDepartment) Then
                            dCurrentDay.Shifts(nShift).Splits.RemoveAt(j)
                            bCleared = True
                        End If
                    Next

                    ' The shift itself is dropped only when this pass removed something and no
                    ' splits remain. A shift that started with zero splits leaves bCleared False
                    ' and is kept.
                    If bCleared AndAlso dCurrentDay.Shifts(nShift).Splits.Count = 0 Then
                        mRoster.Days(dtDay).Shifts.RemoveAt(nShift)
                    End If
                End If
            Next

            ' Scrolls back to the top because the number of rows may have shrunk.
            vscRoster.Value = 0
            RefreshCopiedRoster()
            Exit Sub
        End If

        ' Joins the filter's departments with the separator text, so a filter of {A, B} gives A,
        ' then the separator, then B. This is used only in the prompt text.
        sDepartments = ""
        For k = 0 To msNewDepartmentFilter.Count - 1
            If sDepartments <> "" Then
                sDepartments &= CStr(LookupByIndex(16830))
            End If
            sDepartments &= msNewDepartmentFilter(k)
        Next

        ' Roster types other than normal name the weekday in the prompt, while a normal roster
        ' shows the formatted calendar date. In both cases the departments are listed only when
        ' the filter is not empty.
        If App.RosterHelpers.RosterType <> modEnums.enumRosterType.NORMAL_ROSTER Then
            If msNewDepartmentFilter.Count = 0 Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, StringTable.StringTable.GetMessageText(1007338) & _comodMain.GetWeekdayNameFromIndex(GetCurrentDayIndex(), _comodFiles.GarviDex.StartingWeekDayIndex, False) & StringTable.StringTable.GetMessageText(17374), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
            Else
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, StringTable.StringTable.GetMessageText(1007338) & _comodMain.GetWeekdayNameFromIndex(GetCurrentDayIndex(), _comodFiles.GarviDex.StartingWeekDayIndex, False) & CStr(LookupByIndex(1007460)) & sDepartments & StringTable.StringTable.GetMessageText(1007472), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
            End If
        Else
            If msNewDepartmentFilter.Count <> 0 Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, StringTable.StringTable.GetMessageText(1007338) & Format(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), CStr(LookupByIndex(219136))) & CStr(LookupByIndex(1007460)) & sDepartments & StringTable.StringTable.GetMessageText(1007472), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
            Else
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, StringTable.StringTable.GetMessageText(1007338) & Format(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), CStr(LookupByIndex(219136))) & CStr(LookupByIndex(17374)), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
            End If
        End If

        ' The current day is found by offsetting RosterDate with GetCurrentDayIndex, and it is
        ' cleared with the same filter shown in the prompt.
        Rostering.Calculations.RosterCalculations2.Clear(mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())), msNewDepartmentFilter)

        vscRoster.Value = 0

        RefreshCopiedRoster()

    End Sub

    ''' <summary>
    ''' Recounts the filtered rows before the redraw so that scrolling matches the new contents. It
    ''' then updates the alert button, notifies listeners and saves the snapshot last, so the saved
    ''' state includes the change.
    ''' </summary>
    Private Sub RefreshCopiedRoster()
        RefreshFilteredRowCount()

        RefreshMe(True, 0, Nothing)

        UpdateAlertButton()

        RaiseEvent Changed()

        SaveSnapshotRoster()

    End Sub

    ''' <summary>
    ''' Both loops read from a clone taken before any change. Without it, the second loop would copy
    ''' week 1 days that had already been overwritten with week 2. For example, when i is 0, backup
    ''' day 7 goes to day 0, and when j is 7, backup day 0 goes to day 7.
    ''' </summary>
    Public Sub ExtSwapWeeks() Implements RosterForms.RosterForm.ILeaveView.ExtSwapWeeks
        Dim frmRosterBackUp As ObsaTo.Core.Roster


        Dim i As Integer
        Dim bMondaysCleared As Boolean
        Dim bFridaysCleared As Boolean


        frmRosterBackUp = _comodMain.Clone(mRoster)

        ' The two flags start False and are passed to every CopyRosterDayToDay call in both loops.
        bFridaysCleared = False
        bMondaysCleared = False

        Dim StartDate As DateTime
        Dim EndDate As DateTime

        For i = 0 To 6
            StartDate = App.RosterHelpers.RosterDate.AddDays(i + 7)
            EndDate = App.RosterHelpers.RosterDate.AddDays(i)
            CopyRosterDayToDay(frmRosterBackUp.Days(StartDate), StartDate, EndDate, bMondaysCleared, bFridaysCleared)
        Next

        Dim j As Integer

        For j = 7 To 13
            StartDate = App.RosterHelpers.RosterDate.AddDays(j - 7)
            EndDate = App.RosterHelpers.RosterDate.AddDays(j)
            CopyRosterDayToDay(frmRosterBackUp.Days(StartDate), StartDate, EndDate, bMondaysCleared, bFridaysCleared)
        Next

        ' Reloads leave data for the rearranged days before the view is refreshed.
        Me.populateLeave()
        RefreshCopiedRoster()

    End Sub

    ''' <summary>
    ''' Reads from the live roster without a clone. This works because the source days 0 to 6 never
    ''' overlap the destination days 7 to 13. For example, when i is 2, day 2 is copied onto day 9.
    ''' </summary>
    Public Sub ExtCopyWeek1Week2() Implements RosterForms.RosterForm.ILeaveView.ExtCopyWeek1Week2
        Dim bFridaysCleared As Boolean
        Dim bMondaysCleared As Boolean
        Dim i As Integer

        bFridaysCleared = False
        bMondaysCleared = False

        For i = 0 To 6

            Dim sourceDate As DateTime = App.RosterHelpers.RosterDate.AddDays(i)
            Dim destinationDate As DateTime = App.RosterHelpers.RosterDate.AddDays(i + 7)

            CopyRosterDayToDay(mRoster.Days(sourceDate), sourceDate, destinationDate, bMondaysCleared, bFridaysCleared)

        Next

        Me.populateLeave()
        RefreshCopiedRoster()

    End Sub

    ''' <summary>
    ''' The mirror of ExtCopyWeek1Week2. When i is 0, day 7 is copied onto day 0, and only week 1 is
    ''' written.
    ''' </summary>
    Public Sub ExtCopyWeek2Week1() Implements RosterForms.RosterForm.ILeaveView.ExtCopyWeek2Week1
        Dim bFridaysCleared As Boolean
        Dim bMondaysCleared As Boolean
        Dim i As Integer

        bFridaysCleared = False
        bMondaysCleared = False

        For i = 0 To 6

            Dim sourceDate As DateTime = App.RosterHelpers.RosterDate.AddDays(i + 7)
            Dim destinationDate As DateTime = App.RosterHelpers.RosterDate.AddDays(i)

            CopyRosterDayToDay(mRoster.Days(sourceDate), sourceDate, destinationDate, bMondaysCleared, bFridaysCleared)

        Next

        Me.populateLeave()
        RefreshCopiedRoster()

    End Sub

End Class

End Namespace
