' ShowLeaveTotals rebuilds per-role leave hours in grdLeaveInfo for the staff member chosen in
' cboStaff. It zeroes two columns, then sums split hours from stored and selected leave dated
' after LastPayDate into rows keyed by role, adding rows as needed. It then fills one column as
' the total column minus the summed column and styles negative results. The roster-strip handlers
' call ApplyLeaveDates for the current staff member. The copy/paste/cut and action handlers pass
' True only when IsDirty is set. RemoveStaffLeaveDates flags that member's entries dated
' 0001-01-01 or 1900-01-01 for deletion, and refreshes only if any were flagged.
Namespace WelroDex
Partial Public Class frmLeaveSpecific
    Inherits System.Windows.Forms.Form

    Public Sub ShowLeaveTotals()
        Dim cStaffCode As String
        Dim iRow, iLastRow As Integer
        Dim lstLeave As List(Of clsLeaveDates.clsLeaveDate)
        Dim i, iMax As Integer
        Dim oLeave As clsLeaveDates.clsLeaveDate
        Dim oSplit As clRoster.clSplit
        Dim sngHours As Single
        Dim sRole As String
        Dim iFound As Integer
        Dim dblTotal, dblTaken As Double
        Dim iCol As Integer

        ' Without the taken column there is nothing to fill, so the method exits before touching
        ' any row.
        If grdLeaveInfo.Cols.IndexOf(StringResources2.StringTable.GetMessageText(774938)) < 0 Then Exit Sub
        If cboStaff.SelectedKey Is Nothing Then Exit Sub
        cStaffCode = CStr(cboStaff.SelectedKey)
        ' Data rows start at 1 in every loop here. Both columns are reset so each call rebuilds
        ' totals rather than adding to earlier ones.
        iLastRow = grdLeaveInfo.Rows.Count - 1
        For iRow = 1 To iLastRow
            grdLeaveInfo.SetData(iRow, StringResources2.StringTable.GetMessageText(774938), 0)
            grdLeaveInfo(iRow, StringResources2.StringTable.GetMessageText(774650)) = 0
        Next
        lstLeave = LeaveDates.getLeaveFromStaffCode(cStaffCode)
        ' Stored and currently selected leave are merged so both count toward the taken hours.
        lstLeave.AddRange(SelectedLeaveDates.getLeaveFromStaffCode(cStaffCode))
        iMax = lstLeave.Count - 1
        For i = 0 To iMax
            sngHours = 0
            oLeave = lstLeave(i)
            ' Each split of a leave shift adds its own hours to the row for its role.
            For Each oSplit In CType(ReadLeaveShiftStruct(oLeave), modSubmitted.clShiftStruct).ContainedSplits
                sngHours = oSplit.Span.Minutes
                If _comodFiles.SiteSettings.Breaks.Use Then
                    ' With a threshold of 300 and 30 break minutes, a 360-minute split becomes 330
                    ' minutes, and 5.5 hours after the division below.
                    If sngHours > _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan Then
                        sngHours -= _comodFiles.SiteSettings.Breaks.InsertMinutes
                    End If
                End If
                ' Hours are rounded through the string-table format before accumulation, so the
                ' grid sums rounded values.
                sngHours = CSng(Format(sngHours / 60, StringResources2.StringTable.GetMessageText(17134)))
                ' Leave on or before LastPayDate is ignored.
                If oLeave.getDateOfLeave > LastPayDate Then
                    sRole = oSplit.RoleType
                    iFound = grdLeaveInfo.FindRow(sRole, 0, grdLeaveInfo.Cols(StringResources2.StringTable.GetMessageText(564648)).Index, False, True, False)
                    ' A role with no existing row gets one appended, so every counted role appears
                    ' in the grid.
                    If iFound < 0 Then
                        iFound = grdLeaveInfo.AddItem(sRole).Index
                    End If
                    ' Row 0 is never written, matching the loops that start at row 1.
                    If iFound > 0 Then
                        grdLeaveInfo(iFound, StringResources2.StringTable.GetMessageText(774938)) = grdLeaveInfo(iFound, StringResources2.StringTable.GetMessageText(774938)) + sngHours
                    End If
                End If
            Next
        Next
        iLastRow = grdLeaveInfo.Rows.Count - 1
        For iRow = 1 To iLastRow
            ' Rows without a numeric total get a blank cell. Otherwise, a total of 40 with 12.5
            ' taken gives 27.5.
            If IsNumeric(grdLeaveInfo.GetData(iRow, StringResources2.StringTable.GetMessageText(774904))) Then
                dblTotal = CDbl(grdLeaveInfo(iRow, StringResources2.StringTable.GetMessageText(774904)))
                dblTaken = CDbl(grdLeaveInfo(iRow, StringResources2.StringTable.GetMessageText(774938)))
                grdLeaveInfo(iRow, StringResources2.StringTable.GetMessageText(774650)) = Format(dblTotal - dblTaken, StringResources2.StringTable.GetMessageText(17134))
            Else
                grdLeaveInfo.SetData(iRow, StringResources2.StringTable.GetMessageText(774650), "")
            End If
            ' Every row gets one of two styles, so a style left from an earlier call is always
            ' replaced.
            If IsNumeric(grdLeaveInfo.GetData(iRow, StringResources2.StringTable.GetMessageText(774650))) AndAlso CDbl(grdLeaveInfo.GetData(iRow, StringResources2.StringTable.GetMessageText(774650))) < 0 Then
                grdLeaveInfo.SetCellStyle(iRow, grdLeaveInfo.Cols(StringResources2.StringTable.GetMessageText(774650)).Index, grdLeaveInfo.Styles(StringResources2.StringTable.GetMessageText(688786)))
            Else
                grdLeaveInfo.SetCellStyle(iRow, grdLeaveInfo.Cols(StringResources2.StringTable.GetMessageText(774650)).Index, grdLeaveInfo.Styles(StringResources2.StringTable.GetMessageText(32746)))
            End If
        Next
        ' The format is applied to each non-frozen column except the last.
        For iCol = grdLeaveInfo.Cols.Frozen To grdLeaveInfo.Cols.Count - 2
            grdLeaveInfo.Cols(iCol).Format = StringResources2.StringTable.GetMessageText(17134)
        Next
        grdLeaveInfo.AutoSizeRows()
        grdLeaveInfo.AutoSizeCols()
    End Sub

    Public Sub RosterStrip_MouseUp(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If IsDirty And Not e.Button = Windows.Forms.MouseButtons.Right Then
            ApplyLeaveDates(CStr(cboStaff.KeyValue(cboStaff(False))), False, -1)
        Else
            ApplyLeaveDates(CStr(cboStaff.KeyValue(cboStaff(False))), False, -1)
        End If
    End Sub
    Public Sub RosterStrip_copypastecut(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        If IsDirty Then
            ' Copy, paste and cut pass True only when IsDirty is set.
            ApplyLeaveDates(CStr(cboStaff.KeyValue(cboStaff(False))), True, -1)
        Else
            ApplyLeaveDates(CStr(cboStaff.KeyValue(cboStaff(False))), False, -1)
        End If
    End Sub
    Public Sub RosterStrip_ActionClicked(ByVal Sender As System.Object)
        ' Action clicks re-apply leave only when there are unsaved changes.
        If IsDirty Then
            ApplyLeaveDates(CStr(cboStaff.KeyValue(cboStaff(False))), True, -1)
        End If
    End Sub

    Private Sub RemoveStaffLeaveDates(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cStaffCode As String
        Dim sdtSelected As Boolean
        Dim i, iMax As Integer
        Dim dateA As Date
        i = 0
        sdtSelected = False
        cStaffCode = CStr(cboStaff.SelectedKey)
        iMax = LeaveDates.Count - 1
        While i <= iMax
            dateA = LeaveDates(i).getDateOfLeave
            ' Comparing the formatted date text ignores any time part, so only these two calendar
            ' dates qualify.
            If Format(dateA, "yyyy-MM-dd") = "0001-01-01" Or Format(dateA, "yyyy-MM-dd") = "1900-01-01" Then
                If CStr(ReadStaffCode(LeaveDates(i))) = cStaffCode Then
                    ' Entries are only flagged here, not removed, so indexing up to the count
                    ' taken before the loop stays valid.
                    LeaveDates(i).DeleteThisDate = True
                    sdtSelected = True
                End If
            End If
            i = i + 1
        End While
        ' When nothing was flagged, the grid and strips are left untouched.
        If sdtSelected = False Then Exit Sub
        RefreshLeaveGrid()
        ' Only the first roster strip is repopulated.
        PopulateStrips(_rosterStrips(0))
    End Sub
End Class
End Namespace
