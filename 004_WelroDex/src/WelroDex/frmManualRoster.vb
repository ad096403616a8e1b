' Partial Windows Forms class that declares the controls and state fields of a two-week roster
' form and releases its component container on disposal. A top panel and a split container hold
' one grid, panel, label and show button per week. A context menu offers department and role
' submenus plus insert and delete split commands. Fields hold a roster, an initialising flag, a
' grid template and departments keyed by code.
Option Strict On
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core
Imports ObsaTo.Core.Roster
Imports System.Drawing
Imports System.Collections.Generic

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmManualRoster
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' The Finally block makes the base disposal run even if disposing the component container
    ' throws.
    Try
      ' Components are released only on explicit disposal; when disposing is False, managed
      ' objects are left alone.
      If disposing Then
        If Not (_components Is Nothing) Then
          _components.Dispose()
        End If
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private _components As System.ComponentModel.IContainer

  Friend WithEvents _topPanel As System.Windows.Forms.Panel
  Friend WithEvents _splitContainer As System.Windows.Forms.SplitContainer
  Friend WithEvents _addButton As System.Windows.Forms.Button
  ''' <summary>
  ''' Week 1 and week 2 each get the same set of grid, panel, label and show button.
  ''' </summary>
  Friend WithEvents _week1Grid As C1.Win.C1FlexGrid.C1FlexGrid
  Friend WithEvents pnlWeek1 As System.Windows.Forms.Panel
  Friend WithEvents _week1Label As System.Windows.Forms.Label
  Friend WithEvents _showWeek1Button As System.Windows.Forms.Button
  Friend WithEvents _week2Grid As C1.Win.C1FlexGrid.C1FlexGrid
  Friend WithEvents _week2Panel As System.Windows.Forms.Panel
  Friend WithEvents _week2Label As System.Windows.Forms.Label
  Friend WithEvents btnShowWeek2 As System.Windows.Forms.Button
  Friend WithEvents _contextMenu As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents _departmentsMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents _d1MenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents _rolesMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents _r1MenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents _insertSplitMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents _deleteSplitMenuItem As System.Windows.Forms.ToolStripMenuItem
  ' Repeats Label1, cmbSites and Label2 of frmManualRoster.3.vb (lines 21-23) under other names; the designer copies are built.
#If False Then
  Friend WithEvents _label1 As System.Windows.Forms.Label
  Friend WithEvents _sitesCombo As ucChkcombo
  Friend WithEvents _label2 As System.Windows.Forms.Label
#End If
    Friend WithEvents cmbDepts As ucChkcombo

  Private ConvertedRoster As ObsaTo.Core.Roster
#Region "buh"
#End Region
  Private AutoInitialising As Boolean

  Dim _gridTemplate As C1.Win.C1FlexGrid.C1FlexGrid

#Region "new dept roster"
  ''' <summary>
  ''' SortedList keeps department entries ordered by their string key, and adding a key that is
  ''' already present throws an ArgumentException.
  ''' </summary>
  Private LochDepartments As SortedList(Of String, clGarviDexSettings.clDepartments)
  Private LastDeptCode As String
#End Region

End Class
End Namespace
