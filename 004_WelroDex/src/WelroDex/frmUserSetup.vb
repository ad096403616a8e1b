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

End Class
End Namespace
