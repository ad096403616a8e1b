' Describes one timesheet line: its payroll category, job, activity, customer, notes and the
' Entries of dated hours.
Namespace WelroDex.MYOB
Public Class _TimesheetLine

    Public PayrollCategory As _Key_Name_Type
    Public Job As _Key_Number_Name
    Public Activity As _Key_Name
    Public Customer As _Key_Name
    Public Notes
    Public Entries As List(Of _TimesheetLineEntry)

End Class
End Namespace
