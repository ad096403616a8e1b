' Defines a report form, built on frmRGBaseReport, whose controls choose a comparison (roster vs
' clock, clock vs paid, roster vs paid or all), a threshold, name order and detail options. Each
' instance creates its own site, date-range-or-period and staff selection sub-forms, plus
' name-keyed lookups of staff, groups and group members and a result table. The shared helpers
' either pass their arguments straight to routines in other modules or cast an Object argument to
' a known type and read or set one member. Dispose releases the component container before the
' base form.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGExceptions
    Inherits frmRGBaseReport

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Controls are Nothing until InitializeComponent builds them, and WithEvents lets Handles
    ''' clauses bind to whichever control instance is assigned here.
    ''' </summary>
    Friend WithEvents CompareTab As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents ShowGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RosterVsClockRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ClockVsPaidRadio As System.Windows.Forms.RadioButton
    Friend WithEvents RosterVsPaidRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ThresholdLabel As System.Windows.Forms.Label
    Friend WithEvents ThresholdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DetailLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SurnameFirstNameRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FirstSurnameRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DetailedCheck As uctGroupCheck
    Friend WithEvents ShowRolesCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ShowDeptsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents GroupByPeriodCheck As System.Windows.Forms.CheckBox
    Friend WithEvents IncludeDollarsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AllRadio As System.Windows.Forms.RadioButton
    Friend WithEvents UseSitetimeSheetsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents IgnoreLeaveCheck As System.Windows.Forms.CheckBox

