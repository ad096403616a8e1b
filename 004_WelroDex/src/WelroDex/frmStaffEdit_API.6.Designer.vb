Namespace WelroDex
Partial Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents Label16 As System.Windows.Forms.Label
    Protected WithEvents tabQualifications As System.Windows.Forms.TabPage
    Protected WithEvents btnRemoveQualification As System.Windows.Forms.Button
    Protected WithEvents btnAddQualification As System.Windows.Forms.Button
    Protected WithEvents grdQualifications As C1.Win.C1FlexGrid.C1FlexGrid
    Protected WithEvents lblTextExample As System.Windows.Forms.Label
    Protected WithEvents chkHideOnEndOfDay As System.Windows.Forms.CheckBox
    Protected WithEvents btnEditOnboard As System.Windows.Forms.Button
    Protected WithEvents pnlTABSLoc As System.Windows.Forms.Panel
    Protected WithEvents txtTABSLoc As System.Windows.Forms.TextBox
    Protected WithEvents Label13 As System.Windows.Forms.Label
    Protected WithEvents tabContactInfo As System.Windows.Forms.TabPage
    Protected WithEvents txtEmpContactAddress As System.Windows.Forms.TextBox
    Protected WithEvents Label19 As System.Windows.Forms.Label
    Protected WithEvents txtEmpContactEmail As System.Windows.Forms.TextBox
    Protected WithEvents Label14a As System.Windows.Forms.Label
    Protected WithEvents txtEmpContactMobile As System.Windows.Forms.TextBox
    Protected WithEvents Label15 As System.Windows.Forms.Label
    Protected WithEvents txtEmpContactPhNumber As System.Windows.Forms.TextBox
    Protected WithEvents Label17 As System.Windows.Forms.Label
    Protected WithEvents txtEmpContactName As System.Windows.Forms.TextBox
    Protected WithEvents Label18 As System.Windows.Forms.Label
    Protected WithEvents txtempContactRelationship As System.Windows.Forms.TextBox
    Protected WithEvents Label14b As System.Windows.Forms.Label
    Protected WithEvents chkOnboardThisEmployee As System.Windows.Forms.CheckBox
    Protected WithEvents chkShiftPerWeek As uctGroupCheck
    Protected WithEvents updShiftPerWeek As System.Windows.Forms.NumericUpDown
    Protected WithEvents tabOnboarding As System.Windows.Forms.TabPage
    Protected WithEvents chkSelectDeselectAllDocuments As System.Windows.Forms.CheckBox
    Protected WithEvents btnDownloadDocuments As System.Windows.Forms.Button
    Protected WithEvents lvwDocuments As System.Windows.Forms.ListView
    Protected WithEvents colSelect As System.Windows.Forms.ColumnHeader
    Protected WithEvents colTitle As System.Windows.Forms.ColumnHeader
End Class
End Namespace
