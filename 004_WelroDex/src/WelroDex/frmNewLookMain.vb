Imports C1.Win.C1FlexGrid

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Form dispose itself even if disposing the component list
        ' throws.
        Try
            ' The component list is only disposed when disposing is True. When it is False, the
            ' call comes from finalization, and managed objects must not be touched.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents RostersButton As WelroDex.NewLineButton
    Friend WithEvents TimesheetsButton As WelroDex.NewLineButton
    Friend WithEvents StaffButton As WelroDex.NewLineButton

    Friend WithEvents TitleBar As WelroDex.NewTitleBar
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents SiteCombo As WelroDex.NewCombo
    Friend WithEvents OptionsCombo As WelroDex.NewCombo
    Friend WithEvents TitleLabel As WelroDex.NewLabel
    Friend WithEvents LoggedInLabel As WelroDex.NewLabel
    Friend WithEvents LogoutLink As WelroDex.NewLinkLabel
    Friend WithEvents DashboardButton As WelroDex.NewLineButton
    Friend WithEvents PayrollButton As WelroDex.NewLineButton
    Friend WithEvents CalendarIcon As WelroDex.NewNotifyIcon
    Friend WithEvents NotifyIcon As WelroDex.NewNotifyIcon
    Friend WithEvents OptionsIcon As WelroDex.NewNotifyIcon
    Friend WithEvents MessageCentreIcon As WelroDex.NewNotifyIcon
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ClockTimesButton As WelroDex.NewLineButton
    Friend WithEvents nlbtnClockTimes As WelroDex.NewLineButton
    Friend WithEvents AssistanceNotifyIcon As WelroDex.NewNotifyIcon
    Friend WithEvents RebrandPicture As System.Windows.Forms.PictureBox
    Friend WithEvents DarkModeCheckBox As WelroDex.NewCheckBox
    Friend WithEvents AaaModeCheckBox As WelroDex.NewCheckBox

	''' <summary>
	''' These are WithEvents fields. Assigning a new form unhooks the Handles procedures from the
	''' old one and hooks them to the new one. Assigning Nothing just unhooks them.
	''' </summary>
	Friend WithEvents RosterListForm As frmNewLookRosterList
	Friend WithEvents TemplateListForm As frmNewLookTemplateList
	Friend WithEvents TimesheetListForm As frmNewLookTimesheetList
	Friend WithEvents RotationListForm As frmNewLookRotationList
	Friend WithEvents RosterView As RosterUi.RosterControls.RosterControl

	Private _printSettings As RosterForms3.NewLookStaffForm
	Private StaffNonPayrollForm As frmNewLookStaffNonPayroll_API
	Private ReportsForm As frmNewLookReports
	Private ClockListForm As frmNewLookClockListForRoster

    Friend WithEvents _settingsMenu As NewContextMenu
    Friend WithEvents HelpMenu As NewContextMenu

	Private HasChanges As Boolean

	''' <summary>
	''' This is Shared, so one reference serves every instance of the form. Whatever is assigned
	''' last replaces any earlier value.
	''' </summary>
	Friend Shared Instance As frmNewLookMain

End Class
End Namespace
