Namespace WelroDex
Partial Class frmTimePicker
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkNextDay3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkNextDay2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkNextDay1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblNextDay As System.Windows.Forms.Label
    Friend WithEvents lblNameAndDate As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblEndTime As System.Windows.Forms.Label
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents dtpEndTime3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStartTime3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEndTime2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStartTime2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEndTime1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStartTime1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkNextDay4 As CheckBox
    Friend WithEvents dtpEndTime4 As DateTimePicker
    Friend WithEvents dtpStartTime4 As DateTimePicker
    Friend WithEvents chkNextDay5 As CheckBox
    Friend WithEvents dtpEndTime5 As DateTimePicker
    Friend WithEvents dtpStartTime5 As DateTimePicker
End Class
End Namespace
