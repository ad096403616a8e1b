' Holds the field side of a print options form: its controls, dialogs and print document, plus a
' set of shared helpers that take untyped Object arguments. Some helpers pass straight through to
' shared methods on other forms and modules. Others cast their argument with DirectCast and then
' read or replace one of this form's control fields, or set a single property on a form, list,
' radio button or button. Because each helper accepts Object, type checking happens only at run
' time, so callers must pass the right kind of instance. Dispose releases the component container
' before the base form cleans itself up.
Imports WelroDex

Namespace App.Ui
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

    '
    'purpose of this form is to allow user to select sort criteria
    'and reports for time card printing module

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose call (disposing True), not during
        ' finalization, and only if a container was ever created.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        ' The base call runs in every case, so the form's own resources are freed even when
        ' _components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, any Handles clauses attach to whatever control
    ''' a field currently holds. Assigning a new control to a field, as the Set helpers below do,
    ''' detaches those handlers from the old control and attaches them to the new one.
    ''' </summary>
    Friend WithEvents PreviewDialog As GoodPrintPreviewDialog
    Friend WithEvents docPrint As System.Drawing.Printing.PrintDocument
    Friend WithEvents lstSort As System.Windows.Forms.ListBox
    Friend WithEvents pnlNavigate As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents lblInstruct As System.Windows.Forms.Label
    Friend WithEvents dlgPrint As System.Windows.Forms.PrintDialog
    Friend WithEvents btnPageSetup As System.Windows.Forms.Button
    Friend WithEvents WeeksList As System.Windows.Forms.ListView
    Friend WithEvents btnToFile As System.Windows.Forms.Button
    Friend WithEvents fbdOutput As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents rdoPrintHoursByDepartment As System.Windows.Forms.RadioButton
    Friend WithEvents rdoPrintTimesheet As System.Windows.Forms.RadioButton
    Friend WithEvents rdoPrintByPayGroup As System.Windows.Forms.RadioButton
    Friend WithEvents rdoPrintDetailedComparison As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' These are private, so only members of this class can reach the print objects.
    ''' </summary>
    Private _printer As clPrint
    Private _printData As clPrintData
    ''' <summary>
    ''' This is a public field with no validation here, so any caller can assign a site or leave it
    ''' as Nothing.
    ''' </summary>
    Public SelectedSite As WelroDex.clGarviDexSettings.clSite
    Private _isLoading As Boolean

    ''' <summary>
    ''' Returns the same message text as GetString for the given id. The result is typed Object, so
    ''' callers must cast it before using it as a string.
    ''' </summary>
    Friend Shared Function GetServiceObject(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Like the other pass-through helpers, this adds no checks of its own, so any type or null
    ''' handling depends on the called method.
    ''' </summary>
    Friend Shared Sub AddControlToCollection(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmNewLookSettingsRoster.AddControlToCollection(target, value)
    End Sub

    Friend Shared Function GetChildControls(ByVal control As Object) As Object
        Return Global.WelroDex.frmMultiSiteTimeSheets.GetChildControls(control)
    End Function

    Friend Shared Function GetControlCollection(ByVal control As Object) As Object
        Return Global.WelroDex.frmMultiSiteTimeSheets.GetControlCollection(control)
    End Function

    Friend Shared Function GetResourceObject(ByVal target As Object, ByVal name As Object) As Object
        Return Global.App.RosterSelection.DayGroupForm.GetResourceObject(target, name)
    End Function

    ''' <summary>
    ''' The colour comes from the roster print helper rather than from a constant, so the value
    ''' depends on that helper.
    ''' </summary>
    Friend Shared Function GetWhiteColor() As Color
        Return Global.RosterPrinting2.RosterPrintHelper.GetWhiteColor()
    End Function

    ''' <summary>
    ''' Sets a form's auto-scale dimensions by forwarding to the shared method on the SMS form; no
    ''' cast happens here.
    ''' </summary>
    Friend Shared Sub SetAutoScaleDimensions(ByVal target As Object, ByVal value As SizeF)
        Global.WelroDex.frmSMSSend.SetAutoScaleDimensions(target, value)
    End Sub

    Friend Shared Sub SetButtonAutoSize(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmMultiSiteTimeSheets.SetButtonAutoSize(target, value)
    End Sub

    Friend Shared Sub SetButtonText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetButtonText(target, value)
    End Sub

    Friend Shared Sub SetControlAnchor(ByVal control As Object, ByVal anchor As AnchorStyles)
        Global.WelroDex.Xero.modXero.SetControlAnchor(control, anchor)
    End Sub

    Friend Shared Sub SetControlDock(ByVal target As Object, ByVal value As DockStyle)
        Global.WelroDex.frmMultiSiteTimeSheets.SetControlDock(target, value)
    End Sub

    Friend Shared Sub SetControlFont(ByVal target As Object, ByVal value As Object)
        Global.App.RosterSelection.DayGroupForm.SetControlFont(target, value)
    End Sub

    Friend Shared Sub SetControlLocation(ByVal target As Object, ByVal value As Point)
        Global.App.RosterSelection.DayGroupForm.SetControlLocation(target, value)
    End Sub

    Friend Shared Sub SetControlName(ByVal control As Object, ByVal value As Object)
        Global.WelroDex.frmImportAccruals.SetControlName(control, value)
    End Sub

    Friend Shared Sub SetControlSize(ByVal target As Object, ByVal value As Drawing.Size)
        Global.App.RosterSelection.DayGroupForm.SetControlSize(target, value)
    End Sub

    Friend Shared Sub SetControlTabIndex(ByVal target As Object, ByVal value As Integer)
        Global.App.RosterSelection.DayGroupForm.SetControlTabIndex(target, value)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    Friend Shared Sub SetFormClientSize(ByVal target As Object, ByVal value As Drawing.Size)
        Global.WelroDex.frmMultiSiteTimeSheets.SetFormClientSize(target, value)
    End Sub

    Friend Shared Sub SetFormControlBox(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmSMSSend.SetFormControlBox(target, value)
    End Sub

    Friend Shared Sub SetFormMaximizeBox(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmSMSSend.SetFormMaximizeBox(target, value)
    End Sub

    Friend Shared Sub SetFormShowInTaskbar(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmSMSSend.SetFormShowInTaskbar(target, value)
    End Sub

    Friend Shared Sub SetFormStartPosition(ByVal target As Object, ByVal value As FormStartPosition)
        Global.WelroDex.frmMultiSiteTimeSheets.SetFormStartPosition(target, value)
    End Sub

    Friend Shared Sub SetFormTitle(ByVal form As Object, ByVal title As Object)
        Global.WelroDex.Xero.modXero.SetFormTitle(form, title)
    End Sub

    ''' <summary>
    ''' Each getter casts its target to PrintOptionsForm. Any other type raises
    ''' InvalidCastException. A Nothing target casts to Nothing and then fails with
    ''' NullReferenceException when the field is read.
    ''' </summary>
    Friend Shared Function GetCancelButton(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).btnCancel
    End Function

    Friend Shared Function GetHoursByDepartmentRadio(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).rdoPrintHoursByDepartment
    End Function

    Friend Shared Function GetInstructLabel(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).lblInstruct
    End Function

    Friend Shared Function GetNavigatePanel(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).pnlNavigate
    End Function

    Friend Shared Function GetPageSetupButton(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).btnPageSetup
    End Function

    Friend Shared Function GetPayGroupRadio(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).rdoPrintByPayGroup
    End Function

    Friend Shared Function GetPreviewButton(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).btnPreview
    End Function

    Friend Shared Function GetPrintButton(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).btnPrint
    End Function

    Friend Shared Function GetSortList(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).lstSort
    End Function

    Friend Shared Function GetWeeksList(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).WeeksList
    End Function

    ''' <summary>
    ''' The value is cast to Icon. A value of any other non-Nothing type raises InvalidCastException
    ''' before the form is touched.
    ''' </summary>
    Friend Shared Sub SetFormIcon(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Form).Icon = DirectCast(value, Icon)
    End Sub

    ''' <summary>
    ''' This casts only to Form, so it works on any form, not just this one.
    ''' </summary>
    Friend Shared Sub SetFormMinimizeBox(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Form).MinimizeBox = value
    End Sub

    ''' <summary>
    ''' Because the target is cast to Control rather than Form, this helper can rename any control.
    ''' </summary>
    Friend Shared Sub SetFormName(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Control).Name = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Replacing this WithEvents field moves its event handlers to the new radio button. The old
    ''' button stays wherever it was added, and its handlers are detached.
    ''' </summary>
    Friend Shared Sub SetHoursByDepartmentRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, PrintOptionsForm).rdoPrintHoursByDepartment = DirectCast(value, RadioButton)
    End Sub

    Friend Shared Sub SetInstructLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, PrintOptionsForm).lblInstruct = DirectCast(value, Label)
    End Sub

    ''' <summary>
    ''' On a ListBox, setting Sorted to True also reorders the items it already holds, not just
    ''' items added later.
    ''' </summary>
    Friend Shared Sub SetListSorted(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ListBox).Sorted = value
    End Sub

    ''' <summary>
    ''' This changes how a ListView lays out its items, for example as details or as icons.
    ''' </summary>
    Friend Shared Sub SetListView(ByVal target As Object, ByVal value As View)
        DirectCast(target, ListView).View = value
    End Sub

    ''' <summary>
    ''' A Nothing value clears the field, and any later access to the panel through GetNavigatePanel
    ''' then gets Nothing.
    ''' </summary>
    Friend Shared Sub SetNavigatePanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, PrintOptionsForm).pnlNavigate = DirectCast(value, Panel)
    End Sub

    Friend Shared Sub SetPageSetupButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, PrintOptionsForm).btnPageSetup = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetPayGroupRadio(ByVal target As Object, ByVal value As Object)
        DirectCast(target, PrintOptionsForm).rdoPrintByPayGroup = DirectCast(value, RadioButton)
    End Sub

    Friend Shared Sub SetPreviewButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, PrintOptionsForm).btnPreview = DirectCast(value, Button)
    End Sub

    ''' <summary>
    ''' Clearing TabStop keeps the radio button out of the Tab key order, though it can still be
    ''' clicked.
    ''' </summary>
    Friend Shared Sub SetRadioTabStop(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, RadioButton).TabStop = value
    End Sub

    ''' <summary>
    ''' The new ListBox takes over the sort-list field and its WithEvents handlers, and the old list
    ''' loses them.
    ''' </summary>
    Friend Shared Sub SetSortList(ByVal target As Object, ByVal value As Object)
        DirectCast(target, PrintOptionsForm).lstSort = DirectCast(value, ListBox)
    End Sub

    Friend Shared Sub SetWeeksList(ByVal target As Object, ByVal value As Object)
        DirectCast(target, PrintOptionsForm).WeeksList = DirectCast(value, ListView)
    End Sub

    ''' <summary>
    ''' The form is passed through as Object, so the main form's method decides what is saved and
    ''' how it treats a Nothing argument.
    ''' </summary>
    Friend Shared Sub SaveLocalOptions(ByVal form As Object)
        Global.WelroDex.frmNewLookMain.SaveLocalOptions(form)
    End Sub

    ''' <summary>
    ''' The cast is to ButtonBase, so this accepts buttons, radio buttons and check boxes alike.
    ''' </summary>
    Friend Shared Sub SetButtonVisualStyle(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ButtonBase).UseVisualStyleBackColor = value
    End Sub
End Class
End Namespace
