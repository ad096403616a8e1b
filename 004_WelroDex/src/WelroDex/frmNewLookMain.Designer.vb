Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents nlbRosters As NewLineButton
    Friend WithEvents nlbTimesheets As NewLineButton
    Friend WithEvents nlbStaff As NewLineButton
    Friend WithEvents CustomTitleBar1 As NewTitleBar
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents cboSite As NewCombo
    Friend WithEvents cboOptions As NewCombo
    Friend WithEvents nlbTitle As NewLabel
    Friend WithEvents nlbLoggedInAs As NewLabel
    Friend WithEvents nllLogout As NewLinkLabel
    Friend WithEvents nlbReports As NewLineButton
    Friend WithEvents nlbDashboard As NewLineButton
    Friend WithEvents nlbPayroll As NewLineButton
    Friend WithEvents nnoCalendar As NewNotifyIcon
    Friend WithEvents nnoNotify As NewNotifyIcon
    Friend WithEvents nnoOptions As NewNotifyIcon
    Friend WithEvents nfIconMesageCentre As NewNotifyIcon
    Friend WithEvents toolTips As System.Windows.Forms.ToolTip
End Class
End Namespace
