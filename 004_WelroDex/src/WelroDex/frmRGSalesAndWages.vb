' Defines the Sales And Wages report form, which builds on frmRGBaseReport by adding a display tab
' with a Daily, Weekly or Monthly period choice and a per-department costings checkbox. On Load it
' pushes its report id and title into the base form's ReportID and ReportTitle, then skins and
' fits the form to the screen. The shared Friend helpers below accept loosely typed Object
' arguments, cast them to concrete types such as Timesheet, RosterRecord, FlexGroupControl or
' clsSiteFiles, and forward to members of those types or to other report forms and modules.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmRGSalesAndWages
    Inherits frmRGBaseReport

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Options tab page. It is added to C1TabControl and then moved to child index 0 after
    ''' ReportTab, so it ends up first in the control order.
    ''' </summary>
    Friend WithEvents tpdisplay As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents rdWeekly As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' RdDaily starts checked, so Daily is the default breakdown. The three radio buttons share
    ''' GroupBox1, so exactly one stays selected.
    ''' </summary>
    Friend WithEvents RdDaily As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Starts unchecked, so the per-department costings breakdown is off unless the user ticks it.
    ''' </summary>
    Friend WithEvents chkSalesPerDept As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Looked up from the string table once, when the form is constructed, and copied into the base
    ''' ReportID during Load.
    ''' </summary>
    Private _reportId As String = StringResources2.StringTable.GetMessageText(579746)
    Private _reportTitle As String = "Sales And Wages"
    Private _reportHelper As Utils = New Utils
    Private _siteListSelection As frmRGSiteListSelection = New frmRGSiteListSelection
    Private _dateRangeSelection As frmRGDateRangeOrPeriodSelection = New frmRGDateRangeOrPeriodSelection
    ''' <summary>
    ''' SortedList keeps its keys in ordinal-sorted order, so enumerating it gives the lists in key
    ''' order rather than insertion order.
    ''' </summary>
    Private _selectionLists As SortedList(Of String, List(Of String)) = New SortedList(Of String, List(Of String))
    Private SportalTable As DataTable = New DataTable
    Private _lookupLists As SortedList(Of String, List(Of String))
    Private SalesColumnName As String = StringResources2.StringTable.GetMessageText(579792)

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponents()
    End Sub

    ''' <summary>
    ''' The designer container is released only when disposing is True and it was actually created.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The base form is disposed whether or not disposing is set.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponents()
        Me.tpdisplay = New C1.Win.C1Command.C1DockingTabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdMonthly = New System.Windows.Forms.RadioButton
        Me.rdWeekly = New System.Windows.Forms.RadioButton
        Me.RdDaily = New System.Windows.Forms.RadioButton
        Me.chkSalesPerDept = New System.Windows.Forms.CheckBox
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpdisplay.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpdisplay)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Size = New System.Drawing.Size(873, 294)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Black
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpdisplay, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(873, 270)
        '
        'tpdisplay
        '
        Me.tpdisplay.Controls.Add(Me.chkSalesPerDept)
        Me.tpdisplay.Controls.Add(Me.GroupBox1)
        Me.tpdisplay.Location = New System.Drawing.Point(0, 24)
        Me.tpdisplay.Name = "tpdisplay"
        Me.tpdisplay.Size = New System.Drawing.Size(873, 270)
        Me.tpdisplay.TabIndex = 2
        Me.tpdisplay.Text = StringResources2.StringTable.GetMessageText(548092)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdMonthly)
        Me.GroupBox1.Controls.Add(Me.rdWeekly)
        Me.GroupBox1.Controls.Add(Me.RdDaily)
        Me.GroupBox1.Location = New System.Drawing.Point(22, 18)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(327, 112)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = StringResources2.StringTable.GetMessageText(579038)
        '
        'rdMonthly
        '
        Me.rdMonthly.AutoSize = True
        Me.rdMonthly.Location = New System.Drawing.Point(18, 78)
        Me.rdMonthly.Name = "rdMonthly"
        Me.rdMonthly.Size = New System.Drawing.Size(136, 17)
        Me.rdMonthly.TabIndex = 2
        Me.rdMonthly.Text = "Last 12 monthly periods"
        Me.rdMonthly.UseVisualStyleBackColor = True
        '
        'rdWeekly
        '
        Me.rdWeekly.AutoSize = True
        Me.rdWeekly.Location = New System.Drawing.Point(18, 55)
        Me.rdWeekly.Name = "rdWeekly"
        Me.rdWeekly.Size = New System.Drawing.Size(134, 17)
        Me.rdWeekly.TabIndex = 1
        Me.rdWeekly.Text = "Last 12 weekly periods"
        Me.rdWeekly.UseVisualStyleBackColor = True
        '
        'RdDaily
        '
        Me.RdDaily.AutoSize = True
        Me.RdDaily.Checked = True
        Me.RdDaily.Location = New System.Drawing.Point(18, 32)
        Me.RdDaily.Name = "RdDaily"
        Me.RdDaily.Size = New System.Drawing.Size(48, 17)
        Me.RdDaily.TabIndex = 0
        Me.RdDaily.TabStop = True
        Me.RdDaily.Text = "Daily"
        Me.RdDaily.UseVisualStyleBackColor = True
        '
        'chkSalesPerDept
        '
        Me.chkSalesPerDept.AutoSize = True
        Me.chkSalesPerDept.Location = New System.Drawing.Point(22, 157)
        Me.chkSalesPerDept.Name = "chkSalesPerDept"
        Me.chkSalesPerDept.Size = New System.Drawing.Size(456, 17)
        Me.chkSalesPerDept.TabIndex = 3
        Me.chkSalesPerDept.Text = "Costings - Sales, Wage Hours and Wage $ costs plus percentage for each day for ea" & _
            "ch department"
        Me.chkSalesPerDept.UseVisualStyleBackColor = True
        '
        'frmRGSalesAndWages
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(873, 496)
        Me.Name = "frmRGSalesAndWages"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpdisplay.ResumeLayout(False)
        Me.tpdisplay.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Runs on the form's Load event, after the designer has built the controls, so the skinning
    ''' call sees the finished control tree.
    ''' </summary>
    Private Sub HandleLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Loading stays True while the report id, title and skin are applied, and is cleared only
        ' after all three are set.
        Me.Loading = True
        ReportID = _reportId
        Me.ReportTitle = _reportTitle
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Me.Loading = False
    End Sub

    ''' <summary>
    ''' Returns the message text as Object, so callers must convert it themselves.
    ''' </summary>
    Friend Shared Function GetStringValue(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Delegates to the clock-on department and role form wrapper, passing the period start date
    ''' through unchanged.
    ''' </summary>
    Friend Shared Function GetGroupsAt(ByVal groups As Object, ByVal PeriodStartDate As Date) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetGroupsAt(groups, PeriodStartDate)
    End Function

    Friend Shared Function GetSiteName(ByVal siteFiles As Object) As Object
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.GetSiteName(siteFiles)
    End Function

    Friend Shared Function IsActionAllowed(ByVal access As Object, ByVal Action As enumUserPerm) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, Action)
    End Function

    Friend Shared Sub SetGroupBy(ByVal columnProperties As Object, ByVal value As Boolean)
        Global.WelroDex.frmRGMultiSiteTimeSheet.SetGroupBy(columnProperties, value)
    End Sub

    Friend Shared Sub SetIsPrivate(ByVal columnProperties As Object, ByVal value As Boolean)
        Global.WelroDex.frmRGMultiSiteTimeSheet.SetIsPrivate(columnProperties, value)
    End Sub

    Friend Shared Sub SetShowGroups(ByVal groupControl As Object, ByVal Value As Boolean)
        Global.WelroDex.frmRGMultiSiteTimeSheet.SetShowGroups(groupControl, Value)
    End Sub

    Friend Shared Function UseCustomisedAward(ByVal sheet As Object, ByVal award As Object) As Object
        Return Global.CompilerShims.RosterHelpers.UseCustomisedAward(sheet, award)
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException if target is not an ObsaTo.Core.Timesheet. A Nothing
    ''' target fails when EndDate is read.
    ''' </summary>
    Friend Shared Function GetEndDate(ByVal target As Object) As Date
        Return DirectCast(target, ObsaTo.Core.Timesheet).EndDate
    End Function

    Friend Shared Function GetReportGroup(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSalesAndWages).ReportGroup
    End Function

    ''' <summary>
    ''' Assigns the Object value to SiteCode, relying on VB conversion to the property's type.
    ''' </summary>
    Friend Shared Sub SetRecordSiteCode(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Roster2.RosterRecord).SiteCode = value
    End Sub

    Friend Shared Sub SetFilterRow(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, FlexGroupControl).FilterRow = value
    End Sub

    Friend Shared Sub InvokeGroupAction(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Roster2.RosterRecord).SetShiftStart(value)
    End Sub

    ''' <summary>
    ''' siteCode is converted with CStr before the Sportal send. The flag is passed straight through
    ''' to control whether the server data may be changed.
    ''' </summary>
    Friend Shared Sub SendSalesAndBudgets(ByVal siteCode As Object, ByVal salesInfo As Object, ByVal DisableChangesToDataOnServer As Boolean)
        modSportal.Send_SalesAndBudgetsToSportal(CStr(siteCode), salesInfo, DisableChangesToDataOnServer)
    End Sub

    Friend Shared Sub ResetColumnsAction(ByVal target As Object)
        DirectCast(target, clGRidActions).ResetCols()
    End Sub

    Friend Shared Sub SetGroupsName(ByVal target As Object, ByVal value As Object)
        ' The group list is stored as a string, so value is converted with CStr before it is
        ' assigned to Groups.
        DirectCast(target, FlexGroupControl).Groups = CStr(value)
    End Sub

    Friend Shared Function GetGlobalSettings(ByVal siteFiles As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).Site_GlobalSettings_V1()
    End Function

    Friend Shared Function GetSiteSettings(ByVal siteFiles As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).SiteSettings_V1()
    End Function

    ''' <summary>
    ''' ownerForm must be a Windows Forms Form, or DirectCast throws before Site_CustomisedAward is
    ''' called.
    ''' </summary>
    Friend Shared Function GetCustomisedAward(ByVal siteFiles As Object, ByVal ownerForm As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).Site_CustomisedAward(DirectCast(ownerForm, Form))
    End Function
End Class
End Namespace
