Namespace WelroDex
Partial Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Protected WithEvents butCancel As System.Windows.Forms.Button
    Protected WithEvents grdStaff As C1.Win.C1FlexGrid.C1FlexGrid
    Protected WithEvents lblSendYesNo As System.Windows.Forms.Label
    Protected WithEvents lblAllowStaffEnterUnavportal As System.Windows.Forms.Label
    Protected WithEvents lbl_Yes_Allowleave As System.Windows.Forms.Label
    Protected WithEvents lblViewUnpublished As System.Windows.Forms.Label
    Protected WithEvents lblViewCompleteRoster As System.Windows.Forms.Label
    Protected WithEvents lbl_Yes_Roster As System.Windows.Forms.Label
    Protected WithEvents lblStartofworkday As System.Windows.Forms.Label
    Protected WithEvents lblTimzezones As System.Windows.Forms.Label
    Protected WithEvents lblWorkdaylength As System.Windows.Forms.Label
    Protected WithEvents lblSite As System.Windows.Forms.Label
    Protected WithEvents lblSetupType As System.Windows.Forms.Label
    Protected WithEvents lblAllowLeaveBookingRequests As System.Windows.Forms.Label
    Protected WithEvents lblAllowLeaveBookingReq As System.Windows.Forms.Label
    Protected WithEvents lblAllowUnavailabilityRequests As System.Windows.Forms.Label
    Protected WithEvents Label3 As System.Windows.Forms.Label
    Protected WithEvents lblAllowLeaveRequestswhichoverlapfinalisedroster As System.Windows.Forms.Label
    Protected WithEvents Label11 As System.Windows.Forms.Label
    Protected WithEvents lblEmailReceiveyesNo As System.Windows.Forms.Label
    Protected WithEvents lblEmailReceive As System.Windows.Forms.Label
    Protected WithEvents chkBatchLeaveEmails As System.Windows.Forms.CheckBox
    Protected WithEvents c1indleavedelay As C1.Win.C1Input.C1DateEdit
    Public WithEvents txtstartofworkday As System.Windows.Forms.DateTimePicker
    Protected WithEvents butProceedToHome As System.Windows.Forms.Button
    Protected WithEvents Panel17 As System.Windows.Forms.Panel
    Protected WithEvents lblSendLeaveReqDptmEmlYes As System.Windows.Forms.Label
    Protected WithEvents lblSendLeaveReqDptmEml As System.Windows.Forms.Label
    Protected WithEvents Label72 As System.Windows.Forms.Label
    Protected WithEvents lblDptEmls As System.Windows.Forms.Label
    Protected WithEvents lblDptEml As System.Windows.Forms.Label
    Protected WithEvents pnlShowDepartmentEmailInfo As System.Windows.Forms.Panel
    Protected WithEvents lblEmailAdminLeave As System.Windows.Forms.Label
    Protected WithEvents lblEmailAdminLeaveYesNo As System.Windows.Forms.Label
    Protected WithEvents lblChkViewUnpublishedYN As System.Windows.Forms.Label
    Protected WithEvents lblChkViewUnpublished As System.Windows.Forms.Label
    Protected WithEvents pnlViewRstrNRelease As System.Windows.Forms.Panel
    Protected WithEvents pnlOverlap As System.Windows.Forms.Panel
    Protected WithEvents pnlAllow As System.Windows.Forms.Panel
    Protected WithEvents pnlEmailAdminLeave As System.Windows.Forms.Panel
    Protected WithEvents pnlSend As System.Windows.Forms.Panel
    Protected WithEvents pnlAllowStaffEnterUnavportal As System.Windows.Forms.Panel

End Class
End Namespace
