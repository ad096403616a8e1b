' Builds hourly staff-cost report rows and exposes small shared helpers for two report forms.
' AddRow accumulates counts into HoursDataTable, one row per site and hour, or per site, hour and
' department when that option is checked, with one column per date. The remaining members either
' cast an Object argument to a known control or form type to read or set one member, or hand the
' call to a shared helper on another class.
Namespace WelroDex
Partial Public Class clsFormWrappers

    Partial Public Class frmRGHourlyStaffCosts
        Inherits frmRGRosteredHours


        ''' <summary>
        ''' Finds or creates the matching row, then adds Count to its date column, so repeated calls
        ''' accumulate. For example, two calls for the same site, hour "7" and date with counts 2.5
        ''' and 1.5 leave 4 in that date's cell. The table must already have a column named by the
        ''' date text, plus SourceGroupName, Hour and Department columns.
        ''' </summary>
        Public Sub AddRow(ByVal SiteCode As String, ByVal Fordate As Date, ByVal ForDept As String, ByVal ForHour As String, ByVal Count As Single)
            Dim Ut As New Utils
            'create the new row from the current data
            Dim US As String = _
            "SourceGroupName=" & Ut.Squote(SiteCode)
            ' Pads the hour to two digits so the filter matches stored hours, e.g. "7" becomes
            ' "07"; only the last two characters are kept.
            ForHour = Strings.Right("00" & ForHour, 2)
            US = US & " And [Hour]=" & Ut.Squote(ForHour)
            If chkshowbyDept.Checked Then
                US = US & " And [Department]=" & Ut.Squote(ForDept)
            End If

            ' Department is in the filter only when that option is on, so otherwise all
            ' departments share one row per site and hour.
            Dim Ds() As DataRow = HoursDataTable.Select(US)
            Dim dr As DataRow
            ' This text must match the date column names.
            Dim ts As String = Fordate.ToString("dd-MMM-yy")
            ' A new row is added to the table before it is filled, so it stays in the table even
            ' if a later step throws.
            If Ds.Length = 0 Then
                'create a new row
                dr = HoursDataTable.NewRow
                HoursDataTable.Rows.Add(dr)
                ' Zero every side total column so later additions to a new row start from a
                ' number.
                For idx = 0 To DataTableColumnHeadingsForSideTotals.Keys.Count - 1
                    Dim ky As String = DataTableColumnHeadingsForSideTotals.Keys(idx)
                    For sT = 0 To DataTableColumnHeadingsForSideTotals(ky).Count - 1
                        dr(DataTableColumnHeadingsForSideTotals(ky)(sT)) = 0
                    Next
                Next
                dr(ts) = 0
            Else
                ' Only the first match is updated when several rows match the filter.
                dr = Ds(0)
                ' A row created earlier for another date has no value in this date's column yet,
                ' so it is set to zero before the addition.
                If dr.IsNull(ts) Then dr(ts) = 0
            End If
            dr("SourceGroupName") = SiteCode
            dr("SourceGroupName") = SiteCode
            ' Stores the padded hour so later filters on "07" find this row.
            dr("hour") = ForHour
            If chkshowbyDept.Checked Then
                dr("Department") = ForDept
            End If
            ' The addition runs through late binding on the cell's Object value, which is numeric
            ' after the zeroing above.
            dr(ts) += Count
        End Sub

        ''' <summary>
        ''' DirectCast throws InvalidCastException if target is not a ClColumnProperties; the same
        ''' holds for each cast helper below.
        ''' </summary>
        Friend Shared Sub SetColumnVisible(ByVal target As Object, ByVal value As Boolean)
            DirectCast(target, clGRidActions.ClColumnProperties).Visible = value
        End Sub

        ''' <summary>
        ''' Delegates unchanged to the shared helper on frmRGReallocatedHours.
        ''' </summary>
        Friend Shared Sub SetColumnIsPrivate(ByVal target As Object, ByVal value As Boolean)
            Global.WelroDex.frmRGReallocatedHours.SetColumnIsPrivate(target, value)
        End Sub

        ''' <summary>
        ''' Returns the form's rdTimes control itself, not its checked state.
        ''' </summary>
        Friend Shared Function GetTimesRadio(ByVal target As Object) As Object
            Return DirectCast(target, frmRGHourlyStaffCosts).rdTimes
        End Function

        ''' <summary>
        ''' target must be a FlexGroupControl.
        ''' </summary>
        Friend Shared Sub SetFilterRow(ByVal target As Object, ByVal value As Boolean)
            DirectCast(target, FlexGroupControl).FilterRow = value
        End Sub
    End Class

    Partial Public Class frmRGAvgHourlyStaffCosts
        Inherits frmRGRosteredHours

        ''' <summary>
        ''' Groups is keyed by string, and SortedList keeps entries in key order.
        ''' </summary>
        Private Groups As SortedList(Of String, clGroups)
        ''' <summary>
        ''' Holds a list of column names for each group key.
        ''' </summary>
        Private ColumnsByGroup As SortedList(Of String, List(Of String))


        ''' <summary>
        ''' Creates both lists empty, so they are not Nothing once the form is constructed.
        ''' </summary>
        Public Sub New()

            Groups = New System.Collections.Generic.SortedList(Of String, clGroups)
            ColumnsByGroup = New System.Collections.Generic.SortedList(Of String, List(Of String))

        End Sub

        ''' <summary>
        ''' Fetches message text for an id from the shared string table.
        ''' </summary>
        Friend Shared Function LookupString(ByVal id As Integer) As Object
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function

        ''' <summary>
        ''' Passes both arguments unchanged to RosterHelpers.
        ''' </summary>
        Friend Shared Function GetDayByDate(ByVal days As Object, ByVal day As Date) As Object
            Return Global.CompilerShims.RosterHelpers.GetDayByDate(days, day)
        End Function

        Friend Shared Function GetFilterText(ByVal staffSelection As Object) As Object
            Return Global.WelroDex.frmRGMultiSiteTimeSheet.GetFilterText(staffSelection)
        End Function

        ''' <summary>
        ''' Uses the site-grouping logic of frmRGClockOnDepartmentandRoleMobileOnly, so both forms
        ''' group sites the same way.
        ''' </summary>
        Friend Shared Function GetSiteGroups(ByVal siteFiles As Object, ByVal frm As Object) As Object
            Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetSiteGroups(siteFiles, frm)
        End Function

        Friend Shared Function GetTimesheetStartDate(ByVal timesheet As Object) As Date
            Return Global.WelroDex.clsSiteFiles.GetTimesheetStartDate(timesheet)
        End Function

        Friend Shared Function IsEmployeeInAllowedDepts(ByVal siteFiles As Object, ByVal staff As Object) As Boolean
            Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsEmployeeInAllowedDepts(siteFiles, staff)
        End Function

        Friend Shared Sub SetShowGroups(ByVal groupControl As Object, ByVal Value As Boolean)
            Global.WelroDex.frmRGMultiSiteTimeSheet.SetShowGroups(groupControl, Value)
        End Sub

        ''' <summary>
        ''' Returns the date and time currently held by the picker.
        ''' </summary>
        Friend Shared Function GetPickerValue(ByVal target As Object) As Date
            Return DirectCast(target, DateTimePicker).Value
        End Function

        ''' <summary>
        ''' Returns the checkbox control, so callers can read or change it.
        ''' </summary>
        Friend Shared Function GetReportAsSubsitesCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmRGSiteListSelection).chkReportAsSubsites
        End Function

        Friend Shared Function GetReportGroup(ByVal target As Object) As Object
            Return DirectCast(target, frmRGAvgHourlyStaffCosts).ReportGroup
        End Function

        Friend Shared Function GetShowByDeptCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmRGAvgHourlyStaffCosts).chkshowbyDept
        End Function

        Friend Shared Function GetShowNamesTab(ByVal target As Object) As Object
            Return DirectCast(target, frmRGAvgHourlyStaffCosts).tpShowNames
        End Function

        Friend Shared Function GetShowSplitDeptCheck(ByVal target As Object) As Object
            Return DirectCast(target, frmRGAvgHourlyStaffCosts).chkShowSplitDept
        End Function

        Friend Shared Function GetStartPicker(ByVal target As Object) As Object
            Return DirectCast(target, frmRGDateRangeOrPeriodSelection).dtpStart
        End Function

        ''' <summary>
        ''' Reports whether the staff selection form currently applies a staff filter.
        ''' </summary>
        Friend Shared Function GetUsingStaffFilter(ByVal target As Object) As Boolean
            Return DirectCast(target, frmRGStaffSelection).UsingStaffFilter
        End Function

        ''' <summary>
        ''' Grid filtering is turned on or off on a C1FlexGrid, while sorting and the filter row
        ''' below go through FlexGroupControl.
        ''' </summary>
        Friend Shared Sub SetAllowFiltering(ByVal target As Object, ByVal value As Boolean)
            DirectCast(target, C1.Win.C1FlexGrid.C1FlexGrid).AllowFiltering = value
        End Sub

        Friend Shared Sub SetAllowSorting(ByVal target As Object, ByVal value As Boolean)
            DirectCast(target, FlexGroupControl).AllowSorting = value
        End Sub

        Friend Shared Sub SetFilterRow(ByVal target As Object, ByVal value As Boolean)
            DirectCast(target, FlexGroupControl).FilterRow = value
        End Sub

        ''' <summary>
        ''' Switches the date range form between single-period and range selection.
        ''' </summary>
        Friend Shared Sub SetSinglePeriodSelect(ByVal target As Object, ByVal value As Boolean)
            DirectCast(target, frmRGDateRangeOrPeriodSelection).SinglePeriodSelect = value
        End Sub

        ''' <summary>
        ''' Reads the Checked state of a WinForms CheckBox.
        ''' </summary>
        Friend Shared Function IsCheckedBox(ByVal checkBox As Object) As Boolean
            Return DirectCast(checkBox, CheckBox).Checked
        End Function

        ''' <summary>
        ''' Uses Visual Basic CStr conversion rules, which throw InvalidCastException for values
        ''' they cannot convert.
        ''' </summary>
        Friend Shared Function StringToText(ByVal value As Object) As Object
            Return CStr(value)
        End Function
    End Class


End Class
End Namespace
