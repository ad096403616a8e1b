' Supplies the designer half of a timesheet-viewing form built on frmViewTimesheet, plus a large
' set of shared helpers that take Object arguments and read or replace its controls. Most helpers
' DirectCast the target to frmNewLookViewTimesheetCal and get or set one control field, so code
' holding only an Object reference can reach or swap controls without a typed variable. The others
' cast to a general WinForms type such as Control, ListView or CheckBox, or pass straight through
' to shared methods on other forms and helper classes. No helper keeps state of its own, so they
' can be called in any order.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookViewTimesheetCal
    Inherits WelroDex.frmViewTimesheet

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed members are released only when disposing is True. On the finalizer path they may
        ' already have been finalized, so they are left alone.
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        ' Runs on both paths so the base form always releases its own resources. It comes after
        ' the container so the base cleanup runs last.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Not WithEvents, so no Handles clause can bind to this control's events. Any handlers must be
    ''' attached with AddHandler.
    ''' </summary>
    Public nlchkHideZeroColumns As NewCheckBox

    ''' <summary>
    ''' Returns whatever the string table's GetMessageText yields for id, typed as Object; nothing
    ''' here turns it into an image, so callers must cast the result themselves.
    ''' </summary>
    Friend Shared Function GetIconByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Passes straight to frmSMSSend's shared helper, so visibility is read by the same rule in
    ''' both forms.
    ''' </summary>
    Friend Shared Function GetControlVisible(ByVal target As Object) As Boolean
        Return Global.WelroDex.frmSMSSend.GetControlVisible(target)
    End Function

    ''' <summary>
    ''' Forwards to RosterPrintHelper; items stays Object so any collection that helper accepts can
    ''' be passed unchanged.
    ''' </summary>
    Friend Shared Function GetItemAt(ByVal items As Object, ByVal index As Integer) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetItemAt(items, index)
    End Function

    ''' <summary>
    ''' Counts through RosterPrintHelper as well, so the count and GetItemAt agree on the same
    ''' collection.
    ''' </summary>
    Friend Shared Function GetItemCount(ByVal items As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.GetItemCount(items)
    End Function

    ''' <summary>
    ''' Forwards to frmNewLookSettingsLeave; the argument a is passed on untouched and not
    ''' type-checked here.
    ''' </summary>
    Friend Shared Sub SetButtonHighlight(ByVal a As Object, ByVal value As Boolean)
        Global.WelroDex.frmNewLookSettingsLeave.SetButtonHighlight(a, value)
    End Sub

    ''' <summary>
    ''' Forwards to DayGroupForm, so the inverted-border look matches that form's buttons.
    ''' </summary>
    Friend Shared Sub SetButtonInvertBorder(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetButtonInvertBorder(target, value)
    End Sub

    ''' <summary>
    ''' Takes the NewButton style enum directly, so callers cannot pass a raw integer without
    ''' converting it first.
    ''' </summary>
    Friend Shared Sub SetButtonStyle(ByVal target As Object, ByVal value As NewButton.NewButtonStyle)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetButtonStyle(target, value)
    End Sub

    ''' <summary>
    ''' Forwards to DayGroupForm; no cast happens here, so a wrong target type only fails inside
    ''' that helper.
    ''' </summary>
    Friend Shared Sub SetCheckBoxChecked(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetCheckBoxChecked(target, value)
    End Sub

    ''' <summary>
    ''' Forwards to AvailabilityForm's helper; this class reads visibility through frmSMSSend but
    ''' sets it through this one.
    ''' </summary>
    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    ''' <summary>
    ''' Forwards to frmBulkImport_API; item is expected to be a list entry rather than a whole list.
    ''' </summary>
    Friend Shared Sub SetListItemChecked(ByVal item As Object, ByVal value As Boolean)
        Global.WelroDex.frmBulkImport_API.SetListItemChecked(item, value)
    End Sub

    ''' <summary>
    ''' Equality is decided by _comodMain.CompareObjectsEqual; textCompare is passed straight
    ''' through to select text or exact comparison there.
    ''' </summary>
    Friend Shared Function CompareObjectsEqual3(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Boolean
        Return Global.WelroDex._comodMain.CompareObjectsEqual(left, right, textCompare)
    End Function

    ''' <summary>
    ''' Returns the plain btnAwardCompare field; the NewButton version is nbtnAwardCompare, read by
    ''' GetNewAwardCompareButton. A target of another type raises InvalidCastException, while
    ''' Nothing passes the cast and then fails on the field access.
    ''' </summary>
    Friend Shared Function GetAwardCompareButton2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).btnAwardCompare
    End Function

    ''' <summary>
    ''' Gives the ngrdBreakdown grid that SetBreakdownGrid replaces, so a later call returns the
    ''' replacement.
    ''' </summary>
    Friend Shared Function GetBreakdownGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).ngrdBreakdown
    End Function

    Friend Shared Function GetCancelButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).btnCancel
    End Function

    ''' <summary>
    ''' Reads Checked through the CheckBox type, so target must be a CheckBox or derive from it.
    ''' </summary>
    Friend Shared Function GetChecked(ByVal target As Object) As Boolean
        Return DirectCast(target, CheckBox).Checked
    End Function

    ''' <summary>
    ''' Left is in the parent's client coordinates, not screen coordinates.
    ''' </summary>
    Friend Shared Function GetControlLeft(ByVal target As Object) As Integer
        Return DirectCast(target, Control).Left
    End Function

    ''' <summary>
    ''' Returns the Label field lblCountHeading; the NewLabel counterpart nlblCountHeading has only
    ''' a setter here.
    ''' </summary>
    Friend Shared Function GetCountHeadingLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).lblCountHeading
    End Function

    Friend Shared Function GetCountLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).nlblCount
    End Function

    ''' <summary>
    ''' Returns optDateRange; the pay-period option has its own getter and setter further down.
    ''' </summary>
    Friend Shared Function GetDateRangeOption(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).optDateRange
    End Function

    ''' <summary>
    ''' Reads npnlDetail, the same field GetDetailPanel3 returns, so either gives the same panel.
    ''' </summary>
    Friend Shared Function GetDetailPanel2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).npnlDetail
    End Function

    ''' <summary>
    ''' Same field as GetDetailPanel2.
    ''' </summary>
    Friend Shared Function GetDetailPanel3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).npnlDetail
    End Function

    Friend Shared Function GetFlipTimesCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).nckFlipTimes
    End Function

    ''' <summary>
    ''' Returns ndtpFrom; dtpFrom is a separate picker, read by GetFromPicker.
    ''' </summary>
    Friend Shared Function GetFromDatePicker(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).ndtpFrom
    End Function

    ''' <summary>
    ''' Returns dtpFrom, not the ndtpFrom picker returned by GetFromDatePicker.
    ''' </summary>
    Friend Shared Function GetFromPicker(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).dtpFrom
    End Function

    ''' <summary>
    ''' Returns the ListView's item collection; GetListItemCount cannot count this, since it casts
    ''' to List(Of ListViewItem).
    ''' </summary>
    Friend Shared Function GetItems(ByVal target As Object) As Object
        Return DirectCast(target, ListView).Items
    End Function

    ''' <summary>
    ''' Expects a List(Of ListViewItem); passing ListView.Items or any other collection raises
    ''' InvalidCastException.
    ''' </summary>
    Friend Shared Function GetListItemCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of ListViewItem)).Count
    End Function

    ''' <summary>
    ''' Returns lvwNames; nlvwNames is the separate NewListView read by GetNamesListView3.
    ''' </summary>
    Friend Shared Function GetNamesListView2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).lvwNames
    End Function

    ''' <summary>
    ''' Returns nlvwNames, the NewListView that SetNamesListView replaces.
    ''' </summary>
    Friend Shared Function GetNamesListView3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).nlvwNames
    End Function

    Friend Shared Function GetNewAwardCompareButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).nbtnAwardCompare
    End Function

    Friend Shared Function GetNewPrevButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).nbtnPrev
    End Function

    ''' <summary>
    ''' Returns nbtnSendToTester; the plain button btnSendToTester comes from GetSendToTesterButton.
    ''' </summary>
    Friend Shared Function GetNewSendToTesterButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).nbtnSendToTester
    End Function

    ''' <summary>
    ''' Returns nbtnNext, the NewButton; btnNext is read by GetNextButton5.
    ''' </summary>
    Friend Shared Function GetNextButton2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).nbtnNext
    End Function

    ''' <summary>
    ''' Returns the plain btnNext button that SetNextButton replaces.
    ''' </summary>
    Friend Shared Function GetNextButton5(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).btnNext
    End Function

    ''' <summary>
    ''' Returns btnPrev; nbtnPrev comes from GetNewPrevButton.
    ''' </summary>
    Friend Shared Function GetPrevButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).btnPrev
    End Function

    Friend Shared Function GetPrintButton2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).btnPrint
    End Function

    Friend Shared Function GetPrintSummaryButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).btnPrintSummary
    End Function

    ''' <summary>
    ''' Returns btnPrintTimesheet; the NewButton nbtnPrintTimesheet has only a setter here.
    ''' </summary>
    Friend Shared Function GetPrintTimesheetButton2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).btnPrintTimesheet
    End Function

    Friend Shared Function GetSendToTesterButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).btnSendToTester
    End Function

    ''' <summary>
    ''' Returns pnlStep0; steps 1 and 3 have setters only, step 2 has both plain and new forms.
    ''' </summary>
    Friend Shared Function GetStep0Panel3(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).pnlStep0
    End Function

    Friend Shared Function GetStep2Panel2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).pnlStep2
    End Function

    ''' <summary>
    ''' Returns lvwStores; GetStoresView returns the separate nlvwStores.
    ''' </summary>
    Friend Shared Function GetStoresListView(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).lvwStores
    End Function

    Friend Shared Function GetStoresView(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).nlvwStores
    End Function

    ''' <summary>
    ''' Returns pnlStrips; no setter for it exists among these helpers.
    ''' </summary>
    Friend Shared Function GetStripsPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).pnlStrips
    End Function

    Friend Shared Function GetTickAllCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).nchkTickAll
    End Function

    ''' <summary>
    ''' Returns lvwWeeks; it is only read here, never replaced.
    ''' </summary>
    Friend Shared Function GetWeeksListView(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).lvwWeeks
    End Function

    Friend Shared Function GetWidth(ByVal target As Object) As Integer
        Return DirectCast(target, Control).Width
    End Function

    ''' <summary>
    ''' Delegates to AvailabilityForm.InvalidateControl rather than calling Invalidate directly as
    ''' InvalidateSurface does.
    ''' </summary>
    Friend Shared Sub InvalidateControl2(ByVal control As Object)
        Global.Availability.Dialogs.AvailabilityForm.InvalidateControl(control)
    End Sub

    ''' <summary>
    ''' Swaps the nbtnAwardCompare reference for value; nothing here adds the control to or removes
    ''' it from a Controls collection. Passing Nothing clears the field, since DirectCast lets
    ''' Nothing through.
    ''' </summary>
    Friend Shared Sub SetAwardCompareButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).nbtnAwardCompare = DirectCast(value, NewButton)
    End Sub

    ''' <summary>
    ''' Writes the plain Label lblInstruct; SetInstructLabel writes the NewLabel nlblInstruct
    ''' instead.
    ''' </summary>
    Friend Shared Sub SetBaseInstructLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).lblInstruct = DirectCast(value, Label)
    End Sub

    ''' <summary>
    ''' value must be a NewDataGridView; a plain DataGridView raises InvalidCastException unless it
    ''' derives from that type.
    ''' </summary>
    Friend Shared Sub SetBreakdownGrid(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).ngrdBreakdown = DirectCast(value, NewDataGridView)
    End Sub

    ''' <summary>
    ''' Forwards to frmLorvoNoConfig.SetButtonText; value stays Object so the text is converted
    ''' there.
    ''' </summary>
    Friend Shared Sub SetButtonText63(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetButtonText(target, value)
    End Sub

    Friend Shared Sub SetCancelButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).btnCancel = DirectCast(value, Button)
    End Sub

    ''' <summary>
    ''' Targets a RosterStrip, not this form, and sets how it shows clock times using the strip's
    ''' own enum.
    ''' </summary>
    Friend Shared Sub SetClockTimeDisplay(ByVal target As Object, ByVal value As RosterStrip.enmClockTimeDisplay)
        DirectCast(target, RosterStrip).ClockTimeDisplay = value
    End Sub

    ''' <summary>
    ''' Writes nlbClose, which is typed as NewButton.
    ''' </summary>
    Friend Shared Sub SetCloseButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).nlbClose = DirectCast(value, NewButton)
    End Sub

    ''' <summary>
    ''' Moves the control horizontally only; top, width and height are unchanged.
    ''' </summary>
    Friend Shared Sub SetControlLeft(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, Control).Left = value
    End Sub

    ''' <summary>
    ''' Writes the Label lblCountHeading, the field GetCountHeadingLabel reads.
    ''' </summary>
    Friend Shared Sub SetCountHeadingLabel2(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).lblCountHeading = DirectCast(value, Label)
    End Sub

    ''' <summary>
    ''' Writes the NewLabel nlblCountHeading, a different field from the one GetCountHeadingLabel
    ''' returns.
    ''' </summary>
    Friend Shared Sub SetCountHeadingLabel3(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).nlblCountHeading = DirectCast(value, NewLabel)
    End Sub

    Friend Shared Sub SetCountLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).nlblCount = DirectCast(value, NewLabel)
    End Sub

    ''' <summary>
    ''' Writes npnlDetail, the same field as SetDetailPanel2.
    ''' </summary>
    Friend Shared Sub SetDetailPanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).npnlDetail = DirectCast(value, Panel)
    End Sub

    ''' <summary>
    ''' Same field as SetDetailPanel.
    ''' </summary>
    Friend Shared Sub SetDetailPanel2(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).npnlDetail = DirectCast(value, Panel)
    End Sub

    Friend Shared Sub SetInstructLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).nlblInstruct = DirectCast(value, NewLabel)
    End Sub

    ''' <summary>
    ''' Writes nlvwNames; value must be a NewListView.
    ''' </summary>
    Friend Shared Sub SetNamesListView(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).nlvwNames = DirectCast(value, NewListView)
    End Sub

    ''' <summary>
    ''' Writes lvwNames; value must be a ListView.
    ''' </summary>
    Friend Shared Sub SetNamesListView2(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).lvwNames = DirectCast(value, ListView)
    End Sub

    Friend Shared Sub SetNewPrintTimesheetButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).nbtnPrintTimesheet = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetNextButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).btnNext = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetNextButton2(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).nbtnNext = DirectCast(value, NewButton)
    End Sub

    ''' <summary>
    ''' Writes noptPayPeriod as a NewGroupOption, while GetPayPeriodRadio reads optPayPeriod, a
    ''' different field.
    ''' </summary>
    Friend Shared Sub SetPayPeriodOption(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).noptPayPeriod = DirectCast(value, NewGroupOption)
    End Sub

    ''' <summary>
    ''' Writes nbtnPrev; SetPrevButton4 writes btnPrev.
    ''' </summary>
    Friend Shared Sub SetPrevButton2(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).nbtnPrev = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetPrevButton4(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).btnPrev = DirectCast(value, Button)
    End Sub

    ''' <summary>
    ''' Writes nbtnPrint, while GetPrintButton2 reads btnPrint, so a value set here is not seen by
    ''' that getter.
    ''' </summary>
    Friend Shared Sub SetPrintButton2(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).nbtnPrint = DirectCast(value, NewButton)
    End Sub

    ''' <summary>
    ''' Writes btnPrint, the field GetPrintButton2 returns.
    ''' </summary>
    Friend Shared Sub SetPrintButton5(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).btnPrint = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetPrintSummaryButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).btnPrintSummary = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetPrintTimesheetButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).btnPrintTimesheet = DirectCast(value, Button)
    End Sub

    ''' <summary>
    ''' Writes nbtnSendToTester, read back by GetNewSendToTesterButton.
    ''' </summary>
    Friend Shared Sub SetSendToTesterButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).nbtnSendToTester = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetStep0Panel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).pnlStep0 = DirectCast(value, Panel)
    End Sub

    Friend Shared Sub SetStep1Panel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).pnlStep1 = DirectCast(value, Panel)
    End Sub

    ''' <summary>
    ''' Writes npnlStep2, the field GetNewStep2Panel reads, not pnlStep2.
    ''' </summary>
    Friend Shared Sub SetStep2Panel2(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).npnlStep2 = DirectCast(value, Panel)
    End Sub

    ''' <summary>
    ''' Writes pnlStep2, the field GetStep2Panel2 reads.
    ''' </summary>
    Friend Shared Sub SetStep2Panel3(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).pnlStep2 = DirectCast(value, Panel)
    End Sub

    Friend Shared Sub SetStep3Panel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).pnlStep3 = DirectCast(value, Panel)
    End Sub

    ''' <summary>
    ''' Writes lvwStores; SetStoresListView3 writes nlvwStores.
    ''' </summary>
    Friend Shared Sub SetStoresListView2(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).lvwStores = DirectCast(value, ListView)
    End Sub

    Friend Shared Sub SetStoresListView3(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).nlvwStores = DirectCast(value, NewListView)
    End Sub

    ''' <summary>
    ''' Writes dtpTo, the field GetDateToPicker returns.
    ''' </summary>
    Friend Shared Sub SetToPicker(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).dtpTo = DirectCast(value, DateTimePicker)
    End Sub

    ''' <summary>
    ''' Writes grd2Weeks; GetWeek1Grid reads OneWeekGrid, a separate grid.
    ''' </summary>
    Friend Shared Sub SetWeeks2Grid(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookViewTimesheetCal).grd2Weeks = DirectCast(value, DataGridView)
    End Sub

    ''' <summary>
    ''' Returns optPayPeriod, not the noptPayPeriod field set by SetPayPeriodOption.
    ''' </summary>
    Friend Shared Function GetPayPeriodRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).optPayPeriod
    End Function

    ''' <summary>
    ''' Forwards to frmNewLookMain, so selected-index reads follow that form's rule.
    ''' </summary>
    Friend Shared Function GetSelectedIndex(ByVal target As Object) As Integer
        Return Global.WelroDex.frmNewLookMain.GetSelectedIndex(target)
    End Function

    ''' <summary>
    ''' Sets position and size in one call, for example (ctl, 10, 20, 100, 30) places the top-left
    ''' at 10,20 with size 100 by 30, instead of four separate property writes.
    ''' </summary>
    Friend Shared Sub SetBoundsRect(ByVal target As Object, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        DirectCast(target, Control).SetBounds(x, y, width, height)
    End Sub

    ''' <summary>
    ''' Returns npnlStep2, the counterpart of pnlStep2.
    ''' </summary>
    Friend Shared Function GetNewStep2Panel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).npnlStep2
    End Function

    ''' <summary>
    ''' Returns npnlStep3; pnlStep3 has only a setter here.
    ''' </summary>
    Friend Shared Function GetNewStep3Panel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).npnlStep3
    End Function

    Friend Shared Function GetDateToPicker(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).dtpTo
    End Function

    ''' <summary>
    ''' Returns OneWeekGrid, the one-week counterpart of grd2Weeks.
    ''' </summary>
    Friend Shared Function GetWeek1Grid(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).OneWeekGrid
    End Function

    Friend Shared Function GetTabsScroller(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookViewTimesheetCal).scrTabs
    End Function

    ''' <summary>
    ''' Casts to ButtonListPanel, so only that control type is accepted; its SelectedItem is
    ''' returned as is.
    ''' </summary>
    Friend Shared Function GetSelectedItemValue(ByVal target As Object) As Object
        Return DirectCast(target, ClientControls.ButtonListPanel).SelectedItem
    End Function

    ''' <summary>
    ''' Only marks the whole control for repainting; painting happens later when paint messages are
    ''' processed, so follow with UpdateSurface to paint at once.
    ''' </summary>
    Friend Shared Sub InvalidateSurface(ByVal target As Object)
        DirectCast(target, Control).Invalidate()
    End Sub

    ''' <summary>
    ''' Paints any invalidated region straight away; with nothing invalidated it paints nothing, so
    ''' it belongs after InvalidateSurface.
    ''' </summary>
    Friend Shared Sub UpdateSurface(ByVal target As Object)
        DirectCast(target, Control).Update()
    End Sub

    ''' <summary>
    ''' Casts to Form before handing it to _comodSerialise.WriteLocOpts, so passing a plain Control
    ''' raises InvalidCastException.
    ''' </summary>
    Friend Shared Sub SaveFormLocation(ByVal form As Object)
        _comodSerialise.WriteLocOpts(DirectCast(form, Form))
    End Sub

    ''' <summary>
    ''' Looks up staffCode in a clEntries collection and returns its IndexOf result unchanged; the
    ''' value for a code not present is decided by clEntries.
    ''' </summary>
    Friend Shared Function ctEntryIndex(ByVal entries As Object, ByVal staffCode As String) As Integer
        Return DirectCast(entries, clClockTimes.clEntries).IndexOf(staffCode)
    End Function
End Class
End Namespace
