' Department filtering, roster sorting and week copy or swap actions for the roster editor, each
' driven by the text picked in a drop-down. A department pick feeds msNewDepartmentFilter into
' LoadDepartmentFilter, which stores it in the local options, saves and uploads them, and then
' pushes the list into NewDepartmentFilter. A sort pick sets _sortOrder, re-sorts, snapshots the
' roster and stores the choice. Week actions open picker dialogs that are passed the current
' department filter, or run a copy or swap after an OK/Cancel prompt.
Imports WelroDex

Namespace RosterForms2
Partial Friend Class RosterEditor
    Inherits WelroDex.uctRosterAPIv2_0

#Region " Shift Filter "

    Private Sub LoadDepartmentFilter()

        'Apply any change made to the Department filter.

        Dim index As Integer

        With msNewDepartmentFilter
            ' The list is ordered with bhw first, so the stored department list and the
            ' NewDepartmentFilter set below both receive it sorted.
            .Sort(AddressOf bhw)
            'Loaded stored options here, after .Sort()

            ReadLocOpts(Me.ParentForm, "", "")

            ' An equal count is taken to mean every department is selected. This rests on the
            ' filter holding no duplicates or names outside GarviDex.Departments.
            LocOpts.Roster.AllDepartmentsSelected = (.Count = GarviDex.Departments.Count)

            ' This branch is reached only when some, but not all, departments are picked. The Else
            ' branch covers two cases: every department picked, or an empty filter.
            If LocOpts.Roster.AllDepartmentsSelected = False AndAlso .Count <> 0 Then

                'Existing list contains on some
                With LocOpts.Roster

                    .LastSelectedDepartments = msNewDepartmentFilter

                End With

            Else

                ' Stored departments are reset to empty. An empty list and an all-departments pick
                ' are saved the same way.
                LocOpts.Roster.LastSelectedDepartments = New Generic.List(Of String)

                ' When the user cannot reach every department and the default site is the main
                ' site, each accessible department is put into both the stored list and the live
                ' filter. Contains checks skip duplicates. Example: an empty filter and accessible
                ' departments {A, B} leave both lists as {A, B}.
                If Access.AllDepartmentsAccessible() = False AndAlso App.RosterHelpers.DefaultSiteName = Access.MainSiteName Then

                    With LocOpts.Roster.LastSelectedDepartments

                        For index = 0 To Access.Users(Access.LoggedInUserIndex).AccessibleDepartments.Count - 1

                            If .Contains(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(index)) Then
                            Else
                                .Add(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(index))
                            End If

                            'Add any accessible department to the filter as well
                            If msNewDepartmentFilter.Contains(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(index)) Then
                            Else
                                msNewDepartmentFilter.Add(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(index))
                            End If

                        Next

                    End With

                End If

            End If

        End With

        ' Options are saved locally before the upload, so the upload sends the values just
        ' written.
        SaveLocalOptions(Me.ParentForm)
        UploadLocalOptions(Me.ParentForm)

        ' The property is set only after the options are stored, so the stored and shown filters
        ' agree.
        NewDepartmentFilter = msNewDepartmentFilter

        ' Refreshed last so the delete button reflects the new filter.
        UpdateDeleteButton()

    End Sub

    Private Sub OnDepartmentSelectionChanged(sender As Object, e As EventArgs)

        'Ensure General Department filter is updated to single department.

        If GlobalSettings.Roster.MultiDepts = False Then

            'Department General Filter only available for Single Dept mode.

            'Populate Department Filter handler for single department/shift mode.

            msNewDepartmentFilter = New Generic.List(Of String)

            ' The placeholder text adds nothing, so LoadDepartmentFilter sees an empty filter and
            ' takes its Else path.
            If cboDepartments.SelectedItem = "Select at least 1 department" Then
            Else
                msNewDepartmentFilter.Add(cboDepartments.SelectedItem)
            End If

            ' Runs only in single-department mode. In multi-department mode this handler changes
            ' nothing.
            LoadDepartmentFilter()

        End If

    End Sub

#End Region

#Region " Sort "

    Private Sub OnSortSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim str As String
        Dim fBreakLine As Boolean

        str = cboSort.Text

        ' Starts True so every choice except a cancelled custom order falls through to the
        ' sort-and-store block below. Text matching no case keeps the previous _sortOrder and
        ' still re-sorts and stores it.
        fBreakLine = True

        Select Case str
            Case "Sort alphabetically by employee" : _sortOrder = modEnums.enmRosterSort.SURNAME_OR_DISPLAY_NAME
            Case "Sort by Department Custom Order" : _sortOrder = modEnums.enmRosterSort.DEPARTMENT_CUSTOM
            Case "Sort by staff role" : _sortOrder = modEnums.enmRosterSort.ROLE
            Case "Sort by Start Time" : _sortOrder = modEnums.enmRosterSort.START_TIME
            Case "Sort by End Time" : _sortOrder = modEnums.enmRosterSort.END_TIME
            Case "Sort by Start Time, then Role, then Employee"
                _sortOrder = modEnums.enmRosterSort.START_TIME_ROLE_EMPNAME
                mbChangedForNewLook = True
                SaveSnapshotRoster()
            Case "Sort alphabetically by first name" : _sortOrder = modEnums.enmRosterSort.FIRST_NAME_OR_DISPLAY_NAME
            Case "Sort by Department Alphabetical Order" : _sortOrder = modEnums.enmRosterSort.DEPARTMENT_ALPHA
            Case "Sort by Payroll Code" : _sortOrder = modEnums.enmRosterSort.PAYROLL_CODE
            Case "Use Custom Staff Member Order"
                ' The dialog is given the roster's current staff code order. On OK, the returned
                ' order replaces it and the ROSTER_BY_EMPLOYEE sort then uses it.
                Dim frmSortStaffMemOrd = New frmNewLookSortStaffMemberOrder(CurrentRoster.StaffCodeOrder)
                frmSortStaffMemOrd.ShowDialog()
                If frmSortStaffMemOrd.retCancel = True Then
                    ' On cancel, the sort order, roster and stored option stay as they were.
                    fBreakLine = False
                Else
                    CurrentRoster.StaffCodeOrder = frmSortStaffMemOrd.retRosterStaffCodeOrder
                    _sortOrder = modEnums.enmRosterSort.ROSTER_BY_EMPLOYEE
                End If
        End Select

        If fBreakLine = False Then
        Else

            ExtSort(_sortOrder)
            mbChangedForNewLook = True
            SaveSnapshotRoster()

            'Store SortBy setting.
            ReadLocOpts(Me.ParentForm, "", "")
            ' Local options are read fresh before the sort choice is set, so other stored settings
            ' are written back unchanged.
            LocOpts.Roster.RosterSortingOption = _sortOrder
            WriteLocOpts(Me.ParentForm)

        End If

        'Remove Handler to Sort by order drop down while it is cleared.
        RemoveHandler cboSort.SelectedIndexChanged, AddressOf OnSortSelectionChanged

        'Clear Sort by order drop down.
        cboSort.Text = ""

        ' The handler is detached while the text is cleared, so clearing does not run this method
        ' again with an empty choice. It is then re-attached so later picks still work.
        AddHandler cboSort.SelectedIndexChanged, AddressOf OnSortSelectionChanged

    End Sub


