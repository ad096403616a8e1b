' A staff-selection form built from designer controls, with fields for the chosen staff codes, a
' cancel flag and pay-group filters. The full constructor runs Initialise only outside the
' designer. Clicking the calculate-costs button copies CostingTimesheet into StaffTimesheet and
' then calls UpdateBudgetColumn, with the form locked while this runs.
Imports ObsaTo.Core
Namespace WelroDex
Partial Public Class frmStaffSelect_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents lvwStaff As ListView
    Protected WithEvents colName As ColumnHeader
    Protected WithEvents colPayGroup As System.Windows.Forms.ColumnHeader
    Protected WithEvents colPayLevel As System.Windows.Forms.ColumnHeader
    Protected WithEvents colCostDifference As System.Windows.Forms.ColumnHeader
    Protected WithEvents colAvail As System.Windows.Forms.ColumnHeader
    Protected WithEvents colSite As System.Windows.Forms.ColumnHeader
    Protected WithEvents btnCancel As Button
    Protected WithEvents btnOK As Button
    Protected WithEvents _lblNotAvailable As Label
    Protected WithEvents grpKey As GroupBox
    Protected WithEvents _lblAlreadyRostered As Label
    Protected WithEvents _lblPartiallyAvailable As Label
    Protected WithEvents chkSelectAll As CheckBox
    Protected WithEvents Label1 As Label
    Protected WithEvents UctComboboxChecklist1 As WelroDex.uctComboboxChecklist
    Friend WithEvents btnCalcCosts As System.Windows.Forms.Button

    ''' <summary>
    ''' Starts as an empty list, so callers never read Nothing here.
    ''' </summary>
    Public RetStaffCodes As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Starts True, so the form reads as cancelled unless something sets this to False.
    ''' </summary>
    Public Cancelled As Boolean = True
    Dim IsCalculating As Boolean = False
    Dim IsSelectingAll As Boolean = False
    Protected PayGroupFilter As List(Of String) = New List(Of String)
    Dim PayGroupCodes As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Only builds the controls; Initialise is not called, so no data is loaded.
    ''' </summary>
    Protected Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal ParentForm As iParent, ByVal DeselectString As String, ByVal ShowSurnameLast As Boolean, DepartmentFilter As List(Of String), ByVal StaffCode As String,
               ByVal SplitDepartments As List(Of String), ByVal SplitRoles As List(Of String), ByVal NewCurrentDay As Date, ByVal DayIndex As Integer,
                   ByVal CostingTimesheet As Timesheet, ByVal ThisLineRoster As APIIDList(Of Timesheet.Split), ByVal Roster As Roster, ByVal isLastRow As Boolean, ByVal Qualifications As List(Of String))
        ' This call is required by the designer.

        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If (Not ColorImaging.UiHelpers.IsRunningInDesigner(Me)) Then
            ' Skipped in the designer so the form can be drawn without live data.
            Initialise(ParentForm, DeselectString, ShowSurnameLast, DepartmentFilter, StaffCode, SplitDepartments, SplitRoles, NewCurrentDay, DayIndex, CostingTimesheet, ThisLineRoster, Roster, isLastRow, Qualifications)
        End If

    End Sub

    Private Sub CalcCostsClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnCalcCosts.Click
        ' Hidden and never shown again here, so the copy runs at most once per click path.
        btnCalcCosts.Visible = False
        Me.UseWaitCursor = True
        Me.Enabled = False
        ' When FASTER is off, a JSON round-trip builds a new Timesheet from CostingTimesheet's
        ' serialised form; otherwise APIClone does the copy.
        If Not FASTER Then
            StaffTimesheet = JSONDeserialise(Of Timesheet)(JSONSerialise(CostingTimesheet))
        Else
            StaffTimesheet = APIClone(Of Timesheet)(CostingTimesheet)
        End If
        ' Called only after StaffTimesheet has been reassigned.
        UpdateBudgetColumn()
        Me.Enabled = True
        Me.UseWaitCursor = False
    End Sub
End Class
End Namespace
