' Holds the disposal logic, a few instance fields and a set of Shared helper routines for the
' clock settings form. The helpers take and return Object, so callers can reach the form's
' controls, application information, registry access and exception text without holding typed
' references. Each helper either DirectCasts its argument to a concrete type and reads or sets one
' member, or passes its arguments unchanged to a Shared routine on another class or module. The
' helpers keep no state of their own; state lives in the instance fields, and Dispose releases
' _components before handing over to the base form.
Imports WelroDex.Xero.modXero

Namespace RosterSettings
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ClockSettingsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Wrapping the work in Try/Finally means the base Form disposal still runs even if
        ' disposing the component container throws.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing True), not
            ' during finalization, when its contents may already have been collected; the Nothing
            ' check covers a form that never created a container.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ' Repeats, under renamed names that nothing uses, the designer fields of ClockSettingsForm.2.Designer.vb and .3.designer.vb, which are built.
#If False Then
    Friend WithEvents _insertBreaksGroup As WelroDex.uctGroupCheck
    Friend WithEvents _breakMinutesInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents _label17 As System.Windows.Forms.Label
    Friend WithEvents _breakLongerInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents _label10 As System.Windows.Forms.Label
    Friend WithEvents _payByClockTimesGroup As WelroDex.uctGroupOption
    Friend WithEvents _breakToleranceGroup As WelroDex.uctGroupOption
    Friend WithEvents _label21 As System.Windows.Forms.Label
    Friend WithEvents _label11 As System.Windows.Forms.Label
    Friend WithEvents _label12 As System.Windows.Forms.Label
    Friend WithEvents _label13 As System.Windows.Forms.Label
    Friend WithEvents _label16 As System.Windows.Forms.Label
    Friend WithEvents _clockOutToleranceInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents _adjustComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _clockInToleranceInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents _label15 As System.Windows.Forms.Label
    Friend WithEvents _label14 As System.Windows.Forms.Label
    Friend WithEvents _yesterdaysEodBeforePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents _showYesterdayCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _firstTimesheetPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents _firstTimesheetLabel As System.Windows.Forms.Label
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _mainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents _tabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents _tabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents _payByRosterGroup As WelroDex.uctGroupOption
    Friend WithEvents _label25 As System.Windows.Forms.Label
    Friend WithEvents _label26 As System.Windows.Forms.Label
    Friend WithEvents _clockOutEarlyInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents _clockInLateInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents _label29 As System.Windows.Forms.Label
    Friend WithEvents _label30 As System.Windows.Forms.Label
    Friend WithEvents _label24 As System.Windows.Forms.Label
    Friend WithEvents _label27 As System.Windows.Forms.Label
    Friend WithEvents _clockOutLateInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents _clockInEarlyInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents _label28 As System.Windows.Forms.Label
    Friend WithEvents _label31 As System.Windows.Forms.Label
    Friend WithEvents _rotateCheckGroup As WelroDex.uctGroupCheck
    Friend WithEvents _label1 As System.Windows.Forms.Label
    Friend WithEvents _rotateDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents _label6 As System.Windows.Forms.Label
    Friend WithEvents _weeksLabel As System.Windows.Forms.Label
    Friend WithEvents _rotateUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _showSalesCheck As WelroDex.uctGroupCheck
    Friend WithEvents _highlightPercentCheck As WelroDex.uctGroupCheck
    Friend WithEvents _label2 As System.Windows.Forms.Label
    Friend WithEvents _wagePercentUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _salesPercentByDeptCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _useLinkedRolesCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _rolePromptInTimeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _disableStaffFilterCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _deptPromptInTimeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _lateMinutesUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _showWhenLateCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _enableClockNotesCheck As WelroDex.uctGroupCheck
    Friend WithEvents _secondsForNotesLabel As System.Windows.Forms.Label
    Friend WithEvents _secondsForNotesUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _snapPaidCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _deptFilterInTime1Group As WelroDex.uctGroupCheck
    Friend WithEvents _gpRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _salesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _actionButton As System.Windows.Forms.Button
    Friend WithEvents _clearSplitsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _clockActionsPanel As System.Windows.Forms.Panel
    Friend WithEvents _label3 As System.Windows.Forms.Label
    Friend WithEvents _fillForwardAndBackRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _replaceWithinIntervalRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _noActionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _label4 As System.Windows.Forms.Label
    Friend WithEvents _breakToleranceUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _fifthLabel As System.Windows.Forms.Label
    Friend WithEvents _useCombinedLeaveCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _enableOnboardingGroup As WelroDex.uctGroupCheck
    Friend WithEvents _editOnboardingConfigButton As System.Windows.Forms.Button
    Friend WithEvents _clockDeptRoleMandatoryCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _enableMobileProximityCheck As WelroDex.uctGroupCheck
    Friend WithEvents _mobileSettingsButton As System.Windows.Forms.Button
    Friend WithEvents _enableOnboardingCheck As System.Windows.Forms.CheckBox
