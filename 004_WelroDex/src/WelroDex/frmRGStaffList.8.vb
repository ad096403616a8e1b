' Declares a nested integer enum on this form whose four values name report variants, numbered
' from zero.
Namespace WelroDex
Partial Public Class frmRGStaffList
   Inherits frmRGBaseReport

    Public Enum eReportType As Integer
        StaffList = 0
        ClockOnPwd = 1
        Qualifications = 2
        WithLeaveTemplate = 3
    End Enum

End Class
End Namespace
