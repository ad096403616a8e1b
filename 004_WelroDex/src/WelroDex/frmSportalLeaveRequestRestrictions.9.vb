' Tracks edits on the leave request restrictions form. Each change handler tells SetInfoChanged
' which area changed, such as email address, max counts or visibility. The department email and
' limit panels are enabled from their group checks. SetRestrictcountPanels shows or collapses the
' restriction panels based on _comodFiles.Depts and the per-day limit. Two approval-actions
' routines work on grid rows: one writes the weekend action into rows matching the selected pay
' group, the other hides or shows rows based on a checkbox.
Imports C1.Win.C1FlexGrid
Imports SportalDTO

Imports WelroDex

Imports BridaToDTOs_1_0


Namespace WelroDex
Partial Public Class frmSportalLeaveRequestRestrictions
    Inherits System.Windows.Forms.Form


    Private Sub OnEmailAddressChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetInfoChanged(eWhatAcctivity.LeaveEmailAddress, True)

    End Sub

    ''' <summary>
    ''' Panel layout is recomputed before the change is flagged, so visibility reflects the
    ''' refreshed counts.
    ''' </summary>
    Private Sub OnMaxCountsRefreshed(sender As Object, e As System.EventArgs)
        SetRestrictcountPanels()
        SetInfoChanged(eWhatAcctivity.LeaveMaxCounts, True)
    End Sub

    Private Sub OnMaxCountsGroupToggled(sender As Object, e As System.EventArgs)
        ' The control panel's enabled state follows whatever the department limits group check
        ' returns.
        CType(FetchControlPanel(Me), Control).Enabled = CType(GetChkUseDeptLimits(Me), uctGroupCheck)(False)
        SetInfoChanged(eWhatAcctivity.LeaveMaxCounts, True)
    End Sub

    Private Sub OnExclusionsRowColChanged(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdCapExclusions.AfterEdit
        SetInfoChanged(eWhatAcctivity.LeaveVisibility, True)
        ' Column widths are refitted after every edit because the edited text may be wider than
        ' before.
        RetroRoster.AutoSizeGridColumns(grdCapExclusions)
    End Sub


    Private Sub OnEmailNotificationValidateEdit(sender As Object, e As C1.Win.C1FlexGrid.ValidateEditEventArgs)
        FindColumnIndex(GetGridCols(grdEmailNotifications), ResolveIndexedObject(44968))
    End Sub

    Private Sub NormalizeEmailNotificationRows(sender As System.Object, e As System.EventArgs)
        ' Editing starts only when the grid has a row beyond row 0, the looked-up column exists
        ' past index 0, and the current column lies to the right of it.
        If GetGridRowCount(CType(FetchEmailNotificationsGrid(Me), C1FlexGridBase).Rows) > 1 Then
            If FindColumnIndex(GetGridCols(FetchEmailNotificationsGrid(Me)), ResolveIndexedObject(44968)) > 0 Then
                If GetGridCurrentColumn(grdEmailNotifications) > CType(FetchEmailNotificationsGrid(Me), C1FlexGridBase).Cols.IndexOf(StringResources2.StringTable.GetMessageText(44968)) Then
                    StartGridEditing(FetchEmailNotificationsGrid(Me))
                End If
            End If
        End If
    End Sub

    Public Sub SetRestrictcountPanels()

        With Me
            Select Case True
                ' Select Case True runs the first true case, so when Depts is Nothing no panel is
                ' changed.
                Case Not _comodFiles.Depts Is Nothing
                    SetControlEnabled(pnlDeptEmailControls, CType(GetChkUseDeptEmails(Me), uctGroupCheck)(False))
                    SetControlEnabled(pnlDeptLimitsControlPanel, CType(GetChkUseDeptLimits(Me), uctGroupCheck)(False))
                    ' iDept is 0 when the limit-per-day check is off, so only an active per-day
                    ' limit keeps the panels visible.
                    Dim iDept As Integer = GetLimitPerDayCount()
                    If Not _comodFiles.Depts.Use Then
                        SetPanel1Collapsed(FetchRestrictCountPanels(Me), True)
                    End If
                    ' Example: with Use False and iDept 5, the first pane is collapsed but the
                    ' container stays visible. With Use False and iDept 0, the whole container is
                    ' hidden.
                    CType(FetchRestrictCountPanels(Me), Control).Visible = _comodFiles.Depts.Use Or iDept <> 0
                    SetControlVisible(FetchDeptEmailsWrapper(Me), _comodFiles.Depts.Use)
                Case Else

            End Select
        End With
    End Sub

    Private Sub OnEmailAddressToggled(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetControlEnabled(pnlDeptEmailControls, CType(GetChkUseDeptEmails(Me), uctGroupCheck)(False))

        SetInfoChanged(eWhatAcctivity.LeaveEmailAddress, True)
    End Sub


    Private Sub NormalizeDeptLimitRows(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Same guard as NormalizeEmailNotificationRows, applied to the department limits grid.
        If GetGridRowCount(CType(grdDeptLimits, C1FlexGridBase).Rows) > 1 Then
            If FindColumnIndex(GetGridCols(FetchDeptLimitsGrid(Me)), ResolveIndexedObject(44968)) > 0 Then
                If GetGridCurrentColumn(FetchDeptLimitsGrid(Me)) > CType(GetGridCols(FetchDeptLimitsGrid(Me)), ColumnCollection).IndexOf(StringResources2.StringTable.GetMessageText(44968)) Then
                    StartGridEditing(grdDeptLimits)
                End If
            End If
        End If
    End Sub


    Private Function GetLimitPerDayCount() As Integer
        ' Exit Function returns the Integer default of 0, so a disabled per-day limit reads as
        ' zero.
        If Not chkLimitPerDay(False) Then Exit Function
        ' CInt rounds any fractional value to the nearest integer, with halves going to the even
        ' neighbour.
        Return CInt(GetNumericValue(GetUpdMaxPerDay(Me)))
    End Function


    Private Sub GuardExclusionsColumnSelect(sender As Object, e As RowColEventArgs)
        ' Selecting any column at or left of the looked-up column is cancelled, which keeps the
        ' leading columns uneditable. Selecting any other column flags a visibility change.
        If e.Col <= FindColumnIndex(CType(FetchApprovalActionsGrid(Me), C1FlexGridBase).Cols, StringResources2.StringTable.GetMessageText(87932)) Then
            e.Cancel = True
        Else
            SetInfoChanged(eWhatAcctivity.LeaveVisibility, True)
        End If
    End Sub

    Private Sub OnEmailAddressTextChanged(sender As Object, e As System.EventArgs)
        SetInfoChanged(eWhatAcctivity.LeaveEmailAddress, True)
    End Sub

    Private Sub OnEmailAddressLeave(sender As Object, e As System.EventArgs)
        SetInfoChanged(eWhatAcctivity.LeaveEmailAddress, True)
    End Sub

    Private Sub PopulateApprovalActionsGrid(sender As Object, e As System.EventArgs)
        Dim iCol As Integer = -1
        Dim sPayGroup As String = CStr(CType(GetCmbPayGroup(Me), ComboBox).SelectedItem)

        ' The weekend button writes into a different column than every other sender of this
        ' handler.
        If sender IsNot btnSetWeekend Then
            iCol = GetColumnIndex(GetColumnByName(GetGridCols(FetchApprovalActionsGrid(Me)), ResolveIndexedObject(799826)))
        Else
            iCol = GetColumnIndex(CType(GetGridCols(FetchApprovalActionsGrid(Me)), ColumnCollection)(CStr(ResolveIndexedObject(799772))))
        End If

        ' The loop starts at row 1, so row 0 is never written.
        Dim LastRow As Integer = GetGridRowCount(CType(grdApprovalActions, C1FlexGridBase).Rows) - 1
        For r As Integer = 1 To LastRow
            ' A row is updated when its pay-group cell equals the selected pay group by binary
            ' comparison. When the selected pay group equals the resource value checked on the
            ' next line, every row from 1 onward is updated.
            If Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectEqual(GetGridCellValue(FetchApprovalActionsGrid(Me), r, ResolveIndexedObject(441094)), sPayGroup, False) OrElse _
               sPayGroup = CStr(ResolveIndexedObject(791152)) Then
                CType(FetchApprovalActionsGrid(Me), C1FlexGridBase).Item(r, iCol) = CType(GetCmbWeekendActions(Me), ComboBox).Text
            End If
        Next r

        ' AccrualChanged is set even when no row matched.
        AccrualChanged = True
    End Sub

    Private Sub OnNtBookableToggleRequested(sender As Object, e As System.EventArgs)
        HideUnhideNtBookable()

    End Sub

    Public Sub HideUnhideNtBookable()
        With grdApprovalActions
            Dim LastRow As Integer = GetGridRowCount(CType(grdApprovalActions, C1FlexGridBase).Rows) - 1
            ' This loop starts at row 0, unlike PopulateApprovalActionsGrid.
            For r As Integer = 0 To LastRow
                ' Cell values are upper-cased before comparing. A row qualifies when its first
                ' checked cell matches and either of the other two cells matches. Qualifying rows
                ' are hidden when the checkbox is checked and shown otherwise.
                If CompareStrings(ToUpperText(GetGridCellValue(grdApprovalActions, r, ResolveIndexedObject(87884)).ToString()), ResolveIndexedObject(12132), False) = 0 Then
                    If CompareStrings(ToUpperText(GetGridCellValue(grdApprovalActions, r, ResolveIndexedObject(87864)).ToString()), ResolveIndexedObject(335778), False) = 0 Or _
                       CStr(ToUpperText(GetGridCellValue(grdApprovalActions, r, ResolveIndexedObject(87954)).ToString())) = StringResources2.StringTable.GetMessageText(12132) Then
                        SetCellVisible(GetGridRow(CType(grdApprovalActions, C1FlexGridBase).Rows, r), Not IsCheckBoxChecked(GetCkHideUnhideNtBookable(Me)))
                    End If
                End If
            Next r
        End With
    End Sub

    Private Sub OnEmailAddressCheckedChanged(sender As Object, e As System.EventArgs)
        ' This handler also sets EmailAddressChanged, which the other email handlers leave
        ' untouched.
        EmailAddressChanged = True

        SetInfoChanged(eWhatAcctivity.LeaveEmailAddress, True)
    End Sub
End Class
End Namespace
