' Shows a staff selection dialog in the new-look style for one timesheet split row. The
' constructor swaps in new-look controls, passes all the roster and costing context to Initialise,
' and fills a checkable pay group combo. Both the combo's ItemCheck handler and the employee text
' box call DoPayGroupFiltering with the trimmed, upper-cased search text. PayGroupFilter holds the
' pay group names currently chosen in the combo.
Namespace WelroDex
Public Class frmNewLookStaffSelect_API

    Public Sub New(ParentForm As WelroDex.frmStaffSelect_API.iParent, ByVal DeselectString As String, ByVal ShowSurnameLast As Boolean, DepartmentFilter As List(Of String), StaffCode As String, _
                      SplitDepartments As List(Of String), SplitRoles As List(Of String), _
                      NewCurrentDay As DateTime, DayIndex As Integer, CostingTimesheet As ObsaTo.Core.Timesheet, _
                      ThisLineRoster As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Timesheet.Split), Roster As ObsaTo.Core.Roster, _
                      isLastRow As Boolean, Qualifications As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()
        AppSettings.ControlHelpers.ApplyRoundedCorners(Me)
        ' This runs before Initialise, so nlvMain already has the designer list view's settings.
        AppSettings.ControlHelpers.CopyListViewSettings(Me.lvwStaff, nlvMain, True)
        AppSettings.ControlHelpers.ReplaceControl(chkSelectAll, ncbSelectAll)

        AppSettings.ControlHelpers.ReplaceControl(btnCalcCosts, Me.nbtCalcCosts)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtOK)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)

        Initialise(ParentForm, DeselectString, ShowSurnameLast, DepartmentFilter, StaffCode, SplitDepartments, SplitRoles, NewCurrentDay, DayIndex, CostingTimesheet, ThisLineRoster, Roster, isLastRow, Qualifications)

        nlvMain.OverrideNewLookColor = True

        ' Only the pay groups in effect at the current time are offered, and their names go into
        ' the combo in list order.
        Dim PayGroups As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(Now)
        For i As Integer = 0 To PayGroups.Groups.Count - 1

            ncoFilter.Items.Add(PayGroups.Groups(i).Name)

        Next

        ' The select-all panel is shown only when the dialog is opened for the last row.
        pnlSelectAll.Visible = isLastRow

    End Sub

    'Rebuild the PayGroupFilter from the checked items of the pay group combo and refilter the list.
    Private Sub ncoFilter_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ncoFilter.ItemCheck

        If e.Index = -1 Then 'Check All was changed - apply it to all Items in the combo

            ' The handler is detached while every item is set, so the SetItemChecked calls below
            ' do not re-enter this method.
            RemoveHandler ncoFilter.ItemCheck, AddressOf Me.ncoFilter_ItemCheck

            ' The loop starts at 1, so the item at index 0 is left unchanged.
            For i As Integer = 1 To ncoFilter.Items.Count - 1
                ncoFilter.SetItemChecked(i, CBool(e.NewValue))
            Next

            AddHandler ncoFilter.ItemCheck, AddressOf Me.ncoFilter_ItemCheck

            ' When check-all is cleared, the filter stays empty; when it is set, the filter is
            ' refilled from the items the combo now reports as checked.
            PayGroupFilter.Clear() 'Remove all items in the currently checked List.

            If e.NewValue = CheckState.Checked Then

                For Counter As Integer = 0 To ncoFilter.CheckedItems.Count - 1
                    If PayGroupFilter.Contains(ncoFilter.CheckedItems(Counter)) = False Then
                        PayGroupFilter.Add(ncoFilter.CheckedItems(Counter))
                    End If
                Next

            End If

            DoPayGroupFiltering(ntbFilterEmployee.Text.Trim.ToUpper)
            Exit Sub

        End If

        ' For a single item, the filter is rebuilt from scratch from the checked items, so groups
        ' that are no longer checked drop out.
        PayGroupFilter.Clear()

        For Counter As Integer = 0 To ncoFilter.CheckedItems.Count - 1
            If PayGroupFilter.Contains(ncoFilter.CheckedItems(Counter)) = False Then
                PayGroupFilter.Add(ncoFilter.CheckedItems(Counter))
            End If
        Next

        ' The item being checked is added explicitly, and the Contains test keeps it from being
        ' added twice if CheckedItems already held it; index 0 is never added here.
        If e.Index <> 0 AndAlso e.NewValue = CheckState.Checked Then 'Checks selected on CurrentItem

            If PayGroupFilter.Contains(CStr(ncoFilter.Items(e.Index))) = False Then 'If it was unselected add it to the List of Selected Items

                PayGroupFilter.Add(CStr(ncoFilter.Items(e.Index)))

            End If

        End If

        DoPayGroupFiltering(ntbFilterEmployee.Text.Trim.ToUpper)

    End Sub

    Private Sub ntbFilterEmployee_TextChanged(sender As Object, e As EventArgs) Handles ntbFilterEmployee.TextChanged

        ' Every text change refilters the list using the current pay group selection.
        DoPayGroupFiltering(ntbFilterEmployee.Text.Trim.ToUpper)

    End Sub
End Class
End Namespace
