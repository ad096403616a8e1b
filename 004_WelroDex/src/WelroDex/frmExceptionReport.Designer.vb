Namespace WelroDex
Partial Class frmExceptionReport
    Inherits System.Windows.Forms.Form

    Friend WithEvents StartDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents EndDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents FirstLabel As System.Windows.Forms.Label
    Friend WithEvents SecondLabel As System.Windows.Forms.Label
    Friend WithEvents ThirdLabel As System.Windows.Forms.Label
    Friend WithEvents RvpCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RvcCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CvpCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExceptionsGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents ShowVariancesCheckGroup As WelroDex.uctGroupCheck
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents SitesGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents FirstPanel As System.Windows.Forms.Panel
    Friend WithEvents chkSelSites As System.Windows.Forms.CheckBox
    Friend WithEvents SecondPanel As System.Windows.Forms.Panel
    Friend WithEvents ExportSiteCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FifthLabel As System.Windows.Forms.Label
    Friend WithEvents ThresholdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FourthLabel As System.Windows.Forms.Label
End Class
End Namespace
