' Handles keyboard shortcuts, form load and sort selection for a roster form, and provides helpers
' for week-start dates, key normalization and sort-option visibility. A chosen sort orders the
' form or roster control, then deletes the roster file unless it is read-only, sets _isLoading and
' resynchronizes the rosters. Week-start text is built from GetWeekStartOffset, which reads the
' starting weekday index held on GarviDex.
Imports WelroDex

Namespace RosterForms
Partial Friend Class RosterForm
    Inherits System.Windows.Forms.Form

    Private Sub HandleKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' F1 is checked first, marked handled and exits, so no other shortcut below can also fire
        ' for it.
        If e.KeyCode = Keys.F1 Then
            e.Handled = True : StartVideoAssistant() : Exit Sub
        End If

        ' The modifiers are compared for equality, so Ctrl+Shift+Z does not match. Both the Z and
        ' Y shortcuts apply only while the schedule radio is checked.
        If IsRadioChecked(GetScheduleRadio(Me)) AndAlso GetKeyCode(e) = Keys.Z AndAlso GetKeyModifiers(e) = Keys.Control Then
            OnUndoRedoClick(GetObjectValueCopy(sender), e) : Exit Sub
        ElseIf IsRadioChecked(GetScheduleRadio(Me)) AndAlso e.KeyCode = Keys.Y AndAlso GetKeyModifiers(e) = Keys.Control Then
            OnRestoreAutoSaveClick(sender, e) : Exit Sub
        End If

        ' Ctrl+P is left unhandled, so the key still goes on to other handlers after the view
        ' change runs.
        If IsRadioChecked(radRoster) AndAlso e.KeyCode = Keys.P AndAlso e.Modifiers = Keys.Control Then
            OnViewRadioChanged(sender, e)
        End If

    End Sub

    Private Sub HandleLoad(ByVal sender As Object, ByVal e As System.EventArgs)

        Call NoOperation()
        ' Without a welcome control there is nothing to refresh, so load stops here.
        If GetWelcomeControl(Me) Is Nothing Then Exit Sub

        Call RefreshHelpdeskOpen(GetWelcomeControl())

    End Sub

    Private Sub NoOperation()

    End Sub

    Private Sub ApplySelectedSort(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim sortText As String = cboSort.Text
        ' The combo text is matched against localized strings. If nothing matches, no sort runs
        ' and only the reset at the end takes effect.
        Select Case sortText
            Case CStr(LoadResourceString(25432))
                ' Each case follows the same order: sort, delete the roster file when not
                ' read-only, set _isLoading, then SyncRosters. This is the same sequence
                ' MarkSortDirty wraps, followed by a resync.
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
                Call SortTabControl(GetRosterControl(), modEnums.enmRosterSort.ROSTER_BY_EMPLOYEE) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()

            Case StringTable.StringTable.GetMessageText(776910)
                Call CType(GetFormInstance(Me), ILeaveView).ExtSort(modEnums.enmRosterSort.DEPARTMENT_ALPHA) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()

            Case StringTable.StringTable.GetMessageText(776950)
                Call SortTabControl(GetFormInstance(Me), modEnums.enmRosterSort.DEPARTMENT_CUSTOM) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()

            Case StringTable.StringTable.GetMessageText(257944)
                Call GetRosterControl().ExtSort(modEnums.enmRosterSort.PAYROLL_CODE) : DeleteRosterFile(Not App.RosterHelpers.IsReadOnly) : _isLoading = True : Call SyncRosters()
        End Select

        ' Resetting to index 0 leaves the combo back on its first entry, so picking the same sort
        ' again is seen as a fresh choice.
        Call SetComboSelectedIndex(GetSortComboBox(Me), 0)

    End Sub

    Private Function GetWeekStartText(ByVal weekDate As Date, Optional ByVal appendSuffix As Boolean = True) As String

        ' Subtracting the offset moves the date back to the start of its week. For example, an
        ' offset of 2 turns a Wednesday into the Monday before it.
        Dim weekStart As Date = weekDate.AddDays(0 - GetWeekStartOffset(weekDate))
        ' With appendSuffix, a message text is appended to the formatted start date. Without it,
        ' only the formatted date is returned.
        If appendSuffix = True Then
            GetWeekStartText = CStr(ConcatTwoStrings(FormatValue(weekStart, LoadResourceString(12760)), StringTable.StringTable.GetMessageText(779704)))
            Exit Function

        End If
        GetWeekStartText = CStr(FormatValue(weekStart, StringTable.StringTable.GetMessageText(12760)))

    End Function

    Public Function GetWeekStartOffset(ByVal forDate As Date) As Integer
        ' Subtracting 1 turns the Monday-first weekday number into a zero-based index, so a
        ' weekday number of 1 becomes 0.
        Dim dayIndex As Integer = GetWeekdayNumber(forDate, Microsoft.VisualBasic.FirstDayOfWeek.Monday) - 1
        ' Offset from the week start day back to the date; for example, an index of 0 and a
        ' Wednesday with dayIndex = 2 gives 2 days back. It stays within 0 to 6 while
        ' StartingWeekDayIndex is 0 to 7.
        Return (7 - WelroDex._comodFiles.GarviDex.StartingWeekDayIndex + dayIndex) Mod 7

    End Function

    Private Function NormalizeKey(ByVal key As String) As String

        Dim removeChars As String
        Dim result As String
        Dim i, lastIndex As Integer
        removeChars = CStr(LoadResourceString(622198)) : result = key
        lastIndex = removeChars.Length - 1
        ' Every character of removeChars is stripped wherever it appears before lowercasing. An
        ' empty removeChars gives lastIndex -1, the loop is skipped, and only lowercasing happens.
        For i = 0 To lastIndex
            result = CStr(ReplaceText(result, removeChars.Substring(i, 1), ""))
        Next
        NormalizeKey = result.ToLower()

    End Function

    Private Sub MarkSortDirty()

        DeleteRosterFile(Not App.RosterHelpers.IsReadOnly)
        _isLoading = True

    End Sub

    Private Sub SetSortOptionsVisible(ByVal visible As Boolean)

        ' The sort combo and the by-employee check box always share the requested visibility.
        SetControlVisible(GetSortComboBox(Me), visible)
        SetControlVisible(GetRosterByEmployeeCheckBox(Me), visible)
        If visible Then
            ' The date panel is shown only while roster-by-employee is unchecked, because that
            ' mode hides per-date navigation.
            SetControlVisible(GetRosterDatePanel(Me), Not IsCheckBoxChecked(GetRosterByEmployeeCheckBox(Me)))

        Else
            SetControlVisible(GetRosterDatePanel(Me), False)

        End If

    End Sub
End Class
End Namespace
