' A budget control that takes on the rebrand colours, draws a rounded magenta border on its main
' panel and manages which departments the budget shows. Initialise runs the base setup, loads the
' submitted or timesheet data, refreshes, and then fills the department combo. Choices made in the
' combo are collected in msDepartmentFilter. SaveDepartments sorts that list, stores it in the
' local options and passes it to SetDepartmentFilter. The MultiDepts global setting decides
' whether the combo works as a checkbox list or as a single choice with an extra "All Departments"
' entry.
Namespace WelroDex
Public Class uctNewLookBudget
    Inherits uctBudget

    ''' <summary>
    ''' Restyles the control and its three panels in the rebrand palette, then restyles the grid to
    ''' match.
    ''' </summary>
    Public Sub UpdateBrandTheme()
        Me.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        Me.pnlTop.BackColor = NewLook.Colours.modNewLookColours.REBRAND_MAGENTA
        Me.pnlBelowTop.BackColor = NewLook.Colours.modNewLookColours.REBRAND_MAGENTA
        Me.pnlMain.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        NewLookSetGridStyle()
    End Sub

    Private Sub pnlMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlMain.Paint
        ' The border is redrawn on every paint so it survives invalidation; 16 is the corner
        ' radius, which must match the region set on resize.
        Call DrawRoundedRectangle(Me.pnlMain, e.Graphics, NewLook.Colours.modNewLookColours.REBRAND_MAGENTA, 16)
    End Sub

    Private Sub pnlMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMain.Resize
        ' The region is reshaped to the new size first, then the border is drawn with a
        ' short-lived Graphics from the panel handle, which Using disposes.
        Using g As Graphics = Graphics.FromHwnd(Me.pnlMain.Handle)
            Call SetRoundedRegion(Me.pnlMain, 16)
            Call DrawRoundedRectangle(Me.pnlMain, g, NewLook.Colours.modNewLookColours.REBRAND_MAGENTA, 16)
        End Using
    End Sub

    Sub Initialise(ByRef Roster As clRoster, ByRef RosterAPIv1_0 As SolriNia.Core.Roster, ByRef RosterAPIv2_0 As ObsaTo.Core.Roster, ByVal DepartmentFilter As List(Of String))

        Call ExtInitialise(Roster, RosterAPIv1_0, RosterAPIv2_0, 0, 0)
        ' Checkbox mode is fixed before PopulateDepartments adds any items.
        Me.cboDepartments.CheckBoxes = _comodFiles.GlobalSettings.Roster.MultiDepts
        ' This is the caller's starting filter; later selection and check events replace or edit
        ' it.
        Me.msDepartmentFilter = DepartmentFilter

        Dim TimesheetAPI As ObsaTo.Core.Timesheet = Nothing
        Dim bolIsTimesheet As Boolean = False
        ' Fills either mSubmitted or TimesheetAPI, and bolIsTimesheet reports which one was read.
        Call _comodSerialise.ReadSubmittedOrTimesheet(Me.ParentForm, Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate, TimesheetAPI, mSubmitted, False, True, bolIsTimesheet, False)
        If bolIsTimesheet Then
            ' Timesheet data is converted into the submitted form, so the rest of the control only
            ' reads mSubmitted.
            Me.mSubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(App.RosterHelpers.RosterDate, TimesheetAPI, False, Nothing)
        End If
        Call RefreshMe(True)
        Call PopulateDepartments()
    End Sub

    Private Sub PopulateDepartments()

        'Populate combo box
        Dim i As Int32
        Dim DeptName As String

        Me.cboDepartments.Items.Clear()

        ' Holds exactly the department names offered in the combo, in the same order.
        AllDepartments = New List(Of String)
        For i = 0 To _comodFiles.GarviDex.Departments.Count - 1
            DeptName = _comodFiles.GarviDex.Departments(i).Name

            ' Under restrictions, a department is listed if the user is a system engineer, has an
            ' empty accessible list, has access to that department, or is not on the main site.
            If _comodFiles.Access.RestrictDepartments Then
                If _comodFiles.Access.IsSystemEngineer OrElse
                    _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse
                    _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(DeptName) OrElse
                    App.RosterHelpers.DefaultSiteName <> _comodFiles.Access.MainSiteName Then
                    ' The item starts checked when it was part of the last saved selection.
                    Me.cboDepartments.AddItem(DeptName, _comodFiles.LocOpts.Roster.LastSelectedDepartments.Contains(DeptName))
                    AllDepartments.Add(DeptName)
                End If
            Else
                Me.cboDepartments.AddItem(DeptName, _comodFiles.LocOpts.Roster.LastSelectedDepartments.Contains(DeptName))
                AllDepartments.Add(DeptName)
            End If
        Next i

        ' Only single-choice mode gets the "All Departments" entry, and it goes at index 0.
        If Me.cboDepartments.Items.Count > 0 AndAlso Not _comodFiles.GlobalSettings.Roster.MultiDepts Then
            Me.cboDepartments.InsertItem(0, "All Departments", True)
        End If

        'Pre-select the previously selected department.
        If Me.cboDepartments.Items.Count > 0 Then
            If Not _comodFiles.GlobalSettings.Roster.MultiDepts Then
                ' Exactly one saved department is reselected by name; zero or several saved fall
                ' back to index 0, which is "All Departments".
                If _comodFiles.LocOpts.Roster.LastSelectedDepartments.Count = 1 Then
                    Me.cboDepartments.SelectedItem = _comodFiles.LocOpts.Roster.LastSelectedDepartments(0)
                Else
                    Me.cboDepartments.SelectedIndex = 0
                End If
            End If
            If _comodFiles.LocOpts.Roster.LastSelectedDepartments IsNot Nothing Then
                ' The saved selection is applied only when something was stored or the
                ' all-departments flag is set.
                If _comodFiles.LocOpts.Roster.LastSelectedDepartments.Count > 0 OrElse _comodFiles.LocOpts.Roster.AllDepartmentsSelected Then
                    Call ApplyDepartmentSelection()
                End If
            End If
        Else
            ' With no department to offer, the combo is hidden rather than shown empty.
            Me.cboDepartments.Visible = False
        End If
    End Sub

    Private Sub ApplyDepartmentSelection()
        Dim i As Int32
        Dim intChecked As Int32

        ' "All Departments" leaves the filter empty when every department is accessible; otherwise
        ' it becomes the user's accessible departments with duplicates removed.
        If cboDepartments.SelectedItem = "All Departments" Then
            msDepartmentFilter = New List(Of String)
            If _comodFiles.Access.AllDepartmentsAccessible() Then
                Exit Sub
            End If
            If App.RosterHelpers.HasAccessibleDepartment() Then
                For i = 0 To _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count - 1
                    If Not msDepartmentFilter.Contains(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(i)) Then
                        msDepartmentFilter.Add(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(i))
                    End If
                Next i
            End If
        ElseIf _comodFiles.GlobalSettings.Roster.MultiDepts Then
            ' In checkbox mode the filter is rebuilt from scratch out of the checked items.
            msDepartmentFilter.Clear()
            For intChecked = 0 To cboDepartments.CheckedItems.Count - 1
                msDepartmentFilter.Add(cboDepartments.CheckedItems(intChecked))
            Next intChecked
        Else
            If cboDepartments.SelectedItem IsNot Nothing Then
                ' In single-choice mode only the first entry of the existing filter is replaced
                ' with the chosen name.
                msDepartmentFilter(0) = CStr(cboDepartments.SelectedItem)
            End If
        End If

    End Sub

    Private Sub cboDepartments_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles cboDepartments.ItemCheck

        Dim intCurrentIndex As Int32
        Dim i As Int32
        Dim intCheckedCol As Int32

        If (msDepartmentFilter Is Nothing) Then
            msDepartmentFilter = New List(Of String)
        End If

        If cboDepartments.CheckedItems.Count = 0 Then
            msDepartmentFilter.Clear()
        End If

        ' An index of -1 refers to no single item, so the whole filter is rebuilt from the checked
        ' items.
        If e.Index = -1 Then
            msDepartmentFilter = New List(Of String)
            For intCheckedCol = 0 To cboDepartments.CheckedItems.Count - 1
                msDepartmentFilter.Add(cboDepartments.CheckedItems(intCheckedCol))
            Next
        Else
            If e.NewValue = CheckState.Checked Then
                ' Contains keeps a department from being added twice.
                If Not msDepartmentFilter.Contains(CStr(cboDepartments.Items(e.Index))) Then
                    msDepartmentFilter.Add(CStr(cboDepartments.Items(e.Index)))
                End If
            Else
                ' The loop runs backwards so that RemoveAt does not shift entries it has yet to
                ' visit. Example: unchecking A in [A, B, A] removes index 2, keeps B and removes
                ' index 0, giving [B].
                intCurrentIndex = msDepartmentFilter.Count - 1
                While intCurrentIndex >= 0
                    If cboDepartments.Items(e.Index) = msDepartmentFilter(intCurrentIndex) Then
                        msDepartmentFilter.RemoveAt(intCurrentIndex)
                    End If
                    intCurrentIndex = intCurrentIndex - 1
                End While
            End If

            If msDepartmentFilter.Count = 0 Then
                ' When nothing is left and access is restricted, the filter falls back to all of
                ' the user's accessible departments.
                If Not _comodFiles.Access.AllDepartmentsAccessible() AndAlso App.RosterHelpers.HasAccessibleDepartment() Then
                    For i = 0 To _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count - 1
                        If Not msDepartmentFilter.Contains(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(i)) Then
                            msDepartmentFilter.Add(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(i))
                        End If
                    Next i
                End If
            End If
        End If

        ' Every check change is saved and applied at once.
        Call SaveDepartments()

    End Sub

    Private Sub SaveDepartments()
        Dim i As Int32


        ' Sorts into combo order so the stored list does not depend on click order; a name missing
        ' from the combo has IndexOf -1 and sorts first.
        msDepartmentFilter.Sort(Function(x As String, y As String) _
                Me.cboDepartments.Items.IndexOf(x).CompareTo(Me.cboDepartments.Items.IndexOf(y)))

        ' Local options are re-read before the change so the write below keeps the other stored
        ' settings current.
        _comodSerialise.ReadLocOpts(Me.ParentForm, "", "")


        ' For example, 5 chosen out of 5 departments counts as all selected.
        _comodFiles.LocOpts.Roster.AllDepartmentsSelected =
            msDepartmentFilter.Count = _comodFiles.GarviDex.Departments.Count
        If _comodFiles.LocOpts.Roster.AllDepartmentsSelected OrElse msDepartmentFilter.Count = 0 Then
            _comodFiles.LocOpts.Roster.LastSelectedDepartments = New List(Of String)
            ' On the main site, a restricted user's "all or nothing" is stored as their accessible
            ' departments, and these are also added to the live filter.
            If Not _comodFiles.Access.AllDepartmentsAccessible() AndAlso App.RosterHelpers.DefaultSiteName = _comodFiles.Access.MainSiteName Then
                For i = 0 To _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count - 1
                    If Not _comodFiles.LocOpts.Roster.LastSelectedDepartments.Contains(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(i)) Then
                        _comodFiles.LocOpts.Roster.LastSelectedDepartments.Add(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(i))
                    End If
                    If Not msDepartmentFilter.Contains(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(i)) Then
                        msDepartmentFilter.Add(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(i))
                    End If
                Next
            End If
        Else
            ' The same list object is stored, so later edits to msDepartmentFilter also change the
            ' saved options object.
            _comodFiles.LocOpts.Roster.LastSelectedDepartments = Me.msDepartmentFilter
        End If
        _comodSerialise.WriteLocOpts(Me.ParentForm)
        ' Pushes the final filter into the base budget view.
        Call SetDepartmentFilter(msDepartmentFilter, False)

    End Sub

    Private Sub cboDepartments_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDepartments.SelectedIndexChanged
        If Not _comodFiles.GlobalSettings.Roster.MultiDepts Then
            ' Applies only in single-choice mode; choosing "All Departments" leaves the filter
            ' empty before saving.
            Me.msDepartmentFilter = New List(Of String)
            If Not (Me.cboDepartments.SelectedItem = "All Departments") Then
                Me.msDepartmentFilter.Add(CStr(Me.cboDepartments.SelectedItem))
            End If
            Call SaveDepartments()
        End If
    End Sub

    Private Sub nbtPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nbtPrint.Click
        ' Printing goes through the base send routine with False.
        Me.ExtSend(False)

    End Sub

    Protected Overrides Sub ShowAlert(ByVal bolShow As Boolean)
        ' Shows or hides the alert label according to the flag.
        If bolShow Then
            Me.nlbAlert.Visible = True
        Else
            Me.nlbAlert.Visible = False
        End If
    End Sub

End Class
End Namespace
