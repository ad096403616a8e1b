' A designer-generated partial user control for a budget and costing view. Its fields hold roster
' objects for three roster APIs, a submitted-data object and department lists, and its Changed
' event lets owners be notified. Shared accessors take an Object, cast it to uctBudget and hand
' back one of its designer controls, so outside helpers can reach those controls. Other shared
' helpers pass text, colour, theme, font and print requests on to other modules. The one instance
' handler restyles the costing grid whenever its size changes.
Imports System.ComponentModel
Imports System.ServiceModel
Imports WelroDex.Globals
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core
Imports C1.Win.C1Command

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class uctBudget
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit dispose (disposing is True) and only
        ' if the designer created a container; the base Dispose still runs in every case.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Starts as Nothing rather than an empty list, so any code that reads it must check for
    ''' Nothing first.
    ''' </summary>
    Public msDepartmentFilter As List(Of String) = Nothing
    Dim mbFirstSweep As Boolean = True
    ''' <summary>
    ''' mSubmitted is created with the control, while msubUse stays Nothing until it is assigned.
    ''' </summary>
    Protected mSubmitted As New clSubmitted
    Private msubUse As clSubmitted
    Private mbInitialised As Boolean = False
    Public AllDepartments As New List(Of String)
    Private dtCosting As New DataTable()
    ''' <summary>
    ''' Each sort marker ends with a space, so it can be placed directly in front of other text.
    ''' </summary>
    Public Const ASCENDING_STRING As String = "▲ "
    Public Const DESCENDING_STRING As String = "▼ "

    '//These classes are set for each use of the costing screen
    '//and are used for checking, updating and setting certain parts of the control
    Private mRoster As clRoster
    ''' <summary>
    ''' mRoster, mRosterAPIv1_0 and mRosterAPIv2_0 hold one roster per API version, and all three
    ''' start as Nothing.
    ''' </summary>
    Private mRosterAPIv1_0 As SolriNia.Core.Roster
    Private mRosterAPIv2_0 As ObsaTo.Core.Roster

    Public Event Changed As ChangedEventHandler


    ''' <summary>
    ''' InitializeComponent must run before any code touches the designer controls, because it is
    ''' what creates them.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Declared as Object, so any code that uses it as a grid has to cast it first, as
    ''' NewLookAdjustGridSize does. That cast fails if the field holds anything other than a
    ''' C1FlexGrid.
    ''' </summary>
    Public grdCosting As Object

    Friend Shared Function GetLocalizedText(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub InitialiseSubmittedColumns(ByVal submitted As Object, ByVal group As Object)
        Global.RosterPrinting2.RosterPrintHelper.InitialiseSubmittedColumns(submitted, group)
    End Sub

    Friend Shared Function IsRadioChecked(ByVal radio As Object) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsRadioChecked(radio)
    End Function

    ''' <summary>
    ''' Like the other Get accessors, DirectCast throws if target is not a uctBudget, and a Nothing
    ''' target ends in a null reference when the member is read.
    ''' </summary>
    Friend Shared Function GetBudgetPanel(ByVal target As Object) As Object
        Return DirectCast(target, uctBudget).pnlBudget
    End Function

    Friend Shared Function GetCalcLabel(ByVal target As Object) As Object
        Return DirectCast(target, uctBudget).lblCalc
    End Function

    Friend Shared Function GetCostHeadingLabel(ByVal target As Object) As Object
        Return DirectCast(target, uctBudget).lblCostHeading
    End Function

    Friend Shared Function GetDollarLabel(ByVal target As Object) As Object
        Return DirectCast(target, uctBudget).lblDollar
    End Function

    Friend Shared Function GetMaxBudgetLabel(ByVal target As Object) As Object
        Return DirectCast(target, uctBudget).lblMaxBudget
    End Function

    Friend Shared Function GetTimesheetRadio(ByVal target As Object) As Object
        Return DirectCast(target, uctBudget).radTimesheet
    End Function

    Friend Shared Function GetWagesCommandsGroup(ByVal target As Object) As Object
        Return DirectCast(target, uctBudget).grpWagesCommands
    End Function

    Friend Shared Function GetWeeklyTotalHeadingLabel(ByVal target As Object) As Object
        Return DirectCast(target, uctBudget).lblWeeklyTotalHeading
    End Function

    Friend Shared Function GetAltRowBackColor() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.ALT_ROW
    End Function

    Friend Shared Function GetBrandBackground() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_BG
    End Function

    Friend Shared Function GetBrandForeground() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_FG
    End Function

    Friend Shared Function IsRebrandDarkModeEnabled() As Boolean
        Return Global.WelroDex._comodMain.UseRebrandDarkMode()
    End Function

    ''' <summary>Styles the costing grid again after it is resized (new look).</summary>
    Private Sub NewLookAdjustGridSize(ByVal sender As Object, ByVal e As EventArgs)
        ' The handler is removed before restyling so that any resize caused by the styling cannot
        ' re-enter this method recursively. It is added back afterwards so later resizes are still
        ' handled.
        RemoveHandler CType(grdCosting, C1.Win.C1FlexGrid.C1FlexGrid).SizeChanged, AddressOf NewLookAdjustGridSize
        NewLookSetGridStyle()
        AddHandler CType(grdCosting, C1.Win.C1FlexGrid.C1FlexGrid).SizeChanged, AddressOf NewLookAdjustGridSize
    End Sub

    ' Helpers for the budget view's own code.

    Private Shared Function BuildPrintableRoster(ByVal rosterDate As Date, ByVal roster As ObsaTo.Core.Roster) As Object
        Return RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(rosterDate, roster)
    End Function

    ''' <summary>The roster day for the date (the day list is keyed by date).</summary>
    Private Shared Function GetDayEntry(ByVal days As Object, ByVal dayDate As Date) As Object
        ' Because days is an Object, this indexing is late-bound: whatever collection is passed
        ' must accept a Date as its key.
        Return days(dayDate)
    End Function

    ''' <summary>Adds the second week's sections after the first week's.</summary>
    Private Shared Sub AppendPrintData(ByVal target As clPrintData, ByVal source As clPrintData)
        ' A Nothing source leaves target unchanged. Otherwise the sections are added to the end of
        ' the list, so they come after the existing ones.
        If source Is Nothing Then Exit Sub
        target.Sections.AddRange(source.Sections)
    End Sub

    Friend Shared Function GetDepartmentPerPageBox(ByVal target As Object) As CheckBox
        ' Throws if target is not a RosterPrintForm.
        Return DirectCast(target, RosterPrinting.RosterPrintForm).chkDepartmentPerPage
    End Function

    ''' <summary>The view choice is a location option, so it is stored with them.</summary>
    Private Shared Sub SaveFormLayout(ByVal form As Object)
        ' Throws if the object passed in is not a Form.
        _comodSerialise.WriteLocOpts(CType(form, Form))
    End Sub

    Private Shared Function IsInDesignMode(ByVal target As uctBudget) As Boolean
        ' DesignMode alone can read False inside a constructor or in nested controls; the
        ' LicenseManager check also catches design time in those cases.
        Return target.DesignMode OrElse System.ComponentModel.LicenseManager.UsageMode = System.ComponentModel.LicenseUsageMode.Designtime
    End Function

    ''' <summary>The colours of the theme in use.</summary>
    Private Shared Function GetCurrentTheme() As clsSkin2.clTheme
        Return Helpers2.SkinModule.CreateTheme()
    End Function

    Private Shared Sub ApplyStyleColor(ByVal style As C1.Win.C1FlexGrid.CellStyle, ByVal colour As Color)
        ' Only the text colour is changed; the style's back colour and font are left as they were.
        style.ForeColor = colour
    End Sub

    Private Shared Sub ApplyGridFont(ByVal owner As Object, ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal gridFont As Font, ByVal fontSize As Single)
        ' The owner must be a Form, or the cast throws.
        FontApplier.GridStyler.ApplyGridStyle(CType(owner, Form), grid, gridFont, fontSize)
    End Sub

    Private Shared Function LoadTimesheetBase(ByVal form As Object, ByVal useRosterIfTimesheetDoesntExist As Boolean, ByVal node As Object, ByVal isWeekly As Boolean, ByVal weekStartDate As Date, ByVal group As Object, ByVal reEnableControlsOnSuccess As Boolean, ByVal switchBack As Boolean) As Object
        ' Every argument is passed through unchanged, and the helper's result is returned as is.
        Return RosterPrinting2.RosterPrintHelper.GetBaseTimesheet(form, useRosterIfTimesheetDoesntExist, node, isWeekly, weekStartDate, group, reEnableControlsOnSuccess, switchBack)
    End Function
End Class
End Namespace
