' Declares the designer half of a report form built on frmRGBaseReport. It holds the check boxes
' and radio buttons for the filter and time-sheet display tabs, and the selection forms, staff
' lookup, report table and caption lists the report works from. The constructor builds the
' controls through InitializeComponent. Dispose releases the designer's component container before
' handing off to the base form.
Imports C1.Win.C1Input
Imports C1.C1Pdf
Imports System.Math
Imports WelroDex.frmRGMultiSiteTimeSheet.eViewMode
Imports System.ComponentModel
Imports System.Dynamic
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGMultiSiteTimeSheet
    Inherits frmRGBaseReport

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses on these tab pages and check boxes react to their events,
    ''' such as changes to Checked.
    ''' </summary>
    Friend WithEvents FiltersTab As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents IncludePayrollStaffCheck As System.Windows.Forms.CheckBox
    Friend WithEvents NonPayrollStaffCheck As System.Windows.Forms.CheckBox
    Friend WithEvents NameOrderGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SurnameFirstRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FirstNameFirstRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ShowPayrollCodeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents TimeSheetDisplayTab As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents MostRecentOnlyCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ShowPaidValuesCheck As System.Windows.Forms.CheckBox
    Friend WithEvents IncludeDepartmentCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PrintTimeSheetNotesCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PrintShiftsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents RemoveBlankColumnsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents UseSiteTimeSheetCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ShowAllColumnsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents UseConfirmedDaysCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ShowClockTimesCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ShowRosterShiftsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ShowPayGroupCheck As System.Windows.Forms.CheckBox
    Friend WithEvents IncludeIncompleteTimeSheetsCheck As System.Windows.Forms.CheckBox

    Private DisplayText As String = ""
    Private SecondaryText As String = ""
    Private LookupHelper As Utils = New Utils
    ''' <summary>
    ''' The site and staff selection forms are created along with the report, so they exist as soon
    ''' as the form does. The date range or period form starts as Nothing and must be assigned
    ''' before it is used.
    ''' </summary>
    Friend SiteListSelection As frmRGSiteListSelection = New frmRGSiteListSelection
    Friend DateRangeOrPeriodSelection As frmRGDateRangeOrPeriodSelection
    Friend StaffSelection As frmRGStaffSelection = New frmRGStaffSelection
    ''' <summary>
    ''' A SortedList keeps its entries ordered by key, and Add throws if the key is already present.
    ''' </summary>
    Private StaffByName As SortedList(Of String, clStaff) = New SortedList(Of String, clStaff)
    Friend ReportTable As DataTable = New DataTable
    Friend IsInitialized As Boolean = True
    Friend HeadingCaptions As SortedList(Of String, String) = New SortedList(Of String, String)
    Friend ColumnHeadings As SortedList(Of String, String) = New SortedList(Of String, String)
    Friend ColumnCaptions As SortedList(Of String, String) = New SortedList(Of String, String)
    ''' <summary>
    ''' Starts with four empty strings, so indexes 0 through 3 can be read or replaced without
    ''' adding first.
    ''' </summary>
    Friend ColumnHeadings2 As List(Of String) = (New String() {"", "", "", ""}).ToList()
    ' Repeats Viewmode of frmRGMultiSiteTimeSheet.2.vb (line 11), the property copy that is built.
#If False Then
    Friend ViewMode As eViewMode = eViewMode.Detailed
#End If
    Friend Shared DefaultInstance4 As frmRGMultiSiteTimeSheet

    ''' <summary>
    ''' MyBase.New runs first so the base report form is set up before InitializeComponent adds this
    ''' form's controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call, not finalization, so the component
        ' container is released only then; the base Dispose runs either way.
        If disposing Then
            If _components IsNot Nothing Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
