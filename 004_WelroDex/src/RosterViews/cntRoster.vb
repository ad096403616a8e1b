' Designer-side part of a roster user control built on uctPays, declaring its panels, labels,
' combos, check boxes and day button list, and disposing its component container.
Option Explicit On
Namespace RosterViews
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class cntRoster
    Inherits WelroDex.uctPays

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base dispose run even if disposing the container throws.
        Try
            If disposing Then
                ' The container can be Nothing when no components were added, so it is checked
                ' first.
                If Not (Me._components2 Is Nothing) Then
                    Me._components2.Dispose()
                End If
            End If
        Finally
            ' Runs whether disposing is True or False, so base cleanup is never skipped.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components2 As System.ComponentModel.IContainer

    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlPays As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBelowTop As System.Windows.Forms.Panel
    Friend WithEvents picPrint As System.Windows.Forms.PictureBox
    Friend WithEvents nlblHours As System.Windows.Forms.Label
    Friend WithEvents nllbHoursFor As System.Windows.Forms.Label
    Friend WithEvents scrDays As ClientControls.ButtonListPanel
    Friend WithEvents chkRosterByStaffMember As WelroDex.NewCheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboDepartments As WelroDex.NewCombo
    Friend WithEvents nlchkCostPerShift As WelroDex.NewCheckBox
    Friend WithEvents nlbCostFor As WelroDex.NewLabel
    Friend WithEvents nlbCost As WelroDex.NewLabel
    Friend WithEvents cboSort As WelroDex.NewCombo

    Private _loading As Boolean

    ''' <summary>
    ''' Holds a roster sort value of type modEnums.enmRosterSort.
    ''' </summary>
    Private _rosterSortOption As WelroDex.modEnums.enmRosterSort
End Class
End Namespace