#Region "Declarations etc"

    ''' <summary>
    ''' Field initializers run when the form is constructed, before InitializeComponent, so both
    ''' texts are looked up once per form instance.
    ''' </summary>
    Dim ReportTitle3 As String = StringResources2.StringTable.GetMessageText(560546)
    Dim ReportSubtitle As String = StringResources2.StringTable.GetMessageText(560558)

    'Instantiate a new instance of utils (to use its code)
    Private SqlHelper As Utils = New Utils()

    ''' <summary>
    ''' The three selection sub-forms are created as field initializers, so they exist before the
    ''' constructor body runs InitializeComponent.
    ''' </summary>
    Private SiteListSelection As frmRGSiteListSelection = New frmRGSiteListSelection()

    Private DateRangeOrPeriodSelection As frmRGDateRangeOrPeriodSelection = New frmRGDateRangeOrPeriodSelection()

    Private StaffSelection As frmRGStaffSelection = New frmRGStaffSelection()

    ''' <summary>
    ''' SortedList keeps entries ordered by key, and adding a key that is already present throws, so
    ''' each key may appear only once.
    ''' </summary>
    Private StaffByName As SortedList(Of String, clStaff) = New SortedList(Of String, clStaff)

    ''' <summary>
    ''' Starts with no columns or rows; its schema is whatever the code filling it supplies.
    ''' </summary>
    Private ResultTable As DataTable = New DataTable

    Private SelectedNames As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Keyed by group name, so lookups are ordered and a repeated name throws on Add.
    ''' </summary>
    Private GroupsByName As SortedList(Of String, clGroups) = New SortedList(Of String, clGroups)

    ''' <summary>
    ''' Maps a group name to its member list; each list is a separate object that must be created
    ''' before members are added.
    ''' </summary>
    Private GroupMembers As SortedList(Of String, List(Of String)) = New SortedList(Of String, List(Of String))

    ''' <summary>
    ''' Holds RosterVsPays until something assigns another value.
    ''' </summary>
    Private SelectedReportType As eReportType = eReportType.RosterVsPays

#End Region

#Region "Setup etc."

    ''' <summary>
    ''' Field initializers have already run here, so ReportTitle3, ReportSubtitle and the sub-forms
    ''' exist before the designer controls are created.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Dispose(False) comes from the finalizer, where managed objects must not be touched. The
        ' components container may be Nothing.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths so the base form always releases its own resources.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Returns Object, so callers must convert the text before using it as a String.
    ''' </summary>
    Friend Shared Function LookupString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Passes both arguments unchanged to the same-named routine on
    ''' frmRGClockOnDepartmentandRoleMobileOnly and returns its result as is.
    ''' </summary>
    Friend Shared Function AdjustForDummySites(ByVal siteFiles As Object, ByVal value As Object) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.AdjustForDummySites(siteFiles, value)
    End Function

    ''' <summary>
    ''' Forwards to RosterHelpers.GetActivePayGroup, which receives the period start date used to
    ''' pick the group.
    ''' </summary>
    Friend Shared Function GetActivePayGroup(ByVal groups As Object, ByVal AtPeriodStartDate As Date) As Object
        Return Global.CompilerShims.RosterHelpers.GetActivePayGroup(groups, AtPeriodStartDate)
    End Function

    Friend Shared Function GetSiteStaffList(ByVal siteFiles As Object) As Object
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.GetSiteStaffList(siteFiles)
    End Function

    ''' <summary>
    ''' Returns the index computed by modAPIPayGroupv2_0.IndexOfRole for the role and group names
    ''' within PayGroup.
    ''' </summary>
    Friend Shared Function IndexOfRole(ByVal PayGroup As ObsaTo.Core.PayGroup, ByVal RoleName As String, ByVal GroupName As String) As Integer
        Return Global.WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfRole(PayGroup, RoleName, GroupName)
    End Function

    Friend Shared Sub SetShowGroups(ByVal groupControl As Object, ByVal Value As Boolean)
        Global.WelroDex.frmRGMultiSiteTimeSheet.SetShowGroups(groupControl, Value)
    End Sub

    ''' <summary>
    ''' DirectCast throws InvalidCastException unless target is a frmRGExceptions; the member read
    ''' is chkGroupByPeriod on that instance.
    ''' </summary>
    Friend Shared Function GetGroupByPeriod(ByVal target As Object) As Object
        Return DirectCast(target, frmRGExceptions).chkGroupByPeriod
    End Function

    ''' <summary>
    ''' Target must be a frmRGSiteListSelection, such as the SiteListSelection sub-form, or the cast
    ''' throws.
    ''' </summary>
    Friend Shared Function GetReportAsSubsites(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).chkReportAsSubsites
    End Function

    Friend Shared Function GetReportGroup(ByVal target As Object) As Object
        Return DirectCast(target, frmRGExceptions).ReportGroup
    End Function

    ''' <summary>
    ''' Sets GroupBy on a column-properties object; any other type makes the cast throw.
    ''' </summary>
    Friend Shared Sub SetColumnGroupBy(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, clGRidActions.ClColumnProperties).GroupBy = value
    End Sub

    ''' <summary>
    ''' Target must be a FlexGroupControl; only its FilterRow flag changes.
    ''' </summary>
    Friend Shared Sub SetFilterRow(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, FlexGroupControl).FilterRow = value
    End Sub

    ''' <summary>
    ''' The site code is converted with CStr before the account load is attempted, and the Boolean
    ''' result is returned unchanged.
    ''' </summary>
    Friend Shared Function TryLoadAccount(ByVal siteCode As Object) As Boolean
        Return CompilerShims.RosterHelpers.TryLoadAccount(CStr(siteCode))
    End Function

    Friend Shared Function GetSiteNameText(ByVal siteFiles As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).SiteName()
    End Function

    ''' <summary>
    ''' Both arguments are cast: siteFiles to clsSiteFiles and ownerForm to Form, which
    ''' Site_PayGroups receives as its owner.
    ''' </summary>
    Friend Shared Function GetSitePayGroups(ByVal siteFiles As Object, ByVal ownerForm As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).Site_PayGroups(DirectCast(ownerForm, Form))
    End Function

    Friend Shared Function IsDepartmentsRestricted(ByVal siteFiles As Object) As Boolean
        Return DirectCast(siteFiles, clsSiteFiles).RestrictDepartments()
    End Function
End Class
End Namespace
