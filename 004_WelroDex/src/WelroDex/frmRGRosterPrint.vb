' Declares the designer-built Print Rosters report form, which extends the shared report base form
' and adds a "Show Names" tab holding a name-order choice and two shift filters. On load it copies
' its report ID and title into the base form, applies the skin and turns off data binding, all
' while the Loading flag is set. A block of shared Friend helpers takes untyped Object arguments
' and either forwards them unchanged to same-named members of other report forms or casts them to
' a known type to read or set one member.
#Region "Imports..."
Imports System.DateTime
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Security.Permissions
Imports C1.C1Zip
Imports C1.Win.C1Input
Imports C1.Win.C1Chart

Imports WelroDex._0_ModuleCode
Imports WelroDex._0_Common.modGeneral
Imports WelroDex._0_Common.modWCFUtils


#End Region '... End Of Imports..

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGRosterPrint
    Inherits frmRGBaseReport

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

#Region "Form Controls..."
    ''' <summary>
    ''' Added to the base form's C1TabControl and given child index 0 after ReportTab was, so it
    ''' ends up ahead of ReportTab in the tab control's child order.
    ''' </summary>
    Friend WithEvents tpShowNames As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Both radio buttons sit in GroupBox2, so only one name order can be selected. First, Surname
    ''' starts checked.
    ''' </summary>
    Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The two checkboxes are independent, so either, both or neither may be ticked, and both start
    ''' cleared. chkVacantShifts is the NOT Rostered option.
    ''' </summary>
    Friend WithEvents chkNonVacantShifts As System.Windows.Forms.CheckBox
    Friend WithEvents chkVacantShifts As System.Windows.Forms.CheckBox

#End Region

