' Keeps the change flags, colours and value lists for the Sportal leave request restrictions form,
' and adds shared helpers that other code calls with plain Object arguments. Most helpers cast
' their argument to this form with DirectCast and return one named control, so callers can reach
' its grids, panels and checkboxes without a typed reference. The rest either cast to FlexGrid or
' WinForms types to read or change grid rows, columns and split panels, or pass their arguments
' unchanged to helpers in other modules and return the result. The colour fields get their values
' from OrangeHighlight and LightGreenHighlight while each instance is built.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSportalLeaveRequestRestrictions
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Private RestrictionsActive As Boolean = False
    ''' <summary>
    ''' Field initializers run once per instance before the constructor body, so both helper calls
    ''' happen before any control exists.
    ''' </summary>
    Private NormalBackColor As Drawing.Color = OrangeHighlight()
    Private HighlightColor As Drawing.Color = LightGreenHighlight()
    ''' <summary>
    ''' WarningColor is the only colour field set directly from a named colour rather than through
    ''' one of the shared highlight functions.
    ''' </summary>
    Private WarningColor As Drawing.Color = Drawing.Color.PaleVioletRed
    Private _pendingChanges As Boolean = False
    Private _restrictionsLoaded As Boolean = False
    Private _showDeptLimits As Boolean = False
    Private _useMaxStaff As Boolean = False
    ''' <summary>
    ''' Protected rather than Private, so derived forms can read and set it.
    ''' </summary>
    Protected SiteUsingLeave As Boolean = False
    ''' <summary>
    ''' These change flags all start False for each new instance, so a freshly opened form reports
    ''' no edits.
    ''' </summary>
    Private gbTestScheduleHistoryAppWide As Boolean = False
    Private LeaveCountsChanged As Boolean = False
    Private DateRestrictionChanged As Boolean = False
    Private EmailAddressChanged As Boolean = False
    Private AccrualChanged As Boolean = False
    ''' <summary>
    ''' Both lists are created with the form, so code that uses them never finds Nothing, only an
    ''' empty list.
    ''' </summary>
    Private _allowedColumnValues As List(Of String) = New List(Of String)
    Private _allowedRowValues As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Each form instance gets its own Utils, created by the field initializer before the
    ''' constructor calls InitializeComponent.
    ''' </summary>
    Private DataUtils As Utils = New Utils
    ''' <summary>
    ''' Shared, so there is one field for the whole application, not one per open copy of the form.
    ''' </summary>
    Private Shared Instance As frmSportalLeaveRequestRestrictions

    ''' <summary>
    ''' InitializeComponent must run before any member touches a control, because it creates every
    ''' control field declared above.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False, this call comes from finalization, so only the base class
        ' cleanup runs and the component container is left alone.
        Try
            If disposing Then
                ' The check covers the case where no container was ever created.
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            ' This sits in Finally so the base form still releases its handle and controls even if
            ' disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' The id is passed unchanged to StringTable.GetMessageText, and its text comes back typed as
    ''' Object so callers can use late binding.
    ''' </summary>
    Friend Shared Function ResolveIndexedObject(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Both operands and the textCompare flag go to RosterHelpers untouched, so the sign and
    ''' meaning of the result are whatever that helper returns.
    ''' </summary>
    Friend Shared Function CompareStrings(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    ''' <summary>
    ''' This and the column and cell helpers below forward to the matching AvailabilityForm
    ''' function, with the same arguments in the same order.
    ''' </summary>
    Friend Shared Function FindColumnIndex(ByVal columns As Object, ByVal name As Object) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.FindColumnIndex(columns, name)
    End Function

    Friend Shared Function GetColumnByName(ByVal columns As Object, ByVal name As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.GetColumnByName(columns, name)
    End Function

    Friend Shared Function GetColumnIndex(ByVal column As Object) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.GetColumnIndex(column)
    End Function

    Friend Shared Function GetGridCellValue(ByVal grid As Object, ByVal row As Integer, ByVal columnName As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.GetGridCellValue(grid, row, columnName)
    End Function

    ''' <summary>
    ''' Forwarded to frmNewLookSettingsRoster, so any conversion of non-numeric input happens there,
    ''' not here.
    ''' </summary>
    Friend Shared Function GetNumericValue(ByVal a As Object) As Decimal
        Return Global.WelroDex.frmNewLookSettingsRoster.GetNumericValue(a)
    End Function

    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    Friend Shared Function IsDebuggerAttached() As Boolean
        Return Global.WelroDex.frmNewLookSettingsRoster.IsDebuggerAttached()
    End Function

    ''' <summary>
    ''' Both setters take any Object as the control and leave the casting to AvailabilityForm.
    ''' </summary>
    Friend Shared Sub SetControlEnabled(ByVal control As Object, ByVal enabled As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlEnabled(control, enabled)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    ''' <summary>
    ''' DirectCast throws InvalidCastException if target is neither this form nor a derived form. A
    ''' Nothing target casts to Nothing, and reading the control from it then throws
    ''' NullReferenceException. The same applies to every form accessor below.
    ''' </summary>
    Friend Shared Function GetCboShowOnCal(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).cboShowOnCal
    End Function

    Friend Shared Function GetChkUseDeptEmails(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).chkUseDeptEmails
    End Function

    Friend Shared Function GetChkUseDeptLimits(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).chkUseDeptLimits
    End Function

    Friend Shared Function GetCkHideUnhideNtBookable(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).ckHideUnhideNtBookable
    End Function

    Friend Shared Function GetCmbPayGroup(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).cmbPayGroup
    End Function

    Friend Shared Function GetCmbWeekendActions(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).cmbWeekendActions
    End Function

    Friend Shared Function GetGrdCapExclusions(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).grdCapExclusions
    End Function

    ''' <summary>
    ''' Unlike the form accessors, this accepts any FlexGrid, so it works for each grid on the form
    ''' or elsewhere.
    ''' </summary>
    Friend Shared Function GetGridCols(ByVal target As Object) As Object
        Return DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).Cols
    End Function

    Friend Shared Function GetTxtLeaveEmail(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).txtLeaveEmail
    End Function

    Friend Shared Function GetUpdMaxPerDay(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).updMaxPerDay
    End Function

    ''' <summary>
    ''' The target must be a clAccess object here, not this form.
    ''' </summary>
    Friend Shared Function GetUserName(ByVal target As Object) As Object
        Return DirectCast(target, clAccess).UserName
    End Function

    Friend Shared Function ToUpperText(ByVal text As Object) As Object
        Return Global.WelroDex.Xero.modXero.ToUpperText(text)
    End Function

    Friend Shared Function GetCurrentDateTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Function GetSiteCodeForSportal() As String
        Return Global.WelroDex.modSportal.SiteCodeForSportal()
    End Function

    ''' <summary>
    ''' CStr converts name before the lookup, so a number or other value is searched by its string
    ''' form. IndexOf's result is returned unchanged.
    ''' </summary>
    Friend Shared Function FindDepartmentIndex(ByVal departments As Object, ByVal name As Object) As Integer
        Return DirectCast(departments, Global.WelroDex.clGarviDexSettings.clDepartments).IndexOf(CStr(name))
    End Function

    Friend Shared Function FetchApprovalActionsGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).grdApprovalActions
    End Function

    Friend Shared Function FetchDeptEmailsWrapper(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).pnlDeptEmailsWrapper
    End Function

    Friend Shared Function FetchDeptLimitsGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).grdDeptLimits
    End Function

    Friend Shared Function FetchDeptLimitsWrapper(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).pnlDeptLimitsWrapper
    End Function

    Friend Shared Function FetchEmailNotificationsGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).grdEmailNotifications
    End Function

    Friend Shared Function FetchLeaveCodesGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).grdLeaveCodes
    End Function

    Friend Shared Function FetchRestrictCountPanels(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).scRestrictCountPanels
    End Function

    Friend Shared Function FetchSendAdminEmailsCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).uchkSendAdminEmails
    End Function

    ''' <summary>
    ''' Setting value to True collapses Panel1 so Panel2 fills the SplitContainer, and False shows
    ''' both panels again.
    ''' </summary>
    Friend Shared Sub SetPanel1Collapsed(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, SplitContainer).Panel1Collapsed = value
    End Sub

    Friend Shared Function GetGridRowCount(ByVal rows As Object) As Integer
        Return DirectCast(rows, C1.Win.C1FlexGrid.RowCollection).Count
    End Function

    ' The exclusion grid's colours: orange marks clashes and changed rows not yet set, light green
    ' active and new rows.
    Friend Shared Function OrangeHighlight() As Drawing.Color
        Return Drawing.Color.Orange
    End Function

    Friend Shared Function LightGreenHighlight() As Drawing.Color
        Return Drawing.Color.LightGreen
    End Function

    ''' <summary>
    ''' This returns a typed Panel rather than Object, so callers can use Panel members without a
    ''' cast.
    ''' </summary>
    Friend Shared Function FetchControlPanel(ByVal target As Object) As Panel
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).pnlDeptLimitsControlPanel
    End Function

    ''' <summary>
    ''' Returns the calendar checkbox as its own control type, unlike the combo accessor
    ''' GetCboShowOnCal, which returns Object.
    ''' </summary>
    Friend Shared Function FetchShowOnCalendarCheck(ByVal target As Object) As uctGroupCheck
        Return DirectCast(target, frmSportalLeaveRequestRestrictions).chkShowOnCal
    End Function

    ''' <summary>
    ''' Col is the index of the grid's current column, the one the cursor is in, not the column
    ''' under the mouse.
    ''' </summary>
    Friend Shared Function GetGridCurrentColumn(ByVal grid As Object) As Integer
        Return DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase).Col
    End Function

    ''' <summary>
    ''' Editing starts on the grid's current cell, so callers should move to the target row and
    ''' column before calling this.
    ''' </summary>
    Friend Shared Sub StartGridEditing(ByVal grid As Object)
        DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase).StartEditing()
    End Sub

    ''' <summary>
    ''' The index is used directly on the RowCollection, so a caller that loops should stay below
    ''' GetGridRowCount.
    ''' </summary>
    Friend Shared Function GetGridRow(ByVal rows As Object, ByVal index As Integer) As Object
        Return DirectCast(rows, C1.Win.C1FlexGrid.RowCollection)(index)
    End Function

    ''' <summary>
    ''' RowCol is the shared base of FlexGrid rows and columns, so this can hide a column as well as
    ''' a row. A hidden row stays in the collection and keeps its index.
    ''' </summary>
    Friend Shared Sub SetCellVisible(ByVal row As Object, ByVal visible As Boolean)
        DirectCast(row, C1.Win.C1FlexGrid.RowCol).Visible = visible
    End Sub
End Class
End Namespace
