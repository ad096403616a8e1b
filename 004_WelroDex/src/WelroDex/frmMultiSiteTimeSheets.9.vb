' Fills a checkbox grid of sites and then loads the staff list, which must come after the site
' grid is built. The site list is the main site plus each other site that the access object
' reports as available. The filter handlers call DoFiltering only when the timesheet grid has an
' "Employee" column, and most of them also skip it while _filteringSuspended is set. The export
' handler saves the visible timesheet grid to Excel and can open the saved file.
Namespace WelroDex
Partial Public Class frmMultiSiteTimeSheets
    Inherits System.Windows.Forms.Form

    Public Sub LoadSiteList()
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = grdsites

        ' Column 0 is typed Boolean so it shows as checkboxes, and column 2 is hidden. With no
        ' fixed columns, the checkbox column stays editable.
        grid.Cols.Count = 3
        grid.Cols.Fixed = 0
        grid.Cols(0).Caption = ""
        grid.Cols(0).DataType = GetType(Boolean)
        grid.Cols(1).Caption = ""
        grid.Cols(2).Caption = ""
        grid.Cols(0).Name = ""
        grid.Cols(1).Name = ""
        grid.Cols(2).Name = ""
        grid.Cols(2).Visible = False
        ' Only the first row is kept, then AddItem appends the row for the main site.
        grid.Rows.Count = 1
        grid.AddItem("")

        Dim server As String = _comodFiles.AppCredentials.Server
        Dim userName As String = _comodFiles.AppCredentials.Username
        Dim installCode = _comodFiles.AppCredentials.InstallCode
        Dim softwareName = _comodFiles.GarviDex

        ' Five or more command-line arguments replace the stored credentials. Indexes 0, 3 and 4
        ' are read.
        If My.Application.CommandLineArgs.Count > 4 Then
            server = My.Application.CommandLineArgs(0)
            userName = My.Application.CommandLineArgs(3)
            installCode = My.Application.CommandLineArgs(4)
        End If

        ' The row just appended is always the last one.
        Dim mainRow As C1.Win.C1FlexGrid.Row = grid.Rows(grid.Rows.Count - 1)
        mainRow("") = ""
        mainRow("") = _comodFiles.Access.MainSiteName
        mainRow("") = server & "" & userName

        ' Sites whose username fails SiteIsAvailable get no row. An error while filling a row is
        ' swallowed, and the row that was already added stays.
        For Each site As clAccess.Site In _comodFiles.Access.Sites
            If _comodFiles.Access.SiteIsAvailable(site.Username) Then
                grid.AddItem("")
                Try
                    Dim siteRow As C1.Win.C1FlexGrid.Row = grid.Rows(grid.Rows.Count - 1)
                    siteRow("") = ""
                    siteRow("") = site.Name
                    siteRow("") = site.Server & "" & site.Username
                Catch ex As Exception
                End Try
            End If
        Next

        ' The rows are sorted by column 1 after filling, so the main site's row is not necessarily
        ' first.
        grid.AutoSizeCols()
        grid.Cols(1).Sort = C1.Win.C1FlexGrid.SortFlags.Ascending
        grid.Sort(C1.Win.C1FlexGrid.SortFlags.UseColSort, 1, 1)
        ' The splitter fits the two visible columns plus 10 pixels. For example, widths of 20 and
        ' 150 give 180.
        SplitContainer1.SplitterDistance = grid.Cols(0).Width + grid.Cols(1).Width + 10

        grid = Nothing

        LoadStaffList()
    End Sub


