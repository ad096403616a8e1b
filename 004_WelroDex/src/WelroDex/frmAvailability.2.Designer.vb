Namespace WelroDex
Partial Class frmAvailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.ILeaveView

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboFilter As uctSortedCombo
    Friend WithEvents _lvwAvailability As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents StartDateColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents EndDateColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents WhenAddedColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnAvailEdit As System.Windows.Forms.Button
    Friend WithEvents btnAvailDelete As System.Windows.Forms.Button
    Friend WithEvents btnAvailCreate As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents chkReverse As System.Windows.Forms.CheckBox
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents chkShowAll As System.Windows.Forms.CheckBox
    Friend WithEvents butLoadSportal As System.Windows.Forms.Button
    Friend WithEvents grdRequests As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents butRefreshRequests As System.Windows.Forms.Button
    Friend WithEvents chkDeclined As System.Windows.Forms.CheckBox
    Friend WithEvents chkApproved As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowPendingApproval As System.Windows.Forms.CheckBox
End Class
End Namespace
