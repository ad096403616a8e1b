' Holds the portal setup form's state fields and a set of shared helpers that take an untyped
' target and reach into it. Each accessor helper uses DirectCast to cast its argument to
' frmPortalSetup, clsSqlConnection or clAccess, then returns one control or property, so a caller
' holding only an Object can read this form's checkboxes, radios, grids and panels. The remaining
' helpers forward to shared members of other forms, a string table and a message dialog.
' DirectCast does no conversion, so passing any other type throws InvalidCastException. Passing
' Nothing gives Nothing, and the member access that follows throws NullReferenceException.
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Private _userSettings As UserSettings

    Private _globalUserSettings As UserSettings
    Private _selectedStaffName As String

    Private _isLoaded As Boolean

    Private _okeyValue As String
    Private _keyValue As String

    Public akey As String

    Private _staffTabs As List(Of TabPage)
    Private _adminTabs As List(Of TabPage)

    ''' <summary>
    ''' Created when the field is initialized, so it exists before any constructor code runs;
    ''' _ebUtils and _customerSitesList stay Nothing until something assigns them.
    ''' </summary>
    Private _nameFormatter As New Utils
    Private _ebUtils As ebutils
    Private _customerSitesList As cls_WlCustomerSitesList

    Private _isSetupComplete As Boolean

    Private _emailApprovalPeople As frmPortalSetup.clEmailApprovalPeople

    Private _activeTab As TabPage

    ''' <summary>
    ''' The text comes back typed as Object, so callers must convert it to String themselves.
    ''' </summary>
    Friend Shared Function LookupResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Forwards to the availability form, so a checked box is judged here by the same test that
    ''' form uses.
    ''' </summary>
    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    ''' <summary>
    ''' Forwards to the multi-site timesheet form's shared test, so radio state is read the same way
    ''' in both places.
    ''' </summary>
    Friend Shared Function IsRadioChecked(ByVal radio As Object) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsRadioChecked(radio)
    End Function

    ''' <summary>
    ''' Forwards to the availability form's shared helper rather than setting Visible directly.
    ''' </summary>
    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    ''' <summary>
    ''' Returns the same chkEnableClockAlerts control that GetChkEnableClockAlerts returns.
    ''' </summary>
    Friend Shared Function GetChkClockAlertOption(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).chkEnableClockAlerts
    End Function

    Friend Shared Function GetChkEmailAdminLeave(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).chkEmailAdminLeave
    End Function

    Friend Shared Function GetChkEmailStaffNotes(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).chkEmailStaffNotes
    End Function

    Friend Shared Function GetChkEnableClockAlerts(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).chkEnableClockAlerts
    End Function

    Friend Shared Function GetChkMultipleAuth(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).chkMultipleAuth
    End Function

    Friend Shared Function GetChkMultipleAuthDailyStf(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).chkMultipleAuthDailyStf
    End Function

    Friend Shared Function GetChkSendNotificationToEmp(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).chkSendNotificationToEmp
    End Function

    Friend Shared Function GetChkShowClocktimesOnApp(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).chkShowClocktimesOnApp
    End Function

    Friend Shared Function GetChkShowPaidtimesOnApp(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).chkShowPaidtimesOnApp
    End Function

    Friend Shared Function GetExpNoAvailabilityRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).rdExp_NoAvailability
    End Function

    Friend Shared Function GetExpYesAvailabilityRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).rdExp_YesAvailability
    End Function

    Friend Shared Function GetGrdEmailDetails(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).grdEmailDetails
    End Function

    ''' <summary>
    ''' Unlike the other accessors, this one casts to clsSqlConnection rather than to the form, and
    ''' returns its Connection.
    ''' </summary>
    Friend Shared Function GetSqlConnection(ByVal target As Object) As Object
        Return DirectCast(target, clsSqlConnection).Connection
    End Function

    Friend Shared Function GetViewCompleteRosterCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).chkViewCompleteRoster
    End Function

    Friend Shared Function GetYesRosterRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmPortalSetup).rd_Yes_Roster
    End Function

    ''' <summary>
    ''' Typed as Panel rather than Object, so callers can use Panel members without casting.
    ''' </summary>
    Friend Shared Function GetCountsPanel(ByVal target As Object) As Panel
        Return DirectCast(target, frmPortalSetup).divgrid
    End Function

    Friend Shared Function GetStaffNotesPanel(ByVal target As Object) As Panel
        Return DirectCast(target, frmPortalSetup).staffnotesemail_div
    End Function

    ''' <summary>
    ''' Typed as C1FlexGrid, so callers can work with rows and columns directly.
    ''' </summary>
    Friend Shared Function GetStaffNotesEmailsGrid(ByVal target As Object) As C1.Win.C1FlexGrid.C1FlexGrid
        Return DirectCast(target, frmPortalSetup).grdDailyStaffNotes
    End Function

    ' The user logged in to this session; throws when no user is logged in (a system engineer).
    Friend Shared Function GetCurrentUserName(ByVal access As Object) As Object
        Dim userAccess As clAccess = DirectCast(access, clAccess)
        Return userAccess.Users(userAccess.LoggedInUserIndex).Username
    End Function

    ''' <summary>
    ''' Shows only ex.Message with the Critical style, so the stack trace and any inner exception
    ''' are not shown; a Nothing exception throws NullReferenceException here.
    ''' </summary>
    Friend Shared Sub ShowErrorMessage(ByVal ex As Exception)
        MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, ex.Message, MsgBoxStyle.Critical, Nothing)
    End Sub

    ' The text the portal stores in a user's IsSystemAdmin field when it is set, as the staff
    ' record's IsEngineer test reads it.
    Private Const pcBoolTrueString As String = "Yes"
End Class
End Namespace
