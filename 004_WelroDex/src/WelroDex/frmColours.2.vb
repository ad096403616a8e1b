' Declares the controls of the colours form and one public event, as one part of a partial form
' class; the Option Strict Off setting lets code in this class use late binding and implicit
' narrowing conversions.
#Region "Imports"

Option Strict Off
Option Explicit On

Imports System.Drawing

#End Region

Namespace WelroDex
Partial Public Class frmColours
    Inherits System.Windows.Forms.Form

#Region "Controls"

    ''' <summary>
    ''' Every control field here is declared WithEvents, so methods in the class can bind to its
    ''' events with Handles clauses, and assigning a new object to a field moves those bindings to
    ''' it.
    ''' </summary>
    Public WithEvents clrPick As System.Windows.Forms.ColorDialog

    Public WithEvents btnCancel As System.Windows.Forms.Button

    Public WithEvents btnOK As System.Windows.Forms.Button

    Public WithEvents btnHighlight As System.Windows.Forms.Button

    Public WithEvents btnExport As System.Windows.Forms.Button

    Public WithEvents btnImport As System.Windows.Forms.Button

    Public WithEvents gbAllow As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' A FlowLayoutPanel places added child controls one after another and wraps them, so those
    ''' children need no fixed coordinates.
    ''' </summary>
    Public WithEvents pnlAllow As System.Windows.Forms.FlowLayoutPanel

    Public WithEvents gbRole As System.Windows.Forms.GroupBox

    Public WithEvents pnlRole As System.Windows.Forms.FlowLayoutPanel

    Public WithEvents gbQuali As System.Windows.Forms.GroupBox

    Public WithEvents pnlQuali As System.Windows.Forms.FlowLayoutPanel

    Public WithEvents gbDept As System.Windows.Forms.GroupBox

    Public WithEvents pnlDept As System.Windows.Forms.FlowLayoutPanel

    Public WithEvents gbStandard As System.Windows.Forms.GroupBox

    Public WithEvents pnlStandard As System.Windows.Forms.FlowLayoutPanel

    Public WithEvents pnlButtons As System.Windows.Forms.Panel

    Public WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer

    Public WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer

    Public WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer

    Public WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer

#End Region

#Region "Form Variables"

    ''' <summary>
    ''' Listeners attach with AddHandler or Handles, the handler signature comes from the
    ''' dgvColoursButtonClickEventHandler delegate, and handlers run only when RaiseEvent is called.
    ''' </summary>
    Public Event dgvColoursButtonClick As dgvColoursButtonClickEventHandler

#End Region

End Class
End Namespace
