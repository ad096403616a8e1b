' Builds one delimited line of hours for a staff member's collated timesheet row.
' ProcessContractor starts with the staff name, then adds hour figures for several sources: each
' configured CSV column, three job-detail columns, an extra column and ten role totals. Minutes
' become hours rounded to two decimals, and zero values are left blank. GetAdjustedMinutes
' resolves a column name to a pay-group index and adds the staff member's adjustment hours to that
' column's split minutes. AccumulateMinutes uses the same lookup to fill the three job-detail
' figures through ByRef parameters.
Imports ObsaTo.Core
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0

Namespace WelroDex
    Partial Public Class clDalsaLio

        Public Function ProcessContractor(StartDate As Date, StaffName As String, TS As Timesheet, row As CollatedTimesheetRow) As String
            Dim Timesheet As String = StaffName & StringTable.StringTable.GetMessageText(21468)
            Dim JD = 0
            Dim FoundJD As Boolean = False
            Dim JDLine = ""
            ' Each CSV column adds exactly one field to JDLine, blank or not. FoundJD records
            ' whether any column was non-zero, including negative values.
            For i As Integer = 0 To _csvColumns.Count - 1
                Dim ColMins As Integer = GetAdjustedMinutes(row, TS, _csvColumns(i).FirstText)
                If ColMins <> 0 Then FoundJD = True
                ' Minutes become hours rounded to two places. For example, 100 minutes gives 1.67
                ' and 90 minutes gives 1.5.
                JDLine &= IIf(ColMins = 0, "", Math.Round(ColMins / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
            Next

            Dim JD1_15 As Integer = 0
            Dim JD2_15 As Integer = 0
            Dim ExtraMins As Integer = GetAdjustedMinutes(row, TS, StringTable.StringTable.GetMessageText(23578))
            ' Role figures take only NonOTMinutes from the row. They do not go through the
            ' pay-group lookup, so timesheet adjustments are not added to them.
            Dim Role1 As Integer = CInt(row.GetRoleMinutes(StringTable.StringTable.GetMessageText(23508)).NonOTMinutes)
            Dim Role2 As Integer = CInt(row.GetRoleMinutes(StringTable.StringTable.GetMessageText(23354)).NonOTMinutes)
            Dim Role3 As Integer = CInt(row.GetRoleMinutes(StringTable.StringTable.GetMessageText(23410)).NonOTMinutes)
            Dim Role4 As Integer = CInt(row.GetRoleMinutes(StringTable.StringTable.GetMessageText(23592)).NonOTMinutes)
            Dim Role5 As Integer = CInt(row.GetRoleMinutes(StringTable.StringTable.GetMessageText(23454)).NonOTMinutes)
            Dim Role6 As Integer = CInt(row.GetRoleMinutes(StringTable.StringTable.GetMessageText(23618)).NonOTMinutes)
            Dim Role7 As Integer = CInt(row.GetRoleMinutes(StringTable.StringTable.GetMessageText(23648)).NonOTMinutes)
            Dim Role8 As Integer = CInt(row.GetRoleMinutes(StringTable.StringTable.GetMessageText(23676)).NonOTMinutes)
            Dim Role9 As Integer = CInt(row.GetRoleMinutes(StringTable.StringTable.GetMessageText(23708)).NonOTMinutes)
            Dim Role10 As Integer = CInt(row.GetRoleMinutes(StringTable.StringTable.GetMessageText(23568)).NonOTMinutes)

            ' JD is overwritten here. JD1_15 and JD2_15 are added to, so they must start at zero,
            ' as they do above.
            AccumulateMinutes(row, TS, JD, JD1_15, JD2_15)

            ' Any non-zero figure, negative ones included, causes the full set of fields to be
            ' written. When every figure is zero, only the name and its trailing delimiter are
            ' returned.
            If JD <> 0 OrElse FoundJD OrElse JD1_15 <> 0 OrElse JD2_15 <> 0 OrElse ExtraMins <> 0 OrElse Role1 <> 0 OrElse Role2 <> 0 OrElse Role3 <> 0 OrElse Role4 <> 0 OrElse Role5 <> 0 OrElse Role6 <> 0 OrElse Role7 <> 0 OrElse Role8 <> 0 OrElse Role9 <> 0 OrElse Role10 <> 0 Then
                Timesheet &= IIf(JD = 0, "", Math.Round(JD / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
                Timesheet &= JDLine
                Timesheet &= IIf(JD1_15 = 0, "", Math.Round(JD1_15 / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
                Timesheet &= IIf(JD2_15 = 0, "", Math.Round(JD2_15 / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
                Timesheet &= IIf(ExtraMins = 0, "", Math.Round(ExtraMins / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
                Timesheet &= IIf(Role1 = 0, "", Math.Round(Role1 / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
                Timesheet &= IIf(Role2 = 0, "", Math.Round(Role2 / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
                Timesheet &= IIf(Role3 = 0, "", Math.Round(Role3 / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
                Timesheet &= IIf(Role4 = 0, "", Math.Round(Role4 / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
                Timesheet &= IIf(Role5 = 0, "", Math.Round(Role5 / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
                Timesheet &= IIf(Role6 = 0, "", Math.Round(Role6 / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
                Timesheet &= IIf(Role7 = 0, "", Math.Round(Role7 / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
                Timesheet &= IIf(Role8 = 0, "", Math.Round(Role8 / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
                Timesheet &= IIf(Role9 = 0, "", Math.Round(Role9 / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
                ' No delimiter follows the last role, so a row that is written always has the same
                ' number of fields.
                Timesheet &= IIf(Role10 = 0, "", Math.Round(Role10 / 60, 2))
            End If
            Return Timesheet
        End Function

        ''' <summary>
        ''' Returns 0 when the column is not in the pay groups, so a missing column reads the same
        ''' as zero minutes. For example, 120 split minutes plus 0.5 adjustment hours gives 150.
        ''' </summary>
        Private Function GetAdjustedMinutes(row As CollatedTimesheetRow, TS As Timesheet, column As String) As Integer
            Dim colIndex = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(TS.PayGroups, column)
            If (colIndex = -1) Then Return 0
            Return CInt(row.GetSplitColumnMinutes(colIndex) + TimesheetUtilsv2_0._Adjustment.modAPIAdjustment.Hours(TS.Adjustments(row.StaffCode), colIndex) * 60)
        End Function

        Private Sub AccumulateMinutes(row As CollatedTimesheetRow, TS As Timesheet, ByRef JD As Integer, ByRef JD1_15 As Integer, ByRef JD2_15 As Integer)
            ' Only this ordinary-hours figure is clamped at zero. The JD1 and JD2 figures below
            ' can stay negative.
            JD = GetAdjustedMinutes(row, TS, "Job Details - Ordinary Hours - 1.6 / ORD")
            If JD < 0 Then
                JD = 0
            End If
            Dim JD1 = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(TS.PayGroups, "Job Details - Ordinary Hours - JD1")
            ' This repeats the GetAdjustedMinutes calculation inline but adds to the caller's
            ' value instead of replacing it.
            If JD1 <> -1 Then JD1_15 += row.GetSplitColumnMinutes(JD1) + TimesheetUtilsv2_0._Adjustment.modAPIAdjustment.Hours(TS.Adjustments(row.StaffCode), JD1) * 60
            Dim JD2 = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(TS.PayGroups, "Job Details - Ordinary Hours - JD2")
            If JD2 <> -1 Then JD2_15 += row.GetSplitColumnMinutes(JD2) + TimesheetUtilsv2_0._Adjustment.modAPIAdjustment.Hours(TS.Adjustments(row.StaffCode), JD2) * 60
        End Sub

    End Class
End Namespace
