' Switches the form's main view when a navigation button is chosen, and fills the cboOptions combo
' with sales-related entries. FindMatchingButton marks the button selected, resets the alert and
' display state, maps the button's Name to a view mode, then clears and reloads the main panel
' behind a waiting overlay. PopulateSalesOptions picks entry texts from resource indexes, varied
' by its two flags and by site settings and user permission.
Imports System.IO.Compression
Imports System.IO.MemoryStream
Imports Renci.SshNet
Imports System.XML
Imports CC = WelroDex.CommonConstants
Imports S = My.Resources.Resources
Imports System.ServiceModel
Imports DateTimeExtensions
Imports C = WelroDex.Constants
Imports LochSharedXProps.AwardXProps
Imports Modes = LochSharedXProps.RoundingXProps.Modes
Imports Rounding = LochSharedXProps.RoundingXProps
Imports LibGlobals
Imports WCRCommon

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    'is used to set a button as the selected button
    Private Sub FindMatchingButton(ByVal snd As NewLineButton, ByRef btn As NewLineButton)
        Dim selBtn As NewLineButton

        ' When the new look is off, nothing changes and btn keeps its old value.
        If IsNewLookEnabled() = False Then
            Exit Sub
        End If

        ' The overlay is disposed at End Using, even if the view load throws.
        Using waitOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            selBtn = snd
            SetSelected(selBtn)
            _alertLoadState = AlertLoadState.NotLoaded
            _currentState = DisplayState.None

            ' Buttons are matched by Name; if none matches, _viewMode keeps its previous value,
            ' yet the panel is still cleared and reloaded.
            Select Case selBtn.Name
                Case GetDashboardButton(Me).Name
                    _viewMode = ViewMode.Dashboard
                Case GetPayrollButton2(Me).Name
                    _viewMode = ViewMode.Payroll
                Case Me.nlbRosters.Name 'Roster
                    _viewMode = ViewMode.Rosters
                Case GetTimesheetsButton(Me).Name
                    _viewMode = ViewMode.Timesheets
                Case GetStaffButton(Me).Name
                    _viewMode = ViewMode.Staff
                Case GetReportsButton(Me).Name 'reports
                    _viewMode = ViewMode.Reports
                Case Me.nlbClockTimes.Name
                    _viewMode = ViewMode.ClockTimes
            End Select

            ClearControls(GetMainPanel(Me).Controls)
            LoadMainView(DateTime.MinValue, DateTime.MinValue)
        End Using

        ' btn is set only after the reload finishes.
        btn = snd
    End Sub

    Private Sub PopulateSalesOptions(ByVal useCalcs As Boolean, ByVal IncludeHeaderInReportPDF As Boolean)
        Dim pwAllowed As Boolean
        Dim s As String

        ' The first entry's text is overridden in turn, so IncludeHeaderInReportPDF wins when both
        ' flags are True.
        s = CStr(GetResourceByIndex(880472))

        If useCalcs = True Then
            s = CStr(GetResourceByIndex(880488))
        End If

        If IncludeHeaderInReportPDF = True Then
            s = CStr(GetResourceByIndex(880508))
        End If

        cboOptions.Items.Add(s)
        cboOptions.Items.Add(StringTable.StringTable.GetMessageText(880528))

        If useCalcs = False Then
            cboOptions.Items.Add(GetResourceByIndex(880544))
        End If

        ' The permission is checked only if ShowSales is on, or if cost centres are used with
        ' ForceSalesByCostCentre on.
        pwAllowed = False

        If _comodFiles.SiteSettings.ShowSales = True Then
            pwAllowed = _comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE)
        ElseIf _comodFiles.GarviDex.UseCostCentres = True Then
            If _comodFiles.GarviDex.ForceSalesByCostCentre = True Then
                pwAllowed = _comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE)
            End If
        End If

        If pwAllowed = True Then
            cboOptions.Items.Add(GetResourceByIndex(880556))
        End If

        cboOptions.Items.Add(GetResourceByIndex(880570))

        ' Items are only added, never cleared. The final entry appears only when both flags are
        ' False.
        If useCalcs = True Then
            Exit Sub
        End If

        If IncludeHeaderInReportPDF = False Then
            cboOptions.Items.Add(GetResourceByIndex(880584))
        End If

    End Sub

End Class
End Namespace
