Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLeave
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private Components As System.ComponentModel.IContainer

    Friend WithEvents chkDeclined As System.Windows.Forms.CheckBox
    Friend WithEvents chkApproved As System.Windows.Forms.CheckBox
    Friend WithEvents btnBlockSportalDates As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grdrequestsmenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuEditRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuChangeStatusToPending As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents pnldates As System.Windows.Forms.Panel
    Friend WithEvents btnrefreshLeave As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnShowCollisions As System.Windows.Forms.Button
    Friend WithEvents btnPrintCal As System.Windows.Forms.Button
    Friend WithEvents chkIncludeUnavailability As System.Windows.Forms.CheckBox

    Private CurrentPage As Integer
    Private PageCount As Integer

    'printing
    Private bm As Bitmap

    Friend Shared DefaultInstance As frmLeave
End Class
End Namespace
