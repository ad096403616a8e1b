Imports System.Runtime.CompilerServices

Namespace WelroDex.CoreLookups
''' <summary>
''' Look-ups by staff code on the ObsaTo roster and timesheet days, called as if
''' they were their members. Kept in their own namespace, and imported only where used, so the
''' project's many IndexOfStaff helpers keep their meaning elsewhere.
''' </summary>
Friend Module CoreLookups

    ''' <summary>Index of the first shift on the roster day held by the staff member, or -1.</summary>
    <Extension()>
    Friend Function IndexOfStaff(ByVal day As ObsaTo.Core.Roster.Day, ByVal staffCode As String) As Integer
        For i As Integer = 0 To day.Shifts.Count - 1
            If day.Shifts(i).StaffCode = staffCode Then Return i
        Next
        Return -1
    End Function

    ''' <summary>Index of the staff member's shift on the timesheet day, or -1.</summary>
    <Extension()>
    Friend Function IndexOfStaffCode(ByVal day As ObsaTo.Core.Timesheet.Day, ByVal staffCode As String) As Integer
        Return TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(day, staffCode)
    End Function

    ''' <summary>
    ''' Index of the timesheet shift named as given. Costing timesheet shifts are made one per
    ''' rostered staff member, so a shift is named by its staff code; -1 when there is none.
    ''' </summary>
    <Extension()>
    Friend Function IndexOf_NameOfShift(ByVal day As ObsaTo.Core.Timesheet.Day, ByVal shiftName As String) As Integer
        For i As Integer = 0 To day.Shifts.Count - 1
            If day.Shifts(i).StaffCode = shiftName Then Return i
        Next
        Return -1
    End Function

End Module
End Namespace