#End Region

#Region " Copy Week "

    Private Sub OnWeekActionClicked(sender As Object, e As EventArgs)

        Dim str As String
        Dim fCommentsOnly As Boolean
        Dim dateMonday As Date
        Dim dateLastSundayUsed As Date
        Dim dayCount_Week1 As Integer
        Dim shiftCount_Week1 As Integer

        str = cboCopyFrom.Text
        ' The choice is captured and the box cleared before any dialog opens, so the same entry
        ' can be picked again next time.
        cboCopyFrom.Text = ""

        Select Case str
            Case RosterCalculations.RosterHelpers.FirstLabel

                fCommentsOnly = False

                dateMonday = App.RosterHelpers.RosterDate

                ' The picked day is RosterDate offset by the scrDays index. Example: index 2 gives
                ' RosterDate plus two days. That date is used as the key into CurrentRoster.Days.
                dateLastSundayUsed = dateMonday.AddDays(scrDays.SelectedIndex)

                ' Holds the last shift index, not a day count. A day with no shifts gives -1, so
                ' the loop body never runs and fCommentsOnly stays False.
                dayCount_Week1 = CurrentRoster.Days(dateLastSundayUsed).Shifts.Count - 1

                For shiftCount_Week1 = 0 To dayCount_Week1

                    ' The first shift with a non-Nothing Splits sets fCommentsOnly and ends the
                    ' scan. The flag is passed to DayPickerForm.
                    If CurrentRoster.Days(dateLastSundayUsed).Shifts(shiftCount_Week1).Splits Is Nothing = False Then
                        fCommentsOnly = True
                        Exit For
                    End If

                Next

                Dim frmCopyToWeek As New RosterDayPicker.DayPickerForm(Me, scrDays.SelectedIndex, msNewDepartmentFilter, fCommentsOnly)
                frmCopyToWeek.ShowDialog(Me)

            Case RosterCalculations.RosterHelpers.SecondLabel

                ' These DayGroupForm calls differ only in which of the three Boolean arguments is
                ' True. The last call also passes RosterDate as a nullable date instead of
                ' Nothing.
                Call New App.RosterSelection.DayGroupForm(Me, False, False, False, msNewDepartmentFilter, _submittedRecord, Nothing).ShowDialog(Me)

            Case RosterCalculations.RosterHelpers.ThirdLabel

                Call New App.RosterSelection.DayGroupForm(Me, False, True, False, msNewDepartmentFilter, _submittedRecord, Nothing).ShowDialog(Me)

            Case RosterCalculations.RosterHelpers.FallbackLabel

                Dim frmCW As New App.RosterSelection.DayGroupForm(Me, True, False, False, msNewDepartmentFilter, _submittedRecord, Nothing)
                frmCW.ShowDialog(Me)
                Exit Sub

            Case StringTable.StringTable.GetMessageText(991940)
                ' DefaultButton2 makes Cancel the default button, so pressing Enter aborts. Only
                ' an explicit OK reaches ExtCopyWeek1Week2.
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "This will delete all shifts and recreate them on a copy from the first week." & vbNewLine & vbNewLine &
                                                                    "Do you want to Continue?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
                ExtCopyWeek1Week2()

            Case "Edit Week 2 with Week 1"

                If MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "This will edit all shifts on the 2nd week with those from the 1st week." & vbNewLine & vbNewLine &
                                                                    "Do you want to Continue?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
                ExtCopyWeek2Week1()

            Case StringTable.StringTable.GetMessageText(992012)

                ' Uses the same confirm-or-exit pattern as the copy cases before ExtSwapWeeks
                ' runs, with prompt text from the string table.
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, StringTable.StringTable.GetMessageText(760048), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
                ExtSwapWeeks()

            Case "Edit Week 2 with selected Department Week 1"

                Call New App.RosterSelection.DayGroupForm(Me, False, False, True, msNewDepartmentFilter, _submittedRecord, New Date?(App.RosterHelpers.RosterDate)).ShowDialog(Me)

        End Select

    End Sub

#End Region

End Class
End Namespace
