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
        ' The report's own checks name the leave report clockon (booked leave, leave roles,
        ' "_reportType = 0"), so it stands for the same value.
        clockon = LeaveReport
        Summary = 2
        BY_DAY = 3
    End Enum

    ''' <summary>Joins the parts of a BuildKey key.</summary>
    Private Const g_cKey_Separator As String = " # "

    ' Column indexes of the report table (SetupGrid), in its column order.
    Private Const cns_cg_table_Site As Integer = 0
    Private Const cns_cg_table_day As Integer = 1
    Private Const cns_cg_table_Role As Integer = 2
    Private Const cns_cg_table_Ref As Integer = 3
    Private Const cns_cg_table_Member As Integer = 4
    Private Const cns_cg_table_In As Integer = 5
    Private Const cns_cg_table_Out As Integer = 6
    Private Const cns_cg_table_TotalHours As Integer = 7
    Private Const cns_cg_table_Action As Integer = 8
    Private Const cns_cg_table_StaffName As Integer = 9

End Class
End Namespace
