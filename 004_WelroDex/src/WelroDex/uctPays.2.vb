' Declares this user control's child controls as public WithEvents fields, so the class's methods
' can bind to their events with Handles clauses.
Namespace WelroDex
Partial Friend Class uctPays
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Assigning a new object to a WithEvents field moves its Handles-bound handlers from the old
    ''' control to the new one.
    ''' </summary>
    Public WithEvents colMonday As System.Windows.Forms.ColumnHeader
    Public WithEvents grpCommands As System.Windows.Forms.GroupBox
    Public WithEvents lblDailyHours As System.Windows.Forms.Label
    Public WithEvents _lblDailyHoursHeading As System.Windows.Forms.Label
    Public WithEvents colStaffName As System.Windows.Forms.ColumnHeader
    Public WithEvents colTuesday As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Column headers are separate fields and appear only once they are added to this list view's
    ''' Columns collection.
    ''' </summary>
    Public WithEvents lvwSummary As System.Windows.Forms.ListView
    Public WithEvents colWednesday As System.Windows.Forms.ColumnHeader
    Public WithEvents colThursday As System.Windows.Forms.ColumnHeader
    Public WithEvents colFriday As System.Windows.Forms.ColumnHeader
    Public WithEvents colSaturday As System.Windows.Forms.ColumnHeader
    Public WithEvents colSunday As System.Windows.Forms.ColumnHeader
    Public WithEvents TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents tbcPays As WelroDex.DraggableTabControl.DraggableTabControl
    Public WithEvents tabHours As System.Windows.Forms.TabPage
    Public WithEvents vscRoster As System.Windows.Forms.VScrollBar
    Public WithEvents tipMain As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' These two radio buttons exclude each other automatically only while they share the same
    ''' parent container.
    ''' </summary>
    Public WithEvents radTimes As System.Windows.Forms.RadioButton
    Public WithEvents radHours As System.Windows.Forms.RadioButton
    Public WithEvents chkIncludeWorkedHoursOnly As System.Windows.Forms.CheckBox
    Public WithEvents _grpDay As System.Windows.Forms.Panel
    Public WithEvents txtNotes As System.Windows.Forms.TextBox
    Public WithEvents lblDoubleClickNote As System.Windows.Forms.Label
    Public WithEvents chkCostPerShift As System.Windows.Forms.CheckBox
    Public WithEvents lblDailyCost As System.Windows.Forms.Label

End Class
End Namespace
