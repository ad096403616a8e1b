' Gives other code late-bound access to the menus, panels and text box of frmConsolidatedReports2,
' and to layout and text operations on controls, through shared members that take every instance
' as a plain Object. Most getters cast the target to this form with DirectCast and return one
' field as Object, and the field setters cast both target and value before assigning, so a wrong
' type raises InvalidCastException rather than being converted. The helpers near the top pass
' their arguments unchanged to shared helpers on other forms and modules, while the later ones
' call WinForms members such as SuspendLayout, ResumeLayout and AddRange directly. Because the
' menu item fields are WithEvents, assigning one through a setter also rebinds the Handles clauses
' that name it. A few members cast to access and pay-group types instead of the form and answer
' permission and accrual questions.
Namespace WelroDex
Partial Public Class frmConsolidatedReports2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this item. Reassigning the field moves those
    ''' handlers to the new item, and removing WithEvents stops every Handles clause that names it
    ''' from compiling.
    ''' </summary>
    Protected WithEvents DismissedNotificationsReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#Region "CALLED BY SECUREFRAMEWORK AS PER VALUE IN SECENV TABLE"

    ''' <summary>
    ''' Protected, so derived forms can reach these items. Renaming one also means renaming every
    ''' Handles clause that refers to it.
    ''' </summary>
    Protected WithEvents MenuTreeToCBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#End Region

#Region "LEAVED OPEN"

    ''' <summary>
    ''' The short type names used from here on, such as ToolStripMenuItem, Panel and Size, resolve
    ''' only because System.Windows.Forms and System.Drawing come in through project-level imports,
    ''' since this file has no Imports statement of its own.
    ''' </summary>
    Protected WithEvents ViewTimesheetCalculationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents StaffSummaryByTimesheetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#End Region

