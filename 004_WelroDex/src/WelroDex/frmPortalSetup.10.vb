' Validation and sync handlers for the portal setup form. Two lookups query the portal table using
' the selected staff name and a typed value; when any row comes back, they build a warning from
' message-table fragments and the first row's fields and show it under the textbox. Grid handlers
' tint the cursor cell blue on azure and later clear only that cell's style. The remaining
' handlers mirror states between paired checkboxes and radios, show the mobile-app section only
' when a staff member is selected and the mobile app is enabled, and reset clock-in options when
' clock alerts are off.
Namespace WelroDex
Partial Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Private Sub CheckAdminEmailAddress(sender As Object, e As EventArgs)
        Dim c As DataTable
        Dim g As String
        Dim m As String
        ' The warning is cleared and hidden first, so a lookup that finds no row leaves no stale
        ' message from an earlier check.
        eMsgTxtemailaddressforadmin.Text = ""
        eMsgTxtemailaddressforadmin.Visible = False
        ' The lookup text joins message fragments with the selected staff name and the trimmed
        ' address, each passed through Squote. Only the row count and the first row are used.
        c = modSportal.Get_SportalTable(StringTable.StringTable.GetMessageText(740838) & StringTable.StringTable.GetMessageText(740958) & _nameFormatter.Squote(_selectedStaffName) & StringTable.StringTable.GetMessageText(741010) & _nameFormatter.Squote(Trim(txtemailaddressforadmin.Text)) & StringTable.StringTable.GetMessageText(741068))
        If c.Rows.Count > 0 Then
            ' m joins two fields of the first row with a separator fragment and is embedded in the
            ' warning text below.
            m = CStr(_nameFormatter.DBValue(c.Rows(0)(StringTable.StringTable.GetMessageText(45592))))
            m = m & (StringTable.StringTable.GetMessageText(4832) & _nameFormatter.DBValue(c.Rows(0)(StringTable.StringTable.GetMessageText(45638))))
            g = StringTable.StringTable.GetMessageText(742112)
            g = g & StringTable.StringTable.GetMessageText(742206) & m & StringTable.StringTable.GetMessageText(12150)
            g = g & StringTable.StringTable.GetMessageText(742274)
            ' If this field of the first row is non-empty, a prefix fragment and the value are
            ' appended; otherwise two fixed fragments take its place.
            If _nameFormatter.DBValue(c.Rows(0)(StringTable.StringTable.GetMessageText(45554))) <> "" Then
                g = g & (StringTable.StringTable.GetMessageText(742326) & _nameFormatter.DBValue(c.Rows(0)(StringTable.StringTable.GetMessageText(45554))))
            Else
                g &= StringTable.StringTable.GetMessageText(742360)
                g &= StringTable.StringTable.GetMessageText(742436)
            End If
            g &= StringTable.StringTable.GetMessageText(742614)
            g &= StringTable.StringTable.GetMessageText(742730)
            eMsgTxtemailaddressforadmin.Text = g
            eMsgTxtemailaddressforadmin.Visible = True
        End If
    End Sub

    Private Sub LoadAdminStaffName(sender As Object, e As EventArgs)
        Dim c As DataTable
        Dim g As String
        eMsgtxtAdminstaffname.Text = ""
        eMsgtxtAdminstaffname.Visible = False
        ' This is the same lookup as in CheckAdminEmailAddress, except that a different fragment
        ' follows the staff name and the typed staff name replaces the address.
        c = modSportal.Get_SportalTable(StringTable.StringTable.GetMessageText(740838) & StringTable.StringTable.GetMessageText(740958) & _nameFormatter.Squote(_selectedStaffName) & StringTable.StringTable.GetMessageText(742858) & _nameFormatter.Squote(Trim(txtAdminstaffname.Text)) & StringTable.StringTable.GetMessageText(741068))
        If c.Rows.Count > 0 Then
            g = StringTable.StringTable.GetMessageText(742976)
            g = g & StringTable.StringTable.GetMessageText(743080)
            If _nameFormatter.DBValue(c.Rows(0)(StringTable.StringTable.GetMessageText(45554))) <> "" Then
                g = g & (StringTable.StringTable.GetMessageText(742326) & _nameFormatter.DBValue(c.Rows(0)(StringTable.StringTable.GetMessageText(45554))))
            Else
                g = g & StringTable.StringTable.GetMessageText(742360)
                g &= StringTable.StringTable.GetMessageText(742436)
            End If
            g = g & StringTable.StringTable.GetMessageText(743130)
            g = g & StringTable.StringTable.GetMessageText(743208)
            g = g & StringTable.StringTable.GetMessageText(743252)
            g = g & StringTable.StringTable.GetMessageText(743330)
            eMsgtxtAdminstaffname.Text = g
            eMsgtxtAdminstaffname.Visible = True
        End If
    End Sub

    Private Sub SyncShowCompleteCheckbox(sender As Object, e As EventArgs)
        ' This is a one-way copy: the roster checkbox follows chkexp_showcomplete, never the
        ' reverse.
        CType(GetViewCompleteRosterCheckBox(Me), CheckBox).Checked = chkexp_showcomplete.Checked
    End Sub

    Private Sub grdEmailDetails_EnterCell(sender As Object, e As EventArgs) Handles grdEmailDetails.EnterCell
        ' StyleNew gives the cursor cell its own style, so the tint affects that cell alone;
        ' ClearEmailDetailsGridCells removes it.
        Dim cell As C1.Win.C1FlexGrid.CellRange = grdEmailDetails.CursorCell
        If cell.IsValid Then
            cell.StyleNew.ForeColor = Color.Blue
            cell.StyleNew.BackColor = Color.Azure
        End If
    End Sub

    Private Sub ClearEmailDetailsGridCells(sender As Object, e As EventArgs)
        Dim cell As C1.Win.C1FlexGrid.CellRange = grdEmailDetails.CursorCell
        If cell.IsValid Then
            ' Clearing only the Style flag drops the tint and leaves the cell's data in place.
            cell.Clear(C1.Win.C1FlexGrid.ClearFlags.Style)
        End If
    End Sub

    Private Sub StyleDailyStaffNotesGrid(sender As Object, e As EventArgs)
        ' This applies the same highlight as grdEmailDetails_EnterCell to grdDailyStaffNotes;
        ' ClearStaffGridCells undoes it.
        Dim cell As C1.Win.C1FlexGrid.CellRange = grdDailyStaffNotes.CursorCell
        If cell.IsValid Then
            cell.StyleNew.ForeColor = Color.Blue
            cell.StyleNew.BackColor = Color.Azure
        End If
    End Sub

    Private Sub ClearStaffGridCells(sender As Object, e As EventArgs)
        Dim cell As C1.Win.C1FlexGrid.CellRange = grdDailyStaffNotes.CursorCell
        If cell.IsValid Then
            cell.Clear(C1.Win.C1FlexGrid.ClearFlags.Style)
        End If
    End Sub

    Public Sub ShowHideMobileAppFields()
        ' In VB a Nothing string compares equal to "", so either an empty or an unset selection
        ' hides the section.
        If _selectedStaffName = "" Or _selectedStaffName Is Nothing Then
            divEnablemobileapp.Visible = False
        Else
            ' AndAlso keeps EnableMobileApp from being read when GarviDex is Nothing.
            If _comodFiles.GarviDex IsNot Nothing AndAlso _comodFiles.GarviDex.EnableMobileApp Then
                divEnablemobileapp.Visible = True
            Else
                divEnablemobileapp.Visible = False
            End If
        End If
    End Sub

    Public Sub EnableDisableMobileAppCheckbox()
        ' Both checkboxes are enabled unconditionally; no state is tested.
        CType(GetChkShowClocktimesOnApp(Me), Control).Enabled = True
        CType(GetChkShowPaidtimesOnApp(Me), Control).Enabled = True
    End Sub

    Private Sub SyncAvailabilityRadios(sender As Object, e As EventArgs)
        ' rdExpress sets the direction of the copy. When it is checked, the form's radios take the
        ' express radios' states; otherwise the express radios take the form's states.
        If rdExpress.Checked Then
            rd_Yes_Unavailability.Checked = CType(GetExpYesAvailabilityRadio(Me), RadioButton).Checked
            rd_No_Unavailability.Checked = CType(GetExpNoAvailabilityRadio(Me), RadioButton).Checked
        Else
            CType(GetExpYesAvailabilityRadio(Me), RadioButton).Checked = rd_Yes_Unavailability.Checked
            CType(GetExpNoAvailabilityRadio(Me), RadioButton).Checked = rd_No_Unavailability.Checked
        End If
        ' HideShowTabEmailDetails runs only while _isLoaded is False.
        If Not _isLoaded Then
            HideShowTabEmailDetails()
        End If
    End Sub

    Private Sub ResetClockinCheckboxes(sender As Object, e As EventArgs)
        ' The uctGroupCheck indexer with False reads or sets a check state. When clock alerts are
        ' off, the clock-in checks, the alert option and employee notification are all turned off;
        ' when alerts are on, nothing changes.
        If Not CType(GetChkEnableClockAlerts(Me), uctGroupCheck)(False) Then
            chkCheckClockins(False) = False
            CType(GetChkClockAlertOption(Me), uctGroupCheck)(False) = False
            CType(GetChkSendNotificationToEmp(Me), CheckBox).Checked = False
        End If
    End Sub
End Class
End Namespace
