' Provides a timesheet settings form with shared helpers that let callers holding only an Object
' reach its controls, look up message text, and forward visibility and save requests to other
' modules. Each Get accessor casts its argument to this form and returns one control as Object, so
' callers use the result through late binding, which Option Strict Off permits. Disposal releases
' the component container before the base form.
Option Strict Off
Option Explicit On

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmNewLookSettingsTimesheets
    Inherits System.Windows.Forms.Form
    Dim LoadedUserSettings As ObsaTo.Core.UserSettings
    Dim PendingUserSettings As ObsaTo.Core.UserSettings

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is still disposed even if disposing the
        ' container throws.
        Try
            If disposing Then
                ' The container can be Nothing, so it is checked before it is disposed.
                If Not _components Is Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend Shared Function GetLookupValue(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    Friend Shared Function GetNbtFile(ByVal target As Object) As Object
        ' DirectCast throws InvalidCastException if target is another type, and a Nothing target
        ' fails with NullReferenceException when the member is read.
        Return DirectCast(target, frmNewLookSettingsTimesheets).nbtFile
    End Function

    Friend Shared Function GetNckListPaidTimes(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsTimesheets).nckListPaidTimes
    End Function

    Friend Shared Function GetNckShowDollarFigures(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsTimesheets).nckShowDollarFigures
    End Function

    Friend Shared Function GetNlbFile(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsTimesheets).nlbFile
    End Function

    Friend Shared Function GetNraDB(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsTimesheets).nraDB
    End Function

    Friend Shared Function GetNraEmail(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsTimesheets).nraEmail
    End Function

    Friend Shared Function GetNraFile(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsTimesheets).nraFile
    End Function

    Friend Shared Function GetNraHeadOffice(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookSettingsTimesheets).nraHeadOffice
    End Function

    Friend Shared Sub SetGroupOptionText(ByVal target As Object, ByVal value As Object)
        ' A Nothing value sets Text to Nothing, and a non-String value throws instead of being
        ' converted.
        DirectCast(target, uctGroupOption).Text = DirectCast(value, String)
    End Sub

    Friend Shared Sub SaveLocalOptions(ByVal form As Object)
        Global.WelroDex.frmNewLookMain.SaveLocalOptions(form)
    End Sub

    Friend Shared Function GetFormBackColour() As Color
        ' Fixed colours, the same on every call.
        Return Color.White
    End Function

    Friend Shared Function GetHighlightColour() As Color
        Return Color.DarkGray
    End Function
End Class
End Namespace
