' Lets callers that hold the form or its controls only as Object reach this setup form's widgets.
' Each accessor casts its Object argument with DirectCast and then returns one named control or
' sets a single property. A few methods pass straight through to shared helpers in other modules,
' and this class adds no logic around them. Under Option Strict On the Object-typed results must
' be cast back by the caller. The Shared Instance field gives code outside the form one
' process-wide reference to a frmUserSetup.
Option Strict On

Imports ObsaTo.Core

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmUserSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is still disposed even if disposing the
        ' component container throws.
        Try
            ' When disposing is False the call comes from the finalizer, and other managed objects
            ' may already be finalized, so the container is only touched on an explicit Dispose.
            ' It can also be Nothing if no component needed a container.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' This must run last and always, because the base Form releases the window handle and
            ' child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means any Handles clauses for these controls are attached to whatever object the
    ''' field holds, so assigning a different control to one of these fields moves those handlers to
    ''' the new control.
    ''' </summary>
    Friend WithEvents btnEnlarge1 As System.Windows.Forms.Button
    Friend WithEvents chkTotalRosteredHours As System.Windows.Forms.CheckBox
    Friend WithEvents gbRosterPublishing As System.Windows.Forms.GroupBox
    Friend WithEvents uctGroupChkPublish As uctGroupCheck
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbPublishingOption As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Both settings fields are declared as UserSettings. Nothing in this declaration makes either
    ''' one a copy of the other.
    ''' </summary>
    Private _convertedSettings As UserSettings
    Private _originalSettings As UserSettings

    ''' <summary>
    ''' This is Shared, so one reference is held for the whole process, not one per window.
    ''' Assigning another frmUserSetup replaces the previous reference.
    ''' </summary>
    Friend Shared Instance As frmUserSetup

    ''' <summary>
    ''' Passes straight through to the string table and hands back its result unchanged as Object,
    ''' so callers under Option Strict must cast it before using it as text.
    ''' </summary>
    Friend Shared Function LoadResource(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' The Integer result is whatever the frmSMSSend helper returns; this wrapper adds no checking
    ''' of target or item.
    ''' </summary>
    Friend Shared Function AddComboItem(ByVal target As Object, ByVal item As Object) As Integer
        Return Global.WelroDex.frmSMSSend.AddComboItem(target, item)
    End Function

    ''' <summary>
    ''' Routes to the helper on frmLorvoNoConfig, so the combo helpers in this class do not all
    ''' share one implementation.
    ''' </summary>
    Friend Shared Function GetComboItems(ByVal target As Object) As Object
        Return Global.WelroDex.frmLorvoNoConfig.GetComboItems(target)
    End Function

    ''' <summary>
    ''' The parameter a goes to RosterPrintHelper unchanged, and its count is returned as is.
    ''' </summary>
    Friend Shared Function GetDepartmentCount(ByVal a As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.GetDepartmentCount(a)
    End Function

    Friend Shared Function GetTextBoxText(ByVal target As Object) As Object
        Return Global.WelroDex.frmSMSSend.GetTextBoxText(target)
    End Function

    ''' <summary>
    ''' All three arguments and the result are Object, and they reach RosterHelpers without any
    ''' conversion.
    ''' </summary>
    Friend Shared Function ReplaceText(ByVal text As Object, ByVal oldValue As Object, ByVal newValue As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ReplaceText(text, oldValue, newValue)
    End Function

    Friend Shared Sub SetTextBoxText(ByVal textBox As Object, ByVal text As Object)
        Global.WelroDex.Xero.modXero.SetTextBoxText(textBox, text)
    End Sub

    ''' <summary>
    ''' This is the first of many accessors with the same shape. A target that is not a frmUserSetup
    ''' throws InvalidCastException, and a Nothing target casts to Nothing and then throws
    ''' NullReferenceException on the member access.
    ''' </summary>
    Friend Shared Function GetAlwaysPrintAllStaffCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkAlwaysPrintAllStaff
    End Function

    Friend Shared Function GetBreakInsteadOfDeptCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkBreakInsteadOfDept
    End Function

    Friend Shared Function GetChkRosterByEmployeeFooter(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkRosterByEmployeeFooter
    End Function

    Friend Shared Function GetChkTextAtBottom(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkTextAtBottom
    End Function

    Friend Shared Function GetCompactRosterIncludesCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).cbCompactRosterIncludes
    End Function

    Friend Shared Function GetCompactRosterPrintingCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).cbCompactRosterPrinting
    End Function

    Friend Shared Function GetConsolidateShiftsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkConsolidateShifts
    End Function

    Friend Shared Function GetCustomisedDeptOrderCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkCustomisedDeptOrder
    End Function

    Friend Shared Function GetDailyNotesCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkDailyNotes
    End Function

    Friend Shared Function GetDetailedCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkDetailed
    End Function

    Friend Shared Function GetEmployeeFooterTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).txtRosterByEmployeeFooter
    End Function

    Friend Shared Function GetEnableSearchingCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkEnableSearching
    End Function

    Friend Shared Function GetExceedSetBudgetCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkExceedSetBudget
    End Function

    Friend Shared Function GetExtendNotesCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkExtendNotes
    End Function

    ''' <summary>
    ''' Returns the group box under its designer name. The result is typed Object like the other
    ''' accessors, so callers must cast it to GroupBox.
    ''' </summary>
    Friend Shared Function GetGroupBox4(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).GroupBox4
    End Function

    Friend Shared Function GetMaxSplitMinsUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).updMaxSplitMins
    End Function

    Friend Shared Function GetMinShiftMinsUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).updMinShiftMins
    End Function

    Friend Shared Function GetMoreCompactCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkMoreCompact
    End Function

    Friend Shared Function GetNoPrintUnassignedShiftsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkNoPrintUnassignedShifts
    End Function

    Friend Shared Function GetPrintAllDepartmentsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkPrintAllDepartmentsIfShiftMatches
    End Function

    Friend Shared Function GetPrintingBreaksCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).cbPrintingBreaks
    End Function

    Friend Shared Function GetPrintQualificationsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkPrintQualifications
    End Function

    Friend Shared Function GetPrintTotalHoursCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkPrintTotalHours
    End Function

    Friend Shared Function GetPublishingOptionCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).cmbPublishingOption
    End Function

    Friend Shared Function GetRemoveShiftUseLeaveRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).rdRemoveRosterShift_And_UseLeaveShift
    End Function

    Friend Shared Function GetRosterChangeEmailsBox(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).txtRosterchangeemails
    End Function

    ''' <summary>
    ''' Takes the ComboBox itself rather than the form. The result is -1 when nothing is selected,
    ''' so callers must handle that before indexing into the items.
    ''' </summary>
    Friend Shared Function GetSelectedIndex(ByVal target As Object) As Integer
        Return DirectCast(target, ComboBox).SelectedIndex
    End Function

    Friend Shared Function GetSortPrintedRosterByCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).cbSortPrintedRosterBy
    End Function

    Friend Shared Function GetSpreadAmountLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).lblSpreadAmount
    End Function

    Friend Shared Function GetSpreadAmountUpDown(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).updSpreadAmount
    End Function

    Friend Shared Function GetSurnameFirstRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).radSurnameFirst
    End Function

    Friend Shared Function GetSurnameLastRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).radSurnameLast
    End Function

    Friend Shared Function GetUseGradientCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkUseGradient
    End Function

    Friend Shared Function GetUseRoleColorsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmUserSetup).chkUseRoleColors
    End Function

    ''' <summary>
    ''' In Windows Forms, Visible reads False whenever any parent is hidden. A control with Visible
    ''' = True on a form that is not shown therefore still returns False here.
    ''' </summary>
    Friend Shared Function IsControlVisible(ByVal target As Object) As Boolean
        Return DirectCast(target, Control).Visible
    End Function

    Friend Shared Sub SetChecked(ByVal target As Object, ByVal value As Boolean)
        ' Setting Checked to the value it already has raises no CheckedChanged event, so handlers
        ' run only on a real change.
        DirectCast(target, CheckBox).Checked = value
    End Sub

    Friend Shared Sub SetRadioChecked(ByVal target As Object, ByVal value As Boolean)
        ' With AutoCheck on, setting a radio button to True clears the other radio buttons in the
        ' same container. Setting one of the surname radios to True therefore unchecks its
        ' partner.
        DirectCast(target, RadioButton).Checked = value
    End Sub

    Friend Shared Sub SetEnabled(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Control).Enabled = value
    End Sub

    Friend Shared Sub SetSelectedIndex(ByVal target As Object, ByVal value As Integer)
        ' Only -1, which clears the selection, or 0 through Items.Count - 1 are accepted. On a
        ' combo with 3 items, passing 3 throws ArgumentOutOfRangeException.
        DirectCast(target, ComboBox).SelectedIndex = value
    End Sub

    Friend Shared Sub SetSelectedItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, ComboBox).SelectedItem = value
    End Sub

    Friend Shared Sub SetValue(ByVal target As Object, ByVal value As Decimal)
        ' The value must lie between the control's Minimum and Maximum. For example, with a
        ' Maximum of 100, passing 120 throws ArgumentOutOfRangeException rather than clamping.
        DirectCast(target, NumericUpDown).Value = value
    End Sub

    Friend Shared Sub SetVisible(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Control).Visible = value
    End Sub

    Friend Shared Function GetComboItemIndex(ByVal items As Object, ByVal item As Object) As Integer
        ' The items argument must be a combo's Items collection, not the ComboBox, or the cast
        ' fails. The method returns -1 when the item is absent.
        Return DirectCast(items, ComboBox.ObjectCollection).IndexOf(item)
    End Function

    Friend Shared Sub RemoveComboItemAt(ByVal items As Object, ByVal index As Integer)
        ' An index of -1 taken straight from GetComboItemIndex throws ArgumentOutOfRangeException,
        ' so callers check for -1 or use ComboContainsItem first.
        DirectCast(items, ComboBox.ObjectCollection).RemoveAt(index)
    End Sub

    Friend Shared Function ComboContainsItem(ByVal items As Object, ByVal item As Object) As Boolean
        ' Like GetComboItemIndex, this expects the Items collection and matches items by equality.
        Return DirectCast(items, ComboBox.ObjectCollection).Contains(item)
    End Function

    Friend Shared Function GetCustomHeaderGroupCheck(ByVal target As Object) As uctGroupCheck
        ' Unlike the other control accessors, this returns the uctGroupCheck type directly, so
        ' callers need no cast.
        Return DirectCast(target, frmUserSetup).chkCustomHeader
    End Function

    Friend Shared Function GetPublishGroupCheck(ByVal target As Object) As uctGroupCheck
        Return DirectCast(target, frmUserSetup).uctGroupChkPublish
    End Function
End Class
End Namespace
