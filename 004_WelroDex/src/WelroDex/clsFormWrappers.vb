Imports System.Data.OleDb
Imports C1.C1Report
Imports BaseUtils
Imports Renci
Imports C1.Win.C1Chart

Namespace WelroDex
Partial Public Class clsFormWrappers

    Public Sub New()
        MyBase.New()
    End Sub

    Partial Public Class frmRGClockOnDepartmentandRoleMobileOnly
        Inherits frmRGClockOnDeptandRole

        Private _utils As Utils

        ' left out of the build: nothing calls or joins it, and the old translation library it reads (ModRoster, moTranslate, TransTypes) stands nowhere
#If False Then
        Public Sub FormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' The suffix gives this report an ID distinct from the department-and-role report it
            ' extends.
            ReportID = ReportID & ModRoster.msMobileOnly
            ' Copied after the suffix, so BaseReportName is looked up by the mobile-only ID.
            BaseReportId = ReportID
            ReportTitle = moTranslate.GetSilent(TransTypes.XlatReportTitle)
            BaseReportName = moTranslate.GetSilent(BaseReportId)
            Me.gbOptions.Visible = False

            AddHandler ReportReady, AddressOf StripNoTimes
        End Sub
#End If

        Friend Shared Function RestrictsDepartments(ByVal siteFiles As Object) As Boolean
            Return Global.WelroDex.frmRGMultiSiteTimeSheet.RestrictsDepartments(siteFiles)
        End Function
    End Class

    ''' <summary>Column names the hourly staff cost report reads and filters on.</summary>
    Friend NotInheritable Class FRGVarStuff
        Private Sub New()
        End Sub
        ' The hour slot column: AddRow selects rows with "ForHour = ...".
        Public Const FRGHourGroup As String = "ForHour"
    End Class

    ' Report id suffix, title and stored name of the timesheet adjustments report, set like the
    ' other wrappers' (e.g. the penalties report).
    Friend NotInheritable Class RptSfx
        Private Sub New()
        End Sub
        Public Const Adj As String = "_Adj"
    End Class

    Friend NotInheritable Class Title
        Private Sub New()
        End Sub
        Public Const TimeSheetAdj As String = "Timesheet Adjustments"
    End Class

    Friend NotInheritable Class rptName
        Private Sub New()
        End Sub
        Public Const TimeSheetAdj As String = "Timesheet Adjustments"
    End Class
End Class

End Namespace
