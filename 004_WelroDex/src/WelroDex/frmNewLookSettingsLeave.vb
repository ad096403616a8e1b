' Holds the designer-managed part of a form that extends frmSportalLeaveRequestRestrictions. It
' declares the form's control fields, releases its component container when the form is disposed,
' and offers a shared accessor that returns nssMain from a form passed in as Object.
Imports System.Xml.Serialization
Imports WelroDex.DataSys
Imports C1.C1Pdf

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookSettingsLeave
    Inherits frmSportalLeaveRequestRestrictions

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base class is still disposed even if releasing the
        ' components throws.
        Try
            ' Components are released only on explicit disposal, not during finalization, and only
            ' when the container was created.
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
    ''' WithEvents lets handlers declared with Handles attach to these controls.
    ''' </summary>
    Friend WithEvents nlbtnUpdateSportal As NewButton
    Friend WithEvents nluchkSendAdminEmails As NewGroupCheck
    Friend WithEvents ncmbWeekendActions As NewCombo
    Friend WithEvents NewLinkLabel1 As NewLinkLabel
    Friend WithEvents nbtnSetWeekend As NewButton
    Friend WithEvents nbtnSetPubHol As NewButton
    Friend WithEvents NewLinkLabel2 As NewLinkLabel
    Friend WithEvents ncmbPayGroup As NewCombo
    Friend WithEvents nckHideUnhideNtBookable As NewCheckBox
    Friend WithEvents nchkHideLeaveReqIfbooked As NewCheckBox

    ''' <summary>
    ''' DirectCast throws InvalidCastException when target is not this form type, and a Nothing
    ''' target fails with NullReferenceException when nssMain is read.
    ''' </summary>
    Friend Shared Function GetMainSplitContainer(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsLeave).nssMain
    End Function
End Class
End Namespace
