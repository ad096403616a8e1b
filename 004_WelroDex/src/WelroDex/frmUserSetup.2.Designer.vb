Namespace WelroDex
Partial Class frmUserSetup
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkSalaryInCostings As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintRosterByDay As WelroDex.uctGroupCheck
    Friend WithEvents chkDetailed As System.Windows.Forms.CheckBox
    Friend WithEvents chkBreakInsteadOfDept As System.Windows.Forms.CheckBox
    Friend WithEvents chkTextAtBottom As WelroDex.uctGroupCheck
    Friend WithEvents txtTextAtBottom As System.Windows.Forms.TextBox
    Friend WithEvents chkPrintTotalHours As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseGradient As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustomHeader As WelroDex.uctGroupCheck
    Friend WithEvents txtCustomHeader As System.Windows.Forms.TextBox
    Friend WithEvents chkUseRoleColors As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintAllDepartmentsIfShiftMatches As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rdInsertLeaveShift_Into_Roster As System.Windows.Forms.RadioButton
    Friend WithEvents rdRemoveRosterShift_And_UseLeaveShift As System.Windows.Forms.RadioButton
    Friend WithEvents chkCustomisedDeptOrder As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableSearching As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableManualTime As System.Windows.Forms.CheckBox
    Friend WithEvents GbPrintCompact As System.Windows.Forms.GroupBox
    Friend WithEvents updMaxSplitMins As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkExceedSetBudget As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableAlerForMaxSplitHours As WelroDex.uctGroupCheck
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents chkMoreCompact As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintQualifications As System.Windows.Forms.CheckBox
    Friend WithEvents grpCompactRosterColours As System.Windows.Forms.GroupBox
    Friend WithEvents chkConsolidateShifts As System.Windows.Forms.CheckBox
    Friend WithEvents uctRosterchangeemail As WelroDex.uctGroupCheck
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtRosterchangeemails As System.Windows.Forms.TextBox
    Friend WithEvents chkRosterByEmployeeFooter As WelroDex.uctGroupCheck
    Friend WithEvents txtRosterByEmployeeFooter As System.Windows.Forms.TextBox
    Friend WithEvents cbSortPrintedRosterBy As System.Windows.Forms.ComboBox
    Friend WithEvents cbCompactRosterIncludes As System.Windows.Forms.ComboBox
    Friend WithEvents cbCompactRosterPrinting As System.Windows.Forms.ComboBox
    Friend WithEvents cbPrintingBreaks As System.Windows.Forms.ComboBox
    Friend WithEvents btnEnlarge2 As System.Windows.Forms.Button
End Class
End Namespace
