' Holds the designer-side half of a roster form: disposal of its component container, the fields
' that carry roster, department, site, access and alert state for the partial class, and a large
' set of shared helpers. Most helpers forward unchanged to a static method on another class, so
' callers can reach them through this form. The rest take an Object, cast it with DirectCast to a
' concrete control, event-args or access type, and read or set one member. Because these helpers
' accept Object, a wrong type fails only at run time with InvalidCastException, and Nothing fails
' with NullReferenceException once a member is accessed.
#Region " Imports "

Imports WelroDex
Imports WelroDex.modCommon
Imports C1.C1Report
Imports System.Web.Script.Serialization
Imports System.Threading
Imports WelroDex.frmSelectSite
Imports WelroDex.uctRosterAPIv2_0

#End Region

Namespace RosterForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class RosterForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from the finalizer, where other managed
            ' objects may already be gone, so the container is released only on an explicit
            ' Dispose. It is also Nothing when the designer created no components.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

#Region " Public Properties "

    ''' <summary>
    ''' Public field rather than a property, so callers assign the hosting control directly with no
    ''' validation or change notification.
    ''' </summary>
    Public _hostControl As Control

#End Region

#Region " Class Variables "

    Private _isLoading As Boolean
    Private _allDepartments As Boolean
    ''' <summary>
    ''' This list and the next have no initializer, so both are Nothing until code elsewhere in the
    ''' class assigns them.
    ''' </summary>
    Private _selectedDepartments As List(Of String)
    Private _addedDepartments As List(Of String)
    Private _isLoaded2 As Boolean
    Private _isLoaded As Boolean
    Private _accrualsVisible As Boolean
    Private _autoSavePending As Boolean
    Private _closing As Boolean
    Private _isReadOnly As Boolean
    ''' <summary>
    ''' The roster fields below use four different roster types and start as Nothing, so any code
    ''' reading them must allow for the unset case.
    ''' </summary>
    Private _cloudRoster As clRoster
    Private _currentRoster As clRoster
    Private _legacyRoster As SolriNia.Core.Roster
    Private _legacyRoster2 As SolriNia.Core.Roster
    Private _currentRoster2 As ObsaTo.Core.Roster
    Private StaffRoster As ObsaTo.Core.Roster
    Private _departmentsLoading As Boolean
    ''' <summary>
    ''' Holds a PageState value; being a field with no initializer, it starts at that type's
    ''' default.
    ''' </summary>
    Private _pageState As PageState
    Public _hoursForm As frmHours
    Private _submittedRoster As clSubmitted
    Private _timesheet As ObsaTo.Core.Timesheet
    Public Alerts As List(Of modAlert.clsAlertDetail)
    Private _alertDetails As List(Of modAlert.clsAlertDetail)
    Private _sites As List(Of clSite)
    Private _isAccessGranted As Boolean
    Private _access As clAccess
    Private _currentFilter As String
