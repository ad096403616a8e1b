' Shared helpers take an untyped Object, cast it with DirectCast to one concrete form, control or
' staff type, and forward a single call, so callers holding only Object references can reach those
' members. A wrong argument type raises InvalidCastException, and Nothing fails at the forwarded
' call.
Imports My.Resources
Imports WelroDex._modFocus
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports System.IO.Compression
Imports System.Timers
Imports System.Web.Script.Serialization

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm, frmNewLookTimesheet_API.INewLookTimesheet

    Friend Shared Sub SetTextBoxBackColor(a As Object, value As System.Drawing.Color)
        DirectCast(a, NewTextBox).BackColor = value
    End Sub

    Friend Shared Sub RefreshControl2(a As Object)
        DirectCast(a, ClientControls.ButtonListPanel).Refresh()
    End Sub

    Friend Shared Function IsStaffTerminatedBefore(a As Object, BeforeDate As Date) As Boolean
        Return StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WasTerminatedBefore(DirectCast(a, ObsaTo.Core.StaffListItem), BeforeDate)
    End Function

    Friend Shared Sub InvalidateControl(a As Object)
        DirectCast(a, System.Windows.Forms.Control).Invalidate()
    End Sub

    Friend Shared Sub RedoEndOfDay(a As Object)
        DirectCast(a, frmEndOfDay_API).Redo()
    End Sub

    Friend Shared Sub UndoEndOfDay(a As Object)
        DirectCast(a, frmEndOfDay_API).Undo()
    End Sub

    ''' <summary>
    ''' Both Object arguments are cast, so b must be a StaffList as well as a being the log book
    ''' form.
    ''' </summary>
    Friend Shared Sub LoadTravelLogBook(a As Object, StartDate As Date, EndDate As Date, b As Object)
        DirectCast(a, frmNewLookEditTravelLogBook).LoadLogBook(StartDate, EndDate, DirectCast(b, ObsaTo.Core.StaffList))
    End Sub

    Friend Shared Function IsPayrollMode() As Boolean
        Return _comodMain.IsPayroll()
    End Function

    ''' <summary>
    ''' String.CompareTo compares by the current culture and returns negative, zero or positive; a
    ''' Nothing b returns 1.
    ''' </summary>
    Friend Shared Function CompareStrings(a As Object, b As Object) As Integer
        Return DirectCast(a, String).CompareTo(DirectCast(b, String))
    End Function

#Region "Delegate"

    ''' <summary>
    ''' Form members such as Close, Parent, Dock and Visible sit beside the timesheet operations.
    ''' </summary>
    Public Interface INewLookTimesheet
        Event NeedsClose()

        Sub Close()

        Property TopLevel As Boolean
        Property Parent As Control
        Function OpenTimesheet(StartDate As Date, EndDate As Date) As Boolean
        Property Dock As DockStyle
        Property Visible As Boolean
        Function SwitchDepartments(Departments As List(Of String)) As Boolean
        Function ChangedForNewLook() As Boolean
        Function SaveTimesheetDay() As Boolean
        Sub UpdateBrandTheme()
    End Interface

#End Region

End Class
End Namespace
