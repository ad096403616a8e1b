' Partial form code that wires the report's customisation controls to the grid and to the saved
' run-time settings. The totals-position radio buttons set where the grid draws subtotals, record
' a group change only when the position actually flips, and then have the group control rebuild
' its groups. Other handlers toggle the criteria panel, write the last-run settings on close, show
' statistics for the selected block of cells, filter the column context menus, restore default or
' custom-report values and freeze grid columns. EnableSaveSettings(False) and
' EnableSaveSettings(True) bracket every restore.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on both check and uncheck, but only the checking side acts. Customised is called only
    ''' when ShowTotalsAtTop was False beforehand, so re-checking the same position records nothing.
    ''' The flag is set after that test so the comparison still sees the old value.
    ''' </summary>
    Private Sub HandleGroupChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles rdTotalsTop.CheckedChanged
        If a.Checked Then
            ReportGrid.SubtotalPosition = SubtotalPositionEnum.AboveData
            If Not ShowTotalsAtTop Then
                Customised(a, FlexGroupControl.eCustomisationAction.GroupChange)
            End If
            ShowTotalsAtTop = True
            _ReportGroup._dirty = True
            CType(_ReportGroup, FlexGroupControl).UpdateGroups()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of HandleGroupChanged: a group change is recorded only when moving from top to bottom
    ''' totals, and the group control is then marked dirty and rebuilt.
    ''' </summary>
    Private Sub ApplyGroupSettings(ByVal a As Object, ByVal b As System.EventArgs) Handles rdTotalsBottom.CheckedChanged
        If a.Checked Then
            If ShowTotalsAtTop Then
                Customised(a, FlexGroupControl.eCustomisationAction.GroupChange)
            End If
            ShowTotalsAtTop = False
            ReportGrid.SubtotalPosition = SubtotalPositionEnum.BelowData
            _ReportGroup._dirty = True
            CType(_ReportGroup, FlexGroupControl).UpdateGroups()
        End If
    End Sub

    Private Sub OnFormLoad(ByVal a As Object, ByVal b As System.EventArgs)
    End Sub

    Private Sub ToggleSplitPanel(ByVal a As Object, ByVal b As System.EventArgs) Handles btnCustomisation.Click
        ' The caption names the action the next click will perform, so a collapsed panel reads
        ' "Show Criteria".
        scReport.Panel1Collapsed = Not scReport.Panel1Collapsed
        If scReport.Panel1Collapsed Then
            btnCustomisation.Text = "Show Criteria"
        Else
            btnCustomisation.Text = "Hide Criteria"
        End If
        Me.Invalidate()
    End Sub

    Private Sub SaveSettingsOnClose(ByVal a As Object, ByVal b As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The writer gets False only when ControlValues holds entries and the save box is ticked.
        ' An empty ControlValues or an unticked box passes True.
        If ControlValues.Count > 0 Then
            If chkSaveRunTimeSettings.Checked Then
                WriteLastRunSettingsForUser(False)
            Else
                WriteLastRunSettingsForUser(True)
            End If
        Else
            WriteLastRunSettingsForUser(True)
        End If
    End Sub

    Private Sub OnLandscapeChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles chkLandscape.CheckedChanged
        _reportInfo.Landscape = chkLandscape.Checked
    End Sub

    Private Sub OnShrinkToFitChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles chkShrinkToFit.CheckedChanged
        _reportInfo.ShrinkToFit = chkShrinkToFit.Checked
    End Sub

    ''' <summary>
    ''' ShowGridCounts never reads its sender or event arguments, so passing Nothing is enough here
    ''' and in ShowGridCounts3.
    ''' </summary>
    Public Sub ShowGridCounts2()
        ShowGridCounts(Nothing, Nothing)
    End Sub

    Public Sub ShowGridCounts3()
        ShowGridCounts(Nothing, Nothing)
    End Sub

    Public Sub ShowGridCounts(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.GridChangedEventArgs)

        Dim Tot As Integer
        Dim Sum, handling, Avg As Single
        Dim c, r, sr, sc As Integer
        Dim R1 As CellRange

        ' The totals panel is hidden away from the report tab, but the figures below are still
        ' recalculated whenever data rows exist.
        pnlGrdTotal.Visible = (C1TabControl.SelectedTab Is ReportTab)
        ' Tot counts data rows only: 12 rows with 1 fixed header row gives 11. With no data rows,
        ' the labels keep their previous text.
        Tot = (ReportGrid.Rows.Count - ReportGrid.Rows.Fixed)
        If Tot > 0 Then
            Sum = 0
            handling = 0
            Avg = 0
            r = 0
            sr = 0
            sc = 0
            R1 = ReportGrid.Selection
            ' Selection corners can be reversed when the user drags upward or leftward. For
            ' example, r1=8 and r2=3 normalise to r=3 and sr=8.
            r = Math.Min(R1.r1, R1.r2)
            sr = Math.Max(R1.r1, R1.r2)
            c = Math.Min(R1.c1, R1.c2)
            sc = Math.Max(R1.c1, R1.c2)
            Try
                handling = sr - r
                ' Count, Sum and Average all use the same block and flags. The "0" format drops
                ' decimals, so an average of 2.6 shows as "3". If any aggregate throws, the labels
                ' assigned after it keep their earlier text.
                handling = CSng(ReportGrid.Aggregate(AggregateEnum.Count, r, c, sr, sc, CType(57, AggregateFlags)))
                Sum = CSng(ReportGrid.Aggregate(AggregateEnum.Sum, r, c, sr, sc, CType(57, AggregateFlags)))
                Avg = CSng(ReportGrid.Aggregate(AggregateEnum.Average, r, c, sr, sc, CType(57, AggregateFlags)))
                lblavg.Text = Avg.ToString("0")
                lblcount.Text = handling.ToString("0")
                lblSum.Text = Sum.ToString("0")
                lblTotRows.Text = Tot.ToString("0")
            Catch ex As Exception
            End Try
        End If

    End Sub

    Private Sub OnColumnMenuOpening(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles mnuReport.Opening

        Dim HideIt As Boolean
        Dim lColName As String
        Dim DontRemove As Boolean
        Dim WasColAdded As Boolean
        Dim ColVisible As Boolean
        Dim Menus As List(Of ToolStripMenuItem) = {TotalToolStripMenuItem, AverageToolStripMenuItem, HideToolStripMenuItem}.ToList()
        With GridActions
            ' Each numeric action column is matched against its trimmed caption in the Total,
            ' Average and Hide submenus.
            For c As Long = 0 To .NumericActionColumns(Nothing).Count - 1
                lColName = .NumericActionColumns(Nothing).Values(c).ColName
                DontRemove = .ColAction(lColName).IsPrivate
                HideIt = Not .ColAction(lColName).Visible AndAlso Not DontRemove
                WasColAdded = ReportGrid.Cols.IndexOf(lColName) >= 0
                ColVisible = True
                If Not WasColAdded Then ColVisible = False
                If WasColAdded AndAlso Not ReportGrid.Cols(lColName).Visible Then ColVisible = False
                If DontRemove Then ColVisible = False
                For Each mnu As ToolStripMenuItem In Menus
                    For k As Integer = 0 To mnu.DropDownItems.Count - 1
                        Dim TempToolstripitem As System.Windows.Forms.ToolStripItem = mnu.DropDownItems(k)
                        If Trim(TempToolstripitem.Text) = lColName Then
                            ' Columns absent from the grid, or marked private, are hidden in every
                            ' submenu. Exit For then stops scanning that submenu, while other
                            ' matches keep scanning so duplicates are all updated.
                            If Not WasColAdded Or DontRemove Then
                                TempToolstripitem.Visible = False
                                Exit For
                            End If
                            ' Hide entries follow the action column's own Visible setting. Total
                            ' and Average entries appear only when the grid column exists and is
                            ' visible.
                            If mnu Is HideToolStripMenuItem Then
                                TempToolstripitem.Visible = HideIt
                            Else
                                TempToolstripitem.Visible = ColVisible
                            End If
                        End If
                    Next k
                Next mnu
            Next c
        End With

    End Sub

    Private Sub ResetSavedSettings(ByVal a As Object, ByVal b As System.EventArgs)
        ' Ticked, the current control values are captured into ControlValues. Unticked,
        ' ControlValues is emptied, which makes SaveSettingsOnClose pass True.
        EnableSaveSettings(False)
        If chkSaveRunTimeSettings.Checked Then
            ControlValues = GetValuesForControls(Me)
        Else
            ControlValues.Clear()
        End If
        EnableSaveSettings(True)
    End Sub

    Private Sub LoadSavedSettings(ByVal a As Object, ByVal b As System.EventArgs) Handles btnUseDefaultSelections.Click
        EnableSaveSettings(False)
        ' Without a custom report ID, defaults are applied directly. Otherwise the custom report's
        ' saved values are tried first, falling back to defaults when that load returns False.
        ' Both fallbacks also empty ControlValues and untick the save box.
        If LoadCustomReportID = "" Then
            SetValuesForControls(Me, DefaultValues)
            ControlValues.Clear()
            chkSaveRunTimeSettings.Checked = False
        Else
            If Not LoadSavedControlValuesFromCustomReport() Then
                SetValuesForControls(Me, DefaultValues)
                ControlValues.Clear()
                chkSaveRunTimeSettings.Checked = False
            End If
        End If
        ' The report is rebuilt only if it is currently on screen.
        If C1TabControl.SelectedTab Is ReportTab Then
            ShowReport()
        End If

        EnableSaveSettings(True)
    End Sub

    Private Sub OnShownHideSiteSelection(ByVal a As Object, ByVal b As System.EventArgs) Handles tmrHideSites.Tick
        tmrHideSites.Enabled = False
        ' The load enabled this timer as it began restoring the saved values; once the form is shown
        ' they are in place, and the user's changes count as filter changes again.
        IsRestoring = False
        HideSiteSelectionIfRequired(Me)
    End Sub

    Private Sub AutoSizeGridColumns(ByVal a As Object, ByVal b As System.EventArgs) Handles FreezeColumnToolStripMenuItem.Click
        With ReportGrid
            ' Col + 1 makes the current column part of the frozen block, so a cursor in column 2
            ' gives Frozen = 3.
            .Cols.Frozen = .Col + 1
        End With
    End Sub

    Private Sub ResetGridLayout(ByVal a As Object, ByVal b As System.EventArgs) Handles ClearFrozenColumnsToolStripMenuItem.Click
        ' Zero frozen columns lets every column scroll again.
        ReportGrid.Cols.Frozen = 0
    End Sub

End Class
End Namespace
