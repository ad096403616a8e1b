' Declares the designer-side part of a portal settings form that extends frmPortalSetup, holding
' its WelroDex controls as WithEvents fields, a shared instance slot, a constructor and a Dispose
' override. Construction runs InitializeSettings, while disposal releases the component container
' when one exists and then always hands off to the base form's Dispose.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookPortalSetup
    Inherits frmPortalSetup

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a different control to
    ''' one of these fields moves those handlers onto it.
    ''' </summary>
    Friend WithEvents nltxtAdminStaffnotes As WelroDex.NewTextBox
    Friend WithEvents nlchkMultipleAuthDailyStf As WelroDex.NewCheckBox
    Friend WithEvents nlgrdDailyStaffNotes As WelroDex.NewFlexGrid
    Friend WithEvents nlchkDoNotAllowManualClockin As WelroDex.NewCheckBox
    Friend WithEvents nlchkAllowBlankLocOnManualClock As WelroDex.NewCheckBox
    Friend WithEvents nltxtMobileappDeptPromptText As WelroDex.NewTextBox
    Friend WithEvents nltxtMobileappRolePromptText As WelroDex.NewTextBox
    Friend WithEvents nlchkShowClocktimesOnApp As WelroDex.NewCheckBox
    Friend WithEvents nlchkShowPaidtimesOnApp As WelroDex.NewCheckBox
    Friend WithEvents nltxtSiteName As WelroDex.NewTextBox
    Friend WithEvents nlcmbTimzezones As WelroDex.NewCombo
    Friend WithEvents nltxtworkdaylength As WelroDex.NewTextBox
    Friend WithEvents nltxtstartofworkday As WelroDex.NewDateTimePicker
    Friend WithEvents nltxtexpMaxStaffOnleave As WelroDex.NewNumericUpDown
    Friend WithEvents nlrdNoActivate As WelroDex.NewRadioButton
    Friend WithEvents nlrdyesactivate As WelroDex.NewRadioButton
    Friend WithEvents nlbutSaveInfo As WelroDex.NewButton
    Friend WithEvents nllblSite As WelroDex.NewLabel
    Friend WithEvents nllblTimzezones As WelroDex.NewLabel
    Friend WithEvents nllblAllowStaffEnterUnavportal As WelroDex.NewLabel
    Friend WithEvents nlchkAllowPrivateTravelRecording As WelroDex.NewCheckBox

    ''' <summary>
    ''' Being Shared, this holds one value for the whole class rather than one per form.
    ''' </summary>
    Private Shared _defaultInstance As frmNewLookPortalSetup

    Public Sub New()
        InitializeSettings()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the container throws.
        Try
            If disposing Then
                ' The container may never have been created, so a Nothing value is skipped.
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
End Namespace