#End If

    Private _selectedRosterName As String

    ''' <summary>
    ''' Both fields share the ObsaTo.Core.UserSettings type, so nothing in the type system stops one
    ''' being used where the other is meant; keep their assignments distinct.
    ''' </summary>
    Private _userSettings As ObsaTo.Core.UserSettings
    Private _apiSettings As ObsaTo.Core.UserSettings

    ''' <summary>
    ''' As a reference field this starts as Nothing until something assigns it, so any use has to
    ''' allow for Nothing.
    ''' </summary>
    Private _onboardingConfig As WelroDex.frmOnboardingConfig

    ''' <summary>
    ''' Returns whatever GetMessageText yields for the given id, typed as Object; the id is passed
    ''' through unchanged, so the valid range is whatever the string table accepts.
    ''' </summary>
    Friend Shared Function LookupControlById(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetApplication() As Object
        ' The Global prefix anchors the lookup at the root namespace, so a nested namespace also
        ' named App, under RosterSettings or WelroDex, cannot capture this call.
        Return Global.App.RosterHelpers.GetApplication()
    End Function

    ''' <summary>
    ''' The info argument is untyped here, so any type checking happens inside
    ''' RosterHelpers.GetAssemblyName.
    ''' </summary>
    Friend Shared Function GetAssemblyName(ByVal info As Object) As Object
        Return Global.App.RosterHelpers.GetAssemblyName(info)
    End Function

    ''' <summary>
    ''' Check-state changes made through this helper go through the same Shared SetCheckBoxChecked
    ''' routine that DayGroupForm exposes, with target and value unchanged.
    ''' </summary>
    Friend Shared Sub SetCheckBoxChecked(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetCheckBoxChecked(target, value)
    End Sub

    ''' <summary>
    ''' Enabled and visible changes, here and in SetControlVisible, are delegated to
    ''' AvailabilityForm's Shared helpers with both arguments passed as they are.
    ''' </summary>
    Friend Shared Sub SetControlEnabled(ByVal control As Object, ByVal enabled As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlEnabled(control, enabled)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    ''' <summary>
    ''' The value is typed as Object, so any conversion to text happens in the
    ''' frmMultiSiteTimeSheets routine, not here.
    ''' </summary>
    Friend Shared Sub SetFormText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmMultiSiteTimeSheets.SetFormText(target, value)
    End Sub

    ''' <summary>
    ''' Both arguments go to frmNewLookSettingsLeave unchanged; a is untyped, so any cast or range
    ''' check on it happens there.
    ''' </summary>
    Friend Shared Sub SetNumericValue(ByVal a As Object, ByVal b As Decimal)
        Global.WelroDex.frmNewLookSettingsLeave.SetNumericValue(a, b)
    End Sub

    ''' <summary>
    ''' Each Get accessor below follows the same pattern. The target must be a ClockSettingsForm,
    ''' otherwise DirectCast raises InvalidCastException, and passing Nothing gives a
    ''' NullReferenceException on the member access. The control comes back as Object, so callers
    ''' must cast it before they can use its typed members.
    ''' </summary>
    Friend Shared Function GetAdjustComboBox(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).cboAdjust
    End Function

    ''' <summary>
    ''' Accepts ApplicationBase or any subclass of it, such as WindowsFormsApplicationBase; Info
    ''' describes the running application's assembly, including its title and version.
    ''' </summary>
    Friend Shared Function GetAppInfo(ByVal target As Object) As Object
        Return DirectCast(target, ApplicationServices.ApplicationBase).Info
    End Function

    ''' <summary>
    ''' The break tolerance group and its numeric input are returned by separate accessors, so a
    ''' caller needs both calls to reach the group and the value.
    ''' </summary>
    Friend Shared Function GetBreakToleranceGroup(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).grpBreakTolerance
    End Function

    Friend Shared Function GetBreakToleranceUpDown(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).updBreakTolerance
    End Function

    Friend Shared Function GetClockInToleranceUpDown(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).updClockInTolerance
    End Function

    Friend Shared Function GetClockOutLateUpDown(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).updClockOutLate
    End Function

    Friend Shared Function GetClockOutToleranceUpDown(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).updClockOutTolerance
    End Function

    Friend Shared Function GetDeptPromptInTimeCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).chkDeptpromptintime
    End Function

    ''' <summary>
    ''' Only Exception or a derived type passes the cast; the message text is returned as Object.
    ''' </summary>
    Friend Shared Function GetExceptionMessage(ByVal target As Object) As Object
        Return DirectCast(target, Exception).Message
    End Function

    ''' <summary>
    ''' rd_EOD_ClockOn_FillFwdandBack and rd_EOD_ClockOn_ReplaceOnlywithinClockInterval are separate
    ''' radio buttons. If they share a container and keep the default AutoCheck, checking one
    ''' through these accessors unchecks the other.
    ''' </summary>
    Friend Shared Function GetFillFwdAndBackRadio(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).rd_EOD_ClockOn_FillFwdandBack
    End Function

    Friend Shared Function GetFirstTimesheetPicker(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).dtpFirstTimesheet
    End Function

    Friend Shared Function GetMobileClockProximityCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).chkEnableMobileClockProximity
    End Function

    Friend Shared Function GetPayByClockTimesGroup(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).grpPayByClockTimes
    End Function

    ''' <summary>
    ''' Devices.Computer derives from ServerComputer, so a My.Computer object passes this cast;
    ''' Registry returns a RegistryProxy for reading and writing registry keys.
    ''' </summary>
    Friend Shared Function GetRegistry(ByVal target As Object) As Object
        Return DirectCast(target, Devices.ServerComputer).Registry
    End Function

    Friend Shared Function GetReplaceOnlyWithinIntervalRadio(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).rd_EOD_ClockOn_ReplaceOnlywithinClockInterval
    End Function

    Friend Shared Function GetRolePromptInTimeCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).chkrolepromptintime
    End Function

    ''' <summary>
    ''' Like the other accessors, this returns the control itself, not its Checked state; pass the
    ''' result to IsChecked to read the state.
    ''' </summary>
    Friend Shared Function GetSalesPercentByDeptCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).chkSalesPercentByDept
    End Function

    Friend Shared Function GetShowSalesCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).chkShowSales
    End Function

    Friend Shared Function GetShowYesterdayCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).chkShowYesterday
    End Function

    Friend Shared Function GetStaffOnboardingCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).chkEnableStaffOnboarding
    End Function

    Friend Shared Function GetUseCombinedLeaveFormCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).chkUseCombinedLeaveForm
    End Function

    Friend Shared Function GetWeeksLabel(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).lblWeeks
    End Function

    Friend Shared Function GetYesterdaysEodBeforePicker(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).dtpYesterdaysEODBefore
    End Function

    ''' <summary>
    ''' SelectedIndex accepts -1 to clear the selection, or 0 to Items.Count-1. For a combo holding
    ''' 3 items, 2 selects the last item and 3 throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Sub SetSelectedIndex(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ComboBox).SelectedIndex = value
    End Sub

    ''' <summary>
    ''' Checked is True for both the Checked and the Indeterminate states of a CheckBox, so a
    ''' three-state box left Indeterminate also reads as True here.
    ''' </summary>
    Friend Shared Function IsChecked(ByVal target As Object) As Boolean
        Return DirectCast(target, CheckBox).Checked
    End Function

    ''' <summary>
    ''' Unlike IsChecked, this casts to uctGroupOption rather than CheckBox, so passing a plain
    ''' CheckBox fails with InvalidCastException.
    ''' </summary>
    Friend Shared Sub SetOptionChecked(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, WelroDex.uctGroupOption).Checked = value
    End Sub

    ''' <summary>
    ''' No value is cached here, so each call asks modSportal.SiteCodeForSportal again.
    ''' </summary>
    Friend Shared Function GetSportalSiteCode() As String
        Return Global.WelroDex.modSportal.SiteCodeForSportal()
    End Function
End Class
End Namespace
