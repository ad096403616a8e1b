' Builds the empty report table whose columns depend on the form's current options. Rows are
' filled elsewhere. Checking cbxNewPage switches from the per-entry detail columns to a per-person
' layout with a page-break column and a few shift columns. Totals columns appear only when totals
' or show-all is selected, cheat-sheet printing adds phone columns, and ColumnCaptions entries are
' added near the end.
Namespace WelroDex
Partial Public Class frmRGMultiSiteTimeSheet
    Inherits frmRGBaseReport

#Region " Base Overrides "

    Public Sub MakeDataTable()
        ' A new table replaces any earlier one, so calling this again rebuilds the schema from the
        ' options as they are now.
        ReportTable = New DataTable

        ReportTable.Columns.Add(sSuperSiteID, GetType(Integer))
        ReportTable.Columns.Add("Site", GetType(String))
        ReportTable.Columns.Add(sEmployeeID, GetType(Integer))
        ReportTable.Columns.Add(sLastName, GetType(String))
        ReportTable.Columns.Add("First Name", GetType(String))

        If cbxNewPage.Checked Then
            ReportTable.Columns.Add(sPerson, GetType(String))
            ReportTable.Columns.Add("Page Break", GetType(Integer))
        End If
        ' A total-hours or total-units column added here is later skipped by the Contains checks
        ' in the new-page block. Re-adding a name that already exists would make the column
        ' collection throw.
        If chkDisplayAsTotals.Checked Or chkShowAll.Checked Then
            ' No type is given here, so this column gets the default String type rather than
            ' Decimal.
            ReportTable.Columns.Add(sTotalWages)

            If optDisplayWageRate.Checked Then
                ReportTable.Columns.Add("Wage Rate", GetType(Decimal))
            End If

            If chkWagesOnly.Checked = False Then
                ReportTable.Columns.Add(sTotalHours, GetType(Decimal))
                ReportTable.Columns.Add(sTotalUnits, GetType(Decimal))
            End If

        End If

        ' This detail block is exclusive with the new-page block below. That is why Work Date,
        ' Start Time, End Time and Wage Type can be added in either block without a duplicate
        ' check.
        If cbxNewPage.Checked = False Then
            ReportTable.Columns.Add(sWorkDate, GetType(String))
            ReportTable.Columns.Add(sDayofWeek, GetType(String))
            ReportTable.Columns.Add("Wage Line", GetType(String))
            ReportTable.Columns.Add("Start Time", GetType(String))
            ReportTable.Columns.Add("End Time", GetType(String))
            ReportTable.Columns.Add(sTotalTime, GetType(String))
            ReportTable.Columns.Add(sExTime, GetType(String))
            ReportTable.Columns.Add("Hours", GetType(Decimal))
            ReportTable.Columns.Add("Units", GetType(Decimal))
            ReportTable.Columns.Add(sWageTotal, GetType(Decimal))
            ReportTable.Columns.Add(sRate, GetType(Decimal))
            ReportTable.Columns.Add("SleepOvers", GetType(Decimal))
            ReportTable.Columns.Add("Paid", GetType(Decimal))
            ReportTable.Columns.Add("Charged", GetType(Decimal))
            ReportTable.Columns.Add("Wage Type", GetType(String))
            ReportTable.Columns.Add("Activity", GetType(String))
            ReportTable.Columns.Add("Booking", GetType(String))
            ReportTable.Columns.Add("Price", GetType(Decimal))
            ReportTable.Columns.Add("Weighting", GetType(Decimal))
            ReportTable.Columns.Add("Type", GetType(String))
            ReportTable.Columns.Add("GST", GetType(Decimal))
            ReportTable.Columns.Add("Note")

            ReportTable.Columns.Add("Daily Wage")
        End If

        ' Every layout gets this column.
        ReportTable.Columns.Add("Hours Per Day", GetType(Decimal))

        If chkShowRosterShifts.Checked Then
            ReportTable.Columns.Add("Shift")
        End If

        If chkRequiredLevel.Checked Then ReportTable.Columns.Add("Required Level")

        If cbxNewPage.Checked And Me.PrintingCheatSheet = False Then
            ' A guard is needed here because chkShowRosterShifts may already have added a Shift
            ' column.
            If Not ReportTable.Columns.Contains("Shift") Then ReportTable.Columns.Add("Shift", GetType(String))
            ReportTable.Columns.Add(sWorkDate, GetType(String))
            ReportTable.Columns.Add("Start Time", GetType(String))
            ReportTable.Columns.Add("End Time", GetType(String))

            If Not ReportTable.Columns.Contains(sTotalHours) Then ReportTable.Columns.Add(sTotalHours, GetType(Decimal))
            If Not ReportTable.Columns.Contains(sTotalUnits) Then ReportTable.Columns.Add(sTotalUnits, GetType(Decimal))
            If Not ReportTable.Columns.Contains(sTotalWages) Then ReportTable.Columns.Add(sTotalWages, GetType(Decimal))

            ReportTable.Columns.Add("Wage Type")

        End If

        If Me.PrintingCheatSheet Then
            ReportTable.Columns.Add("Phone 1")
            ReportTable.Columns.Add("Phone 2")
        End If


        ' Each caption entry becomes a String column named by its key and shown with its value as
        ' caption. A key equal to an existing column name would throw.
        For Each kvpHdg As KeyValuePair(Of String, String) In Me.ColumnCaptions
            Dim sName As String = kvpHdg.Key
            Dim col As DataColumn = ReportTable.Columns.Add(sName, GetType(String))
            col.Caption = kvpHdg.Value
        Next

        ' These two columns are added after the caption columns, so they always come last.
        ReportTable.Columns.Add("Pay Details")
        ReportTable.Columns.Add(sSuperSiteName)
    End Sub

#End Region

End Class
End Namespace
