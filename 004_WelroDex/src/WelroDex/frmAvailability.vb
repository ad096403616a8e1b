' Declares the designer half of a Windows Forms dialog that implements the availability dialog's
' ILeaveView, with tabs for availability and requests, a confirm button, grid printing and
' select-all and entry-order checkboxes. It keeps the current staff member, a calendar form,
' marked dates and two availability lists. Shared helpers pass calls through to the string table,
' current time, Sportal site code and staff lookup.
Option Explicit On
Option Strict On

Imports ObsaTo.Core

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAvailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.ILeaveView

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents butconfirm As System.Windows.Forms.Button
    Friend WithEvents tc As System.Windows.Forms.TabControl
    Friend WithEvents _tpavail As System.Windows.Forms.TabPage
    Friend WithEvents tprequests As System.Windows.Forms.TabPage
    Friend WithEvents chkselall As System.Windows.Forms.CheckBox
    Friend WithEvents btnprintgrid As System.Windows.Forms.Button
    ' The requests grid filters on this text; the form lays out no search box, so it stays empty.
    Friend WithEvents txtExecSearch As New System.Windows.Forms.TextBox
    Friend WithEvents tt As System.Windows.Forms.ToolTip
    Friend WithEvents chkEntryOrder As System.Windows.Forms.CheckBox
    Friend WithEvents colWhenAdded As System.Windows.Forms.ColumnHeader

    Private _currentStaff As clStaff
    Private _calendarForm As frmAvailabilityCalendar

    ''' <summary>
    ''' Marked dates are held as strings, not Date values, so comparisons against them are textual.
    ''' </summary>
    Private mMarkedDates As List(Of String)

    'new for the core classes
    Private _availabilities As AvailabilityList
    Private _availabilityData As AvailabilityList

    Private Shared _defaultInstance As frmAvailability

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, so managed components
            ' must not be touched then.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base form is always disposed, even if disposing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend Shared Function LookupResource(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function FormatTimeText(ByVal time As Object) As Object
        ' DirectCast throws InvalidCastException for anything other than a clTime, and a Nothing
        ' argument fails with NullReferenceException on ToString.
        Return DirectCast(time, Global.WelroDex.clTime).ToString()
    End Function

    Friend Shared Function GetCurrentDateTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Function GetSportalSiteCode() As String
        Return Global.WelroDex.modSportal.SiteCodeForSportal()
    End Function

    Friend Shared Function IndexOfStaff(ByVal staff As Object, ByVal staffCode As Object, ByVal includeTerminated As Boolean) As Integer
        ' staffCode is converted with CStr before the lookup, and includeTerminated is passed
        ' through unchanged, so whether terminated staff are searched is left to the caller.
        Return DirectCast(staff, Global.WelroDex.clStaff).IndexOf(CStr(staffCode), includeTerminated)
    End Function
End Class
End Namespace
