' Holds the working state of a bulk staff import and a set of shared helpers that other code calls
' with untyped arguments. Most helpers either forward to a shared routine in another module or
' cast their Object argument to read one control or property. They use DirectCast, so an argument
' of the wrong type throws InvalidCastException instead of yielding Nothing.
Imports ObsaTo.Core

Namespace WelroDex
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmBulkImport_API
    Inherits System.Windows.Forms.Form

    Private _components As System.ComponentModel.IContainer

    Public mAllowances As List(Of String)
    Public mAltRates As List(Of String)
    ''' <summary>
    ''' Two levels of string keys lead to a StaffListItem. SortedList keeps both levels in key
    ''' order, and adding a key that already exists with Add throws.
    ''' </summary>
    Private _importedStaff As SortedList(Of String, SortedList(Of String, StaffListItem))
    Private _importAudit As clsBulkStaffFileImportAudit
    Private _mappings As Mappings
    Private _altMappings As Mappings
    ''' <summary>
    ''' Reading a heading that is absent through the indexer throws KeyNotFoundException, so check
    ''' with ContainsKey first.
    ''' </summary>
    Public ColumnHeadingIndexes As SortedList(Of String, Integer)
    Public mAltRatesInFile As SortedList(Of String, List(Of String))
    Protected PayrollFormat As modEnums.enmPayrollFormat

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if disposing the components
        ' throws.
        Try
            If disposing Then
                ' The container is only created when the form has designer components, so it may
                ' be Nothing here.
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend Shared Function LookupByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function FindStaffIndex(ByVal staffList As Object, ByVal staffName As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.FindStaffIndex(staffList, staffName, IncludeTerminated)
    End Function

    Friend Shared Function GetCurrentTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Function IsActionAllowed(ByVal access As Object, ByVal Action As enumUserPerm) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, Action)
    End Function

    Friend Shared Sub ProcessPendingEvents()
        Global.Availability.Dialogs.AvailabilityForm.ProcessPendingEvents()
    End Sub

    Friend Shared Function GetEmployeesProgressBar(ByVal target As Object) As Object
        ' A Nothing target passes the cast, but then reading the progress bar throws
        ' NullReferenceException.
        Return DirectCast(target, frmBulkImport_API).pbEmployees
    End Function

    Friend Shared Function GetSiteCountLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmBulkImport_API).lblSiteCount
    End Function

    Friend Shared Function GetSitesLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmBulkImport_API).lblSites
    End Function

    Friend Shared Function GetStaffCode(ByVal target As Object) As Object
        ' Unlike the label and progress-bar getters, this one casts to a StaffListItem rather than
        ' to this form.
        Return DirectCast(target, StaffListItem).OldStaffCode
    End Function

    Friend Shared Function GetStaffCountLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmBulkImport_API).lblStaffCount
    End Function

    Friend Shared Function GetStaffLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmBulkImport_API).lblStaff
    End Function

    Friend Shared Function GetStoresProgressBar(ByVal target As Object) As Object
        Return DirectCast(target, frmBulkImport_API).pbStores
    End Function

    Friend Shared Function FindSiteIndex(ByVal sites As Object, ByVal siteName As Object) As Integer
        ' The site name is converted with CStr before the lookup, so any value that CStr accepts
        ' can be passed.
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function

    Friend Shared Function IsSystemEngineerUser(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    Friend Shared Function ShowDialogForOwner(ByVal form As Object, ByVal owner As Object) As DialogResult
        ' Casting the owner to IWin32Window makes the dialog modal to that window and centred on
        ' it when its start position is CenterParent.
        Return DirectCast(form, Form).ShowDialog(DirectCast(owner, IWin32Window))
    End Function

    Friend Shared Function GetGroupForDate(ByVal groups As Object, ByVal periodStartDate As Date) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetGroupsAt(groups, periodStartDate)
    End Function
End Class
End Namespace
