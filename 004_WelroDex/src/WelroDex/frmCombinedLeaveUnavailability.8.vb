' Fills the staff-on-leave grid from each staff member's leave records, making one table row per
' shift split, either per day or merged into date ranges. LoadStaffLeaves walks every key of
' DepartmentLookup and reads that staff member's leave from LeaveDates; when filters are present,
' it limits the staff to SelectedStaff. Attachments are fetched once per request id and stored in
' _attachments across calls. The table is then sorted, bound to grdStaffOnLeave and subtotalled on
' the hours column, which gives the tree its groups. chkShowByDay picks the column layout, the
' row-building path and the sort order, so all three must stay in step.
Imports C1.Win.C1FlexGrid, ObsaTo, System.ComponentModel

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits Form
    Implements Availability.Dialogs.AvailabilityForm.ILeaveView


    ''' <summary>
    ''' Rebuilds the grid contents from scratch on each call. IncludeFilters matters only when
    ''' FiltersPresent returns true; staff who are not in SelectedStaff then add no rows.
    ''' </summary>
    Public Sub LoadStaffLeaves(IncludeFilters As Boolean)
        ' Leave records dated before this day are skipped in the loop below; the time part is
        ' dropped.
        Dim from_date As Date = dtLeaveFrom.Value.Date

        Dim lvs As List(Of clsLeaveDates.clsLeaveDate)
        Dim grd As C1FlexGrid

        Dim tot_days As Integer

        Dim dt_columns As DataTable = Nothing

        Dim lv_staffcode = ""
        Dim category = ""

        Dim rw As DataRow
        Dim dr As DataRow
        Dim drs() As DataRow
        Dim day_rows() As DataRow
        Dim Filter = ""
        Dim FilterSort = ""
        Dim day_filter = ""

        Dim wkd As String = ""
        Dim desc_add = ""
        Dim opt_pay As Boolean
        Dim atts As ListOfLeaveRequestAttachments
        Dim splits As List(Of clRoster.clSplit)
        Dim leave_date As Date
        Dim prev_date As Date

        ' Clears the grid before the rebuild; the same settings are applied again once the table
        ' is built.
        With grdStaffOnLeave
            .DataSource = Nothing
            .Styles.Alternate.BackColor = Nothing
            .Rows.Count = 1
            .Cols.Count = 6
            .Cols.Fixed = 0
            .Tree.Column = 1
            .AllowEditing = False
            .Tree.Style = TreeStyleFlags.SimpleLeaf
            .SelectionMode = SelectionModeEnum.ListBox
        End With

        ' Both layouts have eight columns. The by-day layout swaps the second Date column for a
        ' text column filled by FormatPeriod. The hours column is Double in both, so later
        ' additions and the subtotal work on numbers.
        dt_columns = New DataTable
        If Not chkShowByDay.Checked Then
            With dt_columns
                .Columns.Add(StringResources2.StringTable.GetMessageText(682092))
                .Columns.Add(StringResources2.StringTable.GetMessageText(272256))
                .Columns.Add(StringResources2.StringTable.GetMessageText(564648))
                .Columns.Add(StringResources2.StringTable.GetMessageText(494546), GetType(Date))
                .Columns.Add(StringResources2.StringTable.GetMessageText(494568), GetType(Date))
                .Columns.Add(StringResources2.StringTable.GetMessageText(217854), GetType(Double))
                .Columns.Add(StringResources2.StringTable.GetMessageText(682142))
                .Columns.Add(StringResources2.StringTable.GetMessageText(682166))
            End With
        Else
            With dt_columns
                .Columns.Add(StringResources2.StringTable.GetMessageText(682092))
                .Columns.Add(StringResources2.StringTable.GetMessageText(272256))
                .Columns.Add(StringResources2.StringTable.GetMessageText(564648))
                .Columns.Add(StringResources2.StringTable.GetMessageText(682116), GetType(Date))
                .Columns.Add(StringResources2.StringTable.GetMessageText(549204))
                .Columns.Add(StringResources2.StringTable.GetMessageText(217854), GetType(Double))
                .Columns.Add(StringResources2.StringTable.GetMessageText(682142))
                .Columns.Add(StringResources2.StringTable.GetMessageText(682166))
            End With
        End If

        ' tot_days serves here only as an index into DepartmentLookup. Each key is a staff code,
        ' and its value is the category written into every row for that staff member.
        For tot_days = 0 To DepartmentLookup.Count - 1
            lv_staffcode = DepartmentLookup.Keys(tot_days)
            category = DepartmentLookup(lv_staffcode)
            opt_pay = True
            If IncludeFilters Then
                If FiltersPresent() Then
                    opt_pay = SelectedStaff.Contains(lv_staffcode)
                End If
            End If

            ' Staff who are filtered out get an empty list, so the inner loops add nothing for
            ' them.
            lvs = Nothing
            If opt_pay Then
                lvs = LeaveDates.getLeaveFromStaffCode(lv_staffcode)
            Else
                lvs = New List(Of clsLeaveDates.clsLeaveDate)
            End If

            For Each lv In lvs
                If lv.getDateOfLeave < from_date Then Continue For
                ' Records with no shift structure are skipped. The structure's ContainedSplits
                ' list is sorted by start time in place, so the merging below sees the splits in
                ' time order.
                If GetLeaveShiftStruct(lv) Is Nothing Then Continue For

                splits = CType(GetLeaveShiftStruct(lv), modSubmitted.clShiftStruct).ContainedSplits
                Dim leave_hours = lv.getMinutes / 60
                splits.Sort(AddressOf PortalLeaveCallbacks.Instance.CompareSplitsByStart)

                ' Attachments are fetched from the portal once per request id and kept in
                ' _attachments, which this method never clears. Later reloads reuse the stored
                ' result, even when it is Nothing.
                atts = Nothing
                If Not _attachments.ContainsKey(CStr(lv.ReqId)) Then
                    atts = modSportal.Get_AttachmentsFromLeaveRequest(modSportal.SiteCodeForSportal(), CStr(lv.ReqId))
                    _attachments.Add(CStr(lv.ReqId), atts)
                Else
                    atts = _attachments(CStr(lv.ReqId))
                End If

                ' In by-day mode each split becomes its own row; otherwise it is merged into an
                ' existing range row where one can be found.
                For Each sp In splits
                    If chkShowByDay.Checked Then
                        rw = dt_columns.NewRow
                        rw(StringResources2.StringTable.GetMessageText(682092)) = lv_staffcode
                        rw(StringResources2.StringTable.GetMessageText(272256)) = category
                        rw(StringResources2.StringTable.GetMessageText(564648)) = sp.RoleType
                        rw(StringResources2.StringTable.GetMessageText(682116)) = GetLeaveDate(lv)
                        rw(StringResources2.StringTable.GetMessageText(549204)) = FormatPeriod(sp.Span)
                        ' Hours are the period's minutes divided by 60; for example, a 450-minute
                        ' period gives 7.5.
                        rw(StringResources2.StringTable.GetMessageText(217854)) = GetPeriodMinutes(sp.Span) / 60
                        rw(StringResources2.StringTable.GetMessageText(682166)) = lv.ReqId
                        ' The attachment marker is written only when attachments exist and the
                        ' filter built from the request id matches no row already in the table. A
                        ' request with several splits therefore marks only its first row.
                        If atts IsNot Nothing Then
                            If GetLeaveRequestCount(atts.Items) > 0 Then
                                If dt_columns.Select(StringResources2.StringTable.GetMessageText(682180) & lv.ReqId.ToString).Length = 0 Then
                                    rw(StringResources2.StringTable.GetMessageText(682142)) = StringResources2.StringTable.GetMessageText(682200)
                                End If
                            End If
                        End If
                        dt_columns.Rows.Add(rw)
                    Else
                        ' The search starts one day before the leave date, so that a range ending
                        ' on the previous working day can be extended.
                        leave_date = GetLeaveDate(lv)
                        leave_date = leave_date.Date
                        leave_date = leave_date.AddDays(-1)
                        prev_date = leave_date.Date

                        ' Walks backward looking for an existing row with this staff code, this
                        ' role type and prev_date. It steps over Saturdays, Sundays and days
                        ' flagged by HasWeekend_Or_HasPubHols, and stops at the first other day
                        ' with no match. For example, Monday leave finds no Sunday or Saturday row
                        ' and steps over both; if a Friday row exists, the Monday split is merged
                        ' into it.
                        Do
                            Filter = StringResources2.StringTable.GetMessageText(682220) & _utils.Squote(_utils.EscapeSql(lv_staffcode))
                            Filter = Filter & StringResources2.StringTable.GetMessageText(567624) & _utils.Squote(sp.RoleType)
                            Filter = Filter & StringResources2.StringTable.GetMessageText(567668) & _utils.Squote(prev_date.ToString(StringResources2.StringTable.GetMessageText(12760)))
                            FilterSort = StringResources2.StringTable.GetMessageText(682254)

                            drs = dt_columns.Select(Filter, FilterSort)
                            If drs.Count <> 0 Then Exit Do

                            wkd = ""
                            desc_add = ""
                            If Not (prev_date.DayOfWeek = DayOfWeek.Sunday OrElse prev_date.DayOfWeek = DayOfWeek.Saturday OrElse modSportal.HasWeekend_Or_HasPubHols(DateToString(prev_date), CStr(prev_date), wkd, desc_add)) Then
                                ' On this exit drs still holds the empty result of the last
                                ' Select, so the new-row branch below runs.
                                Exit Do
                            End If

                            leave_date = prev_date.AddDays(-1)
                            prev_date = leave_date.Date
                        Loop

                        ' A merge moves the second Date column to this leave's date and adds the
                        ' split's hours to the row; for example, 7.5 plus 7.5 gives 15.
                        If drs.Length <> 0 Then
                            dr = drs(0)
                            dr(StringResources2.StringTable.GetMessageText(494568)) = GetLeaveDate(lv)
                            dr(StringResources2.StringTable.GetMessageText(217854)) = dr(StringResources2.StringTable.GetMessageText(217854)) + GetPeriodMinutes(sp.Span) / 60
                        Else
                            ' With no range to extend, the code looks for a row with the same
                            ' staff, the same role and the leave date itself, so several splits on
                            ' one day add up in a single row.
                            day_filter = StringResources2.StringTable.GetMessageText(682220) & _utils.Squote(_utils.EscapeSql(lv_staffcode))
                            day_filter = day_filter & StringResources2.StringTable.GetMessageText(567624) & _utils.Squote(sp.RoleType)
                            leave_date = GetLeaveDate(lv)
                            day_filter = day_filter & StringResources2.StringTable.GetMessageText(567668) & _utils.Squote(leave_date.ToString(StringResources2.StringTable.GetMessageText(12760)))

                            day_rows = dt_columns.Select(day_filter, FilterSort)
                            If day_rows.Count <> 0 Then
                                dr = day_rows(0)
                                dr(StringResources2.StringTable.GetMessageText(217854)) = dr(StringResources2.StringTable.GetMessageText(217854)) + sp.Span.Minutes / 60
                            Else
                                ' A new range row takes its first Date column from getDateOfLeave
                                ' and its second from GetLeaveDate.
                                dr = dt_columns.NewRow
                                dr(StringResources2.StringTable.GetMessageText(682092)) = lv_staffcode
                                dr(StringResources2.StringTable.GetMessageText(272256)) = category
                                dr(StringResources2.StringTable.GetMessageText(564648)) = sp.RoleType
                                dr(StringResources2.StringTable.GetMessageText(494546)) = lv.getDateOfLeave
                                dr(StringResources2.StringTable.GetMessageText(494568)) = GetLeaveDate(lv)
                                dr(StringResources2.StringTable.GetMessageText(217854)) = sp.Span.Minutes / 60
                                dr(StringResources2.StringTable.GetMessageText(682166)) = lv.ReqId
                                If atts IsNot Nothing Then
                                    If GetLeaveRequestCount(atts.Items) > 0 Then
                                        If dt_columns.Select(StringResources2.StringTable.GetMessageText(682180) & lv.ReqId.ToString).Length = 0 Then
                                            dr(StringResources2.StringTable.GetMessageText(682142)) = StringResources2.StringTable.GetMessageText(682200)
                                        End If
                                    End If
                                End If
                                dt_columns.Rows.Add(dr)
                            End If
                        End If
                    End If
                Next
            Next
        Next

        ' The guard is needed because CopyToDataTable throws when Select returns no rows; an empty
        ' table is bound unsorted.
        If dt_columns.Rows.Count > 0 Then
            If chkShowByDay.Checked Then
                dt_columns = dt_columns.Select("", StringResources2.StringTable.GetMessageText(682276)).CopyToDataTable
            Else
                dt_columns = dt_columns.Select("", StringResources2.StringTable.GetMessageText(682362)).CopyToDataTable
            End If
        End If

        ' The grid settings are applied both before and after binding, and DataSource is set twice
        ' with the same table.
        grd = grdStaffOnLeave
        grd.DataSource = Nothing
        grd.Styles.Alternate.BackColor = Nothing
        grd.Rows.Count = 1
        grd.Cols.Count = 6
        grd.Cols.Fixed = 0
        grd.Tree.Column = 1
        grd.DataSource = dt_columns
        grd.AllowEditing = False
        grd.Tree.Style = TreeStyleFlags.SimpleLeaf
        grd.SelectionMode = SelectionModeEnum.ListBox

        If chkShowByDay.Checked Then
            grd.Cols(StringResources2.StringTable.GetMessageText(682116)).Format = StringResources2.StringTable.GetMessageText(69968)
        Else
            grd.Cols(StringResources2.StringTable.GetMessageText(494546)).Format = StringResources2.StringTable.GetMessageText(69968)
            grd.Cols(StringResources2.StringTable.GetMessageText(494568)).Format = StringResources2.StringTable.GetMessageText(69968)
        End If
        grd.Cols(StringResources2.StringTable.GetMessageText(217854)).Format = StringResources2.StringTable.GetMessageText(17134)

        grd.ExtendLastCol = False
        ' Column 0 holds the staff code and is hidden, as is the request id column; the tree is
        ' drawn in column 1, which holds the category.
        grd.Cols(0).Visible = False
        grd.Cols.Frozen = 0
        grd.DataSource = dt_columns
        grd.Cols(0).Visible = False
        grd.Cols(StringResources2.StringTable.GetMessageText(682166)).Visible = False

        ' Inserts level-1 subtotal rows that sum the hours column, grouped on column 2. These
        ' subtotal rows are the nodes the tree displays.
        grd.Subtotal(AggregateEnum.Sum, 1, 2, grd.Cols(StringResources2.StringTable.GetMessageText(217854)).Index)
        ' Index 5 is the hours column in both layouts. Its format is set again once the subtotal
        ' rows are in place.
        grd.Cols(5).Format = StringResources2.StringTable.GetMessageText(17134)

        grd.AutoSizeCols()
        grd.AutoSizeRows()
        ' Opens the outline to level 1, the same level used for the subtotals above.
        grd.Tree.Show(1)

        grd = Nothing

    End Sub
End Class
End Namespace
