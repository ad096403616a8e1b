' Holds the state fields of a Windows Forms designer form and a set of shared helpers that take
' loosely typed Object arguments. Some helpers pass their arguments straight to a static member of
' another class and return its result. Others cast the argument to one concrete type and read a
' single member. None of the helpers touch the instance fields, so they can be called without a
' form instance.
Imports System.ServiceModel
Imports C1.C1Pdf
Imports C1.Win.C1FlexGrid
Imports WelroDex.ObsaTo
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmJobsByRole
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose still runs if disposing the component
        ' container throws.
        Try
            ' The component container is released only on an explicit Dispose call, where
            ' disposing is True. On the finalizer path it is left alone.
            If disposing Then
                If Not (Me._components Is Nothing) Then
                    Me._components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents chkShowStaffNames As System.Windows.Forms.CheckBox
    Friend WithEvents chkswaproleanddept As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowTimeSheetCols As System.Windows.Forms.CheckBox

    Dim _exportGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Dim dirty As Boolean
    ''' <summary>
    ''' Each string key maps to its own list of clSubmitted items, and SortedList keeps the keys in
    ''' sorted order.
    ''' </summary>
    Dim SubmittedBySite As SortedList(Of String, List(Of clSubmitted))
    Dim ColumnNames As List(Of String)

    Dim SiteNames As SortedList(Of String, String)
    ''' <summary>
    ''' This is a two-level lookup: the outer string key selects an inner sorted map of string keys
    ''' to string values.
    ''' </summary>
    Dim _nestedSettings As SortedList(Of String, SortedList(Of String, String))
    Dim _staffByName As SortedList(Of String, clStaff)
    Dim _extendedStaffByName As SortedList(Of String, clStaffExt)
    Dim JobsTable As DataTable
    Dim TableMissing As Boolean

    Dim _allowancesByKey As SortedList(Of String, clSiteSettings.clAllowances)
    Dim departments As SortedList(Of String, clDepartments)
    Dim _globalSettingsByKey As SortedList(Of String, clGlobalSettings)

    ''' <summary>
    ''' Returns whatever GetMessageText gives for the numeric id, typed as Object, so callers must
    ''' convert the result themselves.
    ''' </summary>
    Friend Shared Function LookupItem(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub ClearStringList(ByVal list As Object)
        Global.WelroDex.frmMultiSiteTimeSheets.ClearStringList(list)
    End Sub

    Friend Shared Function ContainsText(ByVal text As Object, ByVal search As Object) As Boolean
        Return Global.WelroDex.clsSiteFiles.ContainsText(text, search)
    End Function

    Friend Shared Function ConvertStaffForPrinting(ByVal staffList As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.ConvertStaffForPrinting(staffList)
    End Function

    Friend Shared Function GetColumnIndex(ByVal column As Object) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.GetColumnIndex(column)
    End Function

    Friend Shared Function GetNow() As Date
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetNow()
    End Function

    Friend Shared Function IsDateValue(ByVal value As Object) As Boolean
        Return Global.WelroDex.clsSiteFiles.IsDateValue(value)
    End Function

    Friend Shared Function IsSiteAvailable(ByVal access As Object, ByVal site As Object) As Boolean
        Return Global.CompilerShims.RosterHelpers.IsSiteAvailable(access, site)
    End Function

    Friend Shared Sub RunStartupTask()
        Global.Availability.Dialogs.AvailabilityForm.RunStartupTask()
    End Sub

    ''' <summary>
    ''' DirectCast needs an actual DateTimePicker: any other type throws InvalidCastException, and
    ''' Nothing fails when Value is read.
    ''' </summary>
    Friend Shared Function GetDatePickerValue(ByVal target As Object) As Date
        Return DirectCast(target, DateTimePicker).Value
    End Function

    Friend Shared Function GetMinute(ByVal target As Object) As Integer
        Return DirectCast(target, clTime).Minute
    End Function

    Friend Shared Function GetMinutesRostered(ByVal target As Object) As Integer
        Return DirectCast(target, clRoster.clRow).TotalMinutesRostered
    End Function

    Friend Shared Function GetRowIndex(ByVal target As Object) As Integer
        Return DirectCast(target, RowCol).Index
    End Function

    Friend Shared Function IsSystemEngineer(ByVal target As Object) As Boolean
        Return DirectCast(target, clAccess).IsSystemEngineer
    End Function

    ''' <summary>
    ''' The String from clTime.ToString comes back typed as Object.
    ''' </summary>
    Friend Shared Function TimeToString(ByVal time As Object) As Object
        Return DirectCast(time, Global.WelroDex.clTime).ToString()
    End Function

    ''' <summary>
    ''' The roster argument must be an ObsaTo.Core.Roster; the cast happens before the converter
    ''' receives it together with startDate.
    ''' </summary>
    Friend Shared Function ConvertRosterForPrinting(ByVal startDate As Date, ByVal roster As Object) As Object
        Return Global.WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(startDate, DirectCast(roster, ObsaTo.Core.Roster))
    End Function

    ''' <summary>
    ''' The departments parameter hides the form's departments field, so the object passed in is
    ''' searched rather than the field. The name is converted with CStr before IndexOf is called.
    ''' </summary>
    Friend Shared Function FindDepartmentIndex(ByVal departments As Object, ByVal name As Object) As Integer
        Return DirectCast(departments, Global.WelroDex.clGarviDexSettings.clDepartments).IndexOf(CStr(name))
    End Function
End Class
End Namespace
