' Looks up how many minutes a staff member worked on a date, using a list of timesheets, and adds
' small event handlers to the rostered hours form. The lookup returns negative codes rather than
' throwing, so callers can tell apart a missing timesheet, an unconfirmed day and a confirmed day
' with no shift.
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Web.UI
Imports System.ServiceModel

Namespace WelroDex
Partial Public Class clsFormWrappers
    Partial Public Class frmRGRosterHoursRENNEVEL
        Inherits frmRGRosteredHours

        ''' <summary>
        ''' Returns -1 if no timesheet covers the date or the day is unconfirmed, -2 if the day is
        ''' confirmed but has no shift for StaffCode, and otherwise the first matching shift's
        ''' minutes, roles included.
        ''' </summary>
        Public Function GetTimeForTS(ByVal WhichDate As Date, ByVal StaffCode As String, ByVal ThisSiteInfo As clsSiteFiles, ByVal TimeSheetList As List(Of ObsaTo.Core.Timesheet)) As Single
            Dim PeriodLength As Integer
            Dim tsd As ObsaTo.Core.Timesheet.Day
            Dim result As Single
            Dim i As Integer

            ' The end date is inclusive, so a fortnight spans start plus 13 days (14 days) and a
            ' week spans start plus 6 (7 days).
            If ThisSiteInfo.Site_GarviDex.FortnightlyTimesheet = True Then
                PeriodLength = 13
            Else
                PeriodLength = 6
            End If
            result = -1
            For i = 0 To TimeSheetList.Count - 1
                If WhichDate >= TimeSheetList(i).StartDate Then
                    If WhichDate <= TimeSheetList(i).StartDate.AddDays(PeriodLength) Then
                        tsd = TimeSheetList(i).Days(WhichDate)
                        If tsd.IsConfirmed Then
                            ' Set before the shift scan so that a confirmed day with no match
                            ' stays -2, even if later timesheets are checked.
                            result = -2
                            For j As Integer = 0 To tsd.Shifts.Count - 1
                                If tsd.Shifts(j).StaffCode = StaffCode Then
                                    result = TimesheetUtilsv2_0._Shift.modAPIShift.TotalMinutesInclRoles(tsd.Shifts(j))
                                    Return result
                                End If
                            Next
                        End If
                    End If
                End If
            Next
            Return result
        End Function

        Private Sub ShowExcludeLeave(ByVal sender As Object, ByVal e As EventArgs)
            chkExcludeLeave.Visible = True
        End Sub

        ''' <summary>
        ''' Totals are recomputed after a sort.
        ''' </summary>
        Private Sub OnGridSort(ByVal sender As Object, ByVal e As SortColEventArgs)
            RefreshTotals()
        End Sub

    End Class
End Class
End Namespace
