Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGTimeSheetHoursByDate
    Inherits frmRGBaseReport

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents txtAlCodesCSV As System.Windows.Forms.TextBox

#Region "Variable declarations"

    Private _reportIdText As String = ""
    Dim ReportDetailAct As String = ""                               'new 2.2.2.43
    Private _queryUtils As New Utils

#Region "Chunk C - Variable decl for selection of Site/Dept/staff/Date/PayPeriod"
    ''' <summary>
    ''' instantiate a form for each selection screen required ie Site, Period, Dept and Staff
    ''' </summary>  
    Public SRSites As New frmRGSiteListSelection                        'new 2.2.2.43
    ''' <summary>
    ''' Each selection form is created with this form and lives as long as it, so the choices it
    ''' holds carry over between report runs.
    ''' </summary>
    Public SrPeriodSel As New frmRGDateRangeOrPeriodSelection           'new 2.2.2.43
    Public SrDepts As New frmRGDeptSelection                            'new 2.2.2.43
    Public SrStaffSel As New frmRGStaffSelection                        'new 2.2.2.43
#End Region 'Chunk C - end of Variable decl for selection of Site/Dept/staff/Date/PayPeriod

    Private _reportTable As DataTable

    Private DateHeaderNames As New List(Of String)
    Private LeaveRoleNames As New List(Of String)
    Private _timeAwayCodes As New List(Of String)
    Private WorkedRoleNames As New List(Of String)
    Private _overtimeRoles As New List(Of String)
    Private _toilRoles As New List(Of String)
    Private ColumnNames As New List(Of String)

    Dim ALLTASTODATE As New List(Of Object)
    ''' <summary>
    ''' SortedList keeps both levels in string comparison order, so any date used as a key sorts by
    ''' date only if its text puts the year first. Hours are held as Single, which keeps about seven
    ''' significant digits.
    ''' </summary>
    Dim _hoursByDateAndStaff As New SortedList(Of String, SortedList(Of String, Single))

    Private _departmentList As New List(Of String)

    ''' <summary>
    ''' SortedList.Add throws on a duplicate key, so each department can appear only once here.
    ''' </summary>
    Private SortedDeptColor As New SortedList(Of String, DeptColor)

#End Region

    ''' <summary>
    ''' InitializeComponent must run before any control on this form is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose, never from the finalizer.
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        ' The base form must always dispose its own resources, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub

    Friend Shared Function LookupValue(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetPayLevelAdjust(ByVal payLevelName As Object, ByVal atDate As Object, ByVal qualifications As Object, ByVal siteId As Object) As Object
        Return _comodMain.GetPayLevel(DirectCast(payLevelName, String), DirectCast(atDate, ObsaTo.Core.OptionalDate), DirectCast(qualifications, clQualifications), DirectCast(siteId, String))
    End Function

    Friend Shared Sub RemoveFlexFilterRow(ByVal target As Object)
        DirectCast(target, FlexGroupControl).RemoveFilterRow()
    End Sub

    ' The site's timesheet for the period, as the roster's sheet is built on (an empty one when
    ' the site has none).
    Friend Function BuildSiteReport(ByVal siteFiles As Object, ByVal StartDate As Date, ByVal EndDate As Date) As Object
        Return CompilerShims.RosterHelpers.FindTimesheetForPeriod(Me, DirectCast(siteFiles, clsSiteFiles), StartDate, EndDate)
    End Function
End Class
End Namespace
