' Merges one timesheet entry into the form's ResultTable, keeping one row per site, staff code and
' date. AddDataRow looks for a matching row with a DataTable.Select filter, or adds a new row with
' zeroed counters and empty span texts. The data source string then picks one of three groups: the
' span is appended to that group's text, its hours are added, and its amount is recomputed. The
' chkGroupByPeriod and rdall checkboxes change which extra columns get written, so repeated calls
' merge entries for the same key into a single row.
Imports WelroDex.StringResources2

Namespace WelroDex
Partial Public Class frmRGExceptions
    Inherits WelroDex.frmRGBaseReport

    Public Sub AddDataRow(ByVal SiteCode As String,
                     ByVal SiteName As String,
                     ByVal ForDate As DateTime,
                     ByVal StaffCode As String,
                     ByVal StaffName As String,
                     ByVal Department As String,
                     ByVal TimeSheetRole As String,
                     ByVal DataSourceStr As String,
                     ByVal SpanStr As String,
                     ByVal Hours As Single,
                     ByVal BaseRate As Single)

        Dim drArr As DataRow()
        Dim dayIndex As Integer
        Dim beginDate As DateTime

        Dim filterStr As String = ""
        Try
            filterStr = "Siteid = " & SqlHelper.Squote(SiteCode)
            ' The staff code is SQL-escaped and quoted before it goes into the filter text, and
            ' the date is formatted with a pattern taken from the string table.
            filterStr = filterStr & StringTable.GetMessageText(552846) & SqlHelper.Squote(SqlHelper.EscapeSql(StaffCode))
            filterStr = filterStr & StringTable.GetMessageText(562512) & Format(ForDate, StringTable.GetMessageText(17108)) & StringTable.GetMessageText(36696)

            If chkGroupByPeriod.Checked Then
                ' Checks ForDate and each of the six days before it against a string-table value.
                ' The loop counts upward and overwrites beginDate on every match, so the match
                ' furthest back wins. For example, a match only at dayIndex 3 gives ForDate minus
                ' three days.
                For dayIndex = 0 To 6
                    If Format(ForDate.AddDays(-1 * dayIndex), StringTable.GetMessageText(52292)) = StringTable.GetMessageText(562546) Then
                        beginDate = ForDate.AddDays(-1 * dayIndex)
                    End If
                Next
            End If

            ' Only the first matching row is used; any further matches are left untouched.
            drArr = ResultTable.Select(filterStr)
            Dim dataRow As DataRow
            If drArr.Length = 0 Then
                ' Counters start at zero and span texts at empty strings so the later additions
                ' and the <> "" checks work on a fresh row. The rate column is set only here, from
                ' the first call's BaseRate.
                dataRow = ResultTable.NewRow()
                dataRow("rate") = BaseRate
                dataRow(StringTable.GetMessageText(561772)) = 0
                dataRow(StringTable.GetMessageText(561838)) = 0
                dataRow(StringTable.GetMessageText(561922)) = 0
                dataRow(StringTable.GetMessageText(561800)) = 0
                dataRow(StringTable.GetMessageText(561864)) = 0
                dataRow(StringTable.GetMessageText(561946)) = 0
                dataRow(StringTable.GetMessageText(561746)) = ""
                dataRow(StringTable.GetMessageText(523120)) = ""
                dataRow(StringTable.GetMessageText(561900)) = ""
                dataRow("TimeSheetRole") = ""
                ResultTable.Rows.Add(dataRow)
            Else
                dataRow = drArr(0)
            End If

            If chkGroupByPeriod.Checked Then
                dataRow(StringTable.GetMessageText(561716)) = beginDate
            End If

            dataRow("SiteName") = SiteName
            dataRow("StaffName") = StaffName
            dataRow("Department") = Department
            dataRow("ForDate") = ForDate
            dataRow("Staffid") = StaffCode
            dataRow("SiteID") = SiteCode

            ' A role from the source matching string 52322 always overwrites the stored one. Other
            ' sources only fill a role that is still empty, so that source's role wins whatever
            ' order the calls come in.
            If DataSourceStr = StringTable.GetMessageText(52322) Then
                dataRow("TimeSheetRole") = TimeSheetRole
            ElseIf dataRow("TimeSheetRole") = "" Then
                dataRow("TimeSheetRole") = TimeSheetRole
            End If

            ' Each amount is the group's cumulative hours times this call's BaseRate, not a sum of
            ' per-call amounts. For example, 3 hours and then 2 hours at rate 10 give 5 hours and
            ' an amount of 50.
            Select Case DataSourceStr
                Case StringTable.GetMessageText(163322)
                    ' The separator goes in only when earlier spans exist, so the text never
                    ' starts with one.
                    If dataRow(StringTable.GetMessageText(561746)) <> "" Then
                        dataRow(StringTable.GetMessageText(561746)) = dataRow(StringTable.GetMessageText(561746)) & StringTable.GetMessageText(12150)
                    End If
                    dataRow(StringTable.GetMessageText(561746)) = dataRow(StringTable.GetMessageText(561746)) & SpanStr
                    dataRow(StringTable.GetMessageText(561772)) = dataRow(StringTable.GetMessageText(561772)) + Hours
                    dataRow(StringTable.GetMessageText(561800)) = dataRow(StringTable.GetMessageText(561772)) * BaseRate

                Case StringTable.GetMessageText(23478)
                    If dataRow(StringTable.GetMessageText(523120)) <> "" Then
                        dataRow(StringTable.GetMessageText(523120)) = dataRow(StringTable.GetMessageText(523120)) & StringTable.GetMessageText(12150)
                    End If
                    dataRow(StringTable.GetMessageText(523120)) = dataRow(StringTable.GetMessageText(523120)) & SpanStr
                    dataRow(StringTable.GetMessageText(561838)) = dataRow(StringTable.GetMessageText(561838)) + Hours
                    dataRow(StringTable.GetMessageText(561864)) = dataRow(StringTable.GetMessageText(561838)) * BaseRate

                Case StringTable.GetMessageText(52322)
                    If dataRow(StringTable.GetMessageText(561900)) <> "" Then
                        dataRow(StringTable.GetMessageText(561900)) = dataRow(StringTable.GetMessageText(561900)) & StringTable.GetMessageText(12150)
                    End If
                    dataRow(StringTable.GetMessageText(561900)) = dataRow(StringTable.GetMessageText(561900)) & SpanStr
                    dataRow(StringTable.GetMessageText(561922)) = dataRow(StringTable.GetMessageText(561922)) + Hours
                    dataRow(StringTable.GetMessageText(561946)) = dataRow(StringTable.GetMessageText(561922)) * BaseRate

            End Select

            ' The rdall option decides whether three columns or one other column is reset to zero,
            ' and this happens on every call.
            If rdall.Checked Then
                dataRow(StringTable.GetMessageText(561980)) = 0
                dataRow(StringTable.GetMessageText(562114)) = 0
                dataRow(StringTable.GetMessageText(562260)) = 0
            Else
                dataRow(StringTable.GetMessageText(562410)) = 0
            End If

        Catch ex As Exception
            ' A bare Throw rethrows the exception with its original stack trace.
            Throw

        End Try

    End Sub
End Class
End Namespace
