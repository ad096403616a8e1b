' Provides the logic behind a staff-picker form. It checks staff codes against department and
' allowance lists, and turns the checked or highlighted list rows into return values
' (RetStaffCodes or RetStaffCode, plus RetDepartment) before closing. It also re-sorts the list
' when a column is clicked and fills a budget column with each listed staff member's loaded wage
' for the roster day. The OK button and list-change handlers both go through CollectSelectedStaff.
' UpdateBudgetColumn relies on StaffTimesheet, DayIndex, ThisLineRoster and the award batches
' being set first, and it writes shifts into StaffTimesheet as it runs.
Imports ObsaTo.Core
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0
Imports WelroDex.TimesheetUtilsv2_0._Day.modAPIDay
Imports WelroDex.TimesheetUtilsv2_0._Shift.modAPIShift

Namespace WelroDex
  Partial Public Class frmStaffSelect_API
    Inherits Form

    ''' <summary>
    ''' Returns False at the first code in AvailableStaffCodes for which InDepartment fails. An
    ''' empty list gives True.
    ''' </summary>
    Private Function IsStaffInDepartments(ByVal xstrStaffCode As String) As Boolean
      Dim intIndex As Integer

      For intIndex = 0 To AvailableStaffCodes.Count - 1
        If Not InDepartment(xstrStaffCode, AvailableStaffCodes(intIndex)) Then
          IsStaffInDepartments = False
          Exit Function
        End If
      Next

      IsStaffInDepartments = True
    End Function

    ''' <summary>
    ''' Keeps True when the staff code is not in CurrentStaff, when RosteredStaffCodes is empty, or
    ''' when any rostered code is missing from SiteSettings.Allowances. It reaches False only when
    ''' every rostered code is found there.
    ''' </summary>
    Private Function HasValidAllowances(ByVal xstrStaffCode As String) As Boolean
      Dim intIndex As Integer

      HasValidAllowances = True

      If App.RosterHelpers.CurrentStaff.IndexOf(xstrStaffCode, True) = -1 Then Exit Function

      If RosteredStaffCodes.Count = 0 Then
        Exit Function
      End If

      For intIndex = 0 To RosteredStaffCodes.Count - 1

        If SiteSettings.Allowances.IndexOf(RosteredStaffCodes(intIndex)) = -1 Then
          Exit Function
        End If

      Next

      HasValidAllowances = False

    End Function

    Private Sub OnOkClick(ByVal xsender As Object, ByVal xeventArgs As System.EventArgs)
      CollectSelectedStaff()
    End Sub

    Private Sub OnStaffListChanged(ByVal xsender As Object, ByVal xeventArgs As System.EventArgs)
      ' Skips changes that leave nothing selected, so clearing the selection does not close the
      ' form.
      If lvwStaff.SelectedItems.Count > 0 Then
        CollectSelectedStaff()
      End If
    End Sub

    Private Sub CollectSelectedStaff()

      Dim strDepartment As String
      Dim intIndex As Integer
      Dim strStaff As String

      Dim objItem As Object

      ' Warns only when both the selected and checked counts are zero, and the form stays open.
      If lvwStaff.SelectedItems.Count = 0 Then
        If lvwStaff.CheckedItems.Count = 0 Then
          MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Nothing selected to add to roster.", MsgBoxStyle.Exclamation, Nothing)
          Exit Sub
        End If
      End If

      ' Checked rows take priority over the highlighted row; the highlighted row is used only when
      ' nothing is checked.
      If lvwStaff.CheckedItems.Count > 0 Then

        For Each objItem In lvwStaff.CheckedItems

          ' The property read by name comes from the string table and is compared with
          ' DeselectText to spot the placeholder row that stands for no staff.
          If CallByName(objItem, CStr(StringTable.StringTable.GetMessageText(27414)), CallType.Get) = DeselectText Then
            strDepartment = ""
            ' Falls back to the first department's name, or an empty string when there are no
            ' departments.
            If GarviDex.Departments.Count > 0 Then
              strDepartment = GarviDex.Departments(0).Name
            End If

            RetStaffCodes.Add("")
            RetDepartment = strDepartment

          Else
            strStaff = CType(objItem, ListViewItem).Tag.ToString

            intIndex = App.RosterHelpers.CurrentStaff.IndexOf(strStaff, True)

            If intIndex = -1 Then
              MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetListItemByIndex(806674) & CallByName(objItem, CStr(GetListItemByIndex(32438)), CallType.Get)), MsgBoxStyle.OkOnly, Nothing)
              ' Stops at the first unknown code. Codes already added stay in RetStaffCodes, and
              ' execution still reaches Cancelled = False and Close.
              Exit For
            End If

            RetStaffCodes.Add(strStaff)

            ' RetDepartment is overwritten for each checked row, so the last checked row decides
            ' it.
            RetDepartment = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(intIndex).Code)
          End If

        Next

      Else
        If lvwStaff.SelectedItems(0).Text = DeselectText Then
          strDepartment = ""
          If GarviDex.Departments.Count > 0 Then
            strDepartment = GarviDex.Departments(0).Name
          End If

          ' The single-row path fills RetStaffCode rather than adding to RetStaffCodes.
          RetStaffCode = ""
          RetDepartment = strDepartment

        Else
          intIndex = App.RosterHelpers.CurrentStaff.IndexOf(CStr(lvwStaff.SelectedItems(0).Tag), True)

          If intIndex = -1 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetListItemByIndex(806674) & lvwStaff.SelectedItems(0).Text), MsgBoxStyle.OkOnly, Nothing)
            ' This path closes the form without setting Cancelled to False.
            Close()
            Exit Sub
          End If

          RetStaffCode = CStr(lvwStaff.SelectedItems(0).Tag)

          RetDepartment = CStr(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(intIndex).Code))
        End If
      End If

      Cancelled = False

      Close()

    End Sub

    Private Sub OnColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwStaff.ColumnClick

      ' Assigning a new comparer makes the ListView re-sort by the clicked column. DeselectText is
      ' passed in along with the column.
      lvwStaff.ListViewItemSorter = New ColumnComparer(e.Column, DeselectText)

    End Sub

    Private Sub UpdateBudgetColumn()
      Dim intDayOffset As Integer
      Dim dtmDate As Date
      Dim intIndex As Integer
      Dim intDay As Integer
      Dim intShift As Integer
      Dim intPayGroupShift As Integer

      Dim strStaff As String

      Dim ts As Timesheet.Shift
      Dim shift As Timesheet.Shift

      Dim cca As CustomisedAward

      Dim intListViewIndex As Integer
      Dim intLastIndex As Integer

      Dim curWage As Single
      Dim curShiftWage As Single
      Dim curBudgetedWage As Single

      Dim span As TimeSpan

      ' The column stays untouched when there is no timesheet or the user lacks financial
      ' permission.
      If StaffTimesheet Is Nothing Then Exit Sub

      If Not Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then Exit Sub

      ' The day offset is counted from the configured starting weekday and added to RosterDate to
      ' get the costed date.
      intDayOffset = ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, DayIndex)

      dtmDate = App.RosterHelpers.RosterDate.AddDays(intDayOffset)

      curWage = 0

      cca = UseCustomisedAwardFromTimesheetOrServer(StaffTimesheet, CustomisedAwardBatches.Items("").CustomisedAward)

      ' The baseline wage comes from the pay group's own shift on that date. It stays 0 when there
      ' is no pay group code or no such shift.
      If PayGroupCode <> "" Then
        Dim payGroupInterpreter As New Interpreter(StaffTimesheet)
        Dim payGroupRow As CollatedTimesheetRow = GetCollatedTimesheetRow(StaffTimesheet, PayGroupCode)

        payGroupInterpreter.AllocatePaidShiftsToPayMinutesForRow(Me, Cloud.Session.modSession.Username, StaffAPI, payGroupRow, App.RosterHelpers.RosterDate, True,
            Nothing, CurrentRoster, Nothing, Not GarviDex.FortnightlyTimesheet, cca,
            False, False)

        intPayGroupShift = IndexOfShift(StaffTimesheet.Days(dtmDate), PayGroupCode)

        If intPayGroupShift <> -1 Then
          curWage = TotalWage(StaffTimesheet.Days(dtmDate).Shifts(intPayGroupShift), DepartmentFilter, StaffTimesheet.PayGroups.Columns, cca, True)
        End If
      End If

      ' Applies the budget loading. For example, a baseline of 100 with a 10 percent loading
      ' becomes 110.
      curWage += curWage * (GlobalSettings.Roster.PercentageBudgetLoading / 100)

      intLastIndex = lvwStaff.Items.Count - 1

      For intListViewIndex = 0 To intLastIndex

        strStaff = CStr(lvwStaff.Items(intListViewIndex).Tag)

        If strStaff = PayGroupCode Then GoTo NextStaff

        intIndex = App.RosterHelpers.CurrentStaff.IndexOf(strStaff, False)

        If intIndex = -1 Then GoTo NextStaff

        ' Rows are skipped when CanViewStaffEntry returns True.
        If RosterRules2.StaffRosterHelpers.CanViewStaffEntry(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(intIndex), False, False) Then GoTo NextStaff

        If Not Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
          If RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(App.RosterHelpers.CurrentStaff(intIndex)) Then GoTo NextStaff
        End If

        intDay = IndexOfShift(StaffTimesheet.Days(dtmDate), strStaff)

        ts = New Timesheet.Shift()

        ' Reuses the staff member's shift for the day. Otherwise a new shift carrying the staff
        ' code is added, so allocation has something to cost.
        If intDay <> -1 Then
          ts = StaffTimesheet.Days(dtmDate).Shifts(intDay)
        Else
          ts.StaffCode = App.RosterHelpers.CurrentStaff(intIndex).Code
          StaffTimesheet.Days(dtmDate).Shifts.Add(ts)
        End If

        ' The shift's splits are replaced from ThisLineRoster, so each row is costed on that
        ' line's hours. These changes remain in StaffTimesheet.
        ts.Splits = Clone(Of APIIDList(Of Timesheet.Split))(ThisLineRoster)

        Dim interpreter As New Interpreter(StaffTimesheet)
        Dim row As CollatedTimesheetRow = GetCollatedTimesheetRow(StaffTimesheet, strStaff)

        interpreter.AllocatePaidShiftsToPayMinutesForRow(Me, Cloud.Session.modSession.Username, StaffAPI, row, App.RosterHelpers.RosterDate, True,
            Nothing, CurrentRoster, Nothing, Not GarviDex.FortnightlyTimesheet, cca,
            False, False)

        ' Looks up the shift again after allocation rather than reusing ts.
        intShift = IndexOfShift(StaffTimesheet.Days(dtmDate), strStaff)

        If intShift = -1 Then GoTo NextStaff

        shift = StaffTimesheet.Days(dtmDate).Shifts(intShift)

        If shift.Splits.Count > 0 Then
          span = shift.Splits(0).EndTime - shift.Splits(0).StartTime

          ' A zero or negative first-split duration leaves the cell text as it was.
          If span.TotalMinutes > 0 Then
            curShiftWage = TotalWage(StaffTimesheet.Days(dtmDate).Shifts(intShift), DepartmentFilter, StaffTimesheet.PayGroups.Columns, cca, True)
            ' For example, a shift wage of 200 with a 10 percent loading gives 220; minus a
            ' baseline of 110, that is 110, shown as "*110.00". A negative result shows with a
            ' minus sign and no star, and zero clears the cell.
            curBudgetedWage = curShiftWage + curShiftWage * (GlobalSettings.Roster.PercentageBudgetLoading / 100) - curWage

            If curBudgetedWage <> 0 Then
              lvwStaff.Items(intListViewIndex).SubItems(3).Text = If(curBudgetedWage > 0, "*", "") & Format(curBudgetedWage, "#,##0.00")
            Else
              lvwStaff.Items(intListViewIndex).SubItems(3).Text = ""
            End If
          End If
        End If

        shift = Nothing

NextStaff:
      Next

    End Sub

    Private Sub OnFormClosed(ByVal xsender As Object, ByVal xeventArgs As System.EventArgs)
      Dim frm As Form

      ' Skinning and fitting to screen run only when the form is no longer visible.
      If Not (Me.Visible) Then
        frm = Me

        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
      End If
    End Sub
  End Class

End Namespace
