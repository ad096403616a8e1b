Namespace WelroDex
Partial Class frmOnboardingStaffManagement
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents c1tcStaff As C1.Win.C1Command.C1DockingTab
    Friend WithEvents tpEnterNewStaff As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents tpNewEmployeeSubmittedInfo As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents dteDOB As C1.Win.C1Input.C1DateEdit
    Friend WithEvents dteStart As C1.Win.C1Input.C1DateEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbStatus As System.Windows.Forms.ComboBox
    Friend WithEvents PreviewBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents pnlReview As System.Windows.Forms.Panel
    Friend WithEvents btnSaveSFN As System.Windows.Forms.Button
    Friend WithEvents btnSaveTFN As System.Windows.Forms.Button
    Friend WithEvents btnSendEmailtoPayroll As System.Windows.Forms.Button
    Friend WithEvents btnPrintCompletedOnboarding As System.Windows.Forms.Button
    Friend WithEvents btnSaveToStaff As System.Windows.Forms.Button
    Friend WithEvents pnlNonPayroll As System.Windows.Forms.Panel
    Friend WithEvents chkDoNotSendToCentral As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnChangeStatus As System.Windows.Forms.Button
End Class
End Namespace
