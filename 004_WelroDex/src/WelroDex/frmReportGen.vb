' Builds a wizard-style dialog from a clReportInfo. Each wizard step becomes a docking tab page
' that holds that step's data-collector forms, and a hidden summary grid page is added last.
' Loading the form builds the tabs and then sets the title. Changing tabs shows the matching help
' text and refreshes the navigation buttons. Finishing jumps to the summary page, reveals it and
' starts the report's RunRoutine on a new thread.
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Namespace WelroDex
Public Class frmReportGen

    ''' <summary>
    ''' Set only by the constructor and read by SetTabs, the Load handler and RunReportFunc, so it
    ''' must not be Nothing when the form loads.
    ''' </summary>
    Private ReportInfo As clReportInfo

    ''' <summary>
    ''' Holds the summary page built by SetTabs so that RunReportFunc can make it visible; it stays
    ''' Nothing until the form has loaded.
    ''' </summary>
    Private AllTabsPage As C1DockingTabPage
    Private myUtils As New Utils
    ''' <summary>
    ''' Holds one entry per wizard step in tab order, so a tab index doubles as a help index; the
    ''' summary tab has no entry.
    ''' </summary>
    Private HelpStrings As New List(Of String)()

    Public ReplacmentPanel As Panel = Nothing ' Must be set if CollectData can be called with NULL.

    Public Event RunReport(ByVal sender As Object, ByVal e As System.EventArgs)

    Sub New(ByVal ReportInfo As clReportInfo)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ReportInfo = ReportInfo

    End Sub


    Sub SetTabs()
        Dim TabZero As C1DockingTab = c1dockingtab
        Dim SummaryPage As C1DockingTabPage
        Dim g As C1FlexGrid

        ' Removes any existing controls before the step pages are rebuilt.
        TabZero.Controls.Clear()

        ' Steps are added in order, so tab i shows step i; with three steps, tabs 0 to 2 are steps
        ' and tab 3 is the summary.
        For i As Integer = 0 To ReportInfo.WizardSteps.Count - 1
            Dim w As clReportInfo.clWizardStep = ReportInfo.WizardSteps.Item(i)

            Dim StepPage As New C1DockingTabPage

            HelpStrings.Add(w.HelpString)
            StepPage.Visible = True

            Dim StepPanel = New FlowLayoutPanel
            StepPage.Controls.Add(StepPanel)
            StepPage.Text = w.StepTitle

            TabZero.TabPages.Add(StepPage)

            StepPanel.Margin = New Padding(10)
            StepPanel.Padding = New Padding(10)
            StepPanel.BorderStyle = BorderStyle.None
            StepPanel.AutoScroll = True
            StepPanel.AutoScrollMargin = New Size(10, 10)
            StepPanel.WrapContents = True
            StepPanel.FlowDirection = FlowDirection.LeftToRight
            StepPanel.BackColor = Color.Transparent
            StepPanel.AutoScroll = True
            StepPanel.Dock = DockStyle.Fill

            'Adds transparent panels to the flow layout panels. Required 
            'because allowing Form::TopLevel = False (a la panels) messes
            'with the VisualStyle
            For Each Collector As clReportInfo.clDataCollector In w.DataCollectors
                ' Only collectors whose UseCollector is a Form are placed on the page; any other
                ' collector adds nothing here.
                If TypeOf Collector.UseCollector Is Form Then
                    Dim PanelHack As Panel = New Panel
                    PanelHack.BackColor = Color.Transparent
                    StepPanel.Controls.Add(PanelHack)
                    ' The wrapper panel takes the form's size so the flow layout reserves exactly
                    ' that much space before the form is embedded.
                    PanelHack.Size = CType(Collector.UseCollector, Form).Size
                    Utils.AddFormToPanel(PanelHack, Collector.UseCollector)
                    CType(Collector.UseCollector, Form).Show()
                End If
            Next

        Next

        SummaryPage = New C1DockingTabPage
        SummaryPage.Text = "Summary"

        g = New C1FlexGrid
        g.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue

        SummaryPage.Controls.Add(g)
        g.Dock = DockStyle.Fill

        'Don't show all pages at once
        SummaryPage.Visible = False
        AllTabsPage = SummaryPage

        TabZero.TabPages.Add(SummaryPage)
        ' Starts the wizard on the first step page.
        TabZero.SelectedIndex = 0

        TabZero = Nothing

    End Sub

    Private Sub SetSize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetTabs()
        Me.Text = ReportInfo.ReportTitle
    End Sub

    Private Sub frmReportGen_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Caps the label at the panel's current size so long help text wraps inside the panel
        ' instead of growing past it.
        lblInstructions.MaximumSize = pnlInstructions.Size
    End Sub

    Private Sub RunReportFunc(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinished.Click
        'Produce the report here.

        c1dockingtab.SelectedIndex = c1dockingtab.TabCount - 1
        ' The summary page is revealed only when the user finishes.
        AllTabsPage.Visible = True

        ' Checks for Nothing before SyncLock, because locking on Nothing throws; the lock is held
        ' on the delegate object itself.
        If ReportInfo.RunRoutine IsNot Nothing Then
            SyncLock ReportInfo.RunRoutine
                If Not ReportInfo.RunRoutine Is Nothing Then
                    Try
                        ' Runs the routine off the UI thread; any exception from creating or
                        ' starting the thread is caught and no action is taken.
                        Dim GetNewData As New Threading.Thread(ReportInfo.RunRoutine)
                        GetNewData.Name = "GetData"
                        GetNewData.Start()
                    Catch ex As Exception
                    End Try
                End If
            End SyncLock
        End If

    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Stops at the last tab so the index never goes past TabCount - 1.
        If c1dockingtab.SelectedIndex <> c1dockingtab.TabCount - 1 Then
            c1dockingtab.SelectedIndex = c1dockingtab.SelectedIndex + 1
        End If
        ShowButtons()
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        c1dockingtab.SelectedIndex = 0
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        If c1dockingtab.SelectedIndex <> 0 Then
            c1dockingtab.SelectedIndex = c1dockingtab.SelectedIndex - 1
        End If
        ShowButtons()
    End Sub

    Private Sub c1dockingtab_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles c1dockingtab.SelectedIndexChanged
        ' The summary tab's index equals HelpStrings.Count, so it gets an empty string, as does -1
        ' when no tab is selected.
        lblInstructions.Text = If(c1dockingtab.SelectedIndex >= 0 AndAlso HelpStrings.Count - 1 >= c1dockingtab.SelectedIndex, HelpStrings(c1dockingtab.SelectedIndex), "")
        ShowButtons()
    End Sub

    ''' <summary>
    ''' Handles Shown, which comes after Load has built the tabs, so the buttons match the initial
    ''' tab.
    ''' </summary>
    Private Sub frmReportGen_FormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ShowButtons()
    End Sub

    ''' <summary>
    ''' With zero steps only the summary tab exists, so index 0 is both first and last and both
    ''' buttons are disabled.
    ''' </summary>
    Sub ShowButtons()
        btnPrevious.Enabled = True
        btnNext.Enabled = True

        'First tab, don't show "Previous" button
        If c1dockingtab.SelectedIndex = 0 Then
            btnPrevious.Enabled = False
        Else
            btnPrevious.Enabled = True
        End If

        'Last tab, don't show "Next" button
        If c1dockingtab.SelectedIndex = c1dockingtab.TabCount - 1 Then
            btnNext.Enabled = False
        Else
            btnNext.Enabled = True
        End If

    End Sub

End Class
End Namespace