#Region "SECURE OPEN AS ASK FOR REASON OR LOG OR DISMISS AND LOG"

    ''' <summary>
    ''' The field name keeps its spelling as declared, and GetStaffWithQualificationsMenuItem reads
    ''' it under that spelling, so renaming the field means changing that getter and every Handles
    ''' clause together.
    ''' </summary>
    Protected WithEvents StaffWithQualificiationsC001bToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents StaffWithLeaveTemplateC001cToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents ClockTimesByDeptAndRoleC017ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#End Region

    ''' <summary>
    ''' Declared with the short type name rather than the fully qualified one used above; both name
    ''' the same ToolStripMenuItem type.
    ''' </summary>
    Protected WithEvents tsSiteSpecificReports As ToolStripMenuItem
    Protected WithEvents PrintRostersR013ToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents DailyStaffNotesT003ToolStripMenuItem As ToolStripMenuItem

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Returns whatever StringTable.GetMessageText gives for the id, typed as Object, so callers
    ''' that need a String must cast it themselves; nothing is created here despite the method name.
    ''' </summary>
    Friend Shared Function CreateObjectByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Every Global-qualified forwarder in this group starts its lookup at the root namespace, so
    ''' WelroDex resolves to the top-level namespace and not to a name nested inside the current
    ''' Namespace WelroDex block.
    ''' </summary>
    Friend Shared Sub AddControlToCollection(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmNewLookSettingsRoster.AddControlToCollection(target, value)
    End Sub

    ''' <summary>
    ''' Hands both arguments to App.RosterHelpers.FormatValue untouched and returns its result, so
    ''' the style object means whatever that helper expects.
    ''' </summary>
    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    ''' <summary>
    ''' Child-control lookup, ResumeControlLayout, SetControlDock and SetFormClientSize all go to
    ''' frmMultiSiteTimeSheets, so those four share one implementation.
    ''' </summary>
    Friend Shared Function GetChildControls(ByVal control As Object) As Object
        Return Global.WelroDex.frmMultiSiteTimeSheets.GetChildControls(control)
    End Function

    ''' <summary>
    ''' PerformControlLayout and both auto-scale setters go to frmSMSSend; when changing how this
    ''' form scales, change them there.
    ''' </summary>
    Friend Shared Sub PerformControlLayout(ByVal target As Object)
        Global.WelroDex.frmSMSSend.PerformControlLayout(target)
    End Sub

    ''' <summary>
    ''' The performLayout flag is passed through unchanged to the helper on frmMultiSiteTimeSheets.
    ''' </summary>
    Friend Shared Sub ResumeControlLayout(ByVal target As Object, ByVal performLayout As Boolean)
        Global.WelroDex.frmMultiSiteTimeSheets.ResumeControlLayout(target, performLayout)
    End Sub

    ''' <summary>
    ''' Auto-scale dimensions and mode are normally set as a pair, with dimensions before mode,
    ''' because WinForms scales by comparing the two.
    ''' </summary>
    Friend Shared Sub SetAutoScaleDimensions(ByVal target As Object, ByVal value As SizeF)
        Global.WelroDex.frmSMSSend.SetAutoScaleDimensions(target, value)
    End Sub

    Friend Shared Sub SetAutoScaleMode(ByVal target As Object, ByVal value As AutoScaleMode)
        Global.WelroDex.frmSMSSend.SetAutoScaleMode(target, value)
    End Sub

    Friend Shared Sub SetControlDock(ByVal target As Object, ByVal value As DockStyle)
        Global.WelroDex.frmMultiSiteTimeSheets.SetControlDock(target, value)
    End Sub

    ''' <summary>
    ''' Location, size and tab index all go to the nested DayGroupForm type under
    ''' App.RosterSelection rather than to a WelroDex form.
    ''' </summary>
    Friend Shared Sub SetControlLocation(ByVal target As Object, ByVal value As Point)
        Global.App.RosterSelection.DayGroupForm.SetControlLocation(target, value)
    End Sub

    ''' <summary>
    ''' The name value is passed as Object, so any type check on it is left to
    ''' frmImportAccruals.SetControlName.
    ''' </summary>
    Friend Shared Sub SetControlName(ByVal control As Object, ByVal value As Object)
        Global.WelroDex.frmImportAccruals.SetControlName(control, value)
    End Sub

    Friend Shared Sub SetControlSize(ByVal target As Object, ByVal value As Drawing.Size)
        Global.App.RosterSelection.DayGroupForm.SetControlSize(target, value)
    End Sub

    Friend Shared Sub SetControlTabIndex(ByVal target As Object, ByVal value As Integer)
        Global.App.RosterSelection.DayGroupForm.SetControlTabIndex(target, value)
    End Sub

    Friend Shared Sub SetFormClientSize(ByVal target As Object, ByVal value As Drawing.Size)
        Global.WelroDex.frmMultiSiteTimeSheets.SetFormClientSize(target, value)
    End Sub

    ''' <summary>
    ''' Both label helpers come from frmLorvoNoConfig; the value for SetLabelText is passed through
    ''' as Object with no conversion here.
    ''' </summary>
    Friend Shared Sub SetLabelAutoSize(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetLabelAutoSize(target, value)
    End Sub

    Friend Shared Sub SetLabelText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetLabelText(target, value)
    End Sub

    ''' <summary>
    ''' Pairs with ResumeControlLayout, which goes to a different form; each suspend needs a
    ''' matching resume or the layout of the control stays pending.
    ''' </summary>
    Friend Shared Sub SuspendControlLayout(ByVal control As Object)
        Global.WelroDex.frmImportAccruals.SuspendControlLayout(control)
    End Sub

    ''' <summary>
    ''' Every getter of this shape accepts an instance of this form or any form derived from it,
    ''' since DirectCast allows subclasses; Nothing as target raises NullReferenceException on the
    ''' field access, and before the designer has built the form the field itself can still be
    ''' Nothing.
    ''' </summary>
    Friend Shared Function GetAbsenteeReportMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).AbsenteeReportC019ToolStripMenuItem
    End Function

    Friend Shared Function GetAccessOldReportsMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).AccessOldReportsMenuToolStripMenuItem
    End Function

    Friend Shared Function GetAverageHourlyStaffCostsMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).AverageHourlyStaffCostsR001cToolStripMenuItem
    End Function

    Friend Shared Function GetBootReportMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).TheBOOTReportC016ToolStripMenuItem
    End Function

    ''' <summary>
    ''' Returns the field under its declared name; it is reached only through this getter here, with
    ''' no matching setter in this group.
    ''' </summary>
    Friend Shared Function GetBridaToLeaveEnquiryMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).BridaToOnlyLeaveEnquiryToolStripMenuItem
    End Function

    Friend Shared Function GetBudgetManagementReportMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).BudgetManagementReportR003ToolStripMenuItem
    End Function

    Friend Shared Function GetClockTimesVsPaysMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ClockTimesVsPaysc008ToolStripMenuItem
    End Function

    Friend Shared Function GetClockTimesVsRosterMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ClockTimesVsRosterC008ToolStripMenuItem
    End Function

    Friend Shared Function GetConfirmedDaysMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ConfirmedDaysC013fToolStripMenuItem
    End Function

    Friend Shared Function GetDailyStaffNotesMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).DailyStaffNotesT003ToolStripMenuItem
    End Function

    ''' <summary>
    ''' This field is one of the Protected WithEvents fields declared at the top of this class, so
    ''' derived forms can also read it directly.
    ''' </summary>
    Friend Shared Function GetDismissedNotificationsReportMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).DismissedNotificationsReportToolStripMenuItem
    End Function

    ''' <summary>
    ''' Casts to ToolStripDropDownItem rather than this form, so it works on any menu item,
    ''' drop-down button or split button and returns its live DropDownItems collection; changes to
    ''' that collection change the menu itself.
    ''' </summary>
    Friend Shared Function GetDropDownItems(ByVal target As Object) As Object
        Return DirectCast(target, ToolStripDropDownItem).DropDownItems
    End Function

    Friend Shared Function GetExcessiveSlMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ExcessiveSLToolStripMenuItem
    End Function

    Friend Shared Function GetExportStaffToFileMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ExportStaffToFileToolStripMenuItem
    End Function

    ''' <summary>
    ''' Returns cmFav, the favourites context menu, typed as Object; GetRemoveFavouriteMenuItem
    ''' returns one of the items used with it.
    ''' </summary>
    Friend Shared Function GetFavContextMenu(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).cmFav
    End Function

    Friend Shared Function GetGraphicalAnalysisMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).GraphicalAnalysisToolStripMenuItem
    End Function

    ''' <summary>
    ''' Returns the HR reports item, which SetHrReportsItem assigns.
    ''' </summary>
    Friend Shared Function GetHrReportsItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).HRReportsToolStripMenuItem
    End Function

    Friend Shared Function GetJobCostingMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).JobCostingC012ToolStripMenuItem
    End Function

    Friend Shared Function GetLeaveReportMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).LeaveReportMenuItem
    End Function

    Friend Shared Function GetLeaveRequestReportMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).LeaveRequestReportToolStripMenuItem
    End Function

    Friend Shared Function GetMainMenuStrip(ByVal target As Object) As Object
        ' The designer builds mnuStrip and makes it the form's MainMenuStrip only at its end.
        Return DirectCast(target, frmConsolidatedReports2).mnuStrip
    End Function

    Friend Shared Function GetMenuContainerPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).pnlMenuContainer
    End Function

    Friend Shared Function GetMenuGroupsPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).pnlMenuGroups
    End Function

    ''' <summary>
    ''' Returns the field declared inside the region near the top of the class; SetMenuTreeToCbItem
    ''' writes the same field.
    ''' </summary>
    Friend Shared Function GetMenuTreeToCbMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).MenuTreeToCBToolStripMenuItem
    End Function

    Friend Shared Function GetMobileClockTimesByDeptAndRoleMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).MobileClockTimesByDeptAndRoleC017aToolStripMenuItem
    End Function

    Friend Shared Function GetMultisiteTimesheetMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).MultisiteTimesheetC009ToolStripMenuItem
    End Function

    Friend Shared Function GetPayrollMenu(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).mnuPayroll
    End Function

    Friend Shared Function GetPaysHoursTimesMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).PaysHoursTimesR006ToolStripMenuItem
    End Function

    Friend Shared Function GetPaysManagementReportMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).PaysManagementReportR003ToolStripMenuItem
    End Function

    Friend Shared Function GetPaysSummaryMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).PaysSummaryR007ToolStripMenuItem
    End Function

    Friend Shared Function GetPrintClockTimesMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).PrintClockTimesT002ToolStripMenuItem
    End Function

    Friend Shared Function GetPrintRostersMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).PrintRostersR013ToolStripMenuItem
    End Function

    Friend Shared Function GetPrintSalesMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).PrintSalesToolStripMenuItem
    End Function

    Friend Shared Function GetProjectedLslMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ProjectedLSLToolStripMenuItem
    End Function

    Friend Shared Function GetPublishedChangesAuditMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).PublishedChangesAuditByEmployeeR016ToolStripMenuItem
    End Function

    Friend Shared Function GetReallocatedHoursMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ReallocatedHoursToolStripMenuItem
    End Function

    Friend Shared Function GetRemoveFavouriteMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).RemoveFavouriteToolStripMenuItem
    End Function

    Friend Shared Function GetRosterBudgetByTimesheetColumnsMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).RosterBudgetByTimesheetColumnsR009ToolStripMenuItem
    End Function

    Friend Shared Function GetRosterBudgetReportMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).RosterBudgetReportR008ToolStripMenuItem
    End Function

    Friend Shared Function GetRosterClockPaidExceptionsMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).RosterClockPaidExceptionsT005ToolStripMenuItem
    End Function

    Friend Shared Function GetRosteredHoursMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).RosteredHoursToolStripMenuItem
    End Function

    Friend Shared Function GetRosterTimesVsPaysMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).RosterTimesVsPaysc008ToolStripMenuItem
    End Function

    ''' <summary>
    ''' Returns the search panel; the text box inside it is reached separately through
    ''' GetSearchTextBox and replaced through SetSearchBox.
    ''' </summary>
    Friend Shared Function GetSearchPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).pnlSearch
    End Function

    Friend Shared Function GetSearchTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).txtSearch
    End Function

    Friend Shared Function GetSiteSpecificReportsMenu(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).tsSiteSpecificReports
    End Function

    Friend Shared Function GetStaffAnalysisMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).StaffAnalysisToolStripMenuItem
    End Function

    Friend Shared Function GetStaffCostsPerHourMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).StaffCostsPerHourToolStripMenuItem
    End Function

    Friend Shared Function GetStaffCountsByHourMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).StaffCountsByHourR001aToolStripMenuItem
    End Function

    ''' <summary>
    ''' Unlike most neighbours this returns a field with no ToolStripMenuItem suffix, so callers
    ''' must not assume it is a menu item when casting the result.
    ''' </summary>
    Friend Shared Function GetStaffEntitlements(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).StaffEntitlements
    End Function

    Friend Shared Function GetStaffListMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).StaffListToolStripMenuItem
    End Function

    Friend Shared Function GetStaffPortalReportsItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).StaffPortalReportsToolStripMenuItem
    End Function

    Friend Shared Function GetStaffSummaryByTimesheetMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).StaffSummaryByTimesheetToolStripMenuItem
    End Function

    ''' <summary>
    ''' Returns the field with the trailing 1 in its name, which is a separate field from any
    ''' unsuffixed one of similar name.
    ''' </summary>
    Friend Shared Function GetStaffWithClockInPasswordMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).StaffWithClockInPasswordC001aToolStripMenuItem1
    End Function

    Friend Shared Function GetStaffWithLeaveTemplateMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).StaffWithLeaveTemplateC001cToolStripMenuItem
    End Function

    Friend Shared Function GetTimesheetAdjustmentsMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).TimesheetAdjustmentsC009cToolStripMenuItem
    End Function

    Friend Shared Function GetTimesheetByColumnMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).TimesheetByColumnToolStripMenuItem
    End Function

    Friend Shared Function GetTimesheetHoursItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).TimesheetHoursToolStripMenuItem
    End Function

    Friend Shared Function GetTimesheetNotesMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).TimesheetNotesToolStripMenuItem
    End Function

    ''' <summary>
    ''' Casts to ToolStrip, so MenuStrip and ContextMenuStrip targets also work because both derive
    ''' from it; the Items collection returned is the live one.
    ''' </summary>
    Friend Shared Function GetToolStripItems(ByVal target As Object) As Object
        Return DirectCast(target, ToolStrip).Items
    End Function

    Friend Shared Function GetUnavailabilityRequestReportMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).UnavailabilityRequestReportToolStripMenuItem
    End Function

    Friend Shared Function GetUserAccessReportMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).UserAccessReportC018ToolStripMenuItem
    End Function

    Friend Shared Function GetViewTimesheetCalculationsMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ViewTimesheetCalculationsToolStripMenuItem
    End Function

    Friend Shared Function GetWhosHereMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).WhosHereToolStripMenuItem
    End Function

    ''' <summary>
    ''' Reads the IsAdmin property of a clAccess.User, whereas IsUserAdmin2 calls IsAdmin() on a
    ''' clAccess object; passing the wrong one of these two types to either method raises
    ''' InvalidCastException.
    ''' </summary>
    Friend Shared Function IsUserAdmin(ByVal target As Object) As Boolean
        Return DirectCast(target, clAccess.User).IsAdmin
    End Function

    ''' <summary>
    ''' Each setter of this shape casts value with DirectCast to ToolStripMenuItem, so Nothing
    ''' passes and clears the field, while another ToolStripItem kind such as a separator raises
    ''' InvalidCastException; clearing a WithEvents field leaves its Handles clauses bound to no
    ''' item, so its clicks reach no handler.
    ''' </summary>
    Friend Shared Sub SetAverageHourlyStaffCostsItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).AverageHourlyStaffCostsR001cToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetBootReportItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).TheBOOTReportC016ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    ''' <summary>
    ''' Writes the field read back by GetBudgetManagementReportMenuItem; the setter names are
    ''' shorter than the getter names, so match them by field, not by name.
    ''' </summary>
    Friend Shared Sub SetBudgetManagementItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).BudgetManagementReportR003ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetClockTimesVsPaysItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).ClockTimesVsPaysc008ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetClockTimesVsRosterItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).ClockTimesVsRosterC008ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    ''' <summary>
    ''' DirectCast to String does not convert, so passing an Integer or another non-String value
    ''' raises InvalidCastException, while Nothing passes through unchanged.
    ''' </summary>
    Friend Shared Sub SetControlText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Control).Text = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetDailyStaffNotesItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).DailyStaffNotesT003ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetDismissedNotificationsItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).DismissedNotificationsReportToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetGraphicalAnalysisItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).GraphicalAnalysisToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetHrReportsItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).HRReportsToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetLeaveRequestReportItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).LeaveRequestReportToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    ''' <summary>
    ''' The value must be a Panel or a type derived from Panel; a plain Control raises
    ''' InvalidCastException.
    ''' </summary>
    Friend Shared Sub SetMenuContainerPanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).pnlMenuContainer = DirectCast(value, Panel)
    End Sub

    Friend Shared Sub SetMenuGroupsPanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).pnlMenuGroups = DirectCast(value, Panel)
    End Sub

    ''' <summary>
    ''' Writes the Protected WithEvents field declared near the top, so the Handles clauses that
    ''' name it follow the new item.
    ''' </summary>
    Friend Shared Sub SetMenuTreeToCbItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).MenuTreeToCBToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetMultisiteTimesheetItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).MultisiteTimesheetC009ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    ''' <summary>
    ''' Replaces the payroll menu field only; items already inside the old menu are not moved into
    ''' the new one.
    ''' </summary>
    Friend Shared Sub SetPayrollMenu(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).mnuPayroll = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetPaysHoursTimesItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).PaysHoursTimesR006ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetPaysManagementItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).PaysManagementReportR003ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetPrintClockTimesItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).PrintClockTimesT002ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetPrintRostersItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).PrintRostersR013ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetPrintSalesItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).PrintSalesToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetProjectedLslItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).ProjectedLSLToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetPublishedChangesAuditItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).PublishedChangesAuditByEmployeeR016ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetReallocatedHoursItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).ReallocatedHoursToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetRosterBudgetByTimesheetItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).RosterBudgetByTimesheetColumnsR009ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetRosterBudgetReportItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).RosterBudgetReportR008ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetRosterClockPaidExceptionsItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).RosterClockPaidExceptionsT005ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetRosteredHoursItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).RosteredHoursToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    ''' <summary>
    ''' Requires a TextBox or a subclass of TextBox; the search panel that hosts it is replaced
    ''' separately through SetMenuContainerPanel and its neighbours.
    ''' </summary>
    Friend Shared Sub SetSearchBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).txtSearch = DirectCast(value, TextBox)
    End Sub

    ''' <summary>
    ''' Writes the field declared with the short type name near the top; it is the same
    ''' ToolStripMenuItem type as the other setters use.
    ''' </summary>
    Friend Shared Sub SetSiteSpecificReportsMenu(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).tsSiteSpecificReports = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetStaffAnalysisItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).StaffAnalysisToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetStaffCostsPerHourItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).StaffCostsPerHourToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetStaffListItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).StaffListToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetStaffPortalReportsItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).StaffPortalReportsToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetStaffSummaryByTimesheetItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).StaffSummaryByTimesheetToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetStaffWithLeaveTemplateItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).StaffWithLeaveTemplateC001cToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetTimesheetAdjustmentsItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).TimesheetAdjustmentsC009cToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetTimesheetHoursItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).TimesheetHoursToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetTimesheetNotesItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).TimesheetNotesToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    ''' <summary>
    ''' Like SetControlText, these item setters cast the value to String without converting, so only
    ''' String or Nothing is accepted.
    ''' </summary>
    Friend Shared Sub SetToolStripItemName(ByVal target As Object, ByVal value As Object)
        DirectCast(target, ToolStripItem).Name = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Sets the item's Size directly; the value is a Drawing.Size passed by value, so later changes
    ''' to the caller's copy have no effect.
    ''' </summary>
    Friend Shared Sub SetToolStripItemSize(ByVal target As Object, ByVal value As Drawing.Size)
        DirectCast(target, ToolStripItem).Size = value
    End Sub

    Friend Shared Sub SetToolStripItemText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, ToolStripItem).Text = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' ToolStripItem.Visible reads back True only while the item and its owner are both shown, so
    ''' after setting True here a read can still give False while the menu is closed; Available
    ''' holds the value that was set.
    ''' </summary>
    Friend Shared Sub SetToolStripItemVisible(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ToolStripItem).Visible = value
    End Sub

    Friend Shared Sub SetUserAccessReportItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).UserAccessReportC018ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetViewTimesheetCalculationsItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).ViewTimesheetCalculationsToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetWhosHereItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).WhosHereToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    ''' <summary>
    ''' Casts to Control, so it works on the form itself or on any panel, and returns the live
    ''' Controls collection.
    ''' </summary>
    Friend Shared Function GetControlsCollection(ByVal target As Object) As Object
        Return DirectCast(target, Control).Controls
    End Function

    ''' <summary>
    ''' Returns the unsuffixed exit item; GetFirstExitMenuItem returns the separate field with a
    ''' trailing 1, and SetExitMenuItem writes only the unsuffixed one.
    ''' </summary>
    Friend Shared Function GetExitMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ExitToolStripMenuItem
    End Function

    Friend Shared Function GetFirstExitMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ExitToolStripMenuItem1
    End Function

    Friend Shared Function GetClockTimesItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ClockTimesToolStripMenuItem
    End Function

    ''' <summary>
    ''' The field name ends in ToolStripMenu rather than ToolStripMenuItem; it is returned as
    ''' declared.
    ''' </summary>
    Friend Shared Function GetAvailabilityMenu(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).AvailabilityToolStripMenu
    End Function

    Friend Shared Function GetAccrualsMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).AccrualsC005ToolStripMenuItem
    End Function

    Friend Shared Function GetStaffWithQualificationsMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).StaffWithQualificiationsC001bToolStripMenuItem
    End Function

    Friend Shared Function GetTurnoverMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).TurnoverToolStripMenuItem
    End Function

    ''' <summary>
    ''' Returns the field named ToolStripMenuItem1, which SetFirstMenuItem writes;
    ''' GetSecondaryMenuItem and SetSecondMenuItem pair the same way on ToolStripMenuItem2.
    ''' </summary>
    Friend Shared Function GetGeneralMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ToolStripMenuItem1
    End Function

    ''' <summary>
    ''' The field name is spelt RosteToolStripMenuItem and SetRosteItem writes it under that
    ''' spelling.
    ''' </summary>
    Friend Shared Function GetRosterMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).RosteToolStripMenuItem
    End Function

    Friend Shared Function GetRosterVsPaysMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).RosterVsPaysC008ToolStripMenuItem
    End Function

    Friend Shared Function GetClockTimesByDeptAndRoleMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ClockTimesByDeptAndRoleC017ToolStripMenuItem
    End Function

    Friend Shared Function GetSecondaryMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).ToolStripMenuItem2
    End Function

    Friend Shared Function GetSalesWagesMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).SalesWagesToolStripMenuItem
    End Function

    ''' <summary>
    ''' Returns the unsuffixed field; GetSalesAndWagesSecondaryMenuItem returns the separate field
    ''' with a trailing 1, and SetSalesAndWagesItem writes only the unsuffixed one.
    ''' </summary>
    Friend Shared Function GetSalesAndWagesMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).SalesAndWagesToolStripMenuItem
    End Function

    ''' <summary>
    ''' Returns the R005 field, which SetSalesWagesGraphsItem writes; SetSalesAndWagesGraphsItem
    ''' writes the other graphs field returned by GetSalesAndWagesGraphsMenuItem.
    ''' </summary>
    Friend Shared Function GetSalesAndWagesGraphsReportMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).SalesAndWagesGraphsR005ToolStripMenuItem
    End Function

    Friend Shared Function GetSalesAndWagesSecondaryMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).SalesAndWagesToolStripMenuItem1
    End Function

    Friend Shared Function GetSalesAndWagesGraphsMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).SalesAndWagesGraphsToolStripMenuItem
    End Function

    ''' <summary>
    ''' Returns the field Label1 under its declared name, typed as Object.
    ''' </summary>
    Friend Shared Function GetCaptionLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmConsolidatedReports2).Label1
    End Function

    ''' <summary>
    ''' Writes only the unsuffixed exit field read by GetExitMenuItem, never the one read by
    ''' GetFirstExitMenuItem.
    ''' </summary>
    Friend Shared Sub SetExitMenuItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).ExitToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetLeaveReportItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).LeaveReportMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetTurnoverItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).TurnoverToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetFirstMenuItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).ToolStripMenuItem1 = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetRosteItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).RosteToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetRosterVsPaysItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).RosterVsPaysC008ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetClockTimesByDeptAndRoleItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).ClockTimesByDeptAndRoleC017ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetSecondMenuItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).ToolStripMenuItem2 = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetSalesWagesItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).SalesWagesToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetSalesAndWagesItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).SalesAndWagesToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    ''' <summary>
    ''' Despite its shorter name this writes SalesAndWagesGraphsR005ToolStripMenuItem, the field
    ''' that GetSalesAndWagesGraphsReportMenuItem reads.
    ''' </summary>
    Friend Shared Sub SetSalesWagesGraphsItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).SalesAndWagesGraphsR005ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    ''' <summary>
    ''' Writes SalesAndWagesGraphsToolStripMenuItem, the field GetSalesAndWagesGraphsMenuItem reads,
    ''' not the R005 one.
    ''' </summary>
    Friend Shared Sub SetSalesAndWagesGraphsItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).SalesAndWagesGraphsToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    ''' <summary>
    ''' Casts the value to ToolTip and stores it in mnuTT; tool tips already shown through the old
    ''' object are not moved to the new one.
    ''' </summary>
    Friend Shared Sub SetToolTip(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmConsolidatedReports2).mnuTT = DirectCast(value, ToolTip)
    End Sub

    ''' <summary>
    ''' Calls SuspendLayout on the target; calls nest, and layout stays suspended until a matching
    ''' number of ResumeLayout calls have been made.
    ''' </summary>
    Friend Shared Sub SuspendChildLayout(ByVal target As Object)
        DirectCast(target, Control).SuspendLayout()
    End Sub

    ''' <summary>
    ''' With performLayout True, any layout held back since the matching SuspendLayout runs at once;
    ''' with False, it waits for the next layout pass.
    ''' </summary>
    Friend Shared Sub ResumeLayoutAfterUpdate(ByVal target As Object, ByVal performLayout As Boolean)
        DirectCast(target, Control).ResumeLayout(performLayout)
    End Sub

    ''' <summary>
    ''' ImageScalingSize applies to items whose ImageScaling is SizeToFit, and the target must be a
    ''' ToolStrip or a subclass such as MenuStrip.
    ''' </summary>
    Friend Shared Sub SetToolStripImageScale(ByVal target As Object, ByVal value As Size)
        DirectCast(target, ToolStrip).ImageScalingSize = value
    End Sub

    ''' <summary>
    ''' The items are added in array order, so their position in the menu follows the array; a
    ''' Nothing array raises ArgumentNullException.
    ''' </summary>
    Friend Shared Sub AddToolStripItems(ByVal target As Object, ByVal value As ToolStripItem())
        DirectCast(target, ToolStripItemCollection).AddRange(value)
    End Sub

    ''' <summary>
    ''' Controls only whether the shortcut text is drawn beside the item; a ShortcutKeys value set
    ''' on the item still works when this is False.
    ''' </summary>
    Friend Shared Sub SetMenuItemShowShortcutKeys(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ToolStripMenuItem).ShowShortcutKeys = value
    End Sub

    ''' <summary>
    ''' Enum.HasFlag is True only when every bit of permission is set on the user, so a value
    ''' combining two flags needs both; a permission value with no bits set is always reported as
    ''' held.
    ''' </summary>
    Friend Shared Function HasUserPermission(ByVal target As Object, ByVal permission As enumUserPerm) As Boolean
        Return DirectCast(target, clAccess.User).Permissions.HasFlag(permission)
    End Function

    ''' <summary>
    ''' Unlike HasUserPermission this casts to clAccess rather than clAccess.User and leaves the
    ''' decision to its Allowed method.
    ''' </summary>
    Friend Shared Function CheckUserAllowed(ByVal target As Object, ByVal permission As enumUserPerm) As Boolean
        Return DirectCast(target, clAccess).Allowed(permission)
    End Function

    Friend Shared Function IsUserAdmin2(ByVal target As Object) As Boolean
        Return DirectCast(target, clAccess).IsAdmin()
    End Function

    ''' <summary>
    ''' Casts to clGroups.clPayGroup and returns its UsesAccruals result; any other target type
    ''' raises InvalidCastException.
    ''' </summary>
    Friend Shared Function PayGroupUsesAccruals(ByVal target As Object) As Boolean
        Return DirectCast(target, clGroups.clPayGroup).UsesAccruals()
    End Function

    ''' <summary>
    ''' The refresh command of the form (RefreshForm): the report menus are rebuilt.
    ''' </summary>
    Friend Shared Sub ShowBudgetSheetReport(ByVal target As Object)
        ' Only works on this form or a form derived from it; any other target raises
        ' InvalidCastException before RefreshMenus is reached.
        DirectCast(target, frmConsolidatedReports2).RefreshMenus()
    End Sub
End Class
End Namespace
