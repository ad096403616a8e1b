' Builds and shows the report. ShowReport stops early while the form is loading or busy. Otherwise
' it refreshes the data table and rebinds the group control's grid to ReportData. It then restyles
' the grid, applies the report grid actions and any requested saved customisation, and raises
' GridLoaded and ReportReady. Grid event handlers are removed before the rebuild and added back
' afterwards, so edits, column resizes and count updates do not fire while the grid is half built.
' ShowProgress shows or hides the progress bar and labels around the run.
Imports C1.Win.C1FlexGrid
Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits Form

    ' Repeats IsCustom of frmRGBaseReport.3.vb (line 122), the copy that is built.
#If False Then
    Public Property IsCustom As Boolean
#End If
#Region "Public Properties"
    ' Repeats ReportGrid of frmRGBaseReport.4.vb (line 27), the copy that is built (the grid of ReportGroup).
#If False Then
    Public Property ReportGrid As C1FlexGrid
#End If
#End Region
#Region "Private Vars"
    ' Repeats the designer field _ReportGroup (frmRGBaseReport.Designer.vb), the copy that is built; the report forms reach it under both names.
#If False Then
    Friend WithEvents ReportGroup As FlexGroupControl
#End If
    ''' <summary>
    ''' Read-only access to the designer field _ReportGroup under the name ReportGroup, so callers
    ''' can use it but cannot replace it.
    ''' </summary>
    Friend ReadOnly Property ReportGroup As FlexGroupControl
        Get
            Return _ReportGroup
        End Get
    End Property
#End Region
#Region "Private Events"
#End Region

    ''' <summary>
    ''' Returns False without touching the grid if Loading or IsBusy is set. Otherwise it returns
    ''' True even when a step fails, because errors are either swallowed or shown in a message box.
    ''' </summary>
    Public Overridable Function ShowReport() As Boolean
        If Loading Then
            ShowReport = False
            Exit Function
        End If
        If IsBusy Then
            ShowReport = False
            Exit Function
        End If

        Dim sw As New Stopwatch
        sw.Start()

        ' The progress display, disabled state and wait cursor are undone only after the Try
        ' block. The outer Catch does not exit, so that clean-up runs even when the rebuild
        ' throws.
        ShowProgress(True)
        EnableMe(False)
        Cursor = Cursors.WaitCursor

        SetDataTable()
        If SelectionFilterChanged Then SelectionFilterChanged = False

        ReportGrid.Redraw = False

        If UCase(LoadCustomReportID) = "" Then LoadCustomReportID = ""

        Try
            ReportGroup.FilterRow = True
            Dim GroupGrid As C1FlexGrid = ReportGroup.Grid
            ' Handlers are detached before the data source is cleared, so resetting rows and
            ' columns cannot set off edit, resize or count logic.
            RemoveHandler GroupGrid.BeforeEdit, AddressOf HandleEdit
            RemoveHandler GroupGrid.AfterResizeColumn, AddressOf ColResized
            RemoveHandler ReportGrid.GridChanged, AddressOf ShowGridCounts
            RemoveHandler ReportGroup.ShowGridCounts, AddressOf ShowGridCounts2
            GroupGrid.DataSource = Nothing
            GroupGrid.VisualStyle = VisualStyle.Office2010Blue
            ' With the filter row on, Rows.Fixed becomes 2 (header plus filter row) and Cols.Fixed
            ' becomes 1. Setting the counts to these values clears every data row and column.
            GroupGrid.Rows.Fixed = 1 + If(ReportGroup.FilterRow, 1, 0)
            GroupGrid.Cols.Fixed = 1
            GroupGrid.Rows.Count = GroupGrid.Rows.Fixed
            GroupGrid.Cols.Count = GroupGrid.Cols.Fixed

            Try
                ' If formatting is applied, the grid is bound briefly, then unbound with the
                ' filter row off, and LoadGridFromTable fills it from ReportData. Otherwise it is
                ' bound directly. Binding errors are swallowed, so the grid can be left empty.
                If IsFormattingApplied Then
                    Try
                        GroupGrid.DataSource = ReportData
                    Catch ex As Exception
                    End Try
                    ReportGroup.FilterRow = False
                    GroupGrid.DataSource = Nothing
                    LoadGridFromTable(ReportGroup.Grid, ReportData, False)
                Else
                    GroupGrid.DataSource = ReportData
                End If
            Catch ex As Exception
            End Try

            GroupGrid.AutoSizeCols()
            GroupGrid.Styles.Alternate.BackColor = clsSkin2.AdjustColor(Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour), -0.05)

            Try
                ApplyReportGridActions()
            Catch ex As Exception
            End Try

            AddHandler GroupGrid.BeforeEdit, AddressOf HandleEdit
            AddHandler GroupGrid.AfterResizeColumn, AddressOf ColResized

            ' The saved customisation is applied only if some item's second field (index 1) equals
            ' the requested ID.
            If LoadCustomReportID <> "" And Not IsCustom Then
                Try
                    Dim Found As Boolean = False
                    For i As Integer = 0 To cmbCustomReports.Items.Count - 1
                        If cmbCustomReports.Items(i)(1) = LoadCustomReportID Then
                            Found = True
                        End If
                    Next
                    If Found Then
                        cmbCustomReports.SelectedValue = LoadCustomReportID
                        ' Index 0 can never be removed, because the button is enabled only for a
                        ' later selection.
                        btnRemoveCustom.Enabled = cmbCustomReports.SelectedIndex > 0
                        ApplyCustomisation(LoadCustomReportID)
                    End If
                Catch ex As Exception
                End Try
            End If

            ' Removing each handler before adding it keeps it attached once, even when ShowReport
            ' runs repeatedly.
            RemoveHandler ReportGrid.GridChanged, AddressOf ShowGridCounts
            RemoveHandler ReportGroup.ShowGridCounts, AddressOf ShowGridCounts2
            AddHandler ReportGrid.GridChanged, AddressOf ShowGridCounts
            AddHandler ReportGroup.ShowGridCounts, AddressOf ShowGridCounts2
            ShowGridCounts(Nothing, Nothing)

            GroupGrid = Nothing
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try

        ReportGrid.Redraw = True
        Cursor = Cursors.Default
        ShowProgress(False)

        sw.Stop()
        lblProgress.Visible = True
        ' ShowProgress(False) hid this label, so it is shown again to display the run's elapsed
        ' time.
        lblProgress.Text = "" & sw.Elapsed.Duration.ToString

        DoPageBreakCheckBoxes()
        LoadContextMenu()
        EnableMe(True)

        RaiseEvent GridLoaded(ReportGrid, Nothing)
        RaiseEvent ReportReady()
        Return True
    End Function

    Friend Sub OnReportGroupSelectionFilterChanged(ByVal sender As Object, ByVal e As Object)

    End Sub
    Public Sub GroupingChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
    Public Sub ShowProgress(ByVal ShowIt As Boolean)
        ReportProgress.Visible = ShowIt
        lblProgress.Visible = ShowIt
        lblDesc.Visible = ShowIt
    End Sub

End Class
End Namespace
