Namespace WelroDex
Partial Public Class frmNewLookStaffEdit_API
    Inherits frmStaffEdit_API

    Friend WithEvents nlupdShiftPerWeek As Global.WelroDex.NewNumericUpDown
    Friend WithEvents nckHideOnEndOfDay As Global.WelroDex.NewCheckBox
    Friend WithEvents nlblFlareID As Global.WelroDex.NewLabel
    Friend WithEvents pnlOnboarding As System.Windows.Forms.Panel
    Friend WithEvents nbtDownloadDocuments As Global.WelroDex.NewButton
    Friend WithEvents nckSelectDeselectAllDocuments As Global.WelroDex.NewCheckBox
    Friend WithEvents nlvDocuments As Global.WelroDex.NewListView
    Friend WithEvents colDocSelect As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDocTitle As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDocType As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlPayLevel As System.Windows.Forms.Panel
    Friend WithEvents nupdContractedHours As Global.WelroDex.NewNumericUpDown
    Friend WithEvents ngcContractedHours As Global.WelroDex.NewGroupCheck
    Friend WithEvents nlblFlareBasis As Global.WelroDex.NewLabel
    Friend WithEvents ncbFlareEmploymentBasis As Global.WelroDex.NewCombo
    Friend WithEvents nckExcludeFromOnboarding As Global.WelroDex.NewCheckBox
    Friend WithEvents nlblExportedForPayroll As Global.WelroDex.NewLabel
    Friend WithEvents nchkUseLogBook As NewCheckBox
    Friend WithEvents pnlLocations As System.Windows.Forms.Panel
    Friend WithEvents nlvLocations As Global.WelroDex.NewListView
    Friend WithEvents colChecked As System.Windows.Forms.ColumnHeader
    Friend WithEvents colLocation As System.Windows.Forms.ColumnHeader
    Friend WithEvents nlblParallelPayrollCode As Global.WelroDex.NewLabel
    Friend WithEvents ntbParallelPayrollCode As Global.WelroDex.NewTextBox
    Friend WithEvents nlpStaffNotes As System.Windows.Forms.Panel
    Friend WithEvents ntbStaffNotes As Global.WelroDex.NewTextBox
    Friend WithEvents Panel10 As Panel
    Friend WithEvents nlpTaxation As System.Windows.Forms.Panel
    Friend WithEvents cboNoTFNReason As Global.WelroDex.NewCombo
    Friend WithEvents NewLabel12 As Global.WelroDex.NewLabel
    Friend WithEvents txtTFN As Global.WelroDex.NewTextBox
    Friend WithEvents NewLabel18 As Global.WelroDex.NewLabel
    Friend WithEvents cboPAYGClass As Global.WelroDex.NewCombo
    Friend WithEvents chkNoTFN As Global.WelroDex.NewGroupCheck
    Friend WithEvents NewLabel19 As Global.WelroDex.NewLabel
    Friend WithEvents chkPensioner As Global.WelroDex.NewGroupCheck
    Friend WithEvents cboPensioner As Global.WelroDex.NewCombo
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents Panel15 As Panel
    Friend WithEvents chkTaxFreeThreshold As Global.WelroDex.NewCheckBox
    Friend WithEvents pnlPAYGClass As System.Windows.Forms.Panel
End Class
End Namespace
