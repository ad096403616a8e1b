Namespace WelroDex
Partial Class ClockOnRoleReport
    Inherits System.Windows.Forms.Form

    Friend WithEvents StartDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents EndDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents StartDateLabel As System.Windows.Forms.Label
    Friend WithEvents EndDateLabel As System.Windows.Forms.Label
    Friend WithEvents ExceptionsLabel As System.Windows.Forms.Label
    Friend WithEvents ExceptionsGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents SitesGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents LeftPanel As System.Windows.Forms.Panel
    Friend WithEvents SelectSitesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RightPanel As System.Windows.Forms.Panel
    Friend WithEvents ExportSiteCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExportStaffCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShowRosterCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShowClockCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShowPaidCheckBox As System.Windows.Forms.CheckBox
End Class
End Namespace
