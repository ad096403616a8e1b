Imports WelroDex.Xero.modXero

Namespace RosterSettings
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ClockSettingsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure MyBase.Dispose runs even if disposing the component
        ' container throws, so the form's own handle and controls are still released.
        Try
            ' When disposing is False the call comes from the finalizer, and other managed objects
            ' must not be touched. The container is also only disposed if the designer created
            ' one.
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
    ''' With WithEvents, any Handles clause bound to these fields follows the field. Assigning a new
    ''' control detaches the handlers from the old instance and attaches them to the new one, and
    ''' assigning Nothing leaves them unbound.
    ''' </summary>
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

    ''' <summary>
    ''' Starts as Nothing rather than an empty string. A comparison by value treats the two alike,
    ''' but a reference check or a String method call does not.
    ''' </summary>
    Private _selectedRosterName As String

    ''' <summary>
    ''' Both fields have the same type. They are still separate references, so changing one changes
    ''' the other only if both point at the same object.
    ''' </summary>
    Private _userSettings As ObsaTo.Core.UserSettings
    Private _apiSettings As ObsaTo.Core.UserSettings

    ''' <summary>
    ''' This form is not held in _components, so the Dispose override above does not dispose it.
    ''' Whoever creates it owns its lifetime.
    ''' </summary>
    Private _onboardingConfig As WelroDex.frmOnboardingConfig

End Class
End Namespace
