Namespace RosterSettings
Partial Class ClockSettingsForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents grpInsertBreaks As WelroDex.uctGroupCheck
    Friend WithEvents updBreakMinutes As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents updBreakLonger As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents grpPayByClockTimes As WelroDex.uctGroupOption
    Friend WithEvents grpBreakTolerance As WelroDex.uctGroupOption
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents updClockOutTolerance As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboAdjust As System.Windows.Forms.ComboBox
    Friend WithEvents updClockInTolerance As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents dtpYesterdaysEODBefore As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkShowYesterday As System.Windows.Forms.CheckBox
    Friend WithEvents dtpFirstTimesheet As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblFirstTimesheet As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tbcMain As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents grpPayByRoster As WelroDex.uctGroupOption
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents updClockOutEarly As System.Windows.Forms.NumericUpDown
    Friend WithEvents updClockInLate As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents updClockOutLate As System.Windows.Forms.NumericUpDown
    Friend WithEvents updClockInEarly As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents chkRotate As WelroDex.uctGroupCheck
    Friend WithEvents Label1 As Label
End Class
End Namespace
