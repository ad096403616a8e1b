' Handles the roster form's keyboard shortcuts, load-time setup, sort selection, week-start date
' text, key normalisation and the visibility of the sort controls. A sort choice in cboSort runs
' one sort call, deletes the roster file unless the roster is read-only, sets _isLoading and
' resyncs the rosters. MarkSortDirty performs that same delete-and-flag step on its own.
' GetWeekStartOffset supplies the day count that GetWeekStartText subtracts to find a week's first
' day.
Imports WelroDex

Namespace RosterForms
Partial Friend Class RosterForm
    Inherits System.Windows.Forms.Form

    Private Sub HandleKeyDown(ByVal a As Object, ByVal b As System.Windows.Forms.KeyEventArgs)

        ' F1 is handled first and exits, so F1 never reaches the later shortcut checks.
        If b.KeyCode = Keys.F1 Then
            b.Handled = True : StartVideoAssistant() : Exit Sub
        End If

        ' Ctrl+Z and Ctrl+Y act only while the schedule radio is checked. The modifier test is an
        ' exact match, so Ctrl+Shift+Z does not count. Each branch exits so the Ctrl+P check below
        ' is skipped.
        If IsRadioChecked(GetScheduleRadio(Me)) AndAlso GetKeyCode(b) = Keys.Z AndAlso GetKeyModifiers(b) = Keys.Control Then
            OnUndoRedoClick(GetObjectValueCopy(a), b) : Exit Sub
        ElseIf IsRadioChecked(GetScheduleRadio(Me)) AndAlso b.KeyCode = Keys.Y AndAlso GetKeyModifiers(b) = Keys.Control Then
            OnRestoreAutoSaveClick(a, b) : Exit Sub
        End If

        ' Ctrl+P is checked only when neither earlier branch exited, and only while radRoster is
        ' checked.
        If IsRadioChecked(radRoster) AndAlso b.KeyCode = Keys.P AndAlso b.Modifiers = Keys.Control Then
            OnViewRadioChanged(a, b)
        End If

    End Sub

    Private Sub HandleLoad(ByVal a As Object, ByVal b As System.EventArgs)

        Call NoOperation()
        ' Load work stops here when no welcome control exists, so RefreshHelpdeskOpen is never
        ' passed a missing control.
        If GetWelcomeControl(Me) Is Nothing Then Exit Sub

        Call RefreshHelpdeskOpen(GetWelcomeControl())

    End Sub

    Private Sub NoOperation()

    End Sub

    Private Sub ApplySelectedSort(ByVal a As Object, ByVal b As System.EventArgs)

        ' The combo text is compared with localised strings. Text that matches no case sorts
        ' nothing, but the combo is still reset below.
        Dim c As String = cboSort.Text
        Select Case c
            Case CStr(LoadResourceString(25432))
                Call SortTabControl(GetFormInstance(Me), modEnums.enmRosterSort.SURNAME_OR_DISPLAY_NAME) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()

            Case CStr(LoadResourceString(245464))
                Call SortTabControl(GetFormInstance(Me), modEnums.enmRosterSort.FIRST_NAME_OR_DISPLAY_NAME) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()

            Case CStr(LoadResourceString(304398))
                Call SortTabControl(GetFormInstance(Me), modEnums.enmRosterSort.ROLE) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()

            Case CStr(LoadResourceString(619120))
                Call SortTabControl(GetFormInstance(Me), modEnums.enmRosterSort.START_TIME) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()

            Case CStr(LoadResourceString(776992))
                Call SortTabControl(GetFormInstance(Me), modEnums.enmRosterSort.START_TIME_ROLE_EMPNAME) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()

            Case CStr(LoadResourceString(619144))
                Call CType(GetFormInstance(Me), ILeaveView).ExtSort(modEnums.enmRosterSort.END_TIME) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()

            Case CStr(LoadResourceString(775768))
                ' This case and the PAYROLL_CODE case sort through GetRosterControl rather than
                ' the form instance.
                Call SortTabControl(GetRosterControl(), modEnums.enmRosterSort.ROSTER_BY_EMPLOYEE) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()

            Case StringTable.StringTable.GetMessageText(776910)
                Call CType(GetFormInstance(Me), ILeaveView).ExtSort(modEnums.enmRosterSort.DEPARTMENT_ALPHA) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()

            Case StringTable.StringTable.GetMessageText(776950)
                Call SortTabControl(GetFormInstance(Me), modEnums.enmRosterSort.DEPARTMENT_CUSTOM) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()

            Case StringTable.StringTable.GetMessageText(257944)
                Call GetRosterControl().ExtSort(modEnums.enmRosterSort.PAYROLL_CODE) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()
        End Select

        ' Resetting to index 0 happens after every selection, whether or not a case matched.
        Call SetComboSelectedIndex(GetSortComboBox(Me), 0)

    End Sub

    Private Function GetWeekStartText(ByVal a As Date, Optional ByVal b As Boolean = True) As String

        ' Steps back by the offset to the week's first day. For example, with an offset of 1 for a
        ' Thursday, d is the Wednesday before it.
        Dim d As Date = a.AddDays(0 - GetWeekStartOffset(a))
        ' When b is True, the resource-formatted date has a message-table string appended.
        ' Otherwise only the formatted date is returned.
        If b = True Then
            GetWeekStartText = CStr(ConcatTwoStrings(FormatValue(d, LoadResourceString(12760)), StringTable.StringTable.GetMessageText(779704)))
            Exit Function

        End If
        GetWeekStartText = CStr(FormatValue(d, StringTable.StringTable.GetMessageText(12760)))

    End Function

    Public Function GetWeekStartOffset(ByVal a As Date) As Integer
        ' b is 0 for Monday through 6 for Sunday.
        Dim b As Integer = GetWeekdayNumber(a, Microsoft.VisualBasic.FirstDayOfWeek.Monday) - 1
        ' Worked example: with StartingWeekDayIndex 2 and a Thursday (b = 3), the result is (7 - 2
        ' + 3) Mod 7 = 1. The added 7 keeps the sum non-negative while the index is at most 7.
        Return (7 - WelroDex._comodFiles.GarviDex.StartingWeekDayIndex + b) Mod 7

    End Function

    Private Function NormalizeKey(ByVal a As String) As String

        Dim b As String
        Dim c As String
        Dim d, e As Integer
        b = CStr(LoadResourceString(622198)) : c = a
        e = b.Length - 1
        ' Removes every occurrence of each character of the resource string, one character at a
        ' time. An empty input comes back empty.
        For d = 0 To e
            c = CStr(ReplaceText(c, b.Substring(d, 1), ""))
        Next
        NormalizeKey = c.ToLower()

    End Function

    Private Sub MarkSortDirty()

        DeleteRosterFile(Not App.RosterHelpers.IsReadOnly)
        _isLoading = True

    End Sub

    Private Sub SetSortOptionChecked(ByVal a As Boolean)

        SetControlVisible(GetSortComboBox(Me), a)
        SetControlVisible(GetRosterByEmployeeCheckBox(Me), a)
        If a Then
            ' The date panel shows only when the sort options are shown and the roster-by-employee
            ' box is unchecked.
            SetControlVisible(GetRosterDatePanel(Me), Not IsCheckBoxChecked(GetRosterByEmployeeCheckBox(Me)))

        Else
            SetControlVisible(GetRosterDatePanel(Me), False)

        End If

    End Sub
End Class
End Namespace
