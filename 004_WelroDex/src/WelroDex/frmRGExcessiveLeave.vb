' Declares the designer side of a report form built on frmRGBaseReport, holding its tab pages,
' leave-code list, date pickers, option buttons and staff filter checkboxes. The constructor reads
' two strings from the program resources and creates a date helper, a site selection form, an
' empty role list and an empty result table, and only then builds the controls. Dispose releases
' the component container before handing off to the base form.
Imports C1.Win.C1FlexGrid
Imports System.Text
Imports C1.C1Report


Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGExcessiveLeave
    Inherits frmRGBaseReport

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents so methods of this partial class can bind to its events
    ''' with Handles clauses.
    ''' </summary>
    Friend WithEvents tpDefinition As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkLeaveCodes As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowShifts As System.Windows.Forms.CheckBox
    Friend WithEvents rdPaidSplits As System.Windows.Forms.RadioButton
    Friend WithEvents rdRoster As System.Windows.Forms.RadioButton
    Friend WithEvents rdBookedLeave As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tpDefs2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents rdYear As System.Windows.Forms.RadioButton
    Friend WithEvents rdMonth As System.Windows.Forms.RadioButton
    Friend WithEvents WeekButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtOccurance As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tpDisplay As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkIncludePayrollStaff As System.Windows.Forms.CheckBox
    Friend WithEvents chkNonPayrollStaff As System.Windows.Forms.CheckBox
    Friend WithEvents chknonterminated As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowTerminated As System.Windows.Forms.CheckBox

    Private sFullLeave As String
    Private _reportTitle As String
    ' The strings the report reads by name come from the program's resources.
    Private ReadOnly RM As System.Resources.ResourceManager = My.Resources.ResourceManager
    Private _dateUtils As Utils

    Private _siteSelection As frmRGSiteListSelection
    Private _leaveRoles As List(Of String)
    Private _resultTable As DataTable

    Public Sub New()

        ' Both strings are looked up by key at construction, and GetString returns Nothing when a
        ' key has no entry, so these fields can end up Nothing.
        Me.sFullLeave = RM.GetString("fullleave")
        Me._reportTitle = RM.GetString("halfleave")
        _dateUtils = New Utils
        _siteSelection = New frmRGSiteListSelection
        _leaveRoles = New List(Of String)
        ' Every helper is created before InitializeComponent, so none of these fields is Nothing
        ' once the constructor returns.
        _resultTable = New DataTable

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only when disposing is True, not when Dispose is called from
        ' finalization, while the base Dispose runs in both cases.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
