' Shows staff availability entries in a list view and lets the user delete them, keeping the
' in-memory data, the saved file and, when enabled, the Sportal service in step. InitializeForm
' reads the data, builds the weekday columns, the staff filter and the department checklist, then
' fills the list through PopulateAvailabilityList, which tags each row with its staff-item and
' entry indexes. SaveAvailability uses those tags to remove entries, writes the data back and
' refills the list. While _isInitialized is True, PopulateAvailabilityList returns at once, so
' setup can fill controls without rebuilding the list. ExitForm uses _formHasClosed so it can be
' reached from both the Cancel and FormClosed handlers without closing twice.
Imports WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmAvailability
    Inherits Form
    Implements Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

#Region "Private members"

#End Region

#Region "Events"

    Private Sub InitializeForm(ByVal sender As Object, ByVal e As EventArgs)
        Dim lfrmForm As Form
        Dim lintDay As Integer
        Dim lintStaff As Integer
        Dim lintUnit As Integer
        Dim lstrDepartmentName As String

        ' This is a process-wide setting: from here on no control in the application throws when
        ' used from a thread other than the one that created it.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        ' Set True so any PopulateAvailabilityList call made while the filters are being filled
        ' returns without work; it is cleared just before the one explicit fill below.
        _isInitialized = True
        lfrmForm = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(lfrmForm, True)

        ' If the availability data cannot be read, the form closes and none of the controls below
        ' are built.
        If Not _comodSerialise.ReadAvailabilityAPI2_0(Me, _availabilities, _availabilityData, True, _availabilityDate) Then
            Me.Close()
            Exit Sub
        End If

        'Columns
        For lintDay = 0 To 6
            ' Seven columns, one per day index 0 to 6, each 48 wide, the same minimum
            ' PopulateAvailabilityList restores after auto-resizing.
            _lvwAvailability.Columns.Add(_comodMain.GetWeekdayNameFromGarviDexDayIndex(lintDay, True) & LookupResource(17374), 48, HorizontalAlignment.Center)
        Next

        'Staff filter
        cboFilter.Clear()
        ' Terminated staff are left out; each entry is keyed by staff Code, which
        ' PopulateAvailabilityList converts with CDbl and compares to StaffId, so the codes must
        ' be numeric.
        For lintStaff = 0 To _currentStaff.Count - 1
            If Not _currentStaff(lintStaff).IsTerminated Then
                cboFilter.Add(_currentStaff(lintStaff).FullName(False, False, False, False), _currentStaff(lintStaff).FullName(False, False, False, False), _currentStaff(lintStaff).Code, lintStaff < _currentStaff.Count - 1)
            End If
        Next
        ' The entry named and keyed by resource 750446 is appended last and selected;
        ' PopulateAvailabilityList treats that key as showing every staff member.
        cboFilter.Add(LookupResource(750446), LookupResource(750446), LookupResource(750446), False)
        cboFilter.SelectByKey(LookupResource(750446), True, False)

        'Department list
        With UctComboboxChecklist1
            .Items.Clear()
            For lintUnit = 0 To _comodFiles.Depts.Items.Count - 1
                lstrDepartmentName = _comodFiles.Depts.Items(lintUnit).Name
                ' A department is listed when restrictions are off, the user is a system engineer,
                ' the user's accessible list is empty, or that list names it; every item starts
                ' unchecked.
                If Not _comodFiles.Access.RestrictDepartments _
                    OrElse _comodFiles.Access.IsSystemEngineer _
                    OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 _
                    OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(lstrDepartmentName) Then
                    .SetItemChecked(.Items.Add(lstrDepartmentName), False)
                End If
            Next
            ' Inserted at position 0 after the loop, so the department items sit at positions 1
            ' onward.
            .Items.Insert(0, LookupResource(419118))
            .SetItemChecked(0, False)
        End With

        _isInitialized = False
        PopulateAvailabilityList()
        chkReverse.Checked = _comodFiles.LocOpts.Control.ReverseAvailability
    End Sub

    ''' <summary>
    ''' Opens the editor for the key selected in the filter, which may be the all-staff key; the
    ''' dialog is shown modally only if it is not already disposed once constructed.
    ''' </summary>
    Private Sub ShowAvailabilityEditor(ByVal sender As Object, ByVal e As EventArgs)
        Dim lfrmEditor As Availability.Dialogs.AvailabilityForm

        lfrmEditor = New Availability.Dialogs.AvailabilityForm(Me, False, Nothing, CStr(cboFilter.SelectedKey), "", Nothing, Nothing)
        If Not lfrmEditor.IsDisposed Then
            lfrmEditor.ShowDialog(Me)
        End If
    End Sub

    Private Sub HandleCancelClick(ByVal sender As Object, ByVal e As EventArgs)
        ExitForm()
    End Sub

    ''' <summary>
    ''' Deletes the selected entries after confirmation; DefaultButton2 makes Cancel the default, so
    ''' pressing Enter deletes nothing.
    ''' </summary>
    Private Sub SaveAvailability(ByVal sender As Object, ByVal e As EventArgs)
        Dim lAvailability As New clAvailability
        Dim lclsTag As clsTag
        Dim lintSelected As Integer
        Dim lintAvailabilityIndex As Integer
        Dim lintListIndex As Integer

        If _lvwAvailability.SelectedItems.Count = 1 Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupResource(685240), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                Exit Sub
            End If

            ' The row tag holds the staff-item index and the entry index, so the entry is read and
            ' removed directly from _availabilityData.
            lclsTag = CType(_lvwAvailability.SelectedItems(0).Tag, clsTag)

            If modSportal.SportalUsingAvailability() Then
                ' The entry is converted and sent to Sportal before it is removed, while the index
                ' still points at it.
                lAvailability.Add(ConvertEntry(_availabilityData.Items(lclsTag.ItemIndex).StaffId, _availabilityData.Items(lclsTag.ItemIndex).Items(lclsTag.AvailabilityIndex)))
                modSportal.Send_AvailabilityToSportal(modSportal.SiteCodeForSportal(), lAvailability, LookupResource(23586), WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer, App.RosterHelpers.CurrentStaff, False)
            End If

            ' After the removal the data is written and the list rebuilt, so every row's tag
            ' matches the shortened data again.
            _availabilityData.Items(lclsTag.ItemIndex).Items.RemoveAt(lclsTag.AvailabilityIndex)
            _comodSerialise.WriteAvailabilityAPI2_0(Me, True, _availabilities, _availabilityData, True)
            PopulateAvailabilityList()
        Else
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupResource(685360) & CStr(_lvwAvailability.SelectedItems.Count) & LookupResource(685450), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                Exit Sub
            End If

            'Remove from the highest availability index down so the remaining indexes stay valid.
            For lintSelected = _lvwAvailability.SelectedItems.Count - 1 To 0 Step -1
                ' Each pass takes the selected row with the highest entry index and removes both
                ' the entry and the row, so the next pass finds the next highest; for entry
                ' indexes 1, 4 and 2 the order is 4, 2, 1, whereas removing 1 first would shift
                ' entry 4 to index 3. lintSelected only counts passes.
                lintAvailabilityIndex = FindSelectedIndex(lintListIndex)
                lclsTag = CType(_lvwAvailability.SelectedItems(lintListIndex).Tag, clsTag)

                If modSportal.SportalUsingAvailability() Then
                    ' Removed entries are gathered in lAvailability and sent to Sportal in one
                    ' call after the loop.
                    lAvailability.Add(ConvertEntry(_availabilityData.Items(lclsTag.ItemIndex).StaffId, _availabilityData.Items(lclsTag.ItemIndex).Items(lintAvailabilityIndex)))
                End If

                _availabilityData.Items(lclsTag.ItemIndex).Items.RemoveAt(lintAvailabilityIndex)
                _lvwAvailability.SelectedItems(lintListIndex).Remove()
            Next

            If modSportal.SportalUsingAvailability() Then
                modSportal.Send_AvailabilityToSportal(modSportal.SiteCodeForSportal(), lAvailability, LookupResource(23586), WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer, App.RosterHelpers.CurrentStaff, False)
            End If

            _comodSerialise.WriteAvailabilityAPI2_0(Me, True, _availabilities, _availabilityData, True)
            PopulateAvailabilityList()
        End If
    End Sub

    Private Sub HandleFormClosed(ByVal sender As Object, ByVal e As EventArgs)
        ExitForm()
    End Sub

