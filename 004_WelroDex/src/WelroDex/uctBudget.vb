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
        ' components stays Nothing when the designer adds no components, so it is checked first;
        ' managed parts are released only when disposing is True.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base class must be disposed whether or not disposing is True.
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer

    Public msDepartmentFilter As List(Of String) = Nothing
    Dim mbFirstSweep As Boolean = True
    Protected mSubmitted As New clSubmitted
    Private msubUse As clSubmitted
    Private mbInitialised As Boolean = False
    Public AllDepartments As New List(Of String)
    Private dtCosting As New DataTable()
    Public Const ASCENDING_STRING As String = "▲ "
    Public Const DESCENDING_STRING As String = "▼ "

    '//These classes are set for each use of the costing screen
    '//and are used for checking, updating and setting certain parts of the control
    Private mRoster As clRoster
    Private mRosterAPIv1_0 As SolriNia.Core.Roster
    ''' <summary>
    ''' Both API versions define a Roster type, so the full names keep the two fields distinct
    ''' despite the 2.1 import.
    ''' </summary>
    Private mRosterAPIv2_0 As ObsaTo.Core.Roster

    Public Event Changed As ChangedEventHandler


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Typed as Object, so member calls on it are late bound and checked only at run time.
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
End Class
End Namespace
