' Designer-side part of a Windows Forms dialog for optional allowance settings, built around a
' C1FlexGrid and paired button panels. Each action exists twice, as a standard Forms control and
' as a WelroDex.New* control. Besides controls, it holds a group-name list, a public allowance
' list and a NeedsSaving event.
Imports MyUtilities

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOptAllowSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' Components are released only on an explicit Dispose call, not on the finalizer path,
            ' where disposing is False.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents TopButtonPanel2 As System.Windows.Forms.Panel
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents btnNewGroup As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GridPanel As System.Windows.Forms.Panel
    Friend WithEvents grdAllowAvail As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents LegacyBottomPanel As System.Windows.Forms.Panel
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nbtSave As WelroDex.NewButton
    Friend WithEvents LegacyTopButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nbtnPreview As WelroDex.NewButton
    Friend WithEvents nbtnNewGroup As WelroDex.NewButton
    Friend WithEvents chkShowDisabled As System.Windows.Forms.CheckBox
    Friend WithEvents nchkShowDisabled As WelroDex.NewCheckBox
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents nbtImport As WelroDex.NewButton

    ''' <summary>
    ''' Dim at class level makes this Private, and it stays Nothing until something assigns it.
    ''' </summary>
    Dim GroupNames As List(Of String)
    ''' <summary>
    ''' As a Public field, code outside the form can read or replace the allowance list directly.
    ''' </summary>
    Public retOptAllowances As ObsaTo.Core.APIIDList(Of ObsaTo.Core.OptAllowance)

    ''' <summary>
    ''' Handlers must match the NeedsSavingEventHandler delegate signature.
    ''' </summary>
    Public Event NeedsSaving As NeedsSavingEventHandler

End Class
End Namespace