#End Region

#Region "Methods"

    Private Sub PopulateAvailabilityList()
        Dim lstrFilter As String
        Dim lintItem As Integer
        Dim lintAvailability As Integer
        Dim lintEntry As Integer
        Dim llngStaffId As Long
        Dim lclsTag As clsTag
        Dim lclsEntryTag As clsTag
        Dim lintColumn As Integer

        ' Returns while InitializeForm is still filling controls.
        If _isInitialized Then
            Exit Sub
        End If

        ' When cboFilter(False) returns -1 the list is left exactly as it is.
        If cboFilter(False) = -1 Then
            Exit Sub
        End If

        lstrFilter = LookupResource(750446)
        ControlTools.ControlLayout.SuspendDrawing(_lvwAvailability)
        ' This overwrites the value set just above; only the selected key decides which rows
        ' appear.
        lstrFilter = CStr(cboFilter.SelectedKey)
        ' Sorting is removed while rows are added; UpdateControls applies the chosen order once at
        ' the end.
        _lvwAvailability.ListViewItemSorter = Nothing
        _lvwAvailability.Items.Clear()

        For lintItem = 0 To _availabilityData.Items.Count - 1
            llngStaffId = _availabilityData.Items(lintItem).StaffId
            ' A staff item is shown when there is no accessible-department set to check, or
            ' IsDepartmentAccessible finds one of that member's departments in it.
            If _accessibleDepartments.Count = 0 OrElse IsDepartmentAccessible(CStr(llngStaffId)) Then
                If lstrFilter = LookupResource(750446) Then
                    For lintAvailability = 0 To _availabilityData.Items(lintItem).Items.Count - 1
                        ' The tag pairs the staff-item index with the entry index, the link
                        ' SaveAvailability and FindSelectedIndex use to find the data behind a
                        ' row.
                        lclsTag = New clsTag(lintItem, lintAvailability)
                        AddEntryRow(ConvertEntry(llngStaffId, _availabilityData.Items(lintItem).Items(lintAvailability)), lclsTag)
                    Next
                ElseIf CDbl(lstrFilter) = llngStaffId Then
                    ' Reached when the filter key, converted with CDbl, equals the staff id, e.g.
                    ' key "42" matches StaffId 42.
                    For lintEntry = 0 To _availabilityData.Items(lintItem).Items.Count - 1
                        lclsEntryTag = New clsTag(lintItem, lintEntry)
                        AddEntryRow(ConvertEntry(llngStaffId, _availabilityData.Items(lintItem).Items(lintEntry)), lclsEntryTag)
                    Next
                End If
            End If
        Next

        ' Columns are fitted to their content, then any column narrower than 48 is widened back to
        ' 48.
        _lvwAvailability.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        For lintColumn = 0 To _lvwAvailability.Columns.Count - 1
            If _lvwAvailability.Columns(lintColumn).Width < 48 Then
                _lvwAvailability.Columns(lintColumn).Width = 48
            End If
        Next

        _isInitialized = False
        ControlTools.ControlLayout.ResumeDrawing(_lvwAvailability)
        UpdateControls()
    End Sub

    Private Function IsDepartmentAccessible(ByVal astrStaffId As String) As Boolean
        'Return True if this user can see the staff passed to this function.
        Dim lduDepartments As List(Of String)
        Dim lintIndex As Integer

        ' Departments of the staff member as seen by the session user; returns True on the first
        ' one in _accessibleDepartments, or at once if that set is empty, and False for a member
        ' with no departments.
        lduDepartments = RosterRules2.StaffRosterHelpers.GetStaffDepartments(WelroDex.Cloud.Session.modSession.Username, astrStaffId)

        For lintIndex = 0 To lduDepartments.Count - 1
            If _accessibleDepartments.Count = 0 OrElse _accessibleDepartments.Contains(lduDepartments(lintIndex)) Then
                Return True
            End If
        Next

        Return False
    End Function

    'Returns the highest availability index among the selected rows and the position of that row.
    Private Function FindSelectedIndex(ByRef aintListIndex As Integer) As Integer
        ' With no selection this returns -1 and leaves aintListIndex unchanged; on a tie the first
        ' row with the highest index wins because the comparison is strict.
        Dim lintHighest As Integer
        Dim lintIndex As Integer
        Dim lintAvailabilityIndex As Integer

        lintHighest = -1
        For lintIndex = 0 To _lvwAvailability.SelectedItems.Count - 1
            ' Only the entry index is compared; the staff-item index in the tag plays no part.
            lintAvailabilityIndex = CType(_lvwAvailability.SelectedItems(lintIndex).Tag, clsTag).AvailabilityIndex
            If lintAvailabilityIndex > lintHighest Then
                lintHighest = lintAvailabilityIndex
                aintListIndex = lintIndex
            End If
        Next

        Return lintHighest
    End Function

    Private Sub ReloadAvailability(ByVal aobjState As Object)
        ' The list is rebuilt before FilterSportalGrid runs; the state argument is not used.
        PopulateAvailabilityList()
        FilterSportalGrid()
    End Sub

