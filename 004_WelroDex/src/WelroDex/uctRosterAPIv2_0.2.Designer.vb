Namespace WelroDex
Partial Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl

    Public WithEvents grpCommands As System.Windows.Forms.GroupBox
    Public WithEvents btnCopyFrom As System.Windows.Forms.Button
    Public WithEvents btnClearDay As System.Windows.Forms.Button
    Public WithEvents lblDailyHours As System.Windows.Forms.Label
    Public WithEvents _lblDailyHoursHeading As System.Windows.Forms.Label
    Public WithEvents tipMain As System.Windows.Forms.ToolTip
    Public WithEvents txtDailyNotes As System.Windows.Forms.TextBox
    Public WithEvents lblDailyNotes As System.Windows.Forms.Label
    Public WithEvents grpDay As System.Windows.Forms.GroupBox
    Public WithEvents vscRoster As System.Windows.Forms.VScrollBar
    Public WithEvents tbcRoster As WelroDex.DraggableTabControl.DraggableTabControl
    Public WithEvents _TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents tabHours As System.Windows.Forms.TabPage
    Public WithEvents lvwSummary As System.Windows.Forms.ListView
    Public WithEvents colStaffName As System.Windows.Forms.ColumnHeader
    Public WithEvents colMonday As System.Windows.Forms.ColumnHeader
    Public WithEvents colTuesday As System.Windows.Forms.ColumnHeader
    Public WithEvents colWednesday As System.Windows.Forms.ColumnHeader
    Public WithEvents colThursday As System.Windows.Forms.ColumnHeader
    Public WithEvents colFriday As System.Windows.Forms.ColumnHeader
    Public WithEvents colSaturday As System.Windows.Forms.ColumnHeader
    Public WithEvents colSunday As System.Windows.Forms.ColumnHeader
    Public WithEvents tmrHidePanel As System.Windows.Forms.Timer
    Public WithEvents radTimes As System.Windows.Forms.RadioButton
    Public WithEvents radHours As System.Windows.Forms.RadioButton
End Class
End Namespace
