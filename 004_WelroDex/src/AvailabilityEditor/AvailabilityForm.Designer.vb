Namespace AvailabilityEditor
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class AvailabilityForm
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

    Friend WithEvents _lblAvail_6 As System.Windows.Forms.Label
    Friend WithEvents _lblAvail_5 As System.Windows.Forms.Label
    Friend WithEvents _lblAvail_4 As System.Windows.Forms.Label
    Friend WithEvents _lblAvail_3 As System.Windows.Forms.Label
    Friend WithEvents _lblAvail_2 As System.Windows.Forms.Label
    Friend WithEvents _lblAvail_1 As System.Windows.Forms.Label
    Friend WithEvents _lblAvail_0 As System.Windows.Forms.Label
    Friend WithEvents tbcDays As System.Windows.Forms.TabControl
    Friend WithEvents DayTab0 As System.Windows.Forms.TabPage
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents grpDay As System.Windows.Forms.GroupBox
    Friend WithEvents _radAnyTime As System.Windows.Forms.RadioButton
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents lblAnd As System.Windows.Forms.Label
    Friend WithEvents tmeEndTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents tmeStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents _radOnly As System.Windows.Forms.RadioButton
    Friend WithEvents _radNotAtAll As System.Windows.Forms.RadioButton
    Friend WithEvents DayTab1 As System.Windows.Forms.TabPage
    Friend WithEvents DayTab2 As System.Windows.Forms.TabPage
    Friend WithEvents DayTab3 As System.Windows.Forms.TabPage
    Friend WithEvents DayTab4 As System.Windows.Forms.TabPage
    Friend WithEvents DayTab5 As System.Windows.Forms.TabPage
    Friend WithEvents DayTab6 As System.Windows.Forms.TabPage
    Friend WithEvents grpStaff As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents dteEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dteStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboStaff As WelroDex.uctSortedCombo

    Private _dayState As DayViewState
    Private _dataSource As DaySelection.DaySelectionForm
    Private _availabilityDays As WelroDex.clAvailability.Entry
    Private _currentTag As Object
    Private _hasChanges As Boolean
    Private Shared _instance As AvailabilityForm
End Class
End Namespace
