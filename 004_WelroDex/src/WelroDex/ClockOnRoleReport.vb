Imports C1.C1Zip

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ClockOnRoleReport
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents BookedLeaveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StaffListComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents StaffLabel As System.Windows.Forms.Label
    Friend WithEvents DepartmentsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExportToExcelButton As System.Windows.Forms.Button
    Friend WithEvents CombineRoleAndDepartmentCheckBox As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handler can update controls
    ''' directly.
    ''' </summary>
    Friend WithEvents LoadTimer As System.Windows.Forms.Timer

    Private _reportType As eReportType

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose. When called from the finalizer,
            ' disposing is False and other managed objects may already be finalized, so they must
            ' not be touched. _components stays Nothing when no designer component needed a
            ' container.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' This sits in the Finally so the base form still releases its window handle and child
            ' controls even if disposing a component throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
