Namespace RosterSettings
Partial Class ClockSettingsForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents dtpRotate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblWeeks As System.Windows.Forms.Label
    Friend WithEvents updRotate As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkShowSales As WelroDex.uctGroupCheck
    Friend WithEvents chkHighlightPercent As WelroDex.uctGroupCheck
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents updWagePercent As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkSalesPercentByDept As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseLinkedRoles As System.Windows.Forms.CheckBox
    Friend WithEvents chkrolepromptintime As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisableShowingStaffFromFilter As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeptpromptintime As System.Windows.Forms.CheckBox
    Friend WithEvents updLateMinutes As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkShowWhenLate As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableClockNotes As WelroDex.uctGroupCheck
    Friend WithEvents lblSecondsForNotes As System.Windows.Forms.Label
    Friend WithEvents updSecondsForNotes As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkSnapPaid As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeptFilterInTime1 As WelroDex.uctGroupCheck
    Friend WithEvents radGP As System.Windows.Forms.RadioButton
    Friend WithEvents radSales As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents chkClearSplitsWithNoClockTimes As System.Windows.Forms.CheckBox
    Friend WithEvents pnlClockOnDeptOrRoleActions As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rd_EOD_ClockOn_FillFwdandBack As System.Windows.Forms.RadioButton
    Friend WithEvents rd_EOD_ClockOn_ReplaceOnlywithinClockInterval As System.Windows.Forms.RadioButton
    Friend WithEvents rd_EOD_ClockOn_NoAction As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents updBreakTolerance As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkUseCombinedLeaveForm As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableStaffOnboarding As WelroDex.uctGroupCheck
    Friend WithEvents btnEditOnboardingConfig As System.Windows.Forms.Button
    Friend WithEvents chkClockDeptRoleMandatory As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableMobileClockProximity As WelroDex.uctGroupCheck
End Class
End Namespace
