Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSettingsPayrollConnection
    Inherits frmSettingsDB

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
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Friend WithEvents nlpCredentials As System.Windows.Forms.Panel


    Friend WithEvents nlbMyMYOBEmail As NewLabel
    Friend WithEvents nraPlus As NewRadioButton
    Friend WithEvents nraPremier As NewRadioButton
    Friend WithEvents nraEnterprise As NewRadioButton
    Friend WithEvents nckPromptForCredentials As NewCheckBox
    Friend WithEvents ntbPassword As NewTextBox
    Friend WithEvents ntbUserID As NewTextBox
    Friend WithEvents ntbMyMYOBPassword As NewTextBox
    Friend WithEvents ntbMyMYOBEmail As NewTextBox
    Friend WithEvents nlbPassword As NewLabel
    Friend WithEvents nlbUserID As NewLabel
    Friend WithEvents nlbMyMYOBPassword As NewLabel
    Friend WithEvents nckMYOBHosted As NewGroupCheck
    Friend WithEvents ntbMYOBHosted As NewTextBox
    Friend WithEvents ncoConnectType As NewCombo
    Friend WithEvents nlbDriver As NewLabel
    Friend WithEvents nlbConnectType As NewLabel
    Friend WithEvents ncoDriver As NewCombo
    Friend WithEvents nlpMYOBLegacy As System.Windows.Forms.Panel
    Friend WithEvents nbtRegFix As NewButton
    Friend WithEvents nlpOptions As System.Windows.Forms.Panel
    Friend WithEvents nckProcessOneAtATime As NewCheckBox
    Friend WithEvents nckAllocStartPeriod As NewCheckBox
    Friend WithEvents ncoMarkAs As NewCombo
    Friend WithEvents nlbMarkAs As NewLabel
    Friend WithEvents nlbDefaultTrack As NewLabel
    Friend WithEvents ntbDefaultTrack As NewTextBox
    Friend WithEvents nckJobCosting As NewGroupCheck
    Friend WithEvents nraByRole As NewRadioButton
    Friend WithEvents nraByDept As NewRadioButton
    Friend WithEvents nlpCompanyFiles As System.Windows.Forms.Panel
    Friend WithEvents nbtEdit As NewButton
    Friend WithEvents nlvCoFiles As NewListView
    Friend WithEvents nraCheckRates As NewGroupOption
    Friend WithEvents nckNoNegOne As NewCheckBox
    Friend WithEvents nraNoRateUpdate As NewGroupOption
    Friend WithEvents nraUpdateRates As NewGroupOption
    Friend WithEvents nckMYOBTimeout As NewGroupCheck
    Friend WithEvents nudMYOBTimeout As NewNumericUpDown
    Friend WithEvents nlpMYOBNew As System.Windows.Forms.Panel
    Friend WithEvents nckManualAuth As NewGroupCheck
    Friend WithEvents nlchkFullManualAuth As NewCheckBox
    Friend WithEvents nlchkStoreCredentialsGlobally As NewCheckBox
    Friend WithEvents nbtUnlinkAPI As NewButton
    Friend WithEvents nbtColumnOrder As NewButton
    Friend WithEvents ncklByRole As NewCheckBox
    Friend WithEvents nckByDepartment As NewCheckBox
    Friend WithEvents ncbJobType As NewCombo
    Friend WithEvents nckEnableServiceItems As NewCheckBox
    Friend WithEvents nckEnableSuppliers As NewCheckBox
    Friend WithEvents nckSplitTimesheetBatches As NewGroupCheck
    Friend WithEvents nudSplitTimesheetBatches As NewNumericUpDown
End Class
End Namespace
