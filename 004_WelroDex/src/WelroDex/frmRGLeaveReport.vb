Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGLeaveReport
    Inherits frmRGBaseReport

    'This call is required by the Windows Form Designer.
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call. When it is False, the call comes
        ' from finalization, so other managed objects such as the component container may already
        ' be finalized and must not be touched.
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        ' This runs whether or not _components exists, so the base report form always releases its
        ' own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
    Friend WithEvents chkGroupConsecutiveDays As System.Windows.Forms.CheckBox
    Friend WithEvents rdDeletedLeaveBooking As System.Windows.Forms.RadioButton

    Private _reportId As String = ""
    Private _reportLabel As String = ""

    Private clsUtils As Utils = New Utils()
    Private _sampleCollector As ReportGenSampleCollector = New ReportGenSampleCollector("")

    Private _siteListSelection As frmRGSiteListSelection = New frmRGSiteListSelection()
    Private _dateRangeSelection As frmRGDateRangeOrPeriodSelection = New frmRGDateRangeOrPeriodSelection()
    Private _staffSelection As frmRGStaffSelection = New frmRGStaffSelection()

    Private _leaveTable As DataTable = New DataTable()
    ''' <summary>
    ''' A name can appear only once. Adding a name that is already present throws.
    ''' </summary>
    Private _staffByName As SortedList(Of String, clStaff) = New SortedList(Of String, clStaff)()
    Private _settingsByKey As SortedList(Of String, String) = New SortedList(Of String, String)()

    Private GroupsBySite As SortedList(Of String, clGroups) = New SortedList(Of String, clGroups)()
    Private LeaveNamesBySite As SortedList(Of String, List(Of String)) = New SortedList(Of String, List(Of String))()

    Private _objectsByKey As SortedList(Of String, Object) = New SortedList(Of String, Object)()

End Class
End Namespace
