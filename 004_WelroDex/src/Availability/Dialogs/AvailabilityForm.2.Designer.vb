Namespace Availability.Dialogs
Partial Class AvailabilityForm
    Inherits System.Windows.Forms.Form

#If False Then ' repeats btnCopy in AvailabilityForm.8.vb
    Public WithEvents CopyButton As System.Windows.Forms.Button
#End If
#If False Then ' repeats grpDay in AvailabilityForm.8.vb
    Public WithEvents DayGroupBox As System.Windows.Forms.GroupBox
#End If
    Public WithEvents _radAnyTime As System.Windows.Forms.RadioButton
    Public WithEvents cboType As System.Windows.Forms.ComboBox
    Public WithEvents lblAnd As System.Windows.Forms.Label
    Public WithEvents tmeEndTime As System.Windows.Forms.DateTimePicker
    Public WithEvents tmeStartTime As System.Windows.Forms.DateTimePicker
    Public WithEvents _radOnly As System.Windows.Forms.RadioButton
    Public WithEvents _radNotAtAll As System.Windows.Forms.RadioButton
    Public WithEvents grpStaff As System.Windows.Forms.GroupBox
#If False Then ' repeats btnOK in AvailabilityForm.8.vb
    Public WithEvents OkButton As System.Windows.Forms.Button
#End If
#If False Then ' repeats GroupBox1 in AvailabilityForm.8.vb
    Public WithEvents TimeGroupBox As System.Windows.Forms.GroupBox
#End If
    Public WithEvents dteEnd As System.Windows.Forms.DateTimePicker
    Public WithEvents Label2 As System.Windows.Forms.Label
#If False Then ' repeats dteStart in AvailabilityForm.2.vb
    Public WithEvents StartDatePicker As System.Windows.Forms.DateTimePicker
#End If
#If False Then ' repeats cboStaff in AvailabilityForm.4.vb
    Public WithEvents StaffComboBox As WelroDex.uctSortedCombo
#End If
    Public WithEvents _tbDays As C1.Win.C1Command.C1DockingTab
    Public WithEvents c1tbcdays As C1.Win.C1Command.C1DockingTabPage
End Class
End Namespace
