' Declares the staff list report form, built on the shared base report form. Selection and
' date-filter tab pages hold the filter controls: terminated and payroll status, the order of name
' parts, and date ranges. Fields set up when the form is created hold the report title text, a
' sample collector, the site selection form, pay levels, qualifications and the staff data table.
' Small shared functions pass lookups on to other modules and cast their loosely typed arguments:
' localized text, dummy-site adjustment, permission checks, pay levels, account loading and
' main-site eligibility.
Imports C1.C1Report
Imports C1.C1Zip
Imports ObsaTo
Imports WelroDex.Cloud

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGStaffList
    Inherits frmRGBaseReport

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Controls on the selection tab page: checkboxes for status, payroll and display options, and
    ''' two radio buttons for the order of name parts.
    ''' </summary>
    Friend WithEvents tpSelection As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkShowTerminated As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowBaseRate As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
    Friend WithEvents chknonterminated As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludePayrollStaff As System.Windows.Forms.CheckBox
    Friend WithEvents chkNonPayrollStaff As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Controls on the date-filter tab page: group-check controls declared next to pairs of start
    ''' and end DateTimePickers, with their labels.
    ''' </summary>
    Friend WithEvents tpdatefilters As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents DobGroupCheck As WelroDex.uctGroupCheck
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents _chktermdate As WelroDex.uctGroupCheck
    Friend WithEvents dtptermdateend As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtptermdatestart As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents _chkStartdate As WelroDex.uctGroupCheck
    Friend WithEvents dtpstartdateend As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpstartdatestart As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dtpdobend As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpdobstart As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblenddate As System.Windows.Forms.Label
    Friend WithEvents lblstartdate As System.Windows.Forms.Label
    Friend WithEvents chkRestrictToMainSite As System.Windows.Forms.CheckBox
    Friend WithEvents chkPWDOnly As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowPayrollcode As System.Windows.Forms.CheckBox
    Friend WithEvents lblQualExp As System.Windows.Forms.Label
    Friend WithEvents _chkQualExpDate As WelroDex.uctGroupCheck
    Friend WithEvents dtExpEnd As DateTimePicker
    Friend WithEvents dtExpStart As DateTimePicker
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label

    ''' <summary>
    ''' The report id text and subtitle both start empty.
    ''' </summary>
    Private _reportIdText As String = ""
    Private _reportSubtitle As String = ""
    Private _reportUtils As New Utils
    ''' <summary>
    ''' The sample collector is created under the key "StaffList".
    ''' </summary>
    Private _sampleCollector As New ReportGenSampleCollector("StaffList")

    ' Sites Selected
    ' ##### Other forms ###############################################
    Public SRSites As New frmRGSiteListSelection
    Public mPayLevels As New clPayLevels()

    Private _qualifications As New clQualifications

    ''' <summary>
    ''' Starts as an empty DataTable with no columns.
    ''' </summary>
    Public StaffDataTable As New DataTable

    Private _hasExtraColumns As Boolean = Session.modSession.Username = "" OrElse Session.modSession.Username = "" OrElse Session.modSession.Username = ""

    Private _reportType As eReportType = eReportType.StaffList

    ''' <summary>
    ''' The WithEvents control fields stay Nothing until InitializeComponent has run.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The component container is released only on an explicit dispose, not from the finalizer,
        ' and only if it was created; the base form is disposed in either case.
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Looks up a message in the global string table by numeric id and returns it as Object.
    ''' </summary>
    Friend Shared Function GetLocalizedText(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Passes both arguments unchanged to the AdjustForDummySites helper of another form wrapper
    ''' and returns its result.
    ''' </summary>
    Friend Shared Function AdjustForDummySites(ByVal siteFiles As Object, ByVal value As Object) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.AdjustForDummySites(siteFiles, value)
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException when target is not a clAccess; a Nothing target fails
    ''' with NullReferenceException when Allowed is called.
    ''' </summary>
    Friend Shared Function CAN_USER(ByVal target As Object, ByVal permission As enumUserPerm) As Boolean
        Return DirectCast(target, clAccess).Allowed(permission)
    End Function

    ''' <summary>
    ''' Each argument is cast to the type GetPayLevel expects on the shared _comodMain object, so a
    ''' wrong argument type throws before the lookup runs.
    ''' </summary>
    Friend Shared Function FetchPayLevel(ByVal payLevelName As Object, ByVal atDate As Object, ByVal qualifications As Object, ByVal siteId As Object) As Object
        Return _comodMain.GetPayLevel(DirectCast(payLevelName, String), DirectCast(atDate, ObsaTo.Core.OptionalDate), DirectCast(qualifications, clQualifications), DirectCast(siteId, String))
    End Function

    Friend Shared Function IsStringValid(ByVal siteCode As Object) As Boolean
        ' Converts the site code with CStr and returns whatever TryLoadAccount reports.
        Return CompilerShims.RosterHelpers.TryLoadAccount(CStr(siteCode))
    End Function

    ' With "restrict to main site" ticked, a staff member is listed only at their main site.
    Friend Shared Function IsStaffEligible(ByVal settings As Object, ByVal staff As Object, ByVal siteCode As Object, ByVal RestrictToMainSite As Boolean, ByVal IncludeSubSites As Boolean) As Boolean
        ' With the restriction off, every staff member qualifies and none of the other arguments
        ' are looked at. For example, RestrictToMainSite False returns True for any site.
        If Not RestrictToMainSite Then Return True
        ' Otherwise the result is ThisIsMainSiteForStaffMember for this staff item, site code and
        ' settings.
        Return StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.ThisIsMainSiteForStaffMember(DirectCast(staff, ObsaTo.Core.StaffListItem), CStr(siteCode), DirectCast(settings, clGarviDexSettings))
    End Function
End Class
End Namespace
