' Designer half of a popup form: a title bar, an OK button in a bottom panel, and several flex
' grids held in split containers and labelled panels. Alongside the controls it keeps per-popup
' state (a title, a date, two roster-strip objects, clock marks, groups and a staff list) plus one
' shared instance reference. Shared Friend helpers take an Object target and either pass it to
' static setters on other forms or cast it to a control type and set a property directly.
Imports WelroDex.RosterStripAPIv2_0
Imports System.Drawing.Drawing2D


Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTSShiftPopup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base disposal run even if releasing the component container
        ' throws.
        Try
            ' Components are released only on explicit disposal, and the Nothing check covers a
            ' form that never created its container.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnOk As WelroDex.NewButton
    Friend WithEvents SPC1 As System.Windows.Forms.SplitContainer
    Friend WithEvents grdPaid As WelroDex.NewFlexGrid
    Friend WithEvents pnlPaid As System.Windows.Forms.Panel
    Friend WithEvents lblPnlName As WelroDex.NewLabel
    Friend WithEvents SPC2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents grdClock As WelroDex.NewFlexGrid
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents spcMain As System.Windows.Forms.SplitContainer
    Friend WithEvents grdRoster As WelroDex.NewFlexGrid
    Friend WithEvents scClockAndTravel As System.Windows.Forms.SplitContainer
    Friend WithEvents grdLogBook As WelroDex.NewFlexGrid
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel3 As WelroDex.NewLabel

    Private _popupTitle As String
    Private _forDate As DateTime
    ''' <summary>
    ''' Roster splits and paid splits are two separate objects of the same roster-strip type.
    ''' </summary>
    Private _rosterSplits As RosterStripAPIv2_0
    Private _paidSplits As RosterStripAPIv2_0
    ''' <summary>
    ''' The array stays Nothing until something assigns it, so readers must check for that before
    ''' indexing.
    ''' </summary>
    Private _clockEntries() As RosterStripAPIv2_0.ClockMark

    Private _groups As clGroups
    Private _staffList As ObsaTo.Core.StaffList
    Private FicDefQCLCustomer As String

    ''' <summary>
    ''' Shared, so every instance of this form sees the same single reference.
    ''' </summary>
    Private Shared ActiveInstance As frmTSShiftPopup

    ''' <summary>
    ''' The id is passed through unchanged, and the Object result leaves callers working with a
    ''' late-bound value.
    ''' </summary>
    Friend Shared Function GetLocalizedString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Like the wrappers below it, this adds no logic and only forwards the target and value to
    ''' another form's shared helper.
    ''' </summary>
    Friend Shared Sub SetButtonHighlight(ByVal a As Object, ByVal value As Boolean)
        Global.WelroDex.frmNewLookSettingsLeave.SetButtonHighlight(a, value)
    End Sub

    Friend Shared Sub SetButtonInvertBorder(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetButtonInvertBorder(target, value)
    End Sub

    Friend Shared Sub SetButtonStyle(ByVal target As Object, ByVal value As NewButton.NewButtonStyle)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetButtonStyle(target, value)
    End Sub

    Friend Shared Sub SetTitleBarControlBoxImageColor(ByVal target As Object, ByVal value As Color)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarControlBoxImageColor(target, value)
    End Sub

    Friend Shared Sub SetTitleBarHighlightColor(ByVal target As Object, ByVal value As Color)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarHighlightColor(target, value)
    End Sub

    Friend Shared Sub SetTitleBarIcon(ByVal target As Object, ByVal value As Object)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarIcon(target, value)
    End Sub

    Friend Shared Sub SetTitleBarIconVisible(ByVal target As Object, ByVal value As NewTitleBar.ICON_VISIBLE)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarIconVisible(target, value)
    End Sub

    Friend Shared Sub SetTitleBarText(ByVal target As Object, ByVal value As Object)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarText(target, value)
    End Sub

    ''' <summary>
    ''' DirectCast throws InvalidCastException unless the target is a StaffListItem, and a Nothing
    ''' target fails when the property is read.
    ''' </summary>
    Friend Shared Function GetStaffCode(ByVal target As Object) As Object
        Return DirectCast(target, ObsaTo.Core.StaffListItem).OldStaffCode
    End Function

    Friend Shared Sub SetTitleBarButtonHoverBackground(ByVal target As Object, ByVal value As Color)
        ' Unlike the forwarding wrappers, this and the next helper cast and set the title bar
        ' property themselves.
        DirectCast(target, NewTitleBar).ButtonHoverBackground = value
    End Sub

    Friend Shared Sub SetTitleBarHighlightOnClick(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, NewTitleBar).HighlightOnClick = value
    End Sub

    ' Layout is held while the form loads its data and collapses its panels, then laid out
    ' (performLayout is the flag passed in).
    Friend Shared Sub SuspendControlLayout(ByVal target As Object)
        ' WinForms counts nested suspensions, so each call here needs a matching
        ' ResumeControlLayout before layout runs again.
        DirectCast(target, Control).SuspendLayout()
    End Sub

    Friend Shared Sub ResumeControlLayout(ByVal target As Object, ByVal performLayout As Boolean)
        ' Passing True lays out pending changes at once, while False only lifts the suspension.
        DirectCast(target, Control).ResumeLayout(performLayout)
    End Sub
End Class
End Namespace