#End Region

    ''' <summary>
    ''' Set once the form has closed, so a call from the FormClosed handler only tidies up.
    ''' </summary>
    Private _formHasClosed As Boolean

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        ' Set before the base call because MyBase.OnFormClosed raises FormClosed, so handlers that
        ' reach ExitForm already see the form as closed and skip Close.
        _formHasClosed = True
        MyBase.OnFormClosed(e)
    End Sub

    ''' <summary>
    ''' Leaves the form: the availability calendar opened from it goes too, and the form closes
    ''' unless it is already closing.
    ''' </summary>
    Private Sub ExitForm()
        ' CloseCalendar runs on every call, including the one made after the form has closed.
        CloseCalendar(Me, Nothing)
        If Not _formHasClosed AndAlso Not Me.IsDisposed Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Brings the list's order and buttons up to date after it has been filled: rows are added
    ''' unsorted, so the chosen order (entry order, or start date as the reverse option says) is
    ''' applied again, and Edit/Delete follow the selection.
    ''' </summary>
    Private Sub UpdateControls()
        If chkEntryOrder.Checked Then
            ApplyListSorting(Me, EventArgs.Empty)
        Else
            SortAvailabilityList()
        End If
        ' Runs the selection handler directly so Edit and Delete reflect the selection left after
        ' the list was cleared and refilled.
        HandleSelectionChanged(Me, EventArgs.Empty)
    End Sub
End Class
End Namespace
