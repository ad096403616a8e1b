' Part of a payroll form that mostly exposes late-bound helpers. Each shared function takes Object
' arguments and does one of two things: it passes them to a helper in another module, or it casts
' them with DirectCast to one concrete type and returns a count, control or property. Callers
' holding untyped values reach typed members through these. A wrong runtime type fails at the cast
' with InvalidCastException. Dispose releases the component container before the base form cleans
' up.
Option Explicit On
Imports VB = Microsoft.VisualBasic

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form's Dispose run even if disposing the container throws, so the
        ' form's own resources are still released.
        Try
            ' Managed components are disposed only on an explicit Dispose, not during
            ' finalization, when they may already have been collected.
            If disposing Then
                ' The container stays Nothing when no components were added, so this check avoids
                ' a NullReferenceException.
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Private _isAdministrator As Boolean
    ''' <summary>
    ''' This is a public field, not a property, so any code holding the form can change it without
    ''' notice.
    ''' </summary>
    Public DisableProcessing As Boolean

    'BEP-183
    Private _centralExportPrefix As String

    ''' <summary>
    ''' The Object return type lets late-bound callers use the text without a cast.
    ''' </summary>
    Friend Shared Function LookupString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function ConvertStaffForPrinting(ByVal staffList As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.ConvertStaffForPrinting(staffList)
    End Function

    Friend Shared Function ConvertToString(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.ConvertToString(a)
    End Function

    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    Friend Shared Function GetDayByDate(ByVal days As Object, ByVal day As Date) As Object
        Return Global.CompilerShims.RosterHelpers.GetDayByDate(days, day)
    End Function

    Friend Shared Function GetTableRows(ByVal table As Object) As Object
        Return Global.WelroDex.clsSiteFiles.GetTableRows(table)
    End Function

    Friend Shared Function GetTimesheetEndDate(ByVal timesheet As Object) As Date
        Return Global.WelroDex.clsSiteFiles.GetTimesheetEndDate(timesheet)
    End Function

    Friend Shared Function GetTimesheetStartDate(ByVal timesheet As Object) As Date
        Return Global.WelroDex.clsSiteFiles.GetTimesheetStartDate(timesheet)
    End Function

    Friend Shared Function IsPayrollMode() As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsPayrollMode()
    End Function

    ''' <summary>
    ''' DirectCast needs the exact list type; any other type throws InvalidCastException. A Nothing
    ''' target passes the cast and then throws NullReferenceException on Count.
    ''' </summary>
    Friend Shared Function GetAdjustmentCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of ObsaTo.Core.Timesheet.Adjustment)).Count
    End Function

    ''' <summary>
    ''' This returns the form's own control, so changes the caller makes appear on the form.
    ''' </summary>
    Friend Shared Function GetBtnExceptions(ByVal target As Object) As Object
        Return DirectCast(target, frmPayroll_API).btnExceptions
    End Function

    Friend Shared Function GetBtnReallocate(ByVal target As Object) As Object
        Return DirectCast(target, frmPayroll_API).btnReallocate
    End Function

    Friend Shared Function GetLblProcess(ByVal target As Object) As Object
        Return DirectCast(target, frmPayroll_API).lblProcess
    End Function

    Friend Shared Function GetListItemBackColor(ByVal target As Object) As Color
        Return DirectCast(target, ListViewItem).BackColor
    End Function

    Friend Shared Function GetRuleCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of ObsaTo.Core.Rule)).Count
    End Function

    Friend Shared Function GetColumnCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of ObsaTo.Core.PayGroup.Column)).Count
    End Function

    Friend Shared Function GetSplitCount(ByVal target As Object) As Integer
        Return DirectCast(target, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Timesheet.Split)).Count
    End Function

    Friend Shared Function GetCurrentDateTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Function CompareStringValues(ByVal left As Object, ByVal right As Object, Optional ByVal textCompare As Boolean = False) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    Friend Shared Sub SetDataRowValue(ByVal row As Object, ByVal columnName As Object, ByVal value As Object)
        ' CStr turns a non-string columnName into its text. A name that is not a column of the
        ' row's table makes DataRow throw ArgumentException.
        DirectCast(row, DataRow)(CStr(columnName)) = value
    End Sub

    Friend Shared Function AddDataRow(ByVal rows As Object, ByVal values As Object) As Object
        ' values must really be an Object() array. The row is appended to the table and returned.
        ' For example, two values for a three-column table fill the first two columns, and the
        ' third gets its default.
        Return DirectCast(rows, DataRowCollection).Add(DirectCast(values, Object()))
    End Function

    Friend Shared Function ConcatenateStrings(ByVal values As Object) As Object
        Return Global.WelroDex.frmSMSSend.ConcatStringArray(values)
    End Function

    ' The exporter of the payroll format (its database object), as the staff edit form opens it.
    Friend Shared Function ShowPayrollFormatDialog(ByVal form As Form, ByVal payrollFormat As modEnums.enmPayrollFormat) As PayrollExporter.IAppInfo
        ' Unlike the Object results above, this result is typed as the exporter's IAppInfo
        ' interface.
        Return PayrollExporter.CreateDB(form, payrollFormat)
    End Function
End Class
End Namespace
