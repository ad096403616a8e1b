' Gives the main window a wide set of Shared accessors that other code calls with the form, a
' control, a view or a settings object typed as Object. Each accessor uses DirectCast to get the
' concrete type, then reads or writes one member or forwards to a module or helper class. The
' child list forms and the roster control sit in WithEvents fields, so every setter that assigns
' one also moves the Handles wiring to the new object. Instance getters return the same fields
' strongly typed, and the Shared getters return them as Object. DeleteAutoSave removes the
' autosave file for the current roster type, and GetSharedInstance builds configuration XML from
' the global settings.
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

    ''' <summary>
    ''' These fields are declared WithEvents, so any procedure with a Handles clause on them is
    ''' attached when a control is assigned and detached when the field is replaced or set to
    ''' Nothing.
    ''' </summary>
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
    ''' <summary>
    ''' This is a plain ToolTip component. Only the field is declared here, and no tips are set
    ''' anywhere below.
    ''' </summary>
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
	''' <summary>
	''' RosterView holds a control, not a form. GetRosterView returns it as Object, and
	''' SetRosterView and ConfigureRoster replace it. Because the field is WithEvents, each
	''' replacement rewires its Handles procedures.
	''' </summary>
	Friend WithEvents RosterView As RosterUi.RosterControls.RosterControl

	''' <summary>
	''' The class uses these as plain fields, not WithEvents. Reassigning one moves no event wiring,
	''' and nothing below reads or writes them.
	''' </summary>
	Private _printSettings As RosterForms3.NewLookStaffForm
	Private StaffNonPayrollForm As frmNewLookStaffNonPayroll_API
	Private ReportsForm As frmNewLookReports
	Private ClockListForm As frmNewLookClockListForRoster

    ''' <summary>
    ''' These context menus are declared WithEvents, so Handles procedures follow whichever menu
    ''' object is currently assigned.
    ''' </summary>
    Friend WithEvents _settingsMenu As NewContextMenu
    Friend WithEvents HelpMenu As NewContextMenu

	''' <summary>
	''' This instance field is separate from App.RosterHelpers.HasChanges, which SetStaticFlag
	''' writes. Setting one leaves the other unchanged.
	''' </summary>
	Private HasChanges As Boolean

	''' <summary>
	''' This is Shared, so one reference serves every instance of the form. Whatever is assigned
	''' last replaces any earlier value.
	''' </summary>
	Friend Shared Instance As frmNewLookMain

    ''' <summary>
    ''' This and GetResourceByIndex make the same StringTable call, so both return the same value
    ''' for the same id. The result comes back as Object, and callers must convert it themselves.
    ''' </summary>
    Friend Shared Function getGlobalResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetResourceByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' The textCompare flag is passed through unchanged. The returned integer is whatever
    ''' RosterHelpers.CompareStrings gives, and this method adds no logic of its own.
    ''' </summary>
    Friend Shared Function CompareStrings(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    ''' <summary>
    ''' This does not go through the same helper class as ConcatStrings. The three arguments are
    ''' forwarded in order to clsSiteFiles.
    ''' </summary>
    Friend Shared Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    ''' <summary>
    ''' This forwards the staff list unchanged and returns the converted result as Object. No
    ''' checking of type or content happens here.
    ''' </summary>
    Friend Shared Function ConvertStaffForPrinting(ByVal staffList As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.ConvertStaffForPrinting(staffList)
    End Function

    Friend Shared Function GetApplication() As Object
        Return Global.App.RosterHelpers.GetApplication()
    End Function

    ''' <summary>
    ''' Most Shared members from here on share one pattern: an Object argument is run through
    ''' DirectCast or passed straight on. DirectCast does no conversion, so a wrong runtime type
    ''' throws InvalidCastException. Nothing passes through, and the member access that follows then
    ''' throws NullReferenceException.
    ''' </summary>
    Friend Shared Function GetControls(ByVal control As Object) As Object
        Return Global.WelroDex.Xero.modXero.GetControls(control)
    End Function

    Friend Shared Function GetExecutablePath() As Object
        Return Global.WelroDex.frmMultiSiteTimeSheets.GetExecutablePath()
    End Function

    ''' <summary>
    ''' The count comes entirely from the frmMultiSiteTimeSheets helper. The collection object is
    ''' passed through without a cast.
    ''' </summary>
    Friend Shared Function GetReadOnlyCount(ByVal collection As Object) As Integer
        Return Global.WelroDex.frmMultiSiteTimeSheets.GetReadOnlyCount(collection)
    End Function

    Friend Shared Sub SetComboForceRounded(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetComboForceRounded(target, value)
    End Sub

    Friend Shared Sub SetComboInvertBorder(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetComboInvertBorder(target, value)
    End Sub

    Friend Shared Sub SetControlBackColour(ByVal target As Object, ByVal value As Color)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetControlBackColour(target, value)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    ''' <summary>
    ''' Style defaults to OkOnly and caption to Nothing. Both are forwarded as given, so the
    ''' compatibility helper decides the buttons and the title.
    ''' </summary>
    Friend Shared Function ShowMessage(ByVal owner As IWin32Window, ByVal text As String, Optional ByVal Style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal caption As Object = Nothing) As DialogResult
        Return Global.MessageDialogs.MessageBoxCompat.ShowMessage(owner, text, Style, caption)
    End Function

    Friend Shared Sub WriteText(ByVal writer As Object, ByVal text As Object)
        Global.WelroDex.Xero.modXero.WriteText(writer, text)
    End Sub

    Friend Shared Sub CloseForm2(ByVal form As Object)
        Global.Availability.Dialogs.AvailabilityForm.CloseForm(form)
    End Sub

    ''' <summary>
    ''' This returns the nckAAAMode field from the form passed in. The argument must be a
    ''' frmNewLookMain, and the check box comes back as Object.
    ''' </summary>
    Friend Shared Function GetAaaModeCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nckAAAMode
    End Function

    Friend Shared Function GetAlertDetailCount(ByVal target As Object) As Integer
        ' The argument must be exactly a List(Of clsAlertDetail). Any other list type throws, even
        ' one that implements ICollection. GetEntryCount accepts any ICollection.
        Return DirectCast(target, List(Of clsAlertDetail)).Count
    End Function

    Friend Shared Function GetDarkModeCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).ncbDarkMode
    End Function

    Friend Shared Function GetDashboardButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nlbDashboard
    End Function

    Friend Shared Function GetDepartmentCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clGarviDexSettings.clDepartment)).Count
    End Function

    Friend Shared Function GetItems(ByVal target As Object) As Object
        ' The result is the combo's ObjectCollection, typed as Object. AddItem expects exactly
        ' this collection type, so a value from GetItems can be passed straight to it.
        Return DirectCast(target, ComboBox).Items
    End Function

    Friend Shared Function GetLeaveTemplateList(ByVal target As Object) As Object
        ' This returns the RosterView control, the same reference the instance method
        ' GetRosterView gives, reached here from a form typed as Object.
        Return DirectCast(target, frmNewLookMain).RosterView
    End Function

    Friend Shared Function GetLoggedInAsLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nlbLoggedInAs
    End Function

    Friend Shared Function GetLoggedInUserIndex(ByVal target As Object) As Integer
        ' This reads an integer index from a clAccess object. Its range and meaning are defined by
        ' clAccess.
        Return DirectCast(target, clAccess).LoggedInUserIndex
    End Function

    Friend Shared Function GetLogoutLink(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nllLogout
    End Function

    Friend Shared Function GetMainPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).pnlMain
    End Function

    Friend Shared Function GetMyMyobEmail(ByVal target As Object) As Object
        ' This and the password getter return the stored credential values as Object, read from
        ' the settings object passed in, with no conversion.
        Return DirectCast(target, clGlobalSettings.MyobSettings).MyMYOBEmail
    End Function

    Friend Shared Function GetMyMyobPassword(ByVal target As Object) As Object
        Return DirectCast(target, clGlobalSettings.MyobSettings).MyMYOBPassword
    End Function

    Friend Shared Function GetNotifyIcon(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nnoNotify
    End Function

    Friend Shared Function GetOptionsCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).cboOptions
    End Function

    Friend Shared Function GetPassword(ByVal target As Object) As Object
        Return DirectCast(target, clAccess).Password
    End Function

    Friend Shared Function GetPayrollButton(ByVal target As Object) As Object
        ' This returns the RosterListForm field, the same reference as GetRosterListForm.
        ' GetPayrollButton2 returns the nlbPayroll control instead.
        Return DirectCast(target, frmNewLookMain).RosterListForm
    End Function

    Friend Shared Function GetPayrollButton2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nlbPayroll
    End Function

    Friend Shared Function GetPremierConnectType(ByVal target As Object) As Object
        Return DirectCast(target, clGlobalSettings.MyobSettings).PremierConnectType
    End Function

    Friend Shared Function GetRebrandPicture(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).picRebrand
    End Function

    Friend Shared Function GetReportsButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nlbReports
    End Function

    Friend Shared Function GetRight(ByVal target As Object) As Integer
        ' Control.Right is Left plus Width. A control at Left 10 with Width 120 gives 130,
        ' measured in its parent's client coordinates.
        Return DirectCast(target, Control).Right
    End Function

    Friend Shared Function GetRosterList(ByVal target As Object) As Object
        ' This returns TemplateListForm, the same field that GetTemplateListForm and
        ' GetOpenRosterForm read.
        Return DirectCast(target, frmNewLookMain).TemplateListForm
    End Function

    Friend Shared Function GetRostersButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nlbRosters
    End Function

    Friend Shared Function GetRotationList(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).RotationListForm
    End Function

    Friend Shared Function GetSelectedIndex(ByVal target As Object) As Integer
        Return DirectCast(target, NewCombo).SelectedIndex
    End Function

    Friend Shared Function GetSiteCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).cboSite
    End Function

    ''' <summary>
    ''' This forwards to RosterHelpers and does not cast. GetSiteListCount instead requires a
    ''' List(Of clAccess.Site) and reads Count directly.
    ''' </summary>
    Friend Shared Function GetSiteCount2(ByVal sites As Object) As Integer
        Return Global.App.RosterHelpers.GetSiteCount(sites)
    End Function

    Friend Shared Function GetSiteListCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clAccess.Site)).Count
    End Function

    Friend Shared Function GetStaffButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nlbStaff
    End Function

    Friend Shared Function GetStringCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of String)).Count
    End Function

    Friend Shared Function GetTimesheetList(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).TimesheetListForm
    End Function

    Friend Shared Function GetTimesheetsButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nlbTimesheets
    End Function

    Friend Shared Function GetTitleLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nlbTitle
    End Function

    Friend Shared Function GetUserName(ByVal target As Object) As Object
        Return DirectCast(target, clAccess).UserName
    End Function

    Friend Shared Sub SetCancel(ByVal target As Object, ByVal value As Boolean)
        ' When a handler sets Cancel to True on CancelEventArgs, for example during FormClosing,
        ' the code that raised the event stops the operation.
        DirectCast(target, System.ComponentModel.CancelEventArgs).Cancel = value
    End Sub

    Friend Shared Sub SetChecked(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, CheckBox).Checked = value
    End Sub

    Friend Shared Sub SetClockTimesButton(ByVal target As Object, ByVal value As Object)
        ' This only replaces the field reference. The new button is not added to any Controls
        ' collection, and the old one is not removed or disposed.
        DirectCast(target, frmNewLookMain).nlbClockTimes = DirectCast(value, NewLineButton)
    End Sub

    Friend Shared Sub SetComboCheckBoxes(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, NewCombo).CheckBoxes = value
    End Sub

    Friend Shared Sub SetComboForceAtLeastOneCheck(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, NewCombo).ForceAtLeastOneCheck = value
    End Sub

    Friend Shared Sub SetComboText(ByVal target As Object, ByVal value As Object)
        ' value must be a String or Nothing. An Integer such as 5 throws InvalidCastException
        ' because DirectCast does not convert. ToText uses CStr, which would turn 5 into "5".
        DirectCast(target, NewCombo).Text = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetControlBoxImageColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, NewTitleBar).ControlBoxImageColor = value
    End Sub

    Friend Shared Sub SetCursor(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Control).Cursor = DirectCast(value, Cursor)
    End Sub

    Friend Shared Sub SetLinkColour(ByVal target As Object, ByVal value As Color)
        DirectCast(target, LinkLabel).LinkColor = value
    End Sub

    Friend Shared Sub SetMenuTag(ByVal target As Object, ByVal value As Object)
        ' The target must be a Windows.Forms.Menu or a derived type. Tag holds any object and is
        ' never read here.
        DirectCast(target, Windows.Forms.Menu).Tag = value
    End Sub

    Friend Shared Sub SetPayrollButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookMain).nlbPayroll = DirectCast(value, NewLineButton)
    End Sub

    Friend Shared Sub SetSelectedIndex(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, NewCombo).SelectedIndex = value
    End Sub

    Friend Shared Sub SetUseWaitCursor(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Control).UseWaitCursor = value
    End Sub

    Friend Shared Function ContainsText(ByVal text As Object, ByVal search As Object) As Boolean
        Return Global.WelroDex.clsSiteFiles.ContainsText(text, search)
    End Function

    ''' <summary>
    ''' These instance getters return the same fields as the Shared getters, but with their declared
    ''' types. Callers that already hold the form avoid the Object cast.
    ''' </summary>
    Friend Function GetRosterListForm() As frmNewLookRosterList
        Return RosterListForm
    End Function

    Friend Function GetRosterView() As Object
        Return RosterView
    End Function

    Friend Function GetRotationListForm() As frmNewLookRotationList
        Return RotationListForm
    End Function

    Friend Function GetSettingsMenu() As NewContextMenu
        ' This returns mnuSettings, the same reference that the Shared GetRosterTag reads from a
        ' form passed as Object.
        Return mnuSettings
    End Function

    Friend Function GetTemplateListForm() As frmNewLookTemplateList
        Return TemplateListForm
    End Function

    Friend Function GetTimesheetListForm() As frmNewLookTimesheetList
        Return TimesheetListForm
    End Function

    Friend Shared Function IsNewLookFormShown(ByVal target As Object) As Boolean
        Return DirectCast(target, frmNewLookStaffNonPayroll_API).NewLookFormShown
    End Function

    Friend Shared Function IsSelected(ByVal target As Object) As Boolean
        Return DirectCast(target, NewLineButton).Selected
    End Function

    Friend Shared Sub SetCount(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, NewNotifyIcon).Count = value
    End Sub

    Friend Shared Sub SetLineButtonForeColour(ByVal target As Object, ByVal value As Color)
        DirectCast(target, NewLineButton).ForeColor = value
    End Sub

    Friend Shared Sub SetLineButtonSelectedColour(ByVal target As Object, ByVal value As Color)
        DirectCast(target, NewLineButton).SelectedColor = value
    End Sub

    Friend Shared Sub SetLineButtonSelectedHoverColour(ByVal target As Object, ByVal value As Color)
        DirectCast(target, NewLineButton).SelectedHoverColor = value
    End Sub

    Friend Shared Sub SetNotifyForeColour(ByVal target As Object, ByVal value As Color)
        DirectCast(target, NewNotifyIcon).ForeColor = value
    End Sub

    ''' <summary>
    ''' This always returns the system red. It takes no input and reads no settings.
    ''' </summary>
    Friend Shared Function GetRedColour() As Color
        Return Color.Red
    End Function

    Friend Shared Function IsAdminUser(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsAdmin()
    End Function

    Friend Shared Function IsPermitted(ByVal access As Object, ByVal action As Global.WelroDex.enumUserPerm) As Boolean
        ' The check goes entirely to frmRGMultiSiteTimeSheet.IsActionAllowed. The access object
        ' and the enumUserPerm value are passed through unchanged.
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, action)
    End Function

    Friend Shared Function AddItem(ByVal items As Object, ByVal item As Object) As Integer
        ' ObjectCollection.Add returns the zero-based index of the new item. Adding to an unsorted
        ' combo that holds 3 items returns 3.
        Return DirectCast(items, ComboBox.ObjectCollection).Add(item)
    End Function

    Friend Shared Sub ClearControls(ByVal controls As Object)
        ' ControlCollection.Clear removes the child controls from the container without disposing
        ' them. A caller that no longer needs them must dispose them itself.
        DirectCast(controls, Control.ControlCollection).Clear()
    End Sub

    Friend Shared Function ConvertRosterForPrinting(ByVal startDate As Date, ByVal roster As Object) As Object
        ' startDate is passed through as given. The roster must be an ObsaTo.Core.Roster, or
        ' Nothing, for the cast to succeed.
        Return Global.WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(startDate, DirectCast(roster, ObsaTo.Core.Roster))
    End Function

    Friend Shared Function FindSiteIndex(ByVal sites As Object, ByVal siteName As Object) As Integer
        ' CStr turns a numeric site name such as 12 into "12" before the lookup. The returned
        ' index comes from clSites.IndexOf.
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function

    Friend Shared Function GetEntryCount(ByVal list As Object) As Integer
        ' This and GetItemCount are identical. Any ICollection works, including arrays and generic
        ' lists.
        Return DirectCast(list, ICollection).Count
    End Function

    Friend Shared Function GetItemCount(ByVal list As Object) As Integer
        Return DirectCast(list, ICollection).Count
    End Function

    Friend Function GetLeaveTemplateListForm() As Object
        ' These instance getters return the view fields as Object. The Shared GetMainContext,
        ' GetSalesList and GetBudgetList read the same fields.
        Return mfrmNewLookLeaveTemplateList
    End Function

    Friend Function GetPayrollForm() As Object
        Return mfrmNewLookPayroll_API
    End Function

    Friend Shared Function GetPayrollUserId(ByVal settings As Object) As Object
        Return DirectCast(settings, Global.WelroDex.clGlobalSettings.MyobSettings).UserID
    End Function

    Friend Function GetTimesheetView() As Object
        Return mfrmNewLookTimesheet
    End Function

    Friend Shared Sub SetComboItemChecked(ByVal combo As Object, ByVal index As Integer, ByVal checked As Boolean)
        ' The index is passed straight to SetItemChecked. Whether an out-of-range index is
        ' accepted depends on NewCombo.
        DirectCast(combo, Global.WelroDex.NewCombo).SetItemChecked(index, checked)
    End Sub

    Friend Shared Function IsRebrandDarkModeEnabled() As Boolean
        Return Global.WelroDex._comodMain.UseRebrandDarkMode()
    End Function

    ' The options menu, its icon and the other line button and icons of this window.
    Friend Shared Function GetRosterTag(ByVal target As Object) As Object
        ' This returns the form's mnuSettings menu, not any Tag value, despite the method name.
        Return DirectCast(target, frmNewLookMain).mnuSettings
    End Function

    Friend Shared Function GetOptionsNotify(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nnoOptions
    End Function

    Friend Shared Function GetCalendarNotify(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nnoCalendar
    End Function

    Friend Shared Function GetClockTimesLine(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nlbClockTimes
    End Function

    Friend Shared Function GetIconMessageCentre(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).nfIconMesageCentre
    End Function

    Friend Shared Function GetTitleBarControl(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMain).CustomTitleBar1
    End Function

    Friend Shared Function GetTop(ByVal target As Object) As Integer
        Return DirectCast(target, Control).Top
    End Function

    Friend Shared Sub SetCountBackColour(ByVal target As Object, ByVal value As Color)
        DirectCast(target, NewNotifyIcon).CountBackColour = value
    End Sub

    Friend Shared Function GetMenuItems(ByVal menu As Object) As Object
        Return DirectCast(menu, Menu).MenuItems
    End Function

    Friend Shared Sub RemoveMenuItemByKey(ByVal items As Object, ByVal key As String)
        DirectCast(items, Menu.MenuItemCollection).RemoveByKey(key)
    End Sub

    ' The views the main panel holds: each getter and its setter read and write one field.
    Friend Shared Sub OpenRosterList(ByVal target As Object, ByVal value As Object)
        ' Assigning the WithEvents field rewires its Handles procedures to the new list form. This
        ' does not show, dock or add the form to any panel.
        DirectCast(target, frmNewLookMain).RosterListForm = DirectCast(value, frmNewLookRosterList)
    End Sub

    ''' <summary>
    ''' Each setter below has a matching Shared or instance getter that reads back the same field.
    ''' Assigning Nothing unhooks the handlers and leaves the field empty.
    ''' </summary>
    Friend Sub SetRosterListForm(ByVal value As Object)
        RosterListForm = DirectCast(value, frmNewLookRosterList)
    End Sub

    ''' <summary>
    ''' This returns TemplateListForm, so GetOpenRosterForm, GetRosterList and GetTemplateListForm
    ''' all give the same reference.
    ''' </summary>
    Friend Function GetOpenRosterForm() As Object
        Return TemplateListForm
    End Function

    Friend Shared Sub OpenTemplateList(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookMain).TemplateListForm = DirectCast(value, frmNewLookTemplateList)
    End Sub

    Friend Sub SetTemplateListForm(ByVal value As Object)
        TemplateListForm = DirectCast(value, frmNewLookTemplateList)
    End Sub

    Friend Shared Sub ShowRotationList(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookMain).RotationListForm = DirectCast(value, frmNewLookRotationList)
    End Sub

    Friend Sub SetRotationListForm(ByVal value As Object)
        RotationListForm = DirectCast(value, frmNewLookRotationList)
    End Sub

    Friend Shared Sub OpenTimesheetList(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookMain).TimesheetListForm = DirectCast(value, frmNewLookTimesheetList)
    End Sub

    Friend Shared Function GetMainContext(ByVal target As Object) As Object
        ' This returns the leave template list field, the same one that GetLeaveTemplateListForm
        ' reads and SetLeaveTemplateListForm writes.
        Return DirectCast(target, frmNewLookMain).mfrmNewLookLeaveTemplateList
    End Function

    Friend Sub SetLeaveTemplateListForm(ByVal value As Object)
        mfrmNewLookLeaveTemplateList = DirectCast(value, frmNewLookLeaveTemplateList)
    End Sub

    Friend Shared Function GetBudgetList(ByVal target As Object) As Object
        ' This returns the timesheet view field, typed as the INewLookTimesheet interface, the
        ' same field as GetTimesheetView.
        Return DirectCast(target, frmNewLookMain).mfrmNewLookTimesheet
    End Function

    Friend Shared Sub ShowTimesheet(ByVal target As Object, ByVal value As Object)
        ' Any object that implements INewLookTimesheet is accepted, because the cast targets the
        ' interface rather than a concrete form class.
        DirectCast(target, frmNewLookMain).mfrmNewLookTimesheet = DirectCast(value, frmNewLookTimesheet_API.INewLookTimesheet)
    End Sub

    Friend Sub SetTimesheetView(ByVal value As Object)
        mfrmNewLookTimesheet = DirectCast(value, frmNewLookTimesheet_API.INewLookTimesheet)
    End Sub

    Friend Shared Function GetSalesList(ByVal target As Object) As Object
        ' This returns the payroll form field, the same one that GetPayrollForm reads and
        ' OpenPayrollApi writes.
        Return DirectCast(target, frmNewLookMain).mfrmNewLookPayroll_API
    End Function

    Friend Shared Sub OpenPayrollApi(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookMain).mfrmNewLookPayroll_API = DirectCast(value, frmNewLookPayroll_API)
    End Sub

    Friend Sub SetRosterView(ByVal value As Object)
        RosterView = DirectCast(value, RosterUi.RosterControls.RosterControl)
    End Sub

    Friend Shared Sub ApplyFormLayout(ByVal form As Object)
        ' The form is passed to SkinModule with True as the second argument, so layout and
        ' skinning are decided there.
        Helpers2.SkinModule.SkinFormAndFitScreen(DirectCast(form, Form), True)
    End Sub

    Friend Shared Sub ApplyRosterBrandTheme(ByVal form As Object)
        ' Each brand-theme wrapper casts to one specific list type. The caller must pick the
        ' wrapper that matches the form, or the cast throws.
        DirectCast(form, frmNewLookRosterList).UpdateBrandTheme()
    End Sub

    Friend Shared Sub ApplyTemplateBrandTheme(ByVal form As Object)
        DirectCast(form, frmNewLookTemplateList).UpdateBrandTheme()
    End Sub

    Friend Shared Sub ApplyTimesheetBrandTheme(ByVal form As Object)
        DirectCast(form, frmNewLookTimesheetList).UpdateBrandTheme()
    End Sub

    Friend Shared Sub ApplyRotationBrandTheme(ByVal form As Object)
        DirectCast(form, frmNewLookRotationList).UpdateBrandTheme()
    End Sub

    Friend Shared Sub ApplyLeaveTemplateBrandTheme(ByVal form As Object)
        DirectCast(form, frmNewLookLeaveTemplateList).UpdateBrandTheme()
    End Sub

    Friend Shared Sub ApplySalesBrandTheme(ByVal control As Object)
        DirectCast(control, uctNewLookSales).UpdateBrandTheme()
    End Sub

    Friend Shared Sub ApplyStringSetting(ByVal staffForm As Object, ByVal storeCode As String)
        ' The store code is passed as the name to select. The staff form decides what happens when
        ' no store matches.
        DirectCast(staffForm, RosterForms3.NewLookStaffForm).SelectStoreByName(storeCode)
    End Sub

    Friend Shared Function CheckStateFlag(ByVal staffForm As Object) As Boolean
        Return DirectCast(staffForm, RosterForms3.NewLookStaffForm).IsReady
    End Function

    Friend Shared Function GetWrappedObject(ByVal staffForm As Object) As Object
        Return DirectCast(staffForm, RosterForms3.NewLookStaffForm).AllStaff
    End Function

    Friend Shared Sub BlockRefresh(ByVal view As Object)
        ' The ILeaveView wrappers from here on each make one interface call. None of them checks
        ' whether the view is open or holds a roster.
        DirectCast(view, RosterForms.RosterForm.ILeaveView).BlockCallsToRefreshMe()
    End Sub

    Friend Shared Function HasChangedForNewLook(ByVal view As Object) As Boolean
        Return DirectCast(view, RosterForms.RosterForm.ILeaveView).ChangedForNewLook
    End Function

    Friend Shared Sub SetChangedForNewLook(ByVal view As Object, ByVal value As Boolean)
        DirectCast(view, RosterForms.RosterForm.ILeaveView).ChangedForNewLook = value
    End Sub

    Friend Shared Function IsRosterPublished(ByVal view As Object) As Boolean
        Return DirectCast(view, RosterForms.RosterForm.ILeaveView).IsPublished()
    End Function

    Friend Shared Function HasShiftsChanged(ByVal view As Object) As Boolean
        Return DirectCast(view, RosterForms.RosterForm.ILeaveView).IsShiftsChanged()
    End Function

    Friend Shared Function SaveRosterOf(ByVal view As Object) As Boolean
        ' SaveRoster's Boolean result is returned as is, so callers must check it to know whether
        ' the save happened.
        Return DirectCast(view, RosterForms.RosterForm.ILeaveView).SaveRoster()
    End Function

    Friend Shared Function GetRosterData(ByVal view As Object) As Object
        Return DirectCast(view, RosterForms.RosterForm.ILeaveView).GetRoster()
    End Function

    Friend Shared Function GetRosterApiV1(ByVal view As Object) As SolriNia.Core.Roster
        Return DirectCast(view, RosterForms.RosterForm.ILeaveView).GetRosterAPIv1_0()
    End Function

    Friend Shared Sub InvokeAction(ByVal view As Object)
        ' Unlike the wrappers around it, this casts to RosterControl rather than ILeaveView, so it
        ' needs the control itself.
        DirectCast(view, RosterUi.RosterControls.RosterControl).populateLeave()
    End Sub

    Friend Shared Sub SetDock(ByVal view As Object, ByVal value As DockStyle)
        DirectCast(view, Control).Dock = value
    End Sub

    Friend Shared Sub SetVisible(ByVal view As Object, ByVal value As Boolean)
        DirectCast(view, Control).Visible = value
    End Sub

    Friend Shared Function IsReferenceType(ByVal value As Object) As Boolean
        ' This only tests for Nothing. A boxed value type such as 0 is not Nothing, so
        ' IsReferenceType(0) returns True.
        Return value IsNot Nothing
    End Function

    Friend Shared Sub ConfigureRoster(ByVal form As Object, ByVal view As Object)
        ' This goes through SetRosterView, so the WithEvents rewiring on RosterView happens
        ' exactly as it does for a direct assignment.
        DirectCast(form, frmNewLookMain).SetRosterView(view)
    End Sub

    Friend Shared Function OpenRosterEditor(ByVal owner As Object, ByVal roster As Object, ByVal rosterV1 As Object, ByVal rosterV2 As Object) As Boolean
        ' All four arguments are cast before the call. Each must be its matching type or Nothing,
        ' and the validation result is returned unchanged.
        Return Global.RosterCalculations.RosterHelpers.ValidateRosterStaff(DirectCast(owner, Form), DirectCast(roster, clRoster), DirectCast(rosterV1, SolriNia.Core.Roster), DirectCast(rosterV2, ObsaTo.Core.Roster))
    End Function

    Friend Shared Function OpenTimesheetForPeriod(ByVal view As Object, ByVal startDate As Date, ByVal endDate As Date) As Boolean
        ' Both dates are forwarded unchanged. The timesheet view decides what range is valid and
        ' what the Boolean result means.
        Return DirectCast(view, frmNewLookTimesheet_API.INewLookTimesheet).OpenTimesheet(startDate, endDate)
    End Function

    Friend Shared Function IsTimesheetChanged(ByVal view As Object) As Boolean
        Return DirectCast(view, frmNewLookTimesheet_API.INewLookTimesheet).ChangedForNewLook()
    End Function

    Friend Shared Function SaveTimesheetDayOf(ByVal view As Object) As Boolean
        Return DirectCast(view, frmNewLookTimesheet_API.INewLookTimesheet).SaveTimesheetDay()
    End Function

    Friend Shared Sub CloseTimesheet(ByVal view As Object)
        ' This closes the view through its interface. CloseForm instead needs a Form and calls
        ' Form.Close.
        DirectCast(view, frmNewLookTimesheet_API.INewLookTimesheet).Close()
    End Sub

    Friend Shared Sub CloseForm(ByVal form As Object)
        DirectCast(form, Form).Close()
    End Sub

    Friend Shared Sub ReloadLeaveTemplates(ByVal form As Object)
        DirectCast(form, frmNewLookLeaveTemplateList).RefreshList()
    End Sub

    Friend Shared Sub RefreshView(ByVal control As Object)
        DirectCast(control, Control).Refresh()
    End Sub

    Friend Shared Function CheckLicence() As Boolean
        ' The licence check is delegated entirely to SalonUsage.IsSalonInUse.
        Return RosterStates.SalonUsage.IsSalonInUse()
    End Function

    Friend Shared Function NotLicensedForOnboarding() As Boolean
        ' This is the inverse of the onboarding setting: it returns True when
        ' StaffOnboardingEnabled is False.
        Return Not _comodFiles.SiteSettings.StaffOnboardingEnabled
    End Function

    Friend Shared Function IsOnboardingProvisioned() As Boolean
        ' With VB string comparison, both Nothing and an empty key compare equal to "", so either
        ' one makes this return False.
        Return _comodFiles.GarviDex.Flare.APIKey <> ""
    End Function

    Friend Shared Sub ClearItems(ByVal items As Object)
        DirectCast(items, IList).Clear()
    End Sub

    Friend Shared Function GetItemAt(ByVal items As Object, ByVal index As Integer) As Object
        ' The index is used directly on the IList. An out-of-range index raises whatever exception
        ' that list type raises.
        Return DirectCast(items, IList)(index)
    End Function

    Friend Shared Sub CloseDebug(ByVal api As Object)
        DirectCast(api, ObsaTo.Core).CloseDebugWindow()
    End Sub

    Friend Shared Sub CollectGarbage()
        ' GC.Collect forces an immediate blocking collection of all generations, and it can pause
        ' the UI thread while it runs.
        GC.Collect()
    End Sub

    Friend Shared Function ConvertIntToText(ByVal value As Integer) As Object
        Return CStr(value)
    End Function

    Friend Shared Function ToText(ByVal value As Object) As Object
        ' CStr formats according to the current culture, so a Double 1.5 can become "1,5" on a
        ' machine with a comma decimal separator.
        Return CStr(value)
    End Function

    ''' <summary>
    ''' Removes the autosave image kept for the kind of roster being edited, so it is not offered
    ''' again. The file names are the ones the roster screen writes.
    ''' </summary>
    Private Sub DeleteAutoSave()
        ' The folder comes from the same Paths.Roster lookup as GetRosterPathValue, using the
        ' session's host and user name.
        Dim folder As String = _comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username)
        Dim fileName As String
        ' Normal and rotating rosters have fixed file names. Any other roster type takes its name
        ' from a string table entry.
        Select Case App.RosterHelpers.RosterType
            Case enumRosterType.NORMAL_ROSTER
                fileName = "_Roster.Auto.Save.xml"
            Case enumRosterType.ROTATING_ROSTER
                fileName = "_Roster_Rotating.Auto.Save.xml"
            Case Else
                fileName = StringTable.StringTable.GetMessageText(780464)
        End Select
        ' The path joins folder and file name with no separator added, so the folder string must
        ' already end with one. An empty name skips deletion entirely.
        If fileName <> "" AndAlso IO.File.Exists(folder & fileName) Then
            IO.File.Delete(folder & fileName)
        End If
    End Sub

    Friend Shared Sub TriggerUpdate(ByVal overlay As Object)
        ' FinishOperation disposes the overlay, so it is not usable afterwards. TriggerUpdate must
        ' run on an overlay that has not yet been disposed.
        DirectCast(overlay, AppSettings.ControlHelpers.WaitingOverlay).ClearImage()
    End Sub

    Friend Shared Sub FinishOperation(ByVal overlay As Object)
        DirectCast(overlay, AppSettings.ControlHelpers.WaitingOverlay).Dispose()
    End Sub

    Friend Shared Sub ForceLoginWithDetails(ByVal host As String, ByVal username As String, ByVal password As String, ByVal value As Boolean)
        ' Host, user name, password and the Boolean flag are forwarded unchanged to the session
        ' module.
        Cloud.Session.modSession.ForceLoginDetails(host, username, password, value)
    End Sub

    Friend Shared Function GetAllDepartmentsFlag(ByVal access As Object) As Boolean
        Return DirectCast(access, clAccess).AllDepartmentsAccessible()
    End Function

    Friend Shared Function GetSystemEngineerFlag(ByVal access As Object) As Boolean
        Return DirectCast(access, clAccess).IsSystemEngineer
    End Function

    Friend Shared Function GetPendingRequestCount(ByVal requestType As modSportal.eRequestsTypes, ByVal leaveBookingEnabled As Boolean, ByVal availabilityEnabled As Boolean) As Integer
        ' Both feature flags are passed through. The count depends on
        ' modSportal.NumberOf_RequestsPending and the request type.
        Return modSportal.NumberOf_RequestsPending(requestType, leaveBookingEnabled, availabilityEnabled)
    End Function

    Friend Shared Function GetRosterPathValue(ByVal paths As Object, ByVal host As String, ByVal username As String) As String
        Return DirectCast(paths, clPaths).Roster(host, username)
    End Function

    ''' <summary>
    ''' The configuration text written when the point-of-sale configuration file is missing: it
    ''' holds the sales server setting in the form ChangeAppConfigXML later updates.
    ''' </summary>
    Friend Shared Function GetSharedInstance() As Object
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf &
               "<configuration>" & vbCrLf &
               "  <userSettings>" & vbCrLf &
               "    <Ralderex_Server_Name value=""" & Security.SecurityElement.Escape(Replace(_comodFiles.GlobalSettings.POSInterfaceSettings.ServerName, "http://", "") & "/ks_db_web.asmx") & """ />" & vbCrLf &
               "  </userSettings>" & vbCrLf &
               "</configuration>" & vbCrLf
    End Function

    Friend Shared Function IsRebrandAaaModeEnabled() As Boolean
        Return _comodMain.UseRebrandAAAMode()
    End Function

    Friend Shared Function PayGroupHasNoPublicHolidays(ByVal payGroup As Object) As Boolean
        Return DirectCast(payGroup, clGroups.clPayGroup).NoPubHols()
    End Function

    Friend Shared Function PayGroupUsesLeave(ByVal payGroup As Object) As Boolean
        ' The answer comes from clPayGroup.UsesAccruals on the pay group passed in.
        Return DirectCast(payGroup, clGroups.clPayGroup).UsesAccruals()
    End Function

    Friend Shared Function RepublishOptionalRoster(ByVal siteCode As Object) As Boolean
        ' CStr turns the site code into text before the call, so a numeric code such as 7 arrives
        ' as "7".
        Return modRosterPublishing.RosterRepublishOptional(CStr(siteCode))
    End Function

    Friend Shared Sub ResetUndoRedo(ByVal undoRedo As Object)
        DirectCast(undoRedo, clsUndoRedo).Reset()
    End Sub

    Friend Shared Sub SetStaticFlag(ByVal value As Boolean)
        ' This writes the shared RosterHelpers.HasChanges flag. The form's own private HasChanges
        ' field is not touched.
        Global.App.RosterHelpers.HasChanges = value
    End Sub

    Friend Shared Function ShowPayrollFormat(ByVal form As Object, ByVal payrollFormat As modEnums.enmPayrollFormat) As Object
        ' The form is passed as the owner along with the payroll format, and the created database
        ' object is returned as Object.
        Return DialogLauncher.PayrollDatabaseFactory.CreateDatabase(DirectCast(form, Form), payrollFormat)
    End Function

    Friend Shared Function ShowDbSettingsButton(ByVal appInfo As Object) As Boolean
        Return DirectCast(appInfo, PayrollExporter.IAppInfo).ShowDBSettingsButton()
    End Function

    Friend Shared Function ShowDialogWithOwner(ByVal form As Object, ByVal owner As Object) As DialogResult
        ' ShowDialog blocks until the dialog closes and returns its DialogResult. The owner must
        ' implement IWin32Window, as every Form does.
        Return DirectCast(form, Form).ShowDialog(DirectCast(owner, IWin32Window))
    End Function

    Friend Shared Function ToParallelSettings(ByVal settings As Object) As Object
        Return ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(DirectCast(settings, clGlobalSettings))
    End Function

    Friend Shared Sub UploadLocalOptions(ByVal form As Object)
        ' The form is passed to the upload routine in _comodSerialise, and no result is returned.
        _comodSerialise.UploadLocOptsToServer(DirectCast(form, Form))
    End Sub

    Friend Shared Function ValidateInputString(ByVal siteCode As Object) As Boolean
        ' The result is RosterBridge.IsSupported applied to the site code after CStr turns it into
        ' text.
        Return RosterSerialisation.RosterBridge.IsSupported(CStr(siteCode))
    End Function
End Class
End Namespace