#Region "Filtering"
    Private Sub OnKeyDownFilter(sender As Object, e As KeyEventArgs)
        ' Set _filteringSuspended to change controls without starting a filter.
        If _filteringSuspended = True Then Exit Sub

        If grdTimeSheets.Cols.IndexOf("Employee") < 0 Then Exit Sub

        Dim s = cmbStaffList.Text

        ' Only Enter or Backspace start filtering, so other keystrokes leave the grid unchanged.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Back Then

            If grdTimeSheets.Cols.IndexOf("Employee") < 0 Then Exit Sub

            ' Call Filtering here...
            DoFiltering()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other filter handlers, this one ignores _filteringSuspended.
    ''' </summary>
    Private Sub chktxtLastName_CheckedChanged(sender As Object, e As EventArgs)
        If grdTimeSheets.Cols.IndexOf("Employee") < 0 Then Exit Sub

        ' Call Filtering here...
        DoFiltering()

    End Sub

    Private Sub OnGridStateChanged(sender As Object, e As EventArgs)
        If _filteringSuspended = True Then Exit Sub

        If grdTimeSheets.Cols.IndexOf("Employee") < 0 Then Exit Sub

        Dim s = cmbStaffList.Text

        If grdTimeSheets.Cols.IndexOf("Employee") < 0 Then Exit Sub

        ' Call Filtering here...
        DoFiltering()
    End Sub
#End Region

#Region " Form Setup and Exit "
    Private Sub OnRefreshRequested(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub FillSiteRows(ByVal sender As Object, ByVal e As System.EventArgs)
        SetupGrid()

        ' Starting at 1 skips row 0. Each remaining checkbox is inverted, so checked rows become
        ' unchecked and unchecked rows become checked.
        For i As Integer = 1 To grdsites.Rows.Count - 1
            grdsites.Rows(i)(0) = Not grdsites.Rows(i)(0)
        Next
    End Sub

#End Region

    Private Sub OnExpandToggleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExpSite.CheckedChanged
        ToggleExpansion()

    End Sub



#Region "Grid Functions.."

    Private Sub EnsureDefaultSiteRow(ByVal sender As Object, ByVal e As System.EventArgs)
        With grdsites
            ' The checkbox flips only when the current cell is in column 0. Clicks on other
            ' columns leave it alone.
            If .Col = 0 Then
                .Item(.Row, 0) = Not .Item(.Row, 0)
            End If
        End With
    End Sub

    Private Sub ckhExpandSite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToggleExpansion()
    End Sub

    Private Sub OnGridResize(ByVal sender As Object, ByVal e As System.EventArgs)
        SetupGrid()
    End Sub

    Private Sub OnFormShownSetup(ByVal sender As Object, ByVal e As System.EventArgs)
        SetupGrid()
    End Sub

    Private Sub cmbStaffList_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStaffList.TextChanged
        If _filteringSuspended = True Then Exit Sub

        If grdTimeSheets.Cols.IndexOf("Employee") < 0 Then Exit Sub

        Dim s = cmbStaffList.Text

        If grdTimeSheets.Cols.IndexOf("Employee") < 0 Then Exit Sub

        ' Call Filtering here...
        DoFiltering()
    End Sub
#End Region

    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlg As New SaveFileDialog
        Dim util As New Utils

        Dim fname As String

        ' The suggested file name is built from the form caption and the selected start and end
        ' dates.
        fname = Me.Text & ": " & Format(dtpStartDate.Value, "") & " - " & Format(dtpEndDate.Value, "")
        fname &= ""

        dlg.Title = ""

        dlg.FileName = fname

        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                ' Hidden columns are not exported, and the fixed cells are written as well.
                Me.grdTimeSheets.SaveExcel(CStr(dlg.FileName), C1.Win.C1FlexGrid.FileFlags.VisibleOnly Or
                                   C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells)

                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.Yes Then
                    util.LaunchDoc(dlg.FileName)
                End If
            Catch ex As Exception
                Dim msg As String
                msg = ex.Message
                ' The inner exception's message is added on a new line, so the user sees both the
                ' outer and inner messages.
                If ex.InnerException Is Nothing = False Then
                    msg &= vbCrLf & ex.InnerException.Message
                End If

                msg &= ""
                WelroDex.MessageBox.modMessageBox.Show(Me, msg)
            End Try
        End If
    End Sub

End Class
End Namespace
