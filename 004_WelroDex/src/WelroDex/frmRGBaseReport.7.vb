' Drives a tabbed report wizard. The next, previous and start buttons move the tab control between
' steps. A selection-change handler checks the step being left before allowing a forward move,
' then shows that step's help text, refreshes the navigation buttons and raises the stored
' callback with the new index. LastTabindex is the state these handlers share: it holds the last
' accepted tab, so forward moves can be checked and, if rejected, undone. Helpers also size each
' step's collector forms to their panel, auto-size the grouping grid's columns, and switch on or
' off the reset of saved settings.
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Callback raised at the end of OnTabSelectionChanged with the newly selected index; while it
    ''' is Nothing, no callback is made.
    ''' </summary>
    Dim TabSelectionChangedHandler As TabSelectionChangedEventHandler

    Public Sub ResizeCollectors()
        'Fits the collector frames into their panels as best as it can.
        Try
            For Each Wstep As clReportInfo.clWizardStep In _reportInfo.WizardSteps
                For Each collectinfo As clReportInfo.clDataCollector In Wstep.DataCollectors
                    ' Only collectors that are forms are sized; the form's parent is the frame
                    ' that gets resized, and that frame's parent must be a FlowLayoutPanel for the
                    ' cast to succeed.
                    If TypeOf collectinfo.UseCollector Is Form Then
                        Dim BaseCollector As Control = DirectCast(collectinfo.UseCollector.Parent, Control)
                        Dim ParentPanel As FlowLayoutPanel = DirectCast(BaseCollector.Parent, FlowLayoutPanel)
                        BaseCollector.BackColor = Color.Transparent
                        If collectinfo.UseCollector.Dock <> DockStyle.None Then
                            ' Example: a 500 high by 400 wide panel with two collectors gives a
                            ' target of 200 by 160. A 300 by 150 frame (ratio 2) first becomes 200
                            ' high and 400 wide. That exceeds 160, so it is cut to 160 wide and 80
                            ' high, keeping the ratio.
                            Dim AspectRatio As Double = BaseCollector.Width / BaseCollector.Height
                            ' Eighty percent of the panel is shared evenly among the step's
                            ' collectors in each direction.
                            Dim defaultheight As Double = ParentPanel.Height * 0.8 / Wstep.DataCollectors.Count
                            Dim defaultwidth As Double = ParentPanel.Width * 0.8 / Wstep.DataCollectors.Count
                            BaseCollector.Height = CInt(defaultheight)
                            BaseCollector.Width = CInt(BaseCollector.Height * AspectRatio)
                            If BaseCollector.Width > defaultwidth Then
                                BaseCollector.Width = CInt(defaultwidth)
                                BaseCollector.Height = CInt(BaseCollector.Width / AspectRatio)
                            End If
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the report tab, reruns the report only if the selection filter changed, and snapshots
    ''' control values when run-time settings are kept; Loading is cleared last.
    ''' </summary>
    Private Sub OnReportLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        C1TabControl.SelectedTab = ReportTab
        If SelectionFilterChanged Then
            ShowReport()
        End If
        If chkSaveRunTimeSettings.Checked Then
            ControlValues = GetValuesForControls(Me)
        End If
        Loading = False
    End Sub

    Public Sub ReportGridLoaded()
        Dim GridCols As C1.Win.C1FlexGrid.C1FlexGrid
        Dim starsize As Integer
        Dim starcol As Integer

        'If there is no group string, there is nothing to resize.
        Select Case _ReportGroup.Groups
            Case ""
                Exit Sub
            Case Else
                ' Groups is a comma-separated list of column names, so "A,B" gives column 3 as the
                ' first column past the group columns; it is later auto-sized and widened to 1.5
                ' times.
                starcol = _ReportGroup.Groups.Split(","c).Length + 1
                starsize = 0
                GridCols = _ReportGroup.GroupGrid
                GridCols.AllowFiltering = True
                'Auto-size each group column that exists in the grid.
                For x As Integer = 0 To _ReportGroup.Groups.Split(","c).Length - 1
                    ' A name with no matching column gives -1 and is skipped.
                    Dim colidx As Integer = GridCols.Cols.IndexOf(_ReportGroup.Groups.Split(","c)(x))
                    If colidx >= 0 Then
                        Dim colwidth As Integer = GridCols.Cols(colidx).Width
                        starsize = starsize + colwidth
                        GridCols.AutoSizeCol(colidx)
                    End If
                Next
                ' Guards against grids that have no column beyond the group columns.
                If starcol <= GridCols.Cols.Count - 1 Then
                    GridCols.AutoSizeCol(starcol)
                    _ReportGroup.GroupGrid.Cols(starcol).Width = CInt(_ReportGroup.GroupGrid.Cols(starcol).Width * 1.5)
                End If
                GridCols.AutoSizeRows()
                GridCols = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Steps forward to the next visible tab; the report tab counts as a stop even when hidden and
    ''' is made visible on arrival.
    ''' </summary>
    Private Sub EnsureReportTabVisible(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim tabindex As Integer = C1TabControl.SelectedIndex
        Dim validstep As Boolean = False
        Do While Not validstep
            tabindex = tabindex + 1
            If C1TabControl.TabPages(tabindex).TabVisible Then
                validstep = True
            ElseIf C1TabControl.TabPages(tabindex) Is ReportTab Then
                ReportTab.TabVisible = True
                validstep = True
            End If
        Loop
        If tabindex > C1TabControl.TabPages.Count - 1 Then
            tabindex = C1TabControl.TabPages.Count - 1
        End If
        C1TabControl.SelectedIndex = tabindex
    End Sub

    Private Sub OnSelectFirstTab(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
        C1TabControl.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Mirrors the forward search, stopping at the first visible tab or at the first page even if
    ''' it is hidden.
    ''' </summary>
    Private Sub SelectPreviousVisibleTab(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Dim tabindex As Integer = C1TabControl.SelectedIndex
        Dim validstep As Boolean = False
        Do While Not validstep
            tabindex = tabindex - 1
            If C1TabControl.TabPages(tabindex).TabVisible Then
                validstep = True
            ElseIf C1TabControl.TabPages(tabindex) Is C1TabControl.TabPages(0) Then
                validstep = True
            End If
        Loop
        If tabindex < 0 Then
            tabindex = 0
        End If
        C1TabControl.SelectedIndex = tabindex
    End Sub

    ''' <summary>
    ''' Blank when no step owns the page; if several do, the last match wins.
    ''' </summary>
    Public Sub ShowHelpForTab(ByVal Tp As Object)
        lblInstructions.Text = ""
        For x As Integer = 0 To _reportInfo.WizardSteps.Count - 1
            If _reportInfo.WizardSteps(x).TabPage Is Tp Then
                lblInstructions.Text = _reportInfo.WizardSteps(x).HelpString
            End If
        Next
    End Sub

    Private Sub OnTabSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Me.DesignMode Then
            Exit Sub
        End If

        Me.Cursor = Cursors.Default

        ' While busy, validation, help text, button updates and the callback are all skipped.
        If Me.IsBusy Then
            Exit Sub
        End If

        ' Only forward moves are checked, against the tab being left. The handler is detached so
        ' that reverting the selection to LastTabindex does not re-enter this method.
        If Me.C1TabControl.SelectedIndex > Me.LastTabindex Then
            RemoveHandler Me.C1TabControl.SelectedIndexChanged, AddressOf OnTabSelectionChanged
            If ValidTabInfo(Me.LastTabindex) Then
                Me.LastTabindex = Me.C1TabControl.SelectedIndex
            Else
                Me.C1TabControl.SelectedIndex = Me.LastTabindex
            End If
            AddHandler Me.C1TabControl.SelectedIndexChanged, AddressOf OnTabSelectionChanged
        Else
            Me.LastTabindex = Me.C1TabControl.SelectedIndex
        End If

        ShowHelpForTab(Me.C1TabControl.TabPages(Me.C1TabControl.SelectedIndex))
        UpdateNavigationButtons()

        Me.Cursor = Cursors.Default

        ' Copied to a local so the null check and the call see the same delegate.
        Dim handler As TabSelectionChangedEventHandler = TabSelectionChangedHandler
        If handler IsNot Nothing Then
            handler.Invoke(Me.C1TabControl.SelectedIndex)
        End If
    End Sub

    Public Sub EnableSaveSettings(ByVal Enable As Boolean)
        ' Removing first means repeated calls with True attach only one handler, while False
        ' leaves it detached.
        RemoveHandler chkSaveRunTimeSettings.CheckedChanged, AddressOf ResetSavedSettings
        If Enable Then
            AddHandler chkSaveRunTimeSettings.CheckedChanged, AddressOf ResetSavedSettings
        End If
    End Sub

End Class
End Namespace
