' Holds, in one part of the main form's partial class, the controls and child forms it keeps as
' WithEvents fields, so that Handles clauses in the class can receive their events.
Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents nlbClockTimes As NewLineButton
    Friend WithEvents nnoNotifyAssistance As NewNotifyIcon
    Friend WithEvents picRebrand As System.Windows.Forms.PictureBox
    Friend WithEvents ncbDarkMode As NewCheckBox
    Friend WithEvents nckAAAMode As NewCheckBox

    ''' <summary>
    ''' Assigning a new instance to a WithEvents field moves its handlers to that object, and
    ''' assigning Nothing just detaches them.
    ''' </summary>
    Private WithEvents mfrmNewLookRosterList As frmNewLookRosterList
    Private WithEvents mfrmNewLookTemplateList As frmNewLookTemplateList
    Private WithEvents mfrmNewLookTimesheetList As frmNewLookTimesheetList
    Private WithEvents mfrmNewLookRotationList As frmNewLookRotationList
    Private WithEvents mfrmNewLookLeaveTemplateList As frmNewLookLeaveTemplateList
    Private WithEvents muctNewLookRoster As RosterUi.RosterControls.RosterControl
    Private WithEvents mfrmNewLookTimesheet As frmNewLookTimesheet_API.INewLookTimesheet
    Private WithEvents mfrmNewLookPayroll_API As frmNewLookPayroll_API

End Class
End Namespace
