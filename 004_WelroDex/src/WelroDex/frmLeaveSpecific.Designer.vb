Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmLeaveSpecific
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If _components IsNot Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents StaffCombo As uctSortedCombo
    Friend WithEvents MainScrollBar As System.Windows.Forms.VScrollBar
    Friend WithEvents MainToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents DailyHoursLabel As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents LeavePanel As System.Windows.Forms.Panel
    Friend WithEvents DeptsCombo As uctSortedCombo
    Friend WithEvents DeptsLabel As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents LastPayLabel As System.Windows.Forms.Label
    Friend WithEvents LeaveInfoGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents ClearWeekendsButton As System.Windows.Forms.Button
    Friend WithEvents ClearPublicHolsButton As System.Windows.Forms.Button
    Friend WithEvents ClearAllButton As System.Windows.Forms.Button
    Friend WithEvents AddFromTemplateButton As System.Windows.Forms.Button
    Friend WithEvents MainPanel As System.Windows.Forms.Panel

    Private DayTimeStrip As TimeStrip
    Private _rosterStrips As RosterStrip()
    Private DateLabels As System.Windows.Forms.Label()
    Private HoursLabels As System.Windows.Forms.Label()

    Private StartDate As Date
    Private EndDate As Date
    Private IsReady As Boolean
    Private LastPayDate2 As Date
    Private DailyHourLimit As Integer
    Private PayGroup As clGroups.clPayGroup
    Private CurrentStaffName As String
    Private _workString As String
    Private IsDirty As Boolean
    Private WeekendDates As clsLeaveDates
    Private LeaveDates As clsLeaveDates
    Private SelectedLeaveDates As clsLeaveDates
    Private LastPayDate As Date

    Friend Shared DefaultInstance As frmLeaveSpecific
End Class
End Namespace
