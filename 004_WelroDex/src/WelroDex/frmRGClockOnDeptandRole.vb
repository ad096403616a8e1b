' Defines a report form that extends the base report form and adds a Filters tab. The tab holds
' two groups of radio buttons: one picks the report type (clock times, roster or paid splits) and
' the other picks the staff name order. Public fields hold the site, date-range and staff
' selection forms, along with per-site sorted lists and a data table that report code fills in.
' The shared helpers accept Object arguments. Each one either casts its argument to a concrete
' type to reach a control or property, or passes the call on to a shared method in another class.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGClockOnDeptandRole
    Inherits frmRGBaseReport

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit Dispose, not during finalization.
        If disposing Then
            ' InitializeComponent here never creates _components, so it may be Nothing.
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        ' Runs whether or not disposing is set, so the base report form always disposes its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tpFilters = New C1.Win.C1Command.C1DockingTabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton()
        Me.rdFirstSurname = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdPaidSplits = New System.Windows.Forms.RadioButton()
        Me.rdRoster = New System.Windows.Forms.RadioButton()
        Me.rdClockTimes = New System.Windows.Forms.RadioButton()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpFilters.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpFilters)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Size = New System.Drawing.Size(868, 289)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpFilters, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(868, 265)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(868, 50)
        '
        'tpFilters
        '
        Me.tpFilters.Controls.Add(Me.GroupBox2)
        Me.tpFilters.Controls.Add(Me.GroupBox1)
        Me.tpFilters.Location = New System.Drawing.Point(0, 24)
        Me.tpFilters.Name = "tpFilters"
        Me.tpFilters.Size = New System.Drawing.Size(868, 265)
        Me.tpFilters.TabIndex = 2
        Me.tpFilters.Text = "Filters"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdSurnameFirstName)
        Me.GroupBox2.Controls.Add(Me.rdFirstSurname)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 176)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 78)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Staff Names"
        '
        'rdSurnameFirstName
        '
        Me.rdSurnameFirstName.AutoSize = True
        Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
        Me.rdSurnameFirstName.Name = "rdSurnameFirstName"
        Me.rdSurnameFirstName.Size = New System.Drawing.Size(118, 17)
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
        Me.rdFirstSurname.Size = New System.Drawing.Size(115, 17)
        Me.rdFirstSurname.TabIndex = 0
        Me.rdFirstSurname.TabStop = True
        Me.rdFirstSurname.Text = "First name then last name "
        Me.rdFirstSurname.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdPaidSplits)
        Me.GroupBox1.Controls.Add(Me.rdRoster)
        Me.GroupBox1.Controls.Add(Me.rdClockTimes)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(295, 121)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Report Type"
        '
        'rdPaidSplits
        '
        Me.rdPaidSplits.AutoSize = True
        Me.rdPaidSplits.Location = New System.Drawing.Point(21, 78)
        Me.rdPaidSplits.Name = "rdPaidSplits"
        Me.rdPaidSplits.Size = New System.Drawing.Size(79, 17)
        Me.rdPaidSplits.TabIndex = 2
        Me.rdPaidSplits.TabStop = True
        Me.rdPaidSplits.Text = "Paid Splits"
        Me.rdPaidSplits.UseVisualStyleBackColor = True
        '
        'rdRoster
        '
        Me.rdRoster.AutoSize = True
        Me.rdRoster.Location = New System.Drawing.Point(21, 53)
        Me.rdRoster.Name = "rdRoster"
        Me.rdRoster.Size = New System.Drawing.Size(61, 17)
        Me.rdRoster.TabIndex = 1
        Me.rdRoster.TabStop = True
        Me.rdRoster.Text = "Roster (using agreed splits by default)"
        Me.rdRoster.UseVisualStyleBackColor = True
        '
        'rdClockTimes
        '
        Me.rdClockTimes.AutoSize = True
        Me.rdClockTimes.Location = New System.Drawing.Point(21, 28)
        Me.rdClockTimes.Name = "rdClockTimes"
        Me.rdClockTimes.Size = New System.Drawing.Size(79, 17)
        Me.rdClockTimes.TabIndex = 0
        Me.rdClockTimes.TabStop = True
        Me.rdClockTimes.Text = "Clock Times"
        Me.rdClockTimes.UseVisualStyleBackColor = True
        '
        'frmRGClockOnDeptandRole
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(868, 491)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "frmRGClockOnDeptandRole"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpFilters.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' tpFilters is added to the base form's C1TabControl. Both calls use SetChildIndex(..., 0) and
    ''' tpFilters is moved last, so it ends at index 0 with ReportTab at index 1.
    ''' </summary>
    Friend WithEvents tpFilters As C1.Win.C1Command.C1DockingTabPage
    ''' <summary>
    ''' Because the three report type buttons share this container, WinForms lets only one of them
    ''' be checked at a time.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdPaidSplits As System.Windows.Forms.RadioButton
    Friend WithEvents rdRoster As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' None of the three report type buttons is set Checked in the designer, unlike rdFirstSurname,
    ''' so all three can be unchecked when the form opens.
    ''' </summary>
    Friend WithEvents rdClockTimes As System.Windows.Forms.RadioButton
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    ''' <summary>
    ''' This is a separate container, so choosing a name order never clears the report type choice.
    ''' </summary>
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' This button starts Checked, which makes first name then surname the default order.
    ''' </summary>
    Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Dim at class scope makes these fields Private. QuoteString expects a Utils instance like
    ''' _dataUtils.
    ''' </summary>
    Dim _reportIdValue As String
    Dim _reportTitleText As String
    Dim _dataUtils As Utils

    ''' <summary>
    ''' These are the selection forms whose date pickers and subsite checkbox the shared accessors
    ''' below read.
    ''' </summary>
    Public SRwelcome As ReportGenSampleCollector 'welcome form - collects sample data if timer elapses before it is closed
    Public SRSites As frmRGSiteListSelection 'site selection form
    Public SrPeriodSel As frmRGDateRangeOrPeriodSelection 'Date range/period selection form
    Public SRStaffSel As frmRGStaffSelection 'staff or the staff of a role selection form

    Public ReportDataTable As DataTable

    ''' <summary>
    ''' SortedList keys are unique and iterate in sorted order. Calling Add with a key that already
    ''' exists throws.
    ''' </summary>
    Public ListOfStaffBySite As SortedList(Of String, clStaff) 'All the staff by Site to loop through
    Public ListOfSiteNames As SortedList(Of String, String)  'the sitecode paid to name - use it to loop through
    Public ListOfPayGroupsBysite As SortedList(Of String, clGroups)
    Public ListOfRosterLeaveRolesBysite As SortedList(Of String, List(Of String))
    ''' <summary>
    ''' Nested sorted lists keep notes ordered by site, then date, then code. A SortedList rejects
    ''' duplicate keys, so adding a second note for the same code on the same date throws.
    ''' </summary>
    Public NotesbySite As SortedList(Of String, SortedList(Of Date, SortedList(Of String, String))) 'Site key with a sortedlist of dates key then sortedlist of RScode key and note value
    ''' <summary>
    ''' The values are typed Object, so readers must cast each entry to its real type.
    ''' </summary>
    Public ListOfQueryObjects As SortedList(Of String, Object)


    ''' <summary>
    ''' This is False until some code sets it.
    ''' </summary>
    Public NotesPerSplit As Boolean

    ''' <summary>
    ''' Passes id through to StringTable.GetMessageText and returns its result untyped.
    ''' </summary>
    Friend Shared Function GetResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Routes through the wrapper class. CallAdjustForDummySites instead calls the clsSiteFiles
    ''' instance method directly.
    ''' </summary>
    Friend Shared Function AdjustForDummySites(ByVal siteFiles As Object, ByVal value As Object) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.AdjustForDummySites(siteFiles, value)
    End Function

    ''' <summary>
    ''' IncludeTerminated is passed through unchanged.
    ''' </summary>
    Friend Shared Function FindStaffIndex(ByVal staffList As Object, ByVal staffName As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.FindStaffIndex(staffList, staffName, IncludeTerminated)
    End Function

    ''' <summary>
    ''' Forwards to the shared clsSiteFiles method; the return value is untyped.
    ''' </summary>
    Friend Shared Function GetGroupAtDate(ByVal groups As Object, ByVal PeriodStartDate As Date) As Object
        Return Global.WelroDex.clsSiteFiles.GetGroupAtDate(groups, PeriodStartDate)
    End Function

    ''' <summary>
    ''' This method and the next pass through to frmRGMultiSiteTimeSheet.
    ''' </summary>
    Friend Shared Function GetSiteName(ByVal siteFiles As Object) As Object
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.GetSiteName(siteFiles)
    End Function

    Friend Shared Function GetSiteStaffList(ByVal siteFiles As Object) As Object
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.GetSiteStaffList(siteFiles)
    End Function

    ''' <summary>
    ''' Forwards to clsSiteFiles with the day unchanged.
    ''' </summary>
    Friend Shared Function GetTimesheetDayByDate(ByVal days As Object, ByVal day As Date) As Object
        Return Global.WelroDex.clsSiteFiles.GetTimesheetDayByDate(days, day)
    End Function

    Friend Shared Function GetTimesheetStartDate(ByVal timesheet As Object) As Date
        Return Global.WelroDex.clsSiteFiles.GetTimesheetStartDate(timesheet)
    End Function

    ''' <summary>
    ''' The department check is done by frmRGMultiSiteTimeSheet.
    ''' </summary>
    Friend Shared Function IsEmployeeInAllowedDepts(ByVal siteFiles As Object, ByVal staff As Object) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsEmployeeInAllowedDepts(siteFiles, staff)
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException if target is not this form type. If target is
    ''' Nothing, reading the field throws NullReferenceException.
    ''' </summary>
    Friend Shared Function GetClockTimesRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmRGClockOnDeptandRole).rdClockTimes
    End Function

    ''' <summary>
    ''' Returns the picker itself. Pass the result to GetPickerValue to get the date, for example
    ''' GetPickerValue(GetEndPicker(periodForm)).
    ''' </summary>
    Friend Shared Function GetEndPicker(ByVal target As Object) As Object
        Return DirectCast(target, frmRGDateRangeOrPeriodSelection).dtpEnd
    End Function

    Friend Shared Function GetPaidSplitsRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmRGClockOnDeptandRole).rdPaidSplits
    End Function

    ''' <summary>
    ''' DateTimePicker.Value is a full Date, so it may carry a time of day as well as the date.
    ''' </summary>
    Friend Shared Function GetPickerValue(ByVal target As Object) As Date
        Return DirectCast(target, DateTimePicker).Value
    End Function

    ''' <summary>
    ''' Returns the checkbox control, not its state. Pass it to IsCheckBoxChecked to read whether it
    ''' is ticked.
    ''' </summary>
    Friend Shared Function GetReportAsSubsitesBox(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).chkReportAsSubsites
    End Function

    Friend Shared Function GetRosterRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmRGClockOnDeptandRole).rdRoster
    End Function

    Friend Shared Function GetStartPicker(ByVal target As Object) As Object
        Return DirectCast(target, frmRGDateRangeOrPeriodSelection).dtpStart
    End Function

    Friend Shared Function GetSurnameFirstNameRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmRGClockOnDeptandRole).rdSurnameFirstName
    End Function

    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    ''' <summary>
    ''' This setter and the two below cast target to ClColumnProperties and throw if it is any other
    ''' type.
    ''' </summary>
    Friend Shared Sub SetColumnGroupBy(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, clGRidActions.ClColumnProperties).GroupBy = value
    End Sub

    ''' <summary>
    ''' The value is typed as the enum, so only ecolNumericActions members can be passed.
    ''' </summary>
    Friend Shared Sub SetColumnNumericAction(ByVal target As Object, ByVal value As clGRidActions.ClColumnProperties.ecolNumericActions)
        DirectCast(target, clGRidActions.ClColumnProperties).NumericAction = value
    End Sub

    Friend Shared Sub SetColumnPageBreak(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, clGRidActions.ClColumnProperties).PageBreak = value
    End Sub

    ''' <summary>
    ''' The value is converted with CStr before Utils.Squote is called on it.
    ''' </summary>
    Friend Shared Function QuoteString(ByVal utils As Object, ByVal value As Object) As Object
        Return DirectCast(utils, Global.WelroDex.Utils).Squote(CStr(value))
    End Function

    ''' <summary>
    ''' Sets ShowPeriodSel on the date range form to show or hide its period selection.
    ''' </summary>
    Friend Shared Sub EnablePeriodSelection(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, frmRGDateRangeOrPeriodSelection).ShowPeriodSel = value
    End Sub

    ' The site's account is loaded before its files are read; False when it cannot be.
    Friend Shared Function TryLoadAccount(ByVal siteCode As Object) As Boolean
        Return CompilerShims.RosterHelpers.TryLoadAccount(CStr(siteCode))
    End Function

    ''' <summary>
    ''' Unlike AdjustForDummySites, this calls AdjustForDummysites_FromCentralised on the
    ''' clsSiteFiles instance.
    ''' </summary>
    Friend Shared Function CallAdjustForDummySites(ByVal siteFiles As Object, ByVal value As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).AdjustForDummysites_FromCentralised(value)
    End Function

    ''' <summary>
    ''' Returns the instance result of RestrictDepartments on the site files.
    ''' </summary>
    Friend Shared Function ShouldRestrictDepartments(ByVal siteFiles As Object) As Boolean
        Return DirectCast(siteFiles, clsSiteFiles).RestrictDepartments()
    End Function

    ''' <summary>
    ''' Both target and siteFiles are cast, and siteCode is converted with CStr, before
    ''' GetDataFromClockTimes runs. A wrong type for either object throws before any data is loaded.
    ''' </summary>
    Friend Shared Sub InvokeClockTimesLoad(ByVal target As Object, ByVal siteCode As Object, ByVal siteFiles As Object)
        DirectCast(target, frmRGClockOnDeptandRole).GetDataFromClockTimes(CStr(siteCode), DirectCast(siteFiles, clsSiteFiles))
    End Sub
End Class

End Namespace
