' Applies the rebrand colour scheme to the main form and to the views it holds, and arranges its
' top row of navigation buttons. The constructor styles the site and options combos and sets the
' dark-mode and AAA-mode check boxes from the stored settings. It then calls UpdateBrandTheme.
' UpdateBrandTheme colours the form's own controls, passes each navigation button through
' StyleButton, and forwards the theme to each child view or form that currently exists.
' LinkbuttonsToEnum fills _controlsList, and LayOutButtons reads that list to place the visible
' buttons left to right, so LinkbuttonsToEnum must run first.
Imports System.ComponentModel
Imports WelroDex.NewLook
Imports WelroDex.NewLook.Colours
Imports Ixridex_Media.fMsgBox
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Drawing.Imaging
Imports Ixridex.Object.SyncLog
Imports WelroDex.NewLook.NewLookButtons

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    Private _sites As New List(Of frmSelectSite.clSite)
    Private _initialLoadState As Integer = 1
    Private BudgetControl As New uctNewLookBudget
    Private _chartModel As New RosterViews.uctPaysNewLook
    Private SalesControl As New uctNewLookSales
    Private _viewMode As ViewMode = ViewMode.Rosters
    Private _alertLoadState As AlertLoadState = AlertLoadState.NotLoaded
    Private _currentState As DisplayState = DisplayState.Normal
    Private _departmentMode As DeptMode = DeptMode.None


    Private _alerts As New List(Of modAlert.clsAlertDetail)

    Private WithEvents mnuSettings As New NewContextMenu
    Private WithEvents mnuHelp As New NewContextMenu


    Private _loggedInUser As String = ""
    Private _retryCount As Integer = 0
    Private _pageNumber As Integer = 0
    Private CurrentRoster As New clRoster
    Private _rosterV1 As New SolriNia.Core.Roster
    Private _rosterV2 As New ObsaTo.Core.Roster

    Private _isInitialised As Boolean = False
    Private _addAllDepartments As Boolean = False
    ''' <summary>
    ''' Holds the navigation buttons in the left-to-right order that LayOutButtons places them in.
    ''' Only LinkbuttonsToEnum fills it.
    ''' </summary>
    Private _controlsList As New List(Of Control)
    Private _isDirty As Boolean = False



    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        GetSiteCombo(Me).ForceRounded = True
        SetComboInvertBorder(GetSiteCombo(Me), False)
        SetComboForceRounded(GetOptionsCombo(Me), True)
        SetComboInvertBorder(cboOptions, False)
        GetRebrandPicture(Me).Visible = True

        ' _isInitialised is raised only for the two SetChecked calls below and cleared straight
        ' after, before UpdateBrandTheme runs.
        _isInitialised = True
        SetChecked(GetDarkModeCheckBox(Me), IsRebrandDarkModeEnabled())
        SetChecked(GetAaaModeCheckBox(Me), IsRebrandAaaModeEnabled())
        _isInitialised = False

        ' Called at the end of construction so the form starts in the rebrand colours.
        UpdateBrandTheme()
    End Sub

    Public Sub UpdateBrandTheme()

        Me.BackColor = modNewLookColours.REBRAND_BG
        pnlMain.BackColor = modNewLookColours.REBRAND_BG
        CustomTitleBar1.ForeColor = modNewLookColours.REBRAND_FG
        GetTitleBarControl(Me).BackColor = modNewLookColours.REBRAND_BG
        SetControlBoxImageColor(CustomTitleBar1, modNewLookColours.REBRAND_FG)

        SetNotifyForeColour(nfIconMesageCentre, modNewLookColours.REBRAND_FG)
        SetControlBackColour(GetIconMessageCentre(Me), modNewLookColours.REBRAND_BG)
        SetNotifyForeColour(GetCalendarNotify(Me), modNewLookColours.REBRAND_FG)
        GetCalendarNotify(Me).CountBackColour = modNewLookColours.REBRAND_MAGENTA
        SetNotifyForeColour(nnoNotify, modNewLookColours.REBRAND_FG)
        SetCountBackColour(GetNotifyIcon(Me), modNewLookColours.REBRAND_MAGENTA)
        nnoOptions.ForeColor = modNewLookColours.REBRAND_FG
        nnoNotifyAssistance.ForeColor = modNewLookColours.REBRAND_FG
        GetLoggedInAsLabel(Me).ForeColor = modNewLookColours.REBRAND_FG
        SetLinkColour(GetLogoutLink(Me), modNewLookColours.REBRAND_MAGENTA)

        Dim nb As NewLineButton


        ' Each button is copied into nb, styled by reference and written back. StyleButton never
        ' reassigns its parameter, so the write-back stores the same instance.
        nb = nlbDashboard
        StyleButton(nb)
        nlbDashboard = nb

        nb = GetPayrollButton2(Me)
        StyleButton(nb)
        SetPayrollButton(Me, nb)

        nb = nlbReports
        StyleButton(nb)
        nlbReports = nb

        nb = nlbRosters
        StyleButton(nb)
        nlbRosters = nb

        nb = nlbStaff
        StyleButton(nb)
        nlbStaff = nb

        nb = nlbTimesheets
        StyleButton(nb)
        nlbTimesheets = nb

        ' The clock-times button is read and stored back through accessor methods rather than a
        ' field, but it is styled the same way.
        nb = GetClockTimesLine(Me)
        StyleButton(nb)
        SetClockTimesButton(Me, nb)

        GetTitleLabel(Me).ForeColor = modNewLookColours.REBRAND_FG
        SetControlBackColour(GetTitleLabel(Me), modNewLookColours.REBRAND_BG)
        Me.BackColor = modNewLookColours.REBRAND_BG

        ' Each child view or form is themed only when it exists, so views that have not been
        ' created yet are skipped without error.
        If GetPayrollButton(Me) IsNot Nothing Then
            ApplyRosterBrandTheme(GetPayrollButton(Me))
        End If

        If GetRosterList(Me) IsNot Nothing Then
            ApplyTemplateBrandTheme(GetRosterList(Me))
        End If

        If GetTimesheetList(Me) IsNot Nothing Then
            ApplyTimesheetBrandTheme(GetTimesheetList(Me))
        End If

        If GetRotationList(Me) IsNot Nothing Then
            ApplyRotationBrandTheme(GetRotationList(Me))
        End If

        If GetLeaveTemplateListForm() IsNot Nothing Then
            ApplyLeaveTemplateBrandTheme(GetLeaveTemplateListForm())
        End If

        If GetLeaveTemplateList(Me) IsNot Nothing Then
            GetLeaveTemplateList(Me).UpdateBrandTheme()
        End If

        If GetBudgetList(Me) IsNot Nothing Then
            GetTimesheetView().UpdateBrandTheme()
        End If

        If GetSalesList(Me) IsNot Nothing Then
            GetSalesList(Me).UpdateBrandTheme()
        End If

        If Not _printSettings Is Nothing Then
            _printSettings.ApplyRebrandColours()
        End If

        If Not (ReportsForm Is Nothing) Then
            Me.ReportsForm.UpdateBrandTheme()
        End If

        If Not Me.ClockListForm Is Nothing Then
            Me.ClockListForm.UpdateBrandTheme()
        End If

        If Not BudgetControl Is Nothing Then
            BudgetControl.UpdateBrandTheme()
        End If

        If Not _chartModel Is Nothing Then
            _chartModel.ApplyBrandTheme()
        End If

        If Not SalesControl Is Nothing Then
            ApplySalesBrandTheme(SalesControl)
        End If

    End Sub


    ''' <summary>
    ''' Gives every navigation button the same fore, back, bar and selected colours. Both the plain
    ''' hover and the selected hover use the highlight magenta.
    ''' </summary>
    Private Sub StyleButton(ByRef newline As NewLineButton)

        SetLineButtonForeColour(newline, modNewLookColours.REBRAND_FG)
        SetControlBackColour(newline, modNewLookColours.REBRAND_BG)
        newline.BarColor = modNewLookColours.REBRAND_BG
        SetLineButtonSelectedColour(newline, modNewLookColours.REBRAND_MAGENTA)
        newline.HoverBarColor = modNewLookColours.REBRAND_HIGHLIGHT_MAGENTA
        SetLineButtonSelectedHoverColour(newline, modNewLookColours.REBRAND_HIGHLIGHT_MAGENTA)
    End Sub

    Public Sub LayOutButtons()

        ' The first button's left edge is 30 + 26 * 6 + 24 = 210 pixels.
        Dim totalH As Integer = 30 + 26 * 6 + 24

        Dim placetop As Integer = 25
        Dim placeleft As Integer = totalH
        Dim gap As Integer = 4


        Dim c As Control
        ' Hidden buttons take no space, and all visible ones share Top 25. For example, if the
        ' first visible button is 80 pixels wide, it sits at Left 210 and the next visible one at
        ' 210 + 80 + 4 = 294.
        For Each c In _controlsList
            If c.Visible Then

                c.Left = placeleft
                c.Top = placetop
                placeleft += c.Width + gap

            End If

        Next

    End Sub
    ''' <summary>
    ''' Must run before LayOutButtons, which otherwise finds an empty list. Each call appends again,
    ''' so calling it twice lists every button twice and lays each out twice.
    ''' </summary>
    Public Sub LinkbuttonsToEnum()
        _controlsList.Add(nlbDashboard)
        _controlsList.Add(GetPayrollButton2(Me))
        _controlsList.Add(nlbRosters)
        _controlsList.Add(nlbTimesheets)
        _controlsList.Add(nlbStaff)
        _controlsList.Add(GetClockTimesLine(Me))
        _controlsList.Add(nlbReports)

    End Sub
End Class
End Namespace
