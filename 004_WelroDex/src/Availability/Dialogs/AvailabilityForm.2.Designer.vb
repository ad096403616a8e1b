Namespace Availability.Dialogs
Partial Class AvailabilityForm
    Inherits System.Windows.Forms.Form

    Public WithEvents CopyButton As System.Windows.Forms.Button
    Public WithEvents DayGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents AnyTimeRadio As System.Windows.Forms.RadioButton
    Public WithEvents TypeComboBox As System.Windows.Forms.ComboBox
    Public WithEvents AndLabel As System.Windows.Forms.Label
    Public WithEvents EndTimePicker As System.Windows.Forms.DateTimePicker
    Public WithEvents StartTimePicker As System.Windows.Forms.DateTimePicker
    Public WithEvents OnlyRadio As System.Windows.Forms.RadioButton
    Public WithEvents NotAtAllRadio As System.Windows.Forms.RadioButton
    Public WithEvents StaffGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents OkButton As System.Windows.Forms.Button
    Public WithEvents TimeGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents EndDatePicker As System.Windows.Forms.DateTimePicker
    Public WithEvents StartLabel As System.Windows.Forms.Label
    Public WithEvents StartDatePicker As System.Windows.Forms.DateTimePicker
    Public WithEvents StaffComboBox As WelroDex.uctSortedCombo
    Public WithEvents DaysTab As C1.Win.C1Command.C1DockingTab
    Public WithEvents DaysTabPage As C1.Win.C1Command.C1DockingTabPage
End Class
End Namespace
