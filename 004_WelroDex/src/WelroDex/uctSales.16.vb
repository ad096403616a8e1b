' Adds one submitted roster row's wages, raised by the roster's budget loading percentage, into
' caller-supplied per-day and per-bucket totals. A bucket is a cost centre, a department or the
' single slot 0, depending on the settings. The arrays are only added to, so the caller must size
' and zero them before calling this for each row.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl


    ' left out of the build: nothing calls it, and the old program's staff list (LochEmployees), staff menu (manStaffMenu) and comodMain stand nowhere
#If False Then
    ''' <summary>
    ''' DayTotal needs 7 rows, or 14 for fortnightly rosters, and one column per bucket in use;
    ''' DeptTotal needs one entry per bucket.
    ''' </summary>
    Private Sub GetRowTotals(ByVal useSubRow As clSubmitted.clRow, ByVal subColumns As List(Of clSubmitted.clColumn), ByVal customisedAward As ObsaTo.Core.CustomisedAward, ByRef DayTotal(,) As Single, ByRef DeptTotal() As Single)

        ' IndexOf returns -1 for an unknown staff code, so that row adds nothing.
        Dim staffIndex As Integer = LochEmployees.StaffCode.IndexOf(useSubRow.StaffCode)
        If staffIndex <> -1 Then
            ' The row counts if it belongs to the current user, or if the admin-only button is not
            ' pushed.
            If modSession.Username = LochEmployees.Username(staffIndex) Or manStaffMenu.btnAdminOnly.Pushed = False Then
                If GarviDex.UseCostCentres AndAlso GarviDex.ForceSalesByCostCentre Then

                    ' A staff member in several cost centres adds the same wage to each of them.
                    For costCentreIndex As Integer = 0 To GarviDex.CostCentres.Count - 1
                        If comodMain.InCostCentre(useSubRow.StaffCode, GarviDex.CostCentres(costCentreIndex)) Then
                            For dayIndex As Integer = 0 To IIf(GarviDex.FortnightlyRoster, 13, 6)
                                Dim Total As Single = useSubRow.Days(dayIndex).TotalWage("", subColumns, customisedAward, True)
                                ' With a 10 percent loading, a 200 wage becomes 200 + 200 × 0.1 =
                                ' 220.
                                Total += (Total * (GlobalSettings.Roster.PercentageBudgetLoading / 100))

                                DayTotal(dayIndex, costCentreIndex) += Total
                                DeptTotal(costCentreIndex) += Total
                            Next
                        End If
                    Next

                Else
                    If SiteSettings.SiteLevelSalesByDepartment Then

                        For deptIndex As Integer = 0 To GarviDex.Departments.Count - 1
                            If comodMain.InDepartment(useSubRow.StaffCode, GarviDex.Departments(deptIndex).Name) Then
                                For dayIndex As Integer = 0 To IIf(GarviDex.FortnightlyRoster, 13, 6)
                                    ' Passing the department name makes TotalWage return only that
                                    ' department's share of the day.
                                    Dim Total As Single = useSubRow.Days(dayIndex).TotalWage(GarviDex.Departments(deptIndex).Name, subColumns, customisedAward, True)
                                    Total += (Total * (GlobalSettings.Roster.PercentageBudgetLoading / 100))

                                    DayTotal(dayIndex, deptIndex) += Total
                                    DeptTotal(deptIndex) += Total
                                Next
                            End If
                        Next

                    Else
                        ' With no grouping, every wage goes into column 0.
                        For dayIndex As Integer = 0 To IIf(GarviDex.FortnightlyRoster, 13, 6)
                            Dim Total As Single = useSubRow.Days(dayIndex).TotalWage("", subColumns, customisedAward, True)
                            Total += (Total * (GlobalSettings.Roster.PercentageBudgetLoading / 100))

                            DayTotal(dayIndex, 0) += Total
                            DeptTotal(0) += Total
                        Next
                    End If
                End If

            End If
        End If
    End Sub
#End If

End Class
End Namespace
