Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmImportStaff_API
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields attach any Handles-clause handlers automatically. Assigning a different
    ''' control to one of these fields moves its handlers from the old instance to the new one.
    ''' </summary>
    Friend WithEvents WizardOnePanel As System.Windows.Forms.Panel
    Friend WithEvents DataFormatLabel As System.Windows.Forms.Label
    Friend WithEvents DataFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DelimitationLabel As System.Windows.Forms.Label
    Friend WithEvents SemicolonDelimitationRadio As System.Windows.Forms.RadioButton
    Friend WithEvents OtherDelimitationRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CommaDelimitationRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FileToImportLabel As System.Windows.Forms.Label
    Friend WithEvents SpaceDelimitationRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FileToImportTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WizardTwoPanel As System.Windows.Forms.Panel
    Friend WithEvents CheckUncheckAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents InactiveKeyLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnMappingsLabel As System.Windows.Forms.Label
    Friend WithEvents CardStatusColumnLabel As System.Windows.Forms.Label
    Friend WithEvents CardStatusMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents PayrollCodeMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents MiscMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents DobMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents RateMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents GivenNamesMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents SurnameMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents SetAllPayGroupsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SetAllPayGroupsLabel As System.Windows.Forms.Label
    Friend WithEvents UnconvertedDataGrid As uctGrid
    Friend WithEvents InstructLabel As System.Windows.Forms.Label
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents PreviousStepButton As System.Windows.Forms.Button
    Friend WithEvents NextStepButton As System.Windows.Forms.Button
    Friend WithEvents SurnameLabel As System.Windows.Forms.Label
    Friend WithEvents WizardThreePanel As System.Windows.Forms.Panel
    Friend WithEvents PayrollCodeLabel As System.Windows.Forms.Label
    Friend WithEvents DobLabel As System.Windows.Forms.Label
    Friend WithEvents RateLabel As System.Windows.Forms.Label
    Friend WithEvents CancelWizardButton As System.Windows.Forms.Button
    Friend WithEvents FourthLabel As System.Windows.Forms.Label
    Friend WithEvents PayGroupMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents XeroProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents MatchEmployeeByLabel As System.Windows.Forms.Label
    Friend WithEvents NamesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents PayrollCodeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MatchOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents UpdateLabel As System.Windows.Forms.Label
    Friend WithEvents ConvertedDataGrid As uctGrid
    Friend WithEvents SecondPanel As System.Windows.Forms.Panel
    Friend WithEvents SelectGreenCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SelectBlueCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents StartDateLabel As System.Windows.Forms.Label
    Friend WithEvents StartDateColumnMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents GenderLabel As System.Windows.Forms.Label
    Friend WithEvents GenderColumnMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents FirstLabel As System.Windows.Forms.Label
    Friend WithEvents EmailMappingsNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents SecondLabel As System.Windows.Forms.Label

    Private _payGroupSource As clGroups.clPayGroup
    Private _currentStaff As clStaffExt
    Private _staffList As ObsaTo.Core.StaffList
    Public GarvidexSettings As clGarviDexSettings
    Public Mappings As clGlobalSettings.MyobSettings
    ''' <summary>
    ''' Because this is Shared, a single reference is held for the whole application domain. The
    ''' form it points to stays reachable after closing or disposal until the field is reassigned or
    ''' cleared.
    ''' </summary>
    Private Shared _instance As frmImportStaff_API

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is False when this runs from the finalizer. Other managed objects may already
        ' be finalized by then, so only the explicit Dispose path releases the component
        ' container.
        If disposing Then
            ' The container stays Nothing when the designer never created components that need
            ' disposal, so this guard avoids a NullReferenceException.
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        ' The base form's disposal must run on both paths. Skipping it would leave the window
        ' handle and child controls unreleased.
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
