Namespace WelroDex
Partial Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form

    Protected WithEvents chkReverse As System.Windows.Forms.CheckBox
    Protected WithEvents lblUnavailabilityCount As System.Windows.Forms.Label
    Protected WithEvents lblLeaveCount As System.Windows.Forms.Label
    Protected WithEvents chkExcludeLeaveBooking As System.Windows.Forms.CheckBox
    Protected WithEvents chkExcludeUnAvailability As System.Windows.Forms.CheckBox
    Protected WithEvents llReqMore As System.Windows.Forms.LinkLabel
    Protected WithEvents llCalMore As System.Windows.Forms.LinkLabel
    Protected WithEvents pnlCal As System.Windows.Forms.Panel
    Protected WithEvents grdAvailability As C1.Win.C1FlexGrid.C1FlexGrid
    Protected WithEvents pnlUnavailButtons As System.Windows.Forms.Panel
    Protected WithEvents btnPrintUnavailability As System.Windows.Forms.Button
    Protected WithEvents btnAvailEdit As System.Windows.Forms.Button
    Protected WithEvents btnAvailDelete As System.Windows.Forms.Button
    Protected WithEvents btnAvailCreate As System.Windows.Forms.Button
    Protected WithEvents btnSetToPending As System.Windows.Forms.Button
    Protected WithEvents ChkSelectAllRequests As System.Windows.Forms.CheckBox
    Protected WithEvents pnlchkNewRequest As System.Windows.Forms.Panel
End Class
End Namespace
