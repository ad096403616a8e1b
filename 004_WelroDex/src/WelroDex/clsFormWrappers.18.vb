' Accumulates hourly staff counts in HoursDataTable, one row per site and hour, split further by
' department when the department checkbox is ticked. AddRow finds or creates the matching row and
' adds the count into the column named after the date.
Imports System.Windows
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Data
Imports System.Data.SqlClient

Imports WelroDex.clsBridaToAPI
Imports WelroDex.clsBridaToAPI_Security
Imports WelroDex.clsBridaToAPI_Security_and_Logs
Imports WelroDex.clsBridaToAPI_CustomReports

Imports WelroDex.SolriNia
Imports WelroDex.ObsaTo
Imports System.Xml.Schema
Imports System.Runtime.CompilerServices

Namespace WelroDex
Partial Public Class clsFormWrappers

    Partial Public Class frmRGHourlystaffCounts
        Inherits frmRGRosteredHours


        ''' <summary>
        ''' Repeated calls for the same site, hour, date and shown department add up, and only the
        ''' first matching row receives the count.
        ''' </summary>
        Public Sub AddRow(ByVal SiteCode As String, ByVal Fordate As Date, ByVal ForDept As String, ByVal ForHour As String, ByVal Count As Single)
            Dim U1 As New Utils

            Dim todayrows() As DataRow
            Dim TodayFilter As String
            TodayFilter = "SiteCode = " & U1.Squote(SiteCode)

            ' Pads the hour to two digits so the filter and the stored value agree: "7" becomes
            ' "07", while "12" stays "12".
            ForHour = Strings.Right("0" & ForHour, 2)

            TodayFilter = TodayFilter & " and Hour = " & U1.Squote(ForHour)

            Dim newrow As DataRow

            If chkshowbyDept.Checked Then
                TodayFilter = TodayFilter & " and Department = " & U1.Squote(ForDept)
            End If

            todayrows = HoursDataTable.Select(TodayFilter)
            ' Each date's column is named by day, abbreviated month and four-digit year.
            Dim DateColumn As String = Fordate.ToString("dd MMM yyyy")
            If todayrows.Length = 0 Then
                newrow = HoursDataTable.NewRow
                HoursDataTable.Rows.Add(newrow)

                ' A new row gets zero in every side-total column and in the date column, so later
                ' additions start from a number rather than DBNull.
                For dcoun As Integer = 0 To DataTableColumnHeadingsForSideTotals.Count - 1
                    For icount As Integer = 0 To DataTableColumnHeadingsForSideTotals(DataTableColumnHeadingsForSideTotals.Keys(dcoun)).Count - 1
                        newrow(DataTableColumnHeadingsForSideTotals(DataTableColumnHeadingsForSideTotals.Keys(dcoun))(icount)) = 0
                    Next
                Next

                newrow(DateColumn) = 0
            Else
                newrow = todayrows(0)
                ' An existing row may have no value for this date yet, so it is zeroed before the
                ' addition below.
                If IsDBNull(newrow(DateColumn)) Then
                    newrow(DateColumn) = 0
                End If
            End If

            newrow("SiteCode") = SiteCode
            newrow("SiteName") = SiteCode
            newrow("Hour") = ForHour
            If chkshowbyDept.Checked Then
                newrow("Department") = ForDept
            End If

            newrow(DateColumn) += Count

        End Sub


    End Class           ' end of my class
End Class
End Namespace
