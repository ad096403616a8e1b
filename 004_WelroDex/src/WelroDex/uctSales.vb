' Implements a sales user control that shows a "Calculating Sales" panel with a marquee progress
' bar, keeps a department filter, and exposes a budget-wages total that lives in a NumericUpDown.
' Setting the filter stores the list and then refreshes the control, behind a waiting overlay when
' a capture is in progress. Many Friend Shared helpers forward their arguments unchanged to
' routines in other modules. Others take an Object target and cast it to this control, so shared
' code can read or replace its private controls. The integer fields for rows, line offsets and
' columns, and the grid object, are not assigned anywhere in this part of the class.
Imports WelroDex.clSales
Imports ObsaTo.Struct
Imports ObsaTo.Methods
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container exists only when the designer adds non-visual components. The
        ' check on disposing means it is disposed only on an explicit Dispose call, never from a
        ' finalizer.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call always runs, so child controls such as pnlCalc are disposed even when
        ' components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlCalc = New System.Windows.Forms.Panel()
        Me.lblCalc = New System.Windows.Forms.Label()
        Me.pbrCalc = New System.Windows.Forms.ProgressBar()
        Me.pnlCalc.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCalc
        '
        Me.pnlCalc.BackColor = System.Drawing.Color.White
        Me.pnlCalc.Controls.Add(Me.lblCalc)
        Me.pnlCalc.Controls.Add(Me.pbrCalc)
        Me.pnlCalc.Location = New System.Drawing.Point(178, 220)
        Me.pnlCalc.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pnlCalc.Name = "pnlCalc"
        Me.pnlCalc.Size = New System.Drawing.Size(217, 37)
        Me.pnlCalc.TabIndex = 1
        '
        'lblCalc
        '
        Me.lblCalc.AutoSize = True
        Me.lblCalc.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalc.Location = New System.Drawing.Point(1, 1)
        Me.lblCalc.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCalc.Name = "lblCalc"
        Me.lblCalc.Size = New System.Drawing.Size(201, 30)
        Me.lblCalc.TabIndex = 0
        Me.lblCalc.Text = "Calculating Sales"
        '
        'pbrCalc
        '
        Me.pbrCalc.Location = New System.Drawing.Point(112, 272)
        Me.pbrCalc.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pbrCalc.Maximum = 3000
        Me.pbrCalc.Name = "pbrCalc"
        Me.pbrCalc.Size = New System.Drawing.Size(357, 35)
        Me.pbrCalc.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.pbrCalc.TabIndex = 0
        '
        'uctSales
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlCalc)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "uctSales"
        Me.Size = New System.Drawing.Size(538, 457)
        Me.pnlCalc.ResumeLayout(False)
        Me.pnlCalc.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' With the Marquee style the bar animates continuously, so its Maximum of 3000 plays no part
    ''' in what is drawn.
    ''' </summary>
    Public WithEvents pnlCalc As System.Windows.Forms.Panel
    Public WithEvents lblCalc As System.Windows.Forms.Label
    Public WithEvents pbrCalc As System.Windows.Forms.ProgressBar

    Private mbNoUpdate As Boolean

#Region "Events"

    Public Event Changed As ChangedEventHandler
    Public WithEvents btnReloadSalesData As Button

    Private miWidth As Integer
    Private miHeight As Integer

    ''' <summary>
    ''' The caller's list is stored by reference, not copied. Later changes the caller makes to that
    ''' list show up here and in GetNewDepartmentFilter.
    ''' </summary>
    Public msDepartmentFilter As List(Of String)
    Public AllDepartments As List(Of String)

#End Region

