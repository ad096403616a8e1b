' Builds the fourteen daily shift lists for one row of a submitted timesheet by calling
' ProcessDays. When any roles are to be excluded from exceptions, it builds a second set with that
' list passed in.
Option Explicit On
Option Strict On

Namespace WelroDex
Partial Public Module modSubmitted
    <Serializable>
    Partial Public Class DailyShiftList

        Public DaysExcludingExceptedRoles() As ShiftList
        Public UseDaysExcludingExceptedRolesForExceptions As Boolean

        Public Sub New(ByRef useSubmit As clSubmitted, ByVal RowIndex As Integer, ByVal grpUse As clGroups.clPayGroup,
                   ByVal LastDayOfPreviousTimesheet As clSubmitted.clDay, ByVal JoinDifferentDepartments As Boolean, ByVal isWeekly As Boolean, ByVal RolesToExcludeFromExceptions As List(Of String))

            Me.Days = New ShiftList(13) {}
            Me.DaysExcludingExceptedRoles = New ShiftList(13) {}
            ProcessDays(Days, useSubmit, RowIndex, grpUse, LastDayOfPreviousTimesheet, JoinDifferentDepartments, isWeekly, New List(Of String))
            ' The second set is built only when at least one role is excluded. Otherwise
            ' DaysExcludingExceptedRoles stays an unfilled fourteen-slot array and the flag stays
            ' False.
            Me.UseDaysExcludingExceptedRolesForExceptions = RolesToExcludeFromExceptions.Count > 0
            If Me.UseDaysExcludingExceptedRolesForExceptions Then
                ProcessDays(Me.DaysExcludingExceptedRoles, useSubmit, RowIndex, grpUse, LastDayOfPreviousTimesheet, JoinDifferentDepartments, isWeekly, RolesToExcludeFromExceptions)
            End If
        End Sub
    End Class
End Module
End Namespace
