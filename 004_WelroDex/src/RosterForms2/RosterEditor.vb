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
    Friend WithEvents nlnudChildCount As WelroDex.NewNumericUpDown
    Friend WithEvents nbtCopyTo As WelroDex.NewButton
    Friend WithEvents lbPublicHoliday As System.Windows.Forms.Label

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
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class

End Namespace