#Region "Department Filter"

    ''' <summary>
    ''' The filter is stored before the refresh, so RefreshMe already sees the new departments. The
    ''' Using block disposes the overlay even if RefreshMe throws.
    ''' </summary>
    Public Sub SetDepartmentFilter(ByVal Departments As List(Of String))
        msDepartmentFilter = Departments

        ' ParentForm is Nothing while the control is not yet placed on a form. In that case no
        ' overlay is shown and the refresh runs directly.
        Dim frmMe = Me.ParentForm
        If AppSettings.ControlHelpers.CaptureInProgress AndAlso frmMe IsNot Nothing Then
            Using New AppSettings.ControlHelpers.WaitingOverlay(frmMe)
                RefreshMe()
            End Using
        Else
            RefreshMe()
        End If
    End Sub

    ''' <summary>
    ''' Returns the same list instance that was stored, not a copy. It is Nothing if the field was
    ''' never assigned.
    ''' </summary>
    Public Function GetNewDepartmentFilter() As List(Of String)
        Return msDepartmentFilter
    End Function

    Public WriteOnly Property IsRotatingOrTemplate() As Boolean
        Set(ByVal value As Boolean)

        End Set
    End Property

#End Region

#Region "Budget"

    Private WithEvents updTotalBudgetWages As NumericUpDown
    Private WithEvents btnSpreadEvenlyAccross As Button

    ''' <summary>
    ''' The value lives only in the NumericUpDown, so updTotalBudgetWages must be assigned first,
    ''' for example through SetTotalBudgetWagesBox. A value outside the box's Minimum and Maximum
    ''' makes the setter throw ArgumentOutOfRangeException.
    ''' </summary>
    Protected Overridable Property TotalBudgetWages As Decimal
        Get
            Return updTotalBudgetWages.Value
        End Get
        Set(value As Decimal)
            updTotalBudgetWages.Value = value
        End Set
    End Property

#End Region

    Private mSubmittedInfo As clSubmitted
    Private mbFirstSweep As Boolean
    ''' <summary>
    ''' Shared, so one value is seen by every instance of the control. sDepts below is shared in the
    ''' same way.
    ''' </summary>
    Private Shared mbSplitSales As Boolean = False

    Private LINES_PER_DEPARTMENT As Integer
    Private SPACER As String

    Private XLOTTO_LINE_OFFSET As Integer
    Private PROJ_SALES_LINE_OFFSET As Integer
    Private ACT_SALES_LINE_OFFSET As Integer
    Private SALES_VARIANCE_LINE_OFFSET As Integer

    Private PROJ_WAGES_LINE_OFFSET As Integer
    Private ACT_WAGES_LINE_OFFSET As Integer
    Private WAGES_VARIANCE_LINE_OFFSET As Integer

    Private PROJ_WAGE_PCNT_LINE_OFFSET As Integer
    Private ACT_WAGE_PCNT_LINE_OFFSET As Integer
    Private WAGE_PCNT_VARIANCE_LINE_OFFSET As Integer

    Private ROSTER_HRS_LINE_OFFSET As Integer
    Private ACT_HRS_LINE_OFFSET As Integer
    Private HOURS_VARIANCE_LINE_OFFSET As Integer

    Private PROJ_SALES_PER_LABOUR_HOUR_LINE_OFFSET As Integer
    Private ACT_SALES_PER_LABOUR_HOUR_LINE_OFFSET As Integer

    Private _parentForm As Form

    Private hideDollars As Boolean


    Private WK1_TOTAL_COL_OFFSET As Integer
    Private WK2_TOTAL_COL_OFFSET As Integer


    Public grdSales As Object
    Private mRoster As clRoster
    Private mRosterAPIv1_0 As SolriNia.Core.Roster
    Private mRosterAPIv2_0 As ObsaTo.Core.Roster
    Private Shared sDepts As New List(Of String)
    Private mPayUse As clGroups.clPayGroup
    Private mUseSub As clSubmitted
    Private SalesData As List(Of clRosterSales)

    Private TOTAL_ROWS As Integer
    Private PROJECTED_SALES_ROW As Integer
    Private ACTUAL_SALES_ROW As Integer
    Private SALES_VARIANCE_ROW As Integer
    Private PROJECTED_WAGES_ROW As Integer
    Private ACTUAL_WAGES_ROW As Integer
    Private WAGES_VARIANCE_ROW As Integer
    Private PROJECTED_WAGE_PERCENT_ROW As Integer
    Private ACTUAL_WAGE_PERCENT_ROW As Integer
    Private WAGE_PERCENT_VARIANCE_ROW As Integer
    Private ROSTERED_HOURS_ROW As Integer
    Private ACTUAL_HOURS_ROW As Integer
    Private HOURS_VARIANCE_ROW As Integer
    Private PROJECTED_SALES_PER_LABOUR_HOUR_ROW As Integer
    Private ACTUAL_SALES_PER_LABOUR_HOUR_ROW As Integer
    Private SALES_PER_LABOUR_HOUR_VARIANCE_ROW As Integer

    Private TOTAL_WEEK1_COL As Integer
    Private TOTAL_WEEK2_COL As Integer
    Private GRAND_TOTAL_COL As Integer

    Private SALES_TXT As String
    Private SitesToShowSalesPcntWithNoFinancialAccess As List(Of String)


#Region "Event Definitions"

    Public Event InfoLoaded As InfoLoadedEventHandler

#End Region

    ''' <summary>
    ''' Searches linearly and returns the index of the first entry whose DepartmentName equals the
    ''' argument, or -1 when none matches. SalesData must not be Nothing. For example, with entries
    ''' "Bar" and "Kitchen", looking up "Kitchen" returns 1.
    ''' </summary>
    Private Function IndexOfSalesData(ByVal DepartmentName As String) As Integer
        For i As Integer = 0 To SalesData.Count - 1
            If SalesData(i).DepartmentName = DepartmentName Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' These shared wrappers pass their arguments straight through and return the other routine's
    ''' result untouched.
    ''' </summary>
    Friend Shared Function GetResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function CountStrings(ByVal a As Object) As Integer
        Return Global.WelroDex.AccrualUtilsv2_0.modAPIAccrualv2_0.CountStrings(a)
    End Function

    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    Friend Shared Function GetBaseTimesheet(ByVal form As Object, ByVal UseRosterIfTimesheetDoesntExist As Boolean, ByVal node As Object, ByVal IsWeekly As Boolean, ByVal WeekStartDate As Date, ByVal group As Object, ByVal ReEnableControlsOnSuccess As Boolean, ByVal SwitchBack As Boolean) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.GetBaseTimesheet(form, UseRosterIfTimesheetDoesntExist, node, IsWeekly, WeekStartDate, group, ReEnableControlsOnSuccess, SwitchBack)
    End Function

    Friend Shared Function GetWeekdayName(ByVal a As Integer, ByVal b As Boolean, ByVal c As FirstDayOfWeek) As Object
        Return Global.WelroDex.frmNewLookSettingsRoster.GetWeekdayName(a, b, c)
    End Function

    Friend Shared Function UseCustomisedAward(ByVal sheet As Object, ByVal award As Object) As Object
        Return Global.CompilerShims.RosterHelpers.UseCustomisedAward(sheet, award)
    End Function

    ''' <summary>
    ''' Each accessor casts target with DirectCast. Anything that is not a uctSales throws
    ''' InvalidCastException, while Nothing makes the field access throw NullReferenceException.
    ''' </summary>
    Friend Shared Function GetBudgetWagesUpDown(ByVal target As Object) As Object
        Return DirectCast(target, uctSales).updTotalBudgetWages
    End Function

    Friend Shared Function GetCalcPanel(ByVal target As Object) As Object
        Return DirectCast(target, uctSales).pnlCalc
    End Function

    Friend Shared Function GetCalcProgressBar(ByVal target As Object) As Object
        Return DirectCast(target, uctSales).pbrCalc
    End Function

    Friend Shared Function GetDepartmentName(ByVal target As Object) As Object
        Return DirectCast(target, clRosterSales).DepartmentName
    End Function

    Friend Shared Function GetReloadSalesButton(ByVal target As Object) As Object
        Return DirectCast(target, uctSales).btnReloadSalesData
    End Function

    Friend Shared Function GetSpreadEvenlyButton(ByVal target As Object) As Object
        Return DirectCast(target, uctSales).btnSpreadEvenlyAccross
    End Function

    Friend Shared Sub SetSpreadEvenlyButton(ByVal target As Object, ByVal value As Object)
        ' DirectCast lets Nothing through, which clears the button. A non-Button value throws
        ' InvalidCastException.
        DirectCast(target, uctSales).btnSpreadEvenlyAccross = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetTotalBudgetWages(ByVal target As Object, ByVal value As Decimal)
        DirectCast(target, uctSales).TotalBudgetWages = value
    End Sub

    Friend Shared Function ConvertRosterForPrinting(ByVal startDate As Date, ByVal roster As Object) As Object
        Return Global.WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(startDate, DirectCast(roster, ObsaTo.Core.Roster))
    End Function

    Friend Shared Function IsAllowed(ByVal access As Object, ByVal action As Global.WelroDex.enumUserPerm) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, action)
    End Function

    Friend Shared Function CountValues(ByVal list As Object) As Integer
        ' The argument must implement ICollection. Passing Nothing gets through the cast but then
        ' fails when Count is read.
        Return DirectCast(list, ICollection).Count
    End Function

    ''' <summary>Styles the sales grid again after it is resized (new look).</summary>
    Private Sub NewLookAdjustGridSize(ByVal sender As Object, ByVal e As EventArgs)
        ' The handler is detached while the style is applied, so any size change made by
        ' NewLookSetGridStyle cannot raise SizeChanged and re-enter this method. It is attached
        ' again afterwards. grdSales must hold a C1FlexGrid, or the cast throws.
        RemoveHandler CType(grdSales, C1.Win.C1FlexGrid.C1FlexGrid).SizeChanged, AddressOf NewLookAdjustGridSize
        NewLookSetGridStyle()
        AddHandler CType(grdSales, C1.Win.C1FlexGrid.C1FlexGrid).SizeChanged, AddressOf NewLookAdjustGridSize
    End Sub

    Friend Shared Function CheckSecondWeekOfFortnight(ByVal isFortnightly As Boolean, ByVal startDate As Date, ByVal startDateOfFirstTimesheet As Date) As Boolean
        Return _comodMain.IsSecondWeekOfFortnight(isFortnightly, startDate, startDateOfFirstTimesheet)
    End Function

    ''' <summary>The timesheet of the week starting on the date (empty when there is none).</summary>
    Friend Shared Function GetRosterForWeek(ByVal form As Form, ByVal weekStart As Date, ByVal emptyOnFailure As Boolean) As Object
        ' The emptyOnFailure flag is passed on unchanged, so whether a missing timesheet gives an
        ' empty result is decided by the called routine.
        Return App.RosterHelpers.GetSubmittedForPrinting(form, weekStart, emptyOnFailure)
    End Function

    Friend Shared Function WillStartAfter(ByVal staffEntry As Object, ByVal afterDate As Date) As Boolean
        ' staffEntry must be a clStaff.Entry, or the cast throws InvalidCastException.
        Return DirectCast(staffEntry, clStaff.Entry).WillStartAfter(afterDate)
    End Function

    Friend Shared Function ConvertToLegacyPayGroup(ByVal payGroup As ObsaTo.Core.PayGroup) As Object
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupFormat(payGroup)
    End Function

    Friend Shared Sub SetTotalBudgetWagesBox(ByVal target As Object, ByVal box As NumericUpDown)
        DirectCast(target, uctSales).updTotalBudgetWages = box
    End Sub

    ''' <summary>Whether the text can be read as a number.</summary>
    Friend Shared Function PossibleNumber(ByVal text As Object) As Boolean
        ' Uses the Visual Basic IsNumeric rules, which follow the current culture's number format.
        Return IsNumeric(text)
    End Function

    ''' <summary>The number in the text; 0 when the text is not a number.</summary>
    Friend Shared Function CheckNumericOnly(ByVal text As Object) As Double
        ' "12.5" returns 12.5 and "abc" returns 0. Because "0" also returns 0, the result alone
        ' cannot tell a zero from text that is not a number.
        If IsNumeric(text) Then Return CDbl(text)
        Return 0
    End Function

    ''' <summary>Shows the print form over this control.</summary>
    Friend Shared Sub OpenReportNew(ByVal printForm As Form, ByVal owner As IWin32Window)
        ' ShowDialog blocks until the print form closes and keeps it above owner. A form shown
        ' this way is not disposed when it closes, so disposing it is left to the caller.
        printForm.ShowDialog(owner)
    End Sub
End Class
End Namespace
