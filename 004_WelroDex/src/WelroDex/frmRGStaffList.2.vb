' Sets up a staff list report as a two-step wizard (site selection, then criteria), with a default
' date range and a base-rate option gated by permissions. Both the ReportType setter and LoadSteps
' reapply grid actions.
Imports WelroDex.modP2V
Imports WelroDex.BridaToService

Namespace WelroDex
Partial Public Class frmRGStaffList
    Inherits frmRGBaseReport

    Public Property ReportType As eReportType
        Get
            Return _reportType
        End Get
        Set(value As eReportType)
            _reportType = value
            SetReportGridactions()
        End Set
    End Property

    Private Sub InitialiseReportDefaults(sender As Object, e As EventArgs)

        ' Loading stays True while defaults are assigned and is cleared at the end.
        Me.Loading = True
        Me.ReportID = _reportIdText
        Me.ReportTitle = _reportSubtitle
        Me.ManualMode = True
        dtExpStart.Value = Now
        ' The default window runs from now to twelve months ahead.
        dtExpEnd.Value = Now.AddMonths(12)
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Me.Loading = False

    End Sub

    Public Overrides Sub LoadSteps()
        Dim n As Integer = -1

        n = AddStep("Site Selection", "STAFF_LIST_SITES", 0, Nothing)
        AddCollectorToStep(n, SRSites, DockStyle.Fill)
        n = AddStep("Report Criteria", "STAFF_LIST_CRITERIA", 1, tpSelection)

        ' The box starts unchecked and disabled, and is enabled only when the user has both
        ' financial permissions.
        chkShowBaseRate.Enabled = False
        chkShowBaseRate.Checked = False
        If CAN_USER(Access, enumUserPerm.SEE_FINANCIALS) Then
            If CAN_USER(Access, enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                chkShowBaseRate.Enabled = True
            End If
        End If

        SetReportGridactions()
    End Sub


End Class
End Namespace
