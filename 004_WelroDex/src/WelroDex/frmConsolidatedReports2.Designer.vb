Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConsolidatedReports2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents BridaToOnlyLeaveEnquiryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaffEntitlements As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaffCountsByHourR001aToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaffCostsPerHourToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MobileClockTimesByDeptAndRoleC017aToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AverageHourlyStaffCostsR001cToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConfirmedDaysC013fToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimesheetAdjustmentsC009cToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PublishedChangesAuditByEmployeeR016ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimesheetNotesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TheBOOTReportC016ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserAccessReportC018ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbsenteeReportC019ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private _utilities As ebutils
    Dim _groupVisibility As SortedList(Of String, Boolean)
    Private _linkLabels As System.Collections.Generic.List(Of System.Windows.Forms.LinkLabel)
    Private _menuItems As System.Collections.Generic.List(Of System.Windows.Forms.ToolStripItem)
    Private ReportPanels As System.Collections.Generic.List(Of ImageCardControl)
    Dim _reportsByGroup As SortedList(Of String, List(Of String))

    Private Shared _formInstance As frmConsolidatedReports2

    Public Sub New()
        InitializeComponent()
        InitializeApplication()
    End Sub
End Class
End Namespace
