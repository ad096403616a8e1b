' Prepares a full-screen form that lists distinct employee names and site settings, and controls
' when refresh work runs. InitializeRoster fills the name combo and loads site settings, OnShown
' passes the first unsubmitted timesheet date to ProcessShown, and the Block/Unblock pair toggles
' the shared _isNavigating flag.
Imports C1.Win.C1Schedule
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports C1.Win.C1Command
Imports System.Xml.XPath
Imports C1.C1Pdf

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits Form

#Region "*** Variables ***"
#End Region

#Region "*** Methods ***"
    Private Sub InitializeRoster()
        Me.SetBounds(0, 0, Screen.FromControl(Me).WorkingArea.Width, Screen.FromControl(Me).WorkingArea.Height)

        AddHandler ComboBox1.DropDown, AddressOf AdjustDropDownWidth
        ComboBox1.Visible = False
        ComboBox1.Items.Clear()

        For i As Integer = 0 To _employeeNames.Count - 1
            ' Duplicates are skipped, so the item count is the number of distinct names; for
            ' example, names A, A, B give two items, and the combo is shown.
            If Not ComboBox1.Items.Contains(_employeeNames(i)) Then
                ComboBox1.Items.Add(_employeeNames(i))
            End If
        Next

        If ComboBox1.Items.Count > 1 Then
            Label1.Visible = True
            ComboBox1.Visible = True
            ' The handler is detached so that setting the default selection does not run
            ' OnComboSelectionChanged.
            RemoveHandler ComboBox1.SelectedIndexChanged, AddressOf OnComboSelectionChanged
            ComboBox1.SelectedItem = App.RosterHelpers.DefaultSiteName
            AddHandler ComboBox1.SelectedIndexChanged, AddressOf OnComboSelectionChanged
        End If

        ' Site settings are read first so the checkbox below takes the freshly loaded value.
        _comodSerialise.ReadSiteSettings(Nothing, False, True, True)
        chkOnlyShowWorkedHours.Checked = _comodFiles.SiteSettings.OnlyShowWorkedHours
    End Sub

    Private Sub OnShown(ByVal sender As Object, ByVal e As System.EventArgs)
        If DesignMode Then Exit Sub    ' Bypass this logic if in design-mode.

        ' Shown processing is skipped while a capture is in progress.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            ProcessShown(_firstRun, True, CDate(ClockOn.Rules.ClockOnHelpers.GetFirstUnsubmittedTimesheetDate(Me, True)), _secondaryTimesheet, mTimesheetAPIv2_0, _previousDay, _endDay, False)
        End If
    End Sub

    Public Sub BlockCallsToRefreshMe()
        _isNavigating = True
    End Sub

    Public Sub UnblockCallsToRefreshMe(ByVal AndThenCallRefreshMe As Boolean, _
                                       ByVal DoFillCostSubmitted As Boolean)

        _isNavigating = False    ' Unblock all calls to RefreshMe.
        If AndThenCallRefreshMe Then RefreshMe(DoFillCostSubmitted)
    End Sub
#End Region
End Class
End Namespace
