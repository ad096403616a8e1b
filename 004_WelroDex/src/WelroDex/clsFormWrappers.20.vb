' Both nested forms reuse existing roster forms: the confirmed-days form inherits the job-costing
' form unchanged, and the timesheet-adjustments form turns the multi-site timesheet form into an
' adjustments report by renaming its report at load and hiding four print options once shown.
#Region " Imports "
Imports System.Decimal
Imports System.Math

Imports Microsoft.Win32 
Imports ICSharpCode.SharpZipLib.Zip
Imports WL
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Report.C1ExportBase
Imports C1.C1Preview
Imports AdeoReportDLL
Imports System.Web.HttpUtility
Imports WelroDex.BridaToCloudAPI
#End Region

Namespace WelroDex
Partial Public Class clsFormWrappers


#Region " RosterGroup Wrappers "
    Partial Public Class frmRGConfirmedDays
        Inherits frmRGJobCosting

    End Class
#End Region
#Region " Multi Site Wrappers "
    Partial Public Class frmRGTimesheetAdjustments 
        Inherits frmRGMultiSiteTimeSheet

        Public Sub New()
            MyBase.New()
        End Sub

        Sub FormLoad(sender As Object, e As System.EventArgs) Handles Me.Load
            ' The adjustment suffix goes onto the inherited ReportID first, so BaseReportId copies
            ' the suffixed value.
            ReportID = ReportID & RptSfx.Adj
            BaseReportId = ReportID
            ReportTitle = Title.TimeSheetAdj
            BaseReportName = rptName.TimeSheetAdj

            ' FixAdjustmentReportHeadings runs whenever ReportReady is raised, to adjust that
            ' report's headings.
            AddHandler ReportReady, AddressOf FixAdjustmentReportHeadings
        End Sub
        ''' <summary>
        ''' This runs on Shown, after Load, and hides these inherited options for this report.
        ''' </summary>
        Private Sub frmRGTimesheetAdjustments_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
            chkPrintShifts.Visible = False
            chkPrintTsNotes.Visible = False
            chkIncDept.Visible = False
            chkShowPaidValues.Visible = False
        End Sub


    End Class
#End Region

End Class
End Namespace
