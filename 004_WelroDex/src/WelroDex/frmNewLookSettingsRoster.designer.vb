Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookSettingsRoster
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

    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nckRosterUntilClose As NewCheckBox
    Friend WithEvents nckPcntLoading As NewGroupCheck
    Friend WithEvents nudPcntLoading As NewNumericUpDown
    Friend WithEvents nckSpreadAmount As NewGroupCheck
    Friend WithEvents nudSpreadAmount As NewNumericUpDown
    Friend WithEvents nckMaxSplitMins As NewGroupCheck
    Friend WithEvents nudMaxSplitMins As NewNumericUpDown
    Friend WithEvents nckExtendedNotes As NewCheckBox
    Friend WithEvents nckNotesPerDept As NewCheckBox
    Friend WithEvents nckExcludeUnrosteredSalaried As NewCheckBox
    Friend WithEvents nckEmailChanges As NewGroupCheck
    Friend WithEvents ntbEmailChanges As NewTextBox
    Friend WithEvents nckRotations As NewGroupCheck
    Friend WithEvents nudRotations As NewNumericUpDown
    Friend WithEvents nlbWeeks As NewLabel
    Friend WithEvents NewLabel2 As NewLabel
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents ndtRotations As NewDateTimePicker
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents ncoPublishRosters As NewCombo
    Friend WithEvents nckPublishRosters As NewGroupCheck
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Friend WithEvents nlpPublishing As System.Windows.Forms.Panel
    Friend WithEvents nlpOther As System.Windows.Forms.Panel
    Friend WithEvents nckMessage As NewGroupCheck
    Friend WithEvents ntbMessage As NewTextBox
    Friend WithEvents nlpBudgeting As System.Windows.Forms.Panel
    Friend WithEvents nckReadReceipt As NewCheckBox
    Friend WithEvents nlpHeadersFooters As System.Windows.Forms.Panel
    Friend WithEvents nckCustomFooterByEmp As NewGroupCheck
    Friend WithEvents ntbCustomFooterByEmp As NewTextBox
    Friend WithEvents nckCustomFooter As NewGroupCheck
    Friend WithEvents ntbCustomFooter As NewTextBox
    Friend WithEvents nckCustomHeader As NewGroupCheck
    Friend WithEvents ntbCustomHeader As NewTextBox
    Friend WithEvents nlpCompactRoster As System.Windows.Forms.Panel
    Friend WithEvents NewLabel3 As NewLabel
    Friend WithEvents ncoCompactColours As NewCombo
    Friend WithEvents nckCompactNames As NewCheckBox
    Friend WithEvents nckQualifications As NewCheckBox
    Friend WithEvents nckOnlyStartAndEnd As NewCheckBox
    Friend WithEvents NewLabel4 As NewLabel
    Friend WithEvents ncoCompact As NewCombo
    Friend WithEvents nlpRoster As System.Windows.Forms.Panel
    Friend WithEvents nckDeptsAlpha As NewCheckBox
    Friend WithEvents NewLabel5 As NewLabel
    Friend WithEvents ncoSorting As NewCombo
    Friend WithEvents nckBreaksInsteadOfDepts As NewCheckBox
    Friend WithEvents NewLabel6 As NewLabel
    Friend WithEvents ncoBreaks As NewCombo
    Friend WithEvents nckPrintTotalHours As NewCheckBox
    Friend WithEvents nckNoPrintUnassigned As NewCheckBox
    Friend WithEvents nckDayByDay As NewGroupCheck
    Friend WithEvents nckDetailed As NewCheckBox
    Friend WithEvents nckPrintAllStaff As NewCheckBox
    Friend WithEvents nckAllDeptShifts As NewCheckBox
    Friend WithEvents nckDailyStaffCount As NewCheckBox
    Friend WithEvents nckAllowMultiDepts As NewCheckBox
    Friend WithEvents NewLabel7 As NewLabel
    Friend WithEvents ntbCC As NewTextBox
    Friend WithEvents nlchkRePublishOptional As NewCheckBox
    Friend WithEvents nckSetBudget As NewGroupCheck
    Friend WithEvents nckBudgetCheckByDepartment As NewCheckBox
    Friend WithEvents nlchkUseLiveRosterOnPortal As NewCheckBox
    Friend WithEvents nckLeaveTemplate As NewGroupCheck
    Friend WithEvents ndtLeaveBegin As NewDateTimePicker
    Friend WithEvents nudLeaveRotations As NewNumericUpDown
    Friend WithEvents NewLabel8 As NewLabel
    Friend WithEvents NewLabel9 As NewLabel
    Friend WithEvents nlbLeaveWeeks As NewLabel
    Friend WithEvents nlbpInfo As NewLabel
    Friend WithEvents nckWarnUnassignedShift As NewCheckBox
    Friend WithEvents nlpShiftchangeConfirmation As System.Windows.Forms.Panel
    Friend WithEvents nchkPubChangesEnabled As NewGroupCheck
    Friend WithEvents nchkFirstPubasChange As NewCheckBox
    Friend WithEvents nchkRequireConfirm As NewGroupCheck
    Friend WithEvents NewLabel11 As NewLabel
    Friend WithEvents ntxtSCSiteEmail As NewTextBox
    Friend WithEvents NewLabel10 As NewLabel
    Friend WithEvents SCShiftChangeMain As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel13 As NewLabel
    Friend WithEvents ntxtSCSiteEmailPush As NewTextBox
    Friend WithEvents nchkSendEmailOrPush As NewGroupCheck
    Friend WithEvents scHiftChangeSub As System.Windows.Forms.SplitContainer
    Friend WithEvents nchkSCUseDeptsEmail As NewGroupCheck
    Friend WithEvents grdSCDeptEmails As NewFlexGrid
    Friend WithEvents lvPaygroups As System.Windows.Forms.ListView
    Friend WithEvents nchkUseFooter As NewGroupCheck
    Friend WithEvents txtPubChangeFoot As NewTextBox
    Friend WithEvents nchkSelectAllPayGroups As NewCheckBox
    Friend WithEvents nchkAllowDailyNote As NewGroupCheck
    Friend WithEvents nckPrintDailyNotes As NewCheckBox
    Friend WithEvents nchkCompareLveTpl As NewCheckBox
    Friend WithEvents nckEnableDefaultRoleForPH As NewGroupCheck
    Friend WithEvents nlblDefaultRoleWarning As NewLabel
    Friend WithEvents ncbDefaultPHRole As NewCombo
    Friend WithEvents nckOnlyPrintDaysWithShifts As NewCheckBox

    Private _userSettings As ObsaTo.Core.UserSettings
    Private _portalSettings As ObsaTo.Core.UserSettings
End Class
End Namespace
