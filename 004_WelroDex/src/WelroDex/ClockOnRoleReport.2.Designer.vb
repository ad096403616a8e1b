Namespace WelroDex
Partial Class ClockOnRoleReport
    Inherits System.Windows.Forms.Form

    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    ' repeats Label1 in ClockOnRoleReport.8.vb (the control InitializeComponent creates)
#If False Then
    Friend WithEvents StartDateLabel As System.Windows.Forms.Label
#End If
    ' repeats Label2 in ClockOnRoleReport.8.vb (the control InitializeComponent creates)
#If False Then
    Friend WithEvents EndDateLabel As System.Windows.Forms.Label
#End If
    ' repeats Label3 in ClockOnRoleReport.8.vb (the control InitializeComponent creates)
#If False Then
    Friend WithEvents ExceptionsLabel As System.Windows.Forms.Label
#End If
    Friend WithEvents grdExceptions As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents butRefresh As System.Windows.Forms.Button
    Friend WithEvents butPrint As System.Windows.Forms.Button
    ' repeats SplitContainer1 in ClockOnRoleReport.7.vb (the control InitializeComponent creates)
#If False Then
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
#End If
    Friend WithEvents grdsites As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents butClose As System.Windows.Forms.Button
    ' repeats Panel1 in ClockOnRoleReport.8.vb (the control InitializeComponent creates)
#If False Then
    Friend WithEvents LeftPanel As System.Windows.Forms.Panel
#End If
    Friend WithEvents chkSelSites As System.Windows.Forms.CheckBox
    ' repeats Panel2 in ClockOnRoleReport.8.vb (the control InitializeComponent creates)
#If False Then
    Friend WithEvents RightPanel As System.Windows.Forms.Panel
#End If
    Friend WithEvents chkExpSite As System.Windows.Forms.CheckBox
    Friend WithEvents chkexpstaff As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowRoster As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowClock As System.Windows.Forms.CheckBox
    Friend WithEvents ChkShowPaid As System.Windows.Forms.CheckBox
End Class
End Namespace
