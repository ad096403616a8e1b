Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0._StaffListItem

Namespace WelroDex.TimesheetUtilsv2_0

    Partial Public Module modAPITimesheetFillv2_0

        ''' <summary>
        ''' Site-settings form of the clock-in rule in AutoAdjustPreviousNextEntry: a clock-in that
        ''' rounding moved earlier by more than the clock-in tolerance is stepped forward by the
        ''' adjust interval until it is no longer before the clocked time.
        ''' </summary>
        Private Sub AdjustClockOnTime(ByVal clockedTime As Date, ByRef adjustedTime As Date, ByVal autoAdjustMinutes As Integer, ByVal siteSettings As clSiteSettings)
            Dim difference As TimeSpan = clockedTime - adjustedTime
            If CInt(difference.TotalMinutes) <= siteSettings.TCP.DefaultPays.ClockInTolerance Then Exit Sub
            If autoAdjustMinutes <= 0 Then Exit Sub
            Do Until adjustedTime >= clockedTime
                adjustedTime = adjustedTime.AddMinutes(autoAdjustMinutes)
            Loop
        End Sub

        ''' <summary>Whether the staff member may be paid in the department they clocked into.</summary>
        Private Function IsDepartmentValidForStaff(ByVal staffList As StaffList, ByVal staffPayGroup As String, ByVal staffCode As String, ByVal department As String, ByVal garviDex As clGarviDexSettings) As Boolean
            Dim staffIndex As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(staffList, staffCode, True)
            If staffIndex = -1 Then Return False
            Return modAPIStaffListItem.IsInDepartment(staffList.Items(staffIndex), WelroDex.Cloud.Session.modSession.Username, department, garviDex)
        End Function

        ''' <summary>Whether the staff member may be paid in the department they clocked into.</summary>
        Private Function CanClockIntoDept(ByVal staffList As StaffList, ByVal siteCode As String, ByVal staffCode As String, ByVal department As String, ByVal departments As Departments) As Boolean
            Dim staffIndex As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(staffList, staffCode, True)
            If staffIndex = -1 Then Return False
            Return modAPIStaffListItem.IsInDepartment(staffList.Items(staffIndex), siteCode, department, departments)
        End Function

    End Module

End Namespace

Namespace WelroDex.TimesheetUtilsv2_0
    ''' <summary>Text formats the timesheet fill writes dates in.</summary>
    Friend NotInheritable Class DateTimeFormat
        ''' <summary>Date and 24-hour time to the minute; seconds are left out.</summary>
        Public Const MilitaryDateTime As String = "yyyy-MM-dd HH:mm"
    End Class
End Namespace
