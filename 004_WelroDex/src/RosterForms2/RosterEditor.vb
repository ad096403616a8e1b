' Declares the control fields, the disposal and a large set of shared helpers for the roster
' editor user control. Every helper takes its arguments and returns its results as Object, so
' types are checked only at run time. The helpers fall into three groups. Forwarders pass their
' arguments unchanged to static routines on other forms and modules. Accessors cast a target to
' RosterEditor and either read one of its control fields or replace it. Small setters cast a
' control to a Windows Forms base type and assign one property. The shared _instance reference is
' the only state here that spans editors.
Imports System.Runtime.InteropServices
Imports ObsaTo

Namespace RosterForms2
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class RosterEditor
    Inherits WelroDex.uctRosterAPIv2_0

    'Required by the Windows Form Designer
    Private _components10 As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls. Assigning a new control to a field
    ''' moves those handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    ''' <summary>
    ''' ButtonListPanel is the type that SetPanelButtonWidth casts to, so that helper can be pointed
    ''' at this field's control.
    ''' </summary>
    Friend WithEvents scrDays As ClientControls.ButtonListPanel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents nbClose As WelroDex.NewButton
    Friend WithEvents nlbDailyNotes As WelroDex.NewLabel
    Friend WithEvents nbtAdd As WelroDex.NewButton
    Friend WithEvents cboCopyFrom As WelroDex.NewCombo
    Friend WithEvents ntbDailyNotes As WelroDex.NewTextBox
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBelowTop As System.Windows.Forms.Panel
    Friend WithEvents nbtPrint As WelroDex.NewButton
    Friend WithEvents nbtUndo As WelroDex.NewButton
    Friend WithEvents cboDepartments As WelroDex.NewCombo
    Friend WithEvents chkRosterByStaffMember As WelroDex.NewCheckBox
    Friend WithEvents cboSort As WelroDex.NewCombo
    Friend WithEvents nbtRedo As WelroDex.NewButton
    Friend WithEvents pnlRoster As System.Windows.Forms.Panel
    Friend WithEvents nlbtnFinalise As WelroDex.NewButton
    Friend WithEvents nbtnClearDay As WelroDex.NewButton
    Friend WithEvents nlchkCostPerShift As WelroDex.NewCheckBox
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nlbCostFor As WelroDex.NewLabel
    Friend WithEvents nlbHoursFor As WelroDex.NewLabel
    Friend WithEvents nlbHoursRostered As WelroDex.NewLabel
    Friend WithEvents btnPublish As WelroDex.NewButton
    Friend WithEvents btnSave As WelroDex.NewButton
    Friend WithEvents btnDelete As WelroDex.NewButton
    Friend WithEvents nlbCost As WelroDex.NewLabel
    Friend WithEvents nllblChildCount As WelroDex.NewLabel
    ''' <summary>
    ''' This field is read through GetChildCountUpDown and replaced through SetChildCountUpDown. The
    ''' paired label nllblChildCount has its own getter and setter, so the two controls can be
    ''' swapped independently of each other.
    ''' </summary>
    Friend WithEvents nlnudChildCount As WelroDex.NewNumericUpDown
    Friend WithEvents nbtCopyTo As WelroDex.NewButton
    Friend WithEvents lbPublicHoliday As System.Windows.Forms.Label

    ''' <summary>
    ''' Dim at class level makes this field Private. Until something assigns it, it holds the
    ''' enumeration member whose value is zero.
    ''' </summary>
    Dim _sortOrder As WelroDex.modEnums.enmRosterSort

    ''' <summary>
    ''' Shared, so a single reference is held for every editor in the process, and each assignment
    ''' replaces the previous one.
    ''' </summary>
    Friend Shared _instance As RosterEditor

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even when disposing the component container
        ' throws, so the control's own handle and child controls are still released.
        Try
            ' When disposing is False the call comes from the finalizer, and managed components
            ' must not be touched then. The container is Nothing if the designer never created any
            ' components.
            If disposing AndAlso _components10 IsNot Nothing Then
                _components10.Dispose()
            End If
        Finally
            ' The disposing flag is passed through unchanged, so the base class applies the same
            ' split between a managed call and a finalizer call.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up a message by numeric id in the shared string table. The result is typed Object, so
    ''' callers cast or convert it before use. Nothing here checks the range of the id.
    ''' </summary>
    Friend Shared Function GetObjectByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' From here on, each forwarder passes its arguments unchanged to a static routine on another
    ''' form or module. Behaviour, validation and any exceptions all come from that routine, not
    ''' from this class.
    ''' </summary>
    Friend Shared Sub AddControlToCollection(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmNewLookSettingsRoster.AddControlToCollection(target, value)
    End Sub

    ''' <summary>
    ''' Passes the staff list straight to the availability form's conversion and returns its result
    ''' as Object. Nothing is cast here.
    ''' </summary>
    Friend Shared Function ConvertStaffForPrinting(ByVal staffList As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.ConvertStaffForPrinting(staffList)
    End Function

    Friend Shared Function ConvertToString(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.ConvertToString(a)
    End Function

    ''' <summary>
    ''' Returns the Boolean result of the publishing module's delete call as it comes back. SiteCode
    ''' and ForRosterDate are passed in the same order and are not checked here.
    ''' </summary>
    Friend Shared Function DeletePublishedRosterSnapshot(ByVal SiteCode As String, ByVal ForRosterDate As Date) As Boolean
        Return Global.WelroDex.modRosterPublishing.DeletePublishedRosterSnapShot(SiteCode, ForRosterDate)
    End Function

    ''' <summary>
    ''' The credentials and the site name are passed through as Object, with no checks and no
    ''' storage here. alsoForceOrigLoginDetails is the only typed argument and is forwarded as
    ''' given.
    ''' </summary>
    Friend Shared Sub ForceLogin(ByVal userName As Object, ByVal password As Object, ByVal siteName As Object, ByVal alsoForceOrigLoginDetails As Boolean)
        Global.CompilerShims.RosterHelpers.ForceLogin(userName, password, siteName, alsoForceOrigLoginDetails)
    End Sub

    Friend Shared Function GetFlatAppearance(ByVal target As Object) As Object
        Return Global.WelroDex.frmNewLookImportDepartmentsAndRoles.GetFlatAppearance(target)
    End Function

    ''' <summary>
    ''' The start date comes entirely from the helper. rosterItem is passed as Object, so its type
    ''' is checked there, not here.
    ''' </summary>
    Friend Shared Function GetRosterStartDate(ByVal rosterItem As Object) As Date
        Return Global.CompilerShims.RosterHelpers.GetRosterStartDate(rosterItem)
    End Function

    ''' <summary>
    ''' Each call asks the settings form again; the result is not cached in this class.
    ''' </summary>
    Friend Shared Function IsDebuggerAttached() As Boolean
        Return Global.WelroDex.frmNewLookSettingsRoster.IsDebuggerAttached()
    End Function

    Friend Shared Sub RefreshControl(ByVal control As Object)
        Global.App.RosterHelpers.RefreshControl(control)
    End Sub

    ''' <summary>
    ''' Typed value parameters such as SizeF, Color, FlatStyle and Padding are checked at compile
    ''' time. The target is Object and is only checked when the forwarded routine uses it.
    ''' </summary>
    Friend Shared Sub SetAutoScaleDimensions(ByVal target As Object, ByVal value As SizeF)
        Global.WelroDex.frmSMSSend.SetAutoScaleDimensions(target, value)
    End Sub

    Friend Shared Sub SetButtonAutoSize(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmMultiSiteTimeSheets.SetButtonAutoSize(target, value)
    End Sub

    Friend Shared Sub SetButtonBackColour(ByVal target As Object, ByVal value As Color)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetButtonBackColour(target, value)
    End Sub

    Friend Shared Sub SetButtonFlatStyle(ByVal target As Object, ByVal value As FlatStyle)
        Global.App.RosterSelection.DayGroupForm.SetButtonFlatStyle(target, value)
    End Sub

    Friend Shared Sub SetButtonHighlight(ByVal a As Object, ByVal value As Boolean)
        Global.WelroDex.frmNewLookSettingsLeave.SetButtonHighlight(a, value)
    End Sub

    Friend Shared Sub SetButtonInactiveTextColour(ByVal a As Object, ByVal value As Color)
        Global.WelroDex.frmNewLookSettingsLeave.SetButtonInactiveTextColour(a, value)
    End Sub

    Friend Shared Sub SetButtonInvertBorder(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetButtonInvertBorder(target, value)
    End Sub

    Friend Shared Sub SetButtonOverrideColours(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetButtonOverrideColours(target, value)
    End Sub

    ''' <summary>
    ''' The value must be a member of NewButton's nested NewButtonStyle enumeration, while the
    ''' target itself stays untyped.
    ''' </summary>
    Friend Shared Sub SetButtonStyle(ByVal target As Object, ByVal value As WelroDex.NewButton.NewButtonStyle)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetButtonStyle(target, value)
    End Sub

    Friend Shared Sub SetButtonVeryRound(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetButtonVeryRound(target, value)
    End Sub

    Friend Shared Sub SetCheckBoxAutoSize(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetCheckBoxAutoSize(target, value)
    End Sub

    Friend Shared Sub SetCheckBoxHighlight(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetCheckBoxHighlight(target, value)
    End Sub

    Friend Shared Sub SetComboCheckBoxes(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetComboCheckBoxes(target, value)
    End Sub

    Friend Shared Sub SetComboDropDownStyle(ByVal target As Object, ByVal value As ComboBoxStyle)
        Global.WelroDex.frmLorvoNoConfig.SetComboDropDownStyle(target, value)
    End Sub

    Friend Shared Sub SetComboFlatStyle(ByVal target As Object, ByVal value As FlatStyle)
        Global.WelroDex.frmLorvoNoConfig.SetComboFlatStyle(target, value)
    End Sub

    ''' <summary>
    ''' Unlike the typed colour and style setters, the font arrives as Object here. A value that is
    ''' not a Font is therefore caught only by the forwarded routine.
    ''' </summary>
    Friend Shared Sub SetComboFont(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetComboFont(target, value)
    End Sub

    Friend Shared Sub SetComboForceAtLeastOneCheck(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetComboForceAtLeastOneCheck(target, value)
    End Sub

    Friend Shared Sub SetComboForceRounded(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetComboForceRounded(target, value)
    End Sub

    Friend Shared Sub SetComboHighlight(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetComboHighlight(target, value)
    End Sub

    Friend Shared Sub SetComboInvertBorder(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetComboInvertBorder(target, value)
    End Sub

    Friend Shared Sub SetComboPopupThreshold(ByVal target As Object, ByVal value As Integer)
        Global.WelroDex.frmLorvoNoConfig.SetComboPopupThreshold(target, value)
    End Sub

    ''' <summary>
    ''' The index is forwarded as given. Any range check, and what an index of -1 does, depend on
    ''' the AvailabilityForm routine.
    ''' </summary>
    Friend Shared Sub SetComboSelectedIndex(ByVal comboBox As Object, ByVal index As Integer)
        Global.Availability.Dialogs.AvailabilityForm.SetComboSelectedIndex(comboBox, index)
    End Sub

    Friend Shared Sub SetComboStyle(ByVal a As Object, ByVal value As WelroDex.NewCombo.NewComboStyle)
        Global.WelroDex.frmNewLookSettingsLeave.SetComboStyle(a, value)
    End Sub

    Friend Shared Sub SetControlBackColour(ByVal target As Object, ByVal value As Color)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetControlBackColour(target, value)
    End Sub

    Friend Shared Sub SetControlEnabled(ByVal control As Object, ByVal enabled As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlEnabled(control, enabled)
    End Sub

    Friend Shared Sub SetControlFont(ByVal target As Object, ByVal value As Object)
        Global.App.RosterSelection.DayGroupForm.SetControlFont(target, value)
    End Sub

    Friend Shared Sub SetControlForeColour(ByVal target As Object, ByVal value As Color)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetControlForeColour(target, value)
    End Sub

    Friend Shared Sub SetControlLocation(ByVal target As Object, ByVal value As Point)
        Global.App.RosterSelection.DayGroupForm.SetControlLocation(target, value)
    End Sub

    Friend Shared Sub SetControlMargin(ByVal target As Object, ByVal value As Padding)
        Global.App.RosterSelection.DayGroupForm.SetControlMargin(target, value)
    End Sub

    Friend Shared Sub SetControlMaximumSize(ByVal a As Object, ByVal b As Size)
        Global.WelroDex.frmNewLookSettingsLeave.SetControlMaximumSize(a, b)
    End Sub

    Friend Shared Sub SetControlPadding(ByVal target As Object, ByVal value As Padding)
        Global.App.RosterSelection.DayGroupForm.SetControlPadding(target, value)
    End Sub

    Friend Shared Sub SetControlTabStop(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetControlTabStop(target, value)
    End Sub

    Friend Shared Sub SetFlatBorderSize(ByVal a As Object, ByVal b As Integer)
        Global.WelroDex.frmNewLookSettingsLeave.SetFlatBorderSize(a, b)
    End Sub

    Friend Shared Sub SetNumericMinimum(ByVal a As Object, ByVal value As Decimal)
        Global.WelroDex.frmNewLookSettingsLeave.SetNumericMinimum(a, value)
    End Sub

    Friend Shared Sub SetTextBoxMultiline(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetTextBoxMultiline(target, value)
    End Sub

    ''' <summary>
    ''' Returns whatever DialogResult the forwarded uctSales routine produces. The buttons argument
    ''' is passed through untouched.
    ''' </summary>
    Friend Shared Function ShowMessageBox(ByVal owner As Object, ByVal messageText As Object, ByVal caption As Object, ByVal buttons As MessageBoxButtons) As DialogResult
        Return Global.WelroDex.uctSales.ShowMessageBox(owner, messageText, caption, buttons)
    End Function

    ''' <summary>
    ''' This accessor sets the pattern for the rest of the group. DirectCast does no conversion, so
    ''' target must be a RosterEditor or a subclass, or InvalidCastException is thrown. A Nothing
    ''' target passes the cast and then throws NullReferenceException when the field is read. The
    ''' control comes back as Object, so callers cast it to its real type.
    ''' </summary>
    Friend Shared Function GetAddButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nbtAdd
    End Function

    ''' <summary>
    ''' Expects the allowance List itself, not a RosterEditor, and returns the number of items in
    ''' it; an empty list yields 0.
    ''' </summary>
    Friend Shared Function GetAllowanceCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of WelroDex.clSiteSettings.clAllowance)).Count
    End Function

    Friend Shared Function GetBelowTopPanel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).pnlBelowTop
    End Function

    ''' <summary>
    ''' Reads the same nllblChildCount field that SetChildCountLabel replaces, so after a swap it
    ''' returns the new label.
    ''' </summary>
    Friend Shared Function GetChildCountLabel2(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nllblChildCount
    End Function

    Friend Shared Function GetChildCountUpDown(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nlnudChildCount
    End Function

    Friend Shared Function GetChildrenPerDayUpDown(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).updChildrenPerDay
    End Function

    Friend Shared Function GetCloseButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nbClose
    End Function

    Friend Shared Function GetCommandsGroup(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).grpCommands
    End Function

    Friend Shared Function GetCopyFromCombo(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).cboCopyFrom
    End Function

    Friend Shared Function GetCopyToButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nbtCopyTo
    End Function

    Friend Shared Function GetCostForLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nlbCostFor
    End Function

    Friend Shared Function GetCostLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nlbCost
    End Function

    Friend Shared Function GetCostPerShiftCheck(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nlchkCostPerShift
    End Function

    ''' <summary>
    ''' Returns the same nlchkCostPerShift control as GetCostPerShiftCheck, so both accessors see
    ''' any replacement made to that field.
    ''' </summary>
    Friend Shared Function GetCostPerShiftCheckBox3(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nlchkCostPerShift
    End Function

    Friend Shared Function GetDailyHoursHeadingLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor)._lblDailyHoursHeading
    End Function

    Friend Shared Function GetDailyHoursLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).lblDailyHours
    End Function

    Friend Shared Function GetDailyNotesBox(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).ntbDailyNotes
    End Function

    Friend Shared Function GetDailyNotesLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).lblDailyNotes
    End Function

    Friend Shared Function GetDayGroup(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).grpDay
    End Function

    Friend Shared Function GetDeleteButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).btnDelete
    End Function

    ''' <summary>
    ''' Reads the same field as GetDeleteButton; both follow any replacement made through
    ''' SetDeleteButton.
    ''' </summary>
    Friend Shared Function GetDeleteControl(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).btnDelete
    End Function

    Friend Shared Function GetDepartmentsCombo(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).cboDepartments
    End Function

    Friend Shared Function GetFinaliseButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nlbtnFinalise
    End Function

    Friend Shared Function GetHoursForLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nlbHoursFor
    End Function

    Friend Shared Function GetHoursRadio(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).radHours
    End Function

    Friend Shared Function GetHoursRosteredLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nlbHoursRostered
    End Function

    Friend Shared Function GetHoursTab2(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).tabHours
    End Function

    Friend Shared Function GetMainPanel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).pnlMain
    End Function

    Friend Shared Function GetPrintButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nbtPrint
    End Function

    Friend Shared Function GetPublicHolidayLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).lbPublicHoliday
    End Function

    Friend Shared Function GetPublishButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).btnPublish
    End Function

    Friend Shared Function GetPublishedLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).lblPublished
    End Function

    Friend Shared Function GetRedoButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nbtRedo
    End Function

    Friend Shared Function GetRosterByStaffCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).chkRosterByStaffMember
    End Function

    Friend Shared Function GetRosterPanel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).pnlRoster
    End Function

    Friend Shared Function GetRosterTabControl2(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).tbcRoster
    End Function

    Friend Shared Function GetSaveButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).btnSave
    End Function

    Friend Shared Function GetSortCombo(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).cboSort
    End Function

    ''' <summary>
    ''' Takes a staff list item, not the editor, and returns its OldStaffCode as Object. A Nothing
    ''' item throws NullReferenceException after the cast.
    ''' </summary>
    Friend Shared Function GetStaffCode(ByVal target As Object) As Object
        Return DirectCast(target, Core.StaffListItem).OldStaffCode
    End Function

    ''' <summary>
    ''' The cast requires the StaffListItem form of APICustomMongoList, so a list built over another
    ''' item type throws InvalidCastException. An empty list returns 0.
    ''' </summary>
    Friend Shared Function GetStaffCount(ByVal target As Object) As Integer
        Return DirectCast(target, Core.APICustomMongoList(Of Core.StaffListItem)).Count
    End Function

    ''' <summary>
    ''' Unlike GetStaffCount and GetAllowanceCount, which cast the list themselves, this count is
    ''' delegated to frmSMSSend.
    ''' </summary>
    Friend Shared Function GetStringListCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetStringListCount(target)
    End Function

    Friend Shared Function GetTimesRadio(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).radTimes
    End Function

    Friend Shared Function GetTopPanel(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).pnlTop
    End Function

    Friend Shared Function GetUndoButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterEditor).nbtUndo
    End Function

    ''' <summary>
    ''' The query is forwarded as is, and nothing here caches the result, so each call asks
    ''' AvailabilityForm again.
    ''' </summary>
    Friend Shared Function IsPayrollMode() As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsPayrollMode()
    End Function

    ''' <summary>
    ''' This setter sets the pattern for the rest of the group: value is cast to the field's
    ''' declared type and stored. Nothing is allowed and leaves the field empty; the getter then
    ''' returns Nothing, and the field's Handles handlers have no control to fire from. Only the
    ''' field changes. The old control stays in its parent's Controls collection unless it is
    ''' removed elsewhere.
    ''' </summary>
    Friend Shared Sub SetAddButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).nbtAdd = DirectCast(value, WelroDex.NewButton)
    End Sub

    ''' <summary>
    ''' Button text goes through frmLorvoNoConfig's routine rather than a direct cast, so this
    ''' method itself puts no type requirement on target.
    ''' </summary>
    Friend Shared Sub SetButtonText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetButtonText(target, value)
    End Sub

    Friend Shared Sub SetChildCountLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).nllblChildCount = DirectCast(value, WelroDex.NewLabel)
    End Sub

    Friend Shared Sub SetChildCountUpDown(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).nlnudChildCount = DirectCast(value, WelroDex.NewNumericUpDown)
    End Sub

    Friend Shared Sub SetClearDayButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).nbtnClearDay = DirectCast(value, WelroDex.NewButton)
    End Sub

    Friend Shared Sub SetCloseButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).nbClose = DirectCast(value, WelroDex.NewButton)
    End Sub

    ''' <summary>
    ''' DirectCast to String performs no conversion. value must already be a String or Nothing, so a
    ''' boxed number throws InvalidCastException instead of becoming text.
    ''' </summary>
    Friend Shared Sub SetComboText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, WelroDex.NewCombo).Text = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Anchor values combine as flags. For example, AnchorStyles.Top Or AnchorStyles.Right keeps
    ''' the control's distance to the top and right edges fixed as the parent resizes.
    ''' </summary>
    Friend Shared Sub SetControlAnchor(ByVal control As Object, ByVal anchor As AnchorStyles)
        Global.WelroDex.Xero.modXero.SetControlAnchor(control, anchor)
    End Sub

    ''' <summary>
    ''' A docked control's position among its siblings decides which edge space it takes;
    ''' SetControlChildIndex shows how index order affects this.
    ''' </summary>
    Friend Shared Sub SetControlDock(ByVal target As Object, ByVal value As DockStyle)
        Global.WelroDex.frmMultiSiteTimeSheets.SetControlDock(target, value)
    End Sub

    ''' <summary>
    ''' Sets MinimumSize directly on any Control. A minimum of 0x0 means no lower bound, and a
    ''' minimum larger than the current size grows the control to meet it.
    ''' </summary>
    Friend Shared Sub SetControlMinimumSize(ByVal target As Object, ByVal value As Size)
        DirectCast(target, Control).MinimumSize = value
    End Sub

    Friend Shared Sub SetControlName(ByVal control As Object, ByVal value As Object)
        Global.WelroDex.frmImportAccruals.SetControlName(control, value)
    End Sub

    Friend Shared Sub SetControlSize(ByVal target As Object, ByVal value As Size)
        Global.App.RosterSelection.DayGroupForm.SetControlSize(target, value)
    End Sub

    ''' <summary>
    ''' Tab index orders keyboard focus among siblings. Where two siblings share a value, z-order
    ''' decides between them.
    ''' </summary>
    Friend Shared Sub SetControlTabIndex(ByVal target As Object, ByVal value As Integer)
        Global.App.RosterSelection.DayGroupForm.SetControlTabIndex(target, value)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    Friend Shared Sub SetCopyToButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).nbtCopyTo = DirectCast(value, WelroDex.NewButton)
    End Sub

    Friend Shared Sub SetCostLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).nlbCost = DirectCast(value, WelroDex.NewLabel)
    End Sub

    Friend Shared Sub SetDailyNotesBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).ntbDailyNotes = DirectCast(value, WelroDex.NewTextBox)
    End Sub

    Friend Shared Sub SetDeleteButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).btnDelete = DirectCast(value, WelroDex.NewButton)
    End Sub

    Friend Shared Sub SetHoursForLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).nlbHoursFor = DirectCast(value, WelroDex.NewLabel)
    End Sub

    Friend Shared Sub SetHoursRosteredLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).nlbHoursRostered = DirectCast(value, WelroDex.NewLabel)
    End Sub

    Friend Shared Sub SetLabelAutoSize(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetLabelAutoSize(target, value)
    End Sub

    Friend Shared Sub SetLabelText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetLabelText(target, value)
    End Sub

    ''' <summary>
    ''' Casts to the Windows Forms Label type, so it works for lbPublicHoliday and for any control
    ''' deriving from Label.
    ''' </summary>
    Friend Shared Sub SetLabelTextAlign(ByVal target As Object, ByVal value As ContentAlignment)
        DirectCast(target, Label).TextAlign = value
    End Sub

    ''' <summary>
    ''' ListControl is the shared base of ComboBox and ListBox, so either can be passed.
    ''' </summary>
    Friend Shared Sub SetListFormattingEnabled(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ListControl).FormattingEnabled = value
    End Sub

    Friend Shared Sub SetMainPanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).pnlMain = DirectCast(value, Panel)
    End Sub

    Friend Shared Sub SetNumericFont(ByVal target As Object, ByVal value As Object)
        DirectCast(target, WelroDex.NewNumericUpDown).Font = DirectCast(value, Font)
    End Sub

    ''' <summary>
    ''' Maximum is set directly on NewNumericUpDown, while the minimum goes through the routine that
    ''' SetNumericMinimum forwards to.
    ''' </summary>
    Friend Shared Sub SetNumericMaximum(ByVal target As Object, ByVal value As Decimal)
        DirectCast(target, WelroDex.NewNumericUpDown).Maximum = value
    End Sub

    ''' <summary>
    ''' AutoScrollMargin adds space beyond the outermost child when the scroll range is worked out.
    ''' It only has an effect with AutoScroll on, which SetScrollableAutoScroll sets.
    ''' </summary>
    Friend Shared Sub SetPanelAutoScrollMargin(ByVal target As Object, ByVal value As Size)
        DirectCast(target, ScrollableControl).AutoScrollMargin = value
    End Sub

    ''' <summary>
    ''' Casts to ButtonListPanel and calls its SetButtonWidthValue method, passing the width
    ''' unchanged.
    ''' </summary>
    Friend Shared Sub SetPanelButtonWidth(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SetButtonWidthValue(value)
    End Sub

    Friend Shared Sub SetPrintButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).nbtPrint = DirectCast(value, WelroDex.NewButton)
    End Sub

    ''' <summary>
    ''' Unlike the other control setters, this one casts value to the base Label type, matching how
    ''' this field is declared.
    ''' </summary>
    Friend Shared Sub SetPublicHolidayLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).lbPublicHoliday = DirectCast(value, Label)
    End Sub

    Friend Shared Sub SetPublishButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).btnPublish = DirectCast(value, WelroDex.NewButton)
    End Sub

    Friend Shared Sub SetRedoButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).nbtRedo = DirectCast(value, WelroDex.NewButton)
    End Sub

    Friend Shared Sub SetRosterByStaffCheckBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).chkRosterByStaffMember = DirectCast(value, WelroDex.NewCheckBox)
    End Sub

    ''' <summary>
    ''' With AutoScroll on, scroll bars appear when child controls reach past the client area.
    ''' </summary>
    Friend Shared Sub SetScrollableAutoScroll(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ScrollableControl).AutoScroll = value
    End Sub

    ''' <summary>
    ''' TextBoxBase covers both TextBox and RichTextBox. Word wrapping only shows on multiline
    ''' boxes, which SetTextBoxMultiline controls.
    ''' </summary>
    Friend Shared Sub SetTextBoxWordWrap(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, TextBoxBase).WordWrap = value
    End Sub

    ''' <summary>
    ''' Casts to NewTextBox specifically, so a plain TextBox passed here throws
    ''' InvalidCastException.
    ''' </summary>
    Friend Shared Sub SetTextForeColour(ByVal target As Object, ByVal value As Color)
        DirectCast(target, WelroDex.NewTextBox).ForeColor = value
    End Sub

    Friend Shared Sub SetTopPanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).pnlTop = DirectCast(value, Panel)
    End Sub

    Friend Shared Sub SetUndoButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, RosterEditor).nbtUndo = DirectCast(value, WelroDex.NewButton)
    End Sub

    ''' <summary>
    ''' Casts to UserControl, so it accepts this editor but not an ordinary Form. value must already
    ''' be a String or Nothing.
    ''' </summary>
    Friend Shared Sub SetUserControlText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, UserControl).Text = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' The staff list and the code are passed as Object, and IncludeTerminated is forwarded as
    ''' given. The returned index, including its value when nothing is found, comes from the print
    ''' helper.
    ''' </summary>
    Friend Shared Function FindStaffIndex(ByVal staffEntries As Object, ByVal code As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindStaffIndex(staffEntries, code, IncludeTerminated)
    End Function

    ''' <summary>
    ''' The colour getters return fixed System.Drawing named colours. Comparing results from these
    ''' getters with = works, but a named colour is not equal to its ARGB twin. For example,
    ''' Color.Black.Equals(Color.FromArgb(255, 0, 0, 0)) is False.
    ''' </summary>
    Friend Shared Function GetBlackColour() As Color
        Return Color.Black
    End Function

    Friend Shared Function GetMaroonColour() As Color
        Return Color.Maroon
    End Function

    ''' <summary>
    ''' Color.Transparent has an alpha of 0. A standard Windows Forms control rejects it as
    ''' BackColor unless the control supports transparent back colours, in which case the parent
    ''' shows through.
    ''' </summary>
    Friend Shared Function GetTransparentColour() As Color
        Return Color.Transparent
    End Function

    Friend Shared Function GetWhiteColour() As Color
        Return Color.White
    End Function

    ''' <summary>
    ''' The roster is cast to ObsaTo.Core.Roster before the call, so a wrong type fails here with
    ''' InvalidCastException rather than inside the printing module. startDate is passed unchanged.
    ''' </summary>
    Friend Shared Function ConvertRosterForPrinting(ByVal startDate As Date, ByVal roster As Object) As Object
        Return Global.WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(startDate, DirectCast(roster, ObsaTo.Core.Roster))
    End Function

    ''' <summary>
    ''' Returns the control's live ControlCollection, not a copy. Adds, removes and
    ''' SetControlChildIndex calls made through it change the control directly.
    ''' </summary>
    Friend Shared Function GetControlsCollection(ByVal target As Object) As Object
        Return DirectCast(target, Control).Controls
    End Function

    ''' <summary>
    ''' Casts the access object to clAccess and reads IsSystemEngineer. A Nothing access object
    ''' throws NullReferenceException.
    ''' </summary>
    Friend Shared Function IsSystemEngineerUser(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    ''' <summary>
    ''' Forces a layout pass straight away. While SuspendLayout is in effect on the control, the
    ''' request is held until layout is resumed.
    ''' </summary>
    Friend Shared Sub PerformLayoutOfControl(ByVal target As Object)
        DirectCast(target, Control).PerformLayout()
    End Sub

    Friend Shared Sub SaveLocalOptions(ByVal form As Object)
        Global.WelroDex.frmNewLookMain.SaveLocalOptions(form)
    End Sub

    ''' <summary>
    ''' The index is a position in the combo's item list, for example 0 for the first item. What an
    ''' index out of range does is decided by NewCombo's SetItemChecked.
    ''' </summary>
    Friend Shared Sub SetComboItemChecked(ByVal combo As Object, ByVal index As Integer, ByVal checked As Boolean)
        DirectCast(combo, Global.WelroDex.NewCombo).SetItemChecked(index, checked)
    End Sub

    ''' <summary>
    ''' SuspendLayout calls nest, so each one must be matched by a ResumeLayout on the same control
    ''' before layout runs again. An unmatched call leaves the control's children without layout.
    ''' </summary>
    Friend Shared Sub SuspendLayoutOfControl(ByVal target As Object)
        DirectCast(target, Control).SuspendLayout()
    End Sub

    ''' <summary>
    ''' Forwards both keys to GetPathByKeys in the order given and returns its result as Object.
    ''' </summary>
    Friend Shared Function GetPathValue(ByVal paths As Object, ByVal firstKey As Object, ByVal secondKey As Object) As Object
        Return Global.WelroDex.frmMultiSiteTimeSheets.GetPathByKeys(paths, firstKey, secondKey)
    End Function

    ''' <summary>
    ''' When this is True, the visual style draws the button's background, so a BackColor set on the
    ''' button may not show.
    ''' </summary>
    Friend Shared Sub SetButtonUseVisualStyleColour(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ButtonBase).UseVisualStyleBackColor = value
    End Sub

    ''' <summary>
    ''' The child index sets both z-order and docking order: index 0 is front-most and is docked
    ''' last. For example, take a panel docked Top at index 1 and one docked Fill at index 0. The
    ''' Top panel takes its strip first and the Fill panel gets what remains. child must already be
    ''' in controls, or SetChildIndex throws ArgumentException.
    ''' </summary>
    Friend Shared Sub SetControlChildIndex(ByVal controls As Object, ByVal child As Object, ByVal index As Integer)
        DirectCast(controls, Control.ControlCollection).SetChildIndex(DirectCast(child, Control), index)
    End Sub
End Class

End Namespace
