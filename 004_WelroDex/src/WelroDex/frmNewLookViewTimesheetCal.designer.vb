Namespace WelroDex
Partial Class frmNewLookViewTimesheetCal
    Inherits WelroDex.frmViewTimesheet

    Friend WithEvents ntbViewTimesheet As NewTitleBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents nlbClose As NewButton
    Friend WithEvents nbtnPrint As NewButton
    Friend WithEvents nbtnPrintTimesheet As NewButton
    Friend WithEvents nckFlipTimes As NewCheckBox
    Friend WithEvents nbtnNext As NewButton
    Friend WithEvents nbtnPrev As NewButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents npnlStep0 As System.Windows.Forms.Panel
    Friend WithEvents nlvwStores As NewListView
    Friend WithEvents npnlStep3 As System.Windows.Forms.Panel
    Friend WithEvents npnlStep2 As System.Windows.Forms.Panel
    Friend WithEvents npnlStep1 As System.Windows.Forms.Panel
    Friend WithEvents noptPayPeriod As NewGroupOption
    Friend WithEvents noptDateRange As NewGroupOption
    Friend WithEvents nlvwWeeks As NewListView
    Friend WithEvents nlvwNames As NewListView
    Friend WithEvents nlblInstruct As NewLabel
    Friend WithEvents nlblFrom As NewLabel
    Friend WithEvents nlblTo As NewLabel
    Friend WithEvents scrTabs As ClientControls.ButtonListPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents pnlStrips As System.Windows.Forms.Panel
    Friend WithEvents pnlBreakdown As System.Windows.Forms.Panel
    Friend WithEvents ngrdBreakdown As NewDataGridView
    Friend WithEvents ndtpTo As NewDateTimePicker
    Friend WithEvents ndtpFrom As NewDateTimePicker
    Friend WithEvents nbtnPrintSummary As NewButton
    Friend WithEvents npnlDetail As System.Windows.Forms.Panel
    Friend WithEvents nlblCountHeading As NewLabel
    Friend WithEvents nchkTickAll As NewCheckBox
    Friend WithEvents nlblCount As NewLabel
    Friend WithEvents nbtnSendToTester As NewButton
    Friend WithEvents nbtnAwardCompare As NewButton
    Friend WithEvents Panel4 As System.Windows.Forms.Panel

    Private ReadOnly Property IsInitialized As Boolean
        Get
            Return ClockTimeFlipped
        End Get
    End Property

End Class
End Namespace
