' Partial Windows Forms class that pairs the designer-style Dispose with a set of shared Friend
' helpers taking loosely typed Object arguments. Each helper either forwards to a shared member of
' another module or casts its argument to a concrete type to read or set one member. The helpers
' keep no state and can be called in any order. A wrong argument type makes DirectCast throw
' InvalidCastException, and Option Strict Off lets callers pass Object values without explicit
' conversions.
Option Strict Off

Imports ObsaTo.Core
Imports ObsaTo.Common
Imports ObsaTo.Clock
Imports ObsaTo.Misc
Imports ObsaTo.Logging

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookClockListForRoster
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even when disposing the component container
        ' throws.
        Try
            ' Owned components are released only on an explicit Dispose, not when disposing is
            ' False as on the finalizer path.
            If disposing Then
                ' The container may never have been created, so the check avoids a
                ' NullReferenceException.
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region "Member Vars"

    Private _displayFont As Font

#End Region

    Friend Shared Function GetObjectById(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function ConvertStaffForPrinting(ByVal staffList As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.ConvertStaffForPrinting(staffList)
    End Function

    Friend Shared Function IsEntryTerminated(ByVal entry As Object) As Boolean
        Return Global.RosterPrinting2.RosterPrintHelper.IsEntryTerminated(entry)
    End Function

    Friend Shared Sub SetComboCheckBoxes(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.frmLorvoNoConfig.SetComboCheckBoxes(target, value)
    End Sub

    Friend Shared Function GetClockedOutListView(ByVal target As Object) As Object
        ' The target must be this form type, while SetListFontPaddingPoints expects a NewListView
        ' instead; a Nothing target throws NullReferenceException on the field access.
        Return DirectCast(target, frmNewLookClockListForRoster).nlvClockedOut
    End Function

    Friend Shared Function GetHeaderPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookClockListForRoster).nlpHeader
    End Function

    Friend Shared Sub SetListFontPaddingPoints(ByVal target As Object, ByVal value As Single)
        DirectCast(target, NewListView).FontPaddingPoints = value
    End Sub

    Friend Shared Function GetZoomButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookClockListForRoster).nlBtnZoom
    End Function

    Friend Shared Function GetRebrandBackColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_BG
    End Function

    Friend Shared Function GetRebrandForeColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_FG
    End Function

    Friend Shared Function GetRebrandMagentaColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_MAGENTA
    End Function

    Friend Shared Function GetEntryCount(ByVal list As Object) As Integer
        ' The list must implement the non-generic ICollection, which List(Of T) does, so a list of
        ' three entries returns 3.
        Return DirectCast(list, ICollection).Count
    End Function

    Friend Shared Function IsRebrandDarkModeEnabled() As Boolean
        Return Global.WelroDex._comodMain.UseRebrandDarkMode()
    End Function

    Friend Shared Function IsDepartmentRestricted(ByVal access As Object) As Boolean
        Return DirectCast(access, clAccess).RestrictDepartments
    End Function

    Friend Shared Function MeasureTextWidth(ByVal utils As Object, ByVal parent As Object, ByVal text As Object) As Size
        Return DirectCast(utils, Utils).Textwidth(DirectCast(parent, Control), CStr(text))
    End Function

    Friend Shared Sub NewListViewGroupSort(ByVal names As Object)
        ' Sorts the caller's list in place with the default culture-aware string comparison, so
        ' {"b", "a"} becomes {"a", "b"}.
        DirectCast(names, List(Of String)).Sort()
    End Sub

    Friend Shared Sub NewComboBoxItemToggleQuick(ByVal target As Object, ByVal text As Object, ByVal isChecked As Boolean)
        DirectCast(target, NewCombo).AddItem(CStr(text), isChecked)
    End Sub

    Friend Shared Sub SaveFormLocationOptions(ByVal form As Object)
        Global.WelroDex.frmNewLookMain.SaveLocalOptions(form)
    End Sub
End Class
End Namespace