#End Region

    ''' <summary>
    ''' Shared, so there is one slot for the whole application rather than one per form instance. It
    ''' starts as Nothing.
    ''' </summary>
    Private Shared _defaultInstance As RosterForm

    ''' <summary>
    ''' Looks up message text by numeric id in the shared string table and returns it untyped, as
    ''' the helper supplies it.
    ''' </summary>
    Friend Shared Function LoadResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function CompareDates(ByVal first As Date, ByVal second As Date) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CompareDates(first, second)
    End Function

    ''' <summary>
    ''' Pure forwarder; arguments and the result stay Object, so any conversion is left to the
    ''' called helper.
    ''' </summary>
    Friend Shared Function ConcatObjects(ByVal a As Object, ByVal b As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.ConcatObjects(a, b)
    End Function

    Friend Shared Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    Friend Shared Function ConvertToString(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.ConvertToString(a)
    End Function

    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    Friend Shared Function GetControlHeight(ByVal control As Object) As Integer
        Return Global.App.RosterHelpers.GetControlHeight(control)
    End Function

    Friend Shared Function GetControlWidth(ByVal control As Object) As Integer
        Return Global.App.RosterHelpers.GetControlWidth(control)
    End Function

    Friend Shared Function GetDepartmentCount(ByVal a As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.GetDepartmentCount(a)
    End Function

    Friend Shared Function GetGroupsAt(ByVal groups As Object, ByVal PeriodStartDate As Date) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetGroupsAt(groups, PeriodStartDate)
    End Function

    ''' <summary>
    ''' Forwards to a helper on another form; target is passed through uncast.
    ''' </summary>
    Friend Shared Function GetKeyCode(ByVal target As Object) As Keys
        Return Global.WelroDex.frmSMSSend.GetKeyCode(target)
    End Function

    ''' <summary>
    ''' Returns an index for the logged-in user as computed by the forwarded helper from the access
    ''' object.
    ''' </summary>
    Friend Shared Function GetLoggedInUserIndex(ByVal access As Object) As Integer
        Return Global.CompilerShims.RosterHelpers.GetLoggedInUserIndex(access)
    End Function

    Friend Shared Function GetOriginalUsername() As Object
        Return Global.App.RosterHelpers.GetOriginalUsername()
    End Function

    Friend Shared Function GetRosterStartDate(ByVal rosterItem As Object) As Date
        Return Global.CompilerShims.RosterHelpers.GetRosterStartDate(rosterItem)
    End Function

    Friend Shared Function GetSessionHost() As Object
        Return Global.WelroDex._comodMain.GetSessionHost()
    End Function

    Friend Shared Function GetStringListCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetStringListCount(target)
    End Function

    Friend Shared Function GetWeekdayNumber(ByVal a As Date, ByVal b As FirstDayOfWeek) As Integer
        Return Global.WelroDex.frmNewLookSettingsRoster.GetWeekdayNumber(a, b)
    End Function

    ''' <summary>
    ''' Permission check delegated elsewhere; the result depends entirely on the helper and the
    ''' access object passed in.
    ''' </summary>
    Friend Shared Function IsActionAllowed(ByVal access As Object, ByVal Action As enumUserPerm) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, Action)
    End Function

    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    Friend Shared Function IsDebuggerAttached() As Boolean
        Return Global.WelroDex.frmNewLookSettingsRoster.IsDebuggerAttached()
    End Function

    Friend Shared Function IsRadioChecked(ByVal radio As Object) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsRadioChecked(radio)
    End Function

    Friend Shared Function ReplaceText(ByVal text As Object, ByVal oldValue As Object, ByVal newValue As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ReplaceText(text, oldValue, newValue)
    End Function

    Friend Shared Sub SetButtonText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetButtonText(target, value)
    End Sub

    Friend Shared Sub SetCheckBoxChecked(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetCheckBoxChecked(target, value)
    End Sub

    Friend Shared Sub SetComboSelectedIndex(ByVal comboBox As Object, ByVal index As Integer)
        Global.Availability.Dialogs.AvailabilityForm.SetComboSelectedIndex(comboBox, index)
    End Sub

    Friend Shared Sub SetComboSelectedItem(ByVal target As Object, ByVal item As Object)
        Global.WelroDex.frmSMSSend.SetComboSelectedItem(target, item)
    End Sub

    Friend Shared Sub SetControlEnabled(ByVal control As Object, ByVal enabled As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlEnabled(control, enabled)
    End Sub

    Friend Shared Sub SetControlTop(ByVal control As Object, ByVal top As Integer)
        Global.WelroDex.Xero.modXero.SetControlTop(control, top)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    ''' <summary>
    ''' Forwarding message-box wrapper, with no optional icon or default button. ShowMessage below
    ''' offers those.
    ''' </summary>
    Friend Shared Function ShowMessageBox(ByVal owner As Object, ByVal messageText As Object, ByVal caption As Object, ByVal buttons As MessageBoxButtons) As DialogResult
        Return Global.WelroDex.uctSales.ShowMessageBox(owner, messageText, caption, buttons)
    End Function

    Friend Shared Sub CloseForm2(ByVal form As Object)
        Global.Availability.Dialogs.AvailabilityForm.CloseForm(form)
    End Sub

    ''' <summary>
    ''' Reaches a control on a RosterForm from shared code. target must be a RosterForm, and the
    ''' same rule holds for every Get…Button, Get…Panel and Get…Radio accessor below.
    ''' </summary>
    Friend Shared Function GetBudgetRadio(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).radBudget
    End Function

    Friend Shared Function GetButtonText(ByVal target As Object) As Object
        Return DirectCast(target, ButtonBase).Text
    End Function

    ''' <summary>
    ''' Returns the combo box's live Items collection, so adding or removing through the result
    ''' changes the list shown.
    ''' </summary>
    Friend Shared Function GetChecklistItems(ByVal target As Object) As Object
        Return DirectCast(target, ComboBox).Items
    End Function

    Friend Shared Function GetControlLeft(ByVal target As Object) As Integer
        Return DirectCast(target, Control).Left
    End Function

    Friend Shared Function GetControlParent(ByVal target As Object) As Object
        Return DirectCast(target, Control).Parent
    End Function

    Friend Shared Function GetControlTop(ByVal target As Object) As Integer
        Return DirectCast(target, Control).Top
    End Function

    Friend Shared Function GetCoverageButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).btnCoverage
    End Function

    Friend Shared Function GetDepartmentPanel(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).pnlDepartment
    End Function

    Friend Shared Function GetDeptLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).lblDept
    End Function

    ''' <summary>
    ''' Modifiers combines the Shift, Control and Alt flags held at the time of the key event. For
    ''' Ctrl+Shift+Z it returns Keys.Control Or Keys.Shift, with the key code itself excluded.
    ''' </summary>
    Friend Shared Function GetKeyModifiers(ByVal target As Object) As Keys
        Return DirectCast(target, KeyEventArgs).Modifiers
    End Function

    Friend Shared Function GetPaysControl(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).ctlPays
    End Function

    Friend Shared Function GetPaysRadio(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).radPays
    End Function

    Friend Shared Function GetRedoButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).btnRedo
    End Function

    Friend Shared Function GetRosterApiControl(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).ctlRosterAPIv2_0
    End Function

    Friend Shared Function GetRosterByEmployeeCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).chkRosterByEmployee
    End Function

    Friend Shared Function GetRosterDatePanel(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).pnlRosterDate
    End Function

    Friend Shared Function GetSaveButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).btnSave
    End Function

    Friend Shared Function GetSortComboBox(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).cboSort
    End Function

    Friend Shared Function GetUndoButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).btnUndo
    End Function

    Friend Shared Function IsControlEnabled(ByVal target As Object) As Boolean
        Return DirectCast(target, Control).Enabled
    End Function

    Friend Shared Function IsControlVisible(ByVal target As Object) As Boolean
        Return DirectCast(target, Control).Visible
    End Function

    ''' <summary>
    ''' Reads the IsSystemEngineer property directly and gives the same answer as
    ''' IsSystemEngineerLoggedIn further down.
    ''' </summary>
    Friend Shared Function IsSystemEngineer(ByVal target As Object) As Boolean
        Return DirectCast(target, clAccess).IsSystemEngineer
    End Function

    ''' <summary>
    ''' Casts to Control rather than a button type, so any control can be enabled or disabled
    ''' through it.
    ''' </summary>
    Friend Shared Sub SetButtonEnabled(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Control).Enabled = value
    End Sub

    Friend Shared Sub SetControlLeft(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, Control).Left = value
    End Sub

    ''' <summary>
    ''' Stricter than the other setters: target must be a Label, not just any Control, and value
    ''' must be a String or Nothing. Passing an Integer such as 5 throws InvalidCastException,
    ''' because DirectCast does not convert.
    ''' </summary>
    Friend Shared Sub SetControlText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Label).Text = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetFormTopMost(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Form).TopMost = value
    End Sub

    ''' <summary>
    ''' Setting Handled to True marks the mouse event as consumed, so the raising control skips its
    ''' default handling, such as wheel scrolling.
    ''' </summary>
    Friend Shared Sub SetMouseHandled(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, HandledMouseEventArgs).Handled = value
    End Sub

    ''' <summary>
    ''' Despite the name, this casts to Control, so it shows or hides any control, not only panels.
    ''' </summary>
    Friend Shared Sub SetPanelVisible(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Control).Visible = value
    End Sub

    ''' <summary>
    ''' IncludeTerminated is passed straight through; how terminated staff affect the returned index
    ''' is decided by the helper.
    ''' </summary>
    Friend Shared Function FindStaffIndex(ByVal staffEntries As Object, ByVal code As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindStaffIndex(staffEntries, code, IncludeTerminated)
    End Function

    ''' <summary>
    ''' target must be a uctComboboxChecklist; the returned CheckedItems is handed back as an
    ''' Object.
    ''' </summary>
    Friend Shared Function GetCheckedItems(ByVal target As Object) As Object
        Return DirectCast(target, uctComboboxChecklist).CheckedItems
    End Function

    ''' <summary>
    ''' The only instance member among these helpers: it returns this form's own tmrUpdate timer, so
    ''' callers can start, stop or retune it.
    ''' </summary>
    Friend Function GetUpdateTimer() As Windows.Forms.Timer
        Return tmrUpdate
    End Function

    Friend Shared Function ConcatTwoStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Shared Function GetCurrentDateTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    ''' <summary>
    ''' Calls the IsAdmin method on the access object, whereas the system-engineer checks read a
    ''' property.
    ''' </summary>
    Friend Shared Function IsAdminUser(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsAdmin()
    End Function

    Friend Shared Function IsSystemEngineerLoggedIn(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    ''' <summary>
    ''' Two paths keyed on caption alone. With caption Nothing, only owner and text reach the
    ''' two-argument Show, and buttons, icon and defaultButton are dropped. For example,
    ''' ShowMessage(Me, "Saved", Nothing, MessageBoxButtons.YesNo) still shows just the text. With
    ''' caption "Roster", all six arguments are forwarded.
    ''' </summary>
    Friend Shared Function ShowMessage(ByVal owner As Object, ByVal text As Object, Optional ByVal caption As Object = Nothing, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        ' CStr converts text, so a non-string value such as a number is turned into its string
        ' form rather than rejected.
        If caption Is Nothing Then Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text))
        Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption), buttons, icon, defaultButton)
    End Function

    ''' <summary>
    ''' roster must be an ObsaTo.Core.Roster; startDate is forwarded unchanged alongside it.
    ''' </summary>
    Friend Shared Function ConvertRosterForPrinting(ByVal startDate As Date, ByVal roster As Object) As Object
        Return Global.WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(startDate, DirectCast(roster, ObsaTo.Core.Roster))
    End Function

    ''' <summary>
    ''' staffList must be an ObsaTo.Core.StaffList for the cast to succeed.
    ''' </summary>
    Friend Shared Function ConvertToPrintingStaff(ByVal staffList As Object) As Object
        Return Global.WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(DirectCast(staffList, ObsaTo.Core.StaffList))
    End Function

    ''' <summary>
    ''' Uses the non-generic ICollection. List(Of T) and arrays implement it, but a collection that
    ''' offers only the generic ICollection(Of T) throws InvalidCastException here.
    ''' </summary>
    Friend Shared Function GetListItemCount(ByVal list As Object) As Integer
        Return DirectCast(list, ICollection).Count
    End Function

    ''' <summary>
    ''' ShowDialog blocks until the dialog closes, and owner keeps the dialog above that window; the
    ''' button the user chose comes back as the DialogResult.
    ''' </summary>
    Friend Shared Function ShowDialogOwned(ByVal form As Object, ByVal owner As Object) As DialogResult
        Return DirectCast(form, Form).ShowDialog(DirectCast(owner, IWin32Window))
    End Function

    ''' <summary>
    ''' Delegates the date test to clFinalisedRosters.ContainsDate; how dates are matched is defined
    ''' there.
    ''' </summary>
    Friend Shared Function ContainsFinalisedDate(ByVal finalisedRosters As Object, ByVal value As Date) As Boolean
        Return DirectCast(finalisedRosters, Global.WelroDex.clFinalisedRosters).ContainsDate(value)
    End Function

    ''' <summary>
    ''' Same body as GetListItemCount: any non-generic ICollection works, whatever the name
    ''' suggests.
    ''' </summary>
    Friend Shared Function GetCheckedItemCount(ByVal list As Object) As Integer
        Return DirectCast(list, ICollection).Count
    End Function

    ''' <summary>
    ''' Removes by position, so the index must be valid for the collection as it stands when the
    ''' call is made.
    ''' </summary>
    Friend Shared Sub RemoveDateAt(ByVal finalisedRosters As Object, ByVal index As Integer)
        DirectCast(finalisedRosters, Global.WelroDex.clFinalisedRosters).RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Checks or unchecks the checklist item at index; the index must refer to an existing item.
    ''' </summary>
    Friend Shared Sub SetChecklistItemChecked(ByVal checklist As Object, ByVal index As Integer, ByVal value As Boolean)
        DirectCast(checklist, Global.WelroDex.uctComboboxChecklist).SetItemChecked(index, value)
    End Sub
End Class
End Namespace