#Region "Form Variables..."
    ''' <summary>
    ''' Copied into the base ReportID and ReportTitle when the form loads.
    ''' </summary>
    Private _reportIdentifier As String = CommonConstantsClass.STAFF_SUMMARY_REPORT_ID
    Private _reportTitleText As String = CommonConstantsClass.STAFF_SUMMARY_REPORT_DESC

    Private _utilities As New Utils

    ''' <summary>
    ''' Each selection sub-form is created once per report form, by field initializers that run
    ''' before InitializeComponent in the constructor.
    ''' </summary>
    Private _siteListSelection As New frmRGSiteListSelection

    Private _dateRangeSelection As New frmRGDateRangeOrPeriodSelection
    Private _staffSelection As New frmRGStaffSelection
    Private _deptSelection As New frmRGDeptSelection

#End Region

    ''' <summary>
    ''' Only _shiftsByStaff has no initializer, so it stays Nothing until something assigns it,
    ''' while the table and label list start empty.
    ''' </summary>
    Private _rosterTable As New DataTable
    ''' <summary>
    ''' SortedList keeps its entries ordered by the string key using the default string comparer,
    ''' and adding a key that already exists throws.
    ''' </summary>
    Private _shiftsByStaff As SortedList(Of String, List(Of String))
    Private _dateLabels As New List(Of String)


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Contained components are released only on an explicit Dispose, not during finalization.
        ' The base Dispose always runs.
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tpShowNames = New C1.Win.C1Command.C1DockingTabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkNonVacantShifts = New System.Windows.Forms.CheckBox()
        Me.chkVacantShifts = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton()
        Me.rdFirstSurname = New System.Windows.Forms.RadioButton()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpShowNames.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpShowNames)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Margin = New System.Windows.Forms.Padding(2)
        Me.C1TabControl.Size = New System.Drawing.Size(875, 364)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpShowNames, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(875, 340)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(875, 50)
        '
        'tpShowNames
        '
        Me.tpShowNames.Controls.Add(Me.GroupBox1)
        Me.tpShowNames.Controls.Add(Me.GroupBox2)
        Me.tpShowNames.Location = New System.Drawing.Point(0, 24)
        Me.tpShowNames.Name = "tpShowNames"
        Me.tpShowNames.Size = New System.Drawing.Size(875, 340)
        Me.tpShowNames.TabIndex = 2
        Me.tpShowNames.Text = "Show Names"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkNonVacantShifts)
        Me.GroupBox1.Controls.Add(Me.chkVacantShifts)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 130)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(268, 89)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Shifts"
        '
        'chkNonVacantShifts
        '
        Me.chkNonVacantShifts.AutoSize = True
        Me.chkNonVacantShifts.Location = New System.Drawing.Point(6, 45)
        Me.chkNonVacantShifts.Name = "chkNonVacantShifts"
        Me.chkNonVacantShifts.Size = New System.Drawing.Size(143, 19)
        Me.chkNonVacantShifts.TabIndex = 1
        Me.chkNonVacantShifts.Text = "Staff Is Rostered"
        Me.chkNonVacantShifts.UseVisualStyleBackColor = True
        '
        'chkVacantShifts
        '
        Me.chkVacantShifts.AutoSize = True
        Me.chkVacantShifts.Location = New System.Drawing.Point(7, 20)
        Me.chkVacantShifts.Name = "chkVacantShifts"
        Me.chkVacantShifts.Size = New System.Drawing.Size(130, 19)
        Me.chkVacantShifts.TabIndex = 0
        Me.chkVacantShifts.Text = "Staff Is NOT Rostered"
        Me.chkVacantShifts.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdSurnameFirstName)
        Me.GroupBox2.Controls.Add(Me.rdFirstSurname)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 14)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 78)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Order By"
        '
        'rdSurnameFirstName
        '
        Me.rdSurnameFirstName.AutoSize = True
        Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
        Me.rdSurnameFirstName.Name = "rdSurnameFirstName"
        Me.rdSurnameFirstName.Size = New System.Drawing.Size(137, 19)
        Me.rdSurnameFirstName.TabIndex = 1
        Me.rdSurnameFirstName.Text = "Surname, First Name"
        Me.rdSurnameFirstName.UseVisualStyleBackColor = True
        '
        'rdFirstSurname
        '
        Me.rdFirstSurname.AutoSize = True
        Me.rdFirstSurname.Checked = True
        Me.rdFirstSurname.Location = New System.Drawing.Point(7, 20)
        Me.rdFirstSurname.Name = "rdFirstSurname"
        Me.rdFirstSurname.Size = New System.Drawing.Size(134, 19)
        Me.rdFirstSurname.TabIndex = 0
        Me.rdFirstSurname.TabStop = True
        Me.rdFirstSurname.Text = "First, Surname"
        Me.rdFirstSurname.UseVisualStyleBackColor = True
        '
        'frmRGRosterPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(875, 498)
        Me.Name = "frmRGRosterPrint"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpShowNames.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Runs on Load. Loading stays True while the report ID, title and skin are applied, and is
    ''' cleared only as the last step.
    ''' </summary>
    Private Sub ConfigureReport(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        With Me
            .Loading = True
            .ReportID = _reportIdentifier
            .ReportTitle = _reportTitleText

            Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
            ' Set while Loading is still True, as the last base setting before the flag is
            ' cleared.
            .DoNotDatabind = True

            Loading = False

        End With

    End Sub

    ''' <summary>
    ''' Looks the numeric id up in the global string table and returns the text untyped.
    ''' </summary>
    Friend Shared Function GetLocalizedText(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' This helper and the next four only pass their arguments through to shared members of other
    ''' report forms, so their results, and what happens on Nothing or an unexpected type, depend
    ''' entirely on those members.
    ''' </summary>
    Friend Shared Function AdjustForDummySites(ByVal siteFiles As Object, ByVal value As Object) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.AdjustForDummySites(siteFiles, value)
    End Function

    Friend Shared Function GetReportAsSubsitesCheckBox(ByVal frm As Object) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetReportAsSubsitesCheckBox(frm)
    End Function

    Friend Shared Function GetStaffRecord(ByVal siteFiles As Object, ByVal staffCode As Object) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetStaffRecord(siteFiles, staffCode)
    End Function

    Friend Shared Function IsChecked(ByVal radio As Object) As Boolean
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.IsChecked(radio)
    End Function

    Friend Shared Function IsEmployeeInAllowedDepts(ByVal siteFiles As Object, ByVal staff As Object) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsEmployeeInAllowedDepts(siteFiles, staff)
    End Function

    ''' <summary>
    ''' These four setters change a column or group setting by calling the matching shared member on
    ''' frmRGMultiSiteTimeSheet.
    ''' </summary>
    Friend Shared Sub SetColumnFormat(ByVal columnProperties As Object, ByVal columnFormat As Object)
        Global.WelroDex.frmRGMultiSiteTimeSheet.SetColumnFormat(columnProperties, columnFormat)
    End Sub

    Friend Shared Sub SetIsPrivate(ByVal columnProperties As Object, ByVal value As Boolean)
        Global.WelroDex.frmRGMultiSiteTimeSheet.SetIsPrivate(columnProperties, value)
    End Sub

    Friend Shared Sub SetPageBreak(ByVal columnProperties As Object, ByVal value As Boolean)
        Global.WelroDex.frmRGMultiSiteTimeSheet.SetPageBreak(columnProperties, value)
    End Sub

    Friend Shared Sub SetShowGroups(ByVal groupControl As Object, ByVal Value As Boolean)
        Global.WelroDex.frmRGMultiSiteTimeSheet.SetShowGroups(groupControl, Value)
    End Sub

    ''' <summary>
    ''' DirectCast throws InvalidCastException if target is not a frmRGDateRangeOrPeriodSelection; a
    ''' target of Nothing casts to Nothing, and reading dtpEnd then throws NullReferenceException.
    ''' </summary>
    Friend Shared Function GetEndPicker(ByVal target As Object) As Object
        Return DirectCast(target, frmRGDateRangeOrPeriodSelection).dtpEnd
    End Function

    ''' <summary>
    ''' Works only on an instance of this form, for example to read ReportGroup from an Object-typed
    ''' reference to it.
    ''' </summary>
    Friend Shared Function GetReportGroup(ByVal target As Object) As Object
        Return DirectCast(target, frmRGRosterPrint).ReportGroup
    End Function

    Friend Shared Function GetStartPicker(ByVal target As Object) As Object
        Return DirectCast(target, frmRGDateRangeOrPeriodSelection).dtpStart
    End Function

    ''' <summary>
    ''' This setter and the two FlexGroupControl helpers below each cast the target and touch a
    ''' single member, so passing any other control type throws InvalidCastException.
    ''' </summary>
    Friend Shared Sub SetAllowSorting(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, FlexGroupControl).AllowSorting = value
    End Sub

    Friend Shared Sub SetFilterRow(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, FlexGroupControl).FilterRow = value
    End Sub

    ''' <summary>
    ''' Gives the roster's StartDate already typed as Date, so callers need no further conversion.
    ''' </summary>
    Friend Shared Function GetRosterStart(ByVal roster As Object) As Date
        Return DirectCast(roster, ObsaTo.Core.Roster).StartDate
    End Function

    Friend Shared Sub RemoveFilterRow(ByVal target As Object)
        DirectCast(target, FlexGroupControl).RemoveFilterRow()
    End Sub

    ''' <summary>
    ''' CStr converts the site code before the call, so a value that cannot be converted to String
    ''' throws before any account is loaded.
    ''' </summary>
    Friend Shared Function TryLoadAccount(ByVal siteCode As Object) As Boolean
        Return CompilerShims.RosterHelpers.TryLoadAccount(CStr(siteCode))
    End Function

    Friend Shared Function RestrictDepartments(ByVal siteFiles As Object) As Boolean
        Return DirectCast(siteFiles, clsSiteFiles).RestrictDepartments()
    End Function

    ''' <summary>
    ''' The department is converted with CStr before the lookup, and the colour comes back as Object
    ''' for the caller to cast.
    ''' </summary>
    Friend Shared Function GetDeptColour(ByVal siteFiles As Object, ByVal department As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).Site_Dept_Colour_V1(CStr(department))
    End Function

    ' The report's identity: the print-rosters report of the menu (R013).
    Private NotInheritable Class CommonConstantsClass
        Public Const STAFF_SUMMARY_REPORT_ID As String = "R013"
        Public Const STAFF_SUMMARY_REPORT_DESC As String = "Print Rosters"
    End Class
End Class
End Namespace
