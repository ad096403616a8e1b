' Sets up a report wizard that compares clock times, roster and pay data for exceptions. LoadSteps
' builds its steps in order: site selection, comparison type, date range or period, then staff. It
' also presets the comparison radio button from ReportType and hooks the staff checkbox and
' grid-loaded events. LoadPeriods reads that radio state and the site count, so it runs last in
' LoadSteps. When the grid loads, DoHeadings reformats the column headings.
Imports WelroDex.Core
Imports System.ServiceModel
Imports System.Web.Script.Serialization
Imports C1.Win.C1FlexGrid
Imports System.MidpointRounding
Imports WelroDex.BridaToWS_2_1
Imports Renci.SshNet
Imports C1.C1Excel
Imports System.Globalization.CultureInfo
Imports WelroDex.BridaToWS_1_0

Namespace WelroDex
Partial Public Class frmRGExceptions
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Exposes SelectedReportType, so setting it before LoadSteps picks which comparison radio
    ''' button starts checked.
    ''' </summary>
    Public Property ReportType As eReportType
        Get
            Return SelectedReportType
        End Get
        Set(ByVal value As eReportType)
            SelectedReportType = value
        End Set
    End Property

    Private Sub HandleReportLoad(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Loading stays True only while the report ID and title are copied and the form is skinned
        ' and fitted to the screen.
        Me.Loading = True
        Me.ReportID = Me.ReportTitle3
        Me.ReportTitle = Me.ReportSubtitle
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Me.Loading = False

    End Sub

    Public Sub DoHeadings()
        Dim k As Integer
        For k = 0 To ReportGrid.Cols.Count - 1
            ' Row 0 holds the column headings; the cell value is converted to a String, and an
            ' empty cell gives Nothing, which is skipped.
            Dim txt As String = ReportGrid(0, k)
            If txt IsNot Nothing Then
                ' Only headings containing a space are split, e.g. "Hours (Paid)" becomes "Hours "
                ' and "Paid)" on two lines, since only "(" is replaced.
                If txt.Contains(" ") = True Then
                    txt = Replace(txt, "(", vbCrLf)
                    ReportGrid(0, k) = txt
                End If
            End If
        Next
        ReportGrid.Styles.Fixed.TextAlign = TextAlignEnum.CenterTop
        ' Autosizing runs after the line breaks are inserted so widths and the header row height
        ' fit the split text.
        ReportGrid.AutoSizeCols()
        ReportGrid.AutoSizeRow(0)
    End Sub

    Public Overrides Sub LoadSteps()
        Dim s As Integer
        s = -1
        s = AddStep(StringTable.StringTable.GetMessageText(548636), LookupString(548664), 0, Nothing)

        ' Any other report type leaves all three radio buttons as they are.
        Select Case Me.SelectedReportType
            Case eReportType.ClockvsPays
                Me.rdClockVPaid.Checked = True
            Case eReportType.RosterVsPays
                Me.rdRosterVPaid.Checked = True
            Case eReportType.RostervsClock
                Me.rdRosterVClock.Checked = True
        End Select

        ' The dollars option is enabled only if the user holds either financial permission.
        If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) OrElse _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
            Me.chkIncludeDollars.Enabled = True
        Else
            Me.chkIncludeDollars.Enabled = False
        End If

        AddCollectorToStep(s, SiteListSelection, DockStyle.Fill)

        s = AddStep(LookupString(561642), LookupString(561642), 1, tpCompare)

        s = AddStep(LookupString(548742), CompilerShims.RosterHelpers.GetListItemText(CompilerShims.RosterHelpers.ListIndex.SelectPeriod), 2, Nothing)
        AddCollectorToStep(s, DateRangeOrPeriodSelection, DockStyle.Fill)

        s = AddStep(LookupString(552512), CompilerShims.RosterHelpers.GetListItemText(CompilerShims.RosterHelpers.ListIndex.SelectStaff), 3, Nothing)
        AddCollectorToStep(s, StaffSelection, DockStyle.Fill)
        AddHandler DirectCast(StaffSelection.ucchkSelStaff, uctGroupCheck).CheckedChanged, AddressOf LoadStaffSel

        ' DoHeadings runs every time GridLoaded is raised.
        AddHandler GridLoaded, AddressOf DoHeadings

        ' Called last because it depends on the radio button chosen above.
        LoadPeriods()
    End Sub

    Public Sub LoadStaffSel(ByVal Sender As Object, ByVal e As EventArgs)
        If Sender Is StaffSelection.ucchkSelStaff Then
            ' This is a comparison: UpdateNeeded becomes True when the checkbox is unchecked, and
            ' then the staff list takes the selected sites.
            StaffSelection.UpdateNeeded = StaffSelection.ucchkSelStaff.Checked = False
            If StaffSelection.UpdateNeeded = True Then
                StaffSelection.SiteList = SiteListSelection.SelectedSitesGarviDexList
            End If
        End If
    End Sub

    Public Sub LoadPeriods()

        ' Both pay comparisons use timesheet periods with IncludeSub set, while roster vs clock
        ' uses clock-time periods.
        If (Me.rdRosterVPaid.Checked Or Me.rdClockVPaid.Checked) Then

            Me.DateRangeOrPeriodSelection.IncludeSub = True

            DateRangeOrPeriodSelection.PeriodSource = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet

        Else

            DateRangeOrPeriodSelection.PeriodSource = frmRGDateRangeOrPeriodSelection.ePeriodSource.ClockTimes
        End If

        ' The site list is passed only when exactly one site is selected, and the same condition
        ' is given to LoadPeriods.
        If Me.SiteListSelection.SelectedSitesListCount = 1 Then
            Me.DateRangeOrPeriodSelection.SiteList = Me.SiteListSelection.SelectedSitesGarviDexList
        End If

        DateRangeOrPeriodSelection.LoadPeriods(Me.SiteListSelection.SelectedSitesListCount = 1)

    End Sub

End Class
End Namespace
