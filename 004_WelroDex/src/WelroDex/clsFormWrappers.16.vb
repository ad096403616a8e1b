' Adds one staff member's hours for one date into HoursDataTable, which holds one row per site,
' hour group and staff code (and per department when grouping by department). Each day, the Total
' and the public-holiday total keep two running sums: the -De column adds HourAmt and the -Co
' column adds DayCount. The shown figure is recomputed as their ratio on every call.
Imports Renci.SshNet
Imports ObsaTo.API_1_0.System.StaffService
Imports System.Data.SqlClient
Imports WelroDex.clHTMLExport.ClHTMLTable
Imports WelroDex.clGridAction
Imports ObsaTo.API_2.ChildService
Imports ObsaTo.API_2.RosterService
Imports ObsaTo.API_2.UserService
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clsFormWrappers

    Partial Public Class frmRGAvgHourlyStaffCosts
        Inherits frmRGRosteredHours


        Public Sub AddRow(ByVal SiteCode As String,
                          ByVal Fordate As Date,
                          ByVal ForDept As String,
                          ByVal ForHour As String,
                          ByVal HourAmt As Single,
                          ByVal DayCount As Single,
                          ByVal IsPubHol As Boolean,
                          ByVal StaffCode As String,
                          ByVal StaffName As String,
                          ByVal HoursWorked As SortedList(Of String, String),
                          ByVal PayGroup As String,
                          ByVal BaseRate As Single)

            Dim Utl As New Utils

            Dim Src As String = "SiteCode = " & Utl.Squote(SiteCode)
            Src &= " AND ForHour = " & Utl.Squote(ForHour)
            ' When the department checkbox is clear, rows from different departments match the
            ' same filter and merge into one row.
            If chkshowbyDept.Checked Then Src &= " AND ForDept = " & Utl.Squote(ForDept)

            Src &= " AND StaffCode =" & Utl.Squote(Utl.EscapeSql(StaffCode))


            ' If more than one row matches, only the first is updated.
            Dim rws() As DataRow = HoursDataTable.Select(Src)
            Dim DayAbbr As String = Fordate.ToString("ddd")

            Dim dr As DataRow

            ' A new row zeroes only this weekday and the totals, so other weekday columns stay
            ' DBNull until a later call reaches them.
            If rws.Length = 0 Then
                dr = HoursDataTable.NewRow
                HoursDataTable.Rows.Add(dr)
                dr(DayAbbr) = 0
                dr(DayAbbr & "-De") = 0
                dr(DayAbbr & "-Co") = 0

                dr("Total-De") = 0
                dr("Total-Co") = 0

            Else
                dr = rws(0)
                ' An existing row may never have received this weekday, so its sums start at zero
                ' before adding.
                If IsDBNull(dr(DayAbbr & "-De")) Then
                    dr(DayAbbr & "-De") = 0
                    dr(DayAbbr & "-Co") = 0
                End If
            End If

            dr("PayGroup") = PayGroup
            dr("BaseRate") = BaseRate

            dr("SiteName") = SiteCode
            dr("StaffName") = StaffName
            dr("SiteCode") = SiteCode
            dr("StaffCode") = StaffCode

            dr(FRGVarStuff.FRGHourGroup.ToString) = ForHour

            If chkshowbyDept.Checked Then dr("Department") = ForDept


            dr(DayAbbr & "-Co") += DayCount
            dr(DayAbbr & "-De") += HourAmt
            ' The average comes from the running sums. For example, calls with 30 hours and 1 day,
            ' then 20 and 1, give 50/2 = 25.
            dr(DayAbbr) = dr(DayAbbr & "-De") / dr(DayAbbr & "-Co")

            dr("Total-De") += HourAmt
            dr("Total-Co") += DayCount
            dr("Total") = dr("Total-De") / dr("Total-Co")


            If IsPubHol Then
                ' Public-holiday sums start at zero only the first time a holiday reaches this
                ' row.
                If IsDBNull(dr("Total-dohDe")) Then
                    dr("Total-dohDe") = 0
                    dr("Total-dohCo") = 0
                End If
                dr("Total-dohDe") += HourAmt
                dr("Total-dohCo") += DayCount
                dr("Total-doh") = dr("Total-dohDe") / dr("Total-dohCo")
            End If

        End Sub

    End Class
    End Class
End Namespace
