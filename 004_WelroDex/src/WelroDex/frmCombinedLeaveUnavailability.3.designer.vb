Namespace WelroDex
Partial Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Global.Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

    Protected WithEvents butRefreshRequests As System.Windows.Forms.Button
    Protected WithEvents btnPrintCal As System.Windows.Forms.Button
    Protected WithEvents btnExport As System.Windows.Forms.Button
    Protected WithEvents tcLeave As System.Windows.Forms.TabControl
    Protected WithEvents tpLeaveCalendar As System.Windows.Forms.TabPage
    Protected WithEvents _calMain As WelroDex.uctCalendar
    Protected WithEvents tpStaffBooked As System.Windows.Forms.TabPage
    Protected WithEvents grdStaffOnLeave As C1.Win.C1FlexGrid.C1FlexGrid
    Protected WithEvents pnldates As System.Windows.Forms.Panel
    Protected WithEvents btnrefreshLeave As System.Windows.Forms.Button
    Protected WithEvents dtLeaveFrom As System.Windows.Forms.DateTimePicker
    Protected WithEvents Label4 As System.Windows.Forms.Label
    Protected WithEvents pnlCalTop As System.Windows.Forms.Panel
    Protected WithEvents btnGoToToday As System.Windows.Forms.Button
    Protected WithEvents btnBlockSportalDates As System.Windows.Forms.Button
    Protected WithEvents tpUnavailability As System.Windows.Forms.TabPage
    Protected WithEvents pnlAvailOptions As System.Windows.Forms.Panel
    Protected WithEvents chkShowDetail As System.Windows.Forms.CheckBox
    Protected WithEvents chkShowAll As System.Windows.Forms.CheckBox
    Protected WithEvents SuperTooltip As C1.Win.C1SuperTooltip.C1SuperTooltip
End Class
End Namespace
