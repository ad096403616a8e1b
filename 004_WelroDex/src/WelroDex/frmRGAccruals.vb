' Defines the designer-side part of an accruals report form built on frmRGBaseReport. It declares
' the selection controls (sort order, accrual layout, option check boxes and an as-at date) and
' per-instance lookup collections. A set of shared helpers take Object arguments and either cast
' them to a concrete form or grid type to read a control or set a property, or pass them on to
' shared methods of other forms. Controls exist only after the constructor runs
' InitializeComponent. Dispose releases Components before the base form.
Imports ObsaTo

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGAccruals
    Inherits frmRGBaseReport

    'Required by the Windows Form Designer
    Private Components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Handed to callers through GetSelectionTab.
    ''' </summary>
    Friend WithEvents SelectionTabPage As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents SortOrderGroup As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The form's sort option; GetSurnameFirstNameRadio exposes it.
    ''' </summary>
    Friend WithEvents SurnameFirstNameRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FirstSurnameRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AccrualLayoutGroup As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The accrual layout option; GetAccrualsUnderRadio exposes it.
    ''' </summary>
    Friend WithEvents AccrualsAlongsideRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AccrualsUnderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents IncludeBookingsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShowTransactionsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShowTerminatedStaffCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents IncludeEstimatedCostCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShowAsAtLastTimeSheetCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AsAtDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimeSelectionPanel As System.Windows.Forms.Panel

    ''' <summary>
    ''' Each report form creates its own site and staff selection forms, so choices are not shared
    ''' between instances.
    ''' </summary>
    Private _siteListSelection As New frmRGSiteListSelection
    Private _staffSelection As New frmRGStaffSelection
    ''' <summary>
    ''' Starts with no columns or rows, and each form instance gets its own table.
    ''' </summary>
    Private AccrualTable As New DataTable
    ''' <summary>
    ''' Keys must be unique, since adding an existing key throws, and entries stay ordered by the
    ''' default string comparer.
    ''' </summary>
    Private StaffList As New SortedList(Of String, clStaff)
    ''' <summary>
    ''' Like StaffList, adding a key that is already present throws.
    ''' </summary>
    Private LookupTexts As New SortedList(Of String, String)
    Private GroupList As New SortedList(Of String, clGroups)
    Private SoftSettings As New SortedList(Of String, ObsaTo.Core.GarviDexSettings)
    ''' <summary>
    ''' Unlike the sorted lists, this list accepts duplicates and keeps names in the order they were
    ''' added.
    ''' </summary>
    Private AccrualNames As New List(Of String)
    Private SiteFiles As New SortedList(Of String, clsSiteFiles)

    Public Sub New()

        ' Creates the controls declared above, which are Nothing until this call runs.
        Me.InitializeComponent()

    End Sub

    ''' <summary>
    ''' The debugger steps over this method instead of stopping inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components stays Nothing when the designer added no non-visual components.
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        ' Runs whether disposing is True or False, so the base form always gets its own cleanup.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Returns Object, so callers must convert the result, as MSG0012 does with CStr.
    ''' </summary>
    Friend Shared Function GetLocalizedText(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Passes both arguments through uncast, so a wrong argument type only fails inside the called
    ''' method.
    ''' </summary>
    Friend Shared Function GetSiteGroups(ByVal siteFiles As Object, ByVal frm As Object) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetSiteGroups(siteFiles, frm)
    End Function

    Friend Shared Function GetSiteStaffList(ByVal siteFiles As Object) As Object
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.GetSiteStaffList(siteFiles)
    End Function

    Friend Shared Function IsEmployeeInAllowedDepartments(ByVal siteFiles As Object, ByVal staff As Object) As Boolean
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.IsEmployeeInAllowedDepartments(siteFiles, staff)
    End Function

    Friend Shared Function IsRadioChecked(ByVal radio As Object) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsRadioChecked(radio)
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException unless target is a frmRGAccruals. A Nothing target
    ''' passes the cast and then fails on member access.
    ''' </summary>
    Friend Shared Function GetAccrualsUnderRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmRGAccruals).AccrualsUnderRadio
    End Function

    Friend Shared Function GetIncludeEstimatedCostBox(ByVal target As Object) As Object
        Return DirectCast(target, frmRGAccruals).chkIncludeEstimatedCost
    End Function

    ''' <summary>
    ''' Unlike the getters around it, target must be a site selection form such as
    ''' _siteListSelection.
    ''' </summary>
    Friend Shared Function GetReportAsSubsites(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).chkReportAsSubsites
    End Function

    Friend Shared Function GetSelectionTab(ByVal target As Object) As Object
        Return DirectCast(target, frmRGAccruals).SelectionTabPage
    End Function

    Friend Shared Function GetSurnameFirstNameRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmRGAccruals).SurnameFirstNameRadio
    End Function

    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    ''' <summary>
    ''' target must be the nested ClColumnProperties type, not the clGRidActions object itself.
    ''' </summary>
    Friend Shared Sub SetColumnNumericAction(ByVal target As Object, ByVal value As clGRidActions.ClColumnProperties.ecolNumericActions)
        DirectCast(target, clGRidActions.ClColumnProperties).NumericAction = value
    End Sub

    Friend Shared Sub SetColumnVisible(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, clGRidActions.ClColumnProperties).Visible = value
    End Sub

    ''' <summary>
    ''' DirectCast does no conversion. The String "A" or Nothing is accepted, but the Integer 5
    ''' throws rather than becoming "5".
    ''' </summary>
    Friend Shared Sub SetFlexGroups(ByVal target As Object, ByVal value As Object)
        DirectCast(target, FlexGroupControl).Groups = DirectCast(value, String)
    End Sub

    Friend Shared Function GetCurrentDateTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    ''' <summary>
    ''' target must be a staff selection form such as _staffSelection.
    ''' </summary>
    Friend Shared Function GetStaffSelectionControl(ByVal target As Object) As Object
        Return DirectCast(target, frmRGStaffSelection).ucchkSelStaff
    End Function

    ''' <summary>
    ''' siteFiles must be a clsSiteFiles. The result of the adjustment is returned as Object.
    ''' </summary>
    Friend Shared Function AdjustSiteFilesForDummySites(ByVal siteFiles As Object, ByVal value As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).AdjustForDummysites_FromCentralised(value)
    End Function

    Friend Shared Function ShouldRestrictDepartments(ByVal siteFiles As Object) As Boolean
        Return DirectCast(siteFiles, clsSiteFiles).RestrictDepartments()
    End Function

    ''' <summary>
    ''' Calls ResetCols on a clGRidActions instance. Any other type throws.
    ''' </summary>
    Friend Shared Sub ResetColumns2(ByVal target As Object)
        DirectCast(target, clGRidActions).ResetCols()
    End Sub

    ''' <summary>
    ''' Empties the whole column property list.
    ''' </summary>
    Friend Shared Sub ClearColumnProperties(ByVal target As Object)
        DirectCast(target, clUnSortedList(Of String, clGRidActions.ClColumnProperties)).Clear()
    End Sub

    ' The report's messages: MSG0012 asks for at least one site (the string table's text for it).
    Private NotInheritable Class Reports_Initials
        ''' <summary>
        ''' Fetches the text again on every read instead of caching it.
        ''' </summary>
        Friend Shared ReadOnly Property MSG0012 As String
            Get
                Return CStr(StringTable.StringTable.GetMessageText(576556))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Returns ReportTitle unchanged, so both names always give the same text.
    ''' </summary>
    Private ReadOnly Property Report_Name As String
        Get
            Return ReportTitle
        End Get
    End Property
End Class
End Namespace
