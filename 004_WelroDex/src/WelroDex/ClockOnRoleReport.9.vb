Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports C1.C1Excel
Imports C1.Win.C1Command
Imports WelroDex.MessageBox
Imports System.Configuration.ConfigurationManager
Imports System.Web.Script.Serialization

Namespace WelroDex
Partial Public Class ClockOnRoleReport
    Inherits Form

    ''' <summary>
    ''' Values follow declaration order, so LeaveReport is 0 and RoleReport is 1; reordering changes
    ''' them.
    ''' </summary>
    Enum eReportType
        LeaveReport
        RoleReport
    End Enum

End Class
End Namespace
