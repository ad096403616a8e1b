' Holds the event handlers of a form that lists sites with checkboxes and filters, exports and
' refreshes a timesheet grid. LoadSiteList rebuilds the grdsites checklist from the stored
' credentials, optionally overridden by command-line arguments, and then loads the staff list.
' Filter, combo and refresh handlers call DoFiltering or RefreshInfo, and most of them do nothing
' while _isLoading is True. Filtering also needs grdTimeSheets to have the column each handler
' checks. Changing the start date rebuilds the grid through SetupGrid, and the export handler
' saves grdTimeSheets as an Excel file.
Imports C1.Win.C1FlexGrid
Imports System.ServiceModel
Imports ObsaTo
Namespace WelroDex
Partial Public Class frmJobsByRole
    Inherits System.Windows.Forms.Form

#Region "Variables"

    ''' <summary>
    ''' When True, the key, refresh, staff-combo and refresh-request handlers return without
    ''' filtering or refreshing.
    ''' </summary>
    Private _isLoading As Boolean

#End Region

#Region "Sub Routines"

    ''' <summary>
    ''' Each row's hidden SiteCode joins the server and username with "||", so server "srv1" and
    ''' user "bob" give "srv1||bob". Every row starts checked.
    ''' </summary>
    Public Sub LoadSiteList()
        Dim grid As C1FlexGrid = Me.grdsites

        grid.Cols.Count = 3

        ' With no fixed columns, the Boolean checkbox column 0 is editable, and ToggleRowCheck and
        ' InitializeRowChecks address it by index 0.
        grid.Cols.Fixed = 0

        grid.Cols(0).Caption = "IsInGroup"
        grid.Cols(0).DataType = GetType(System.Boolean)
        grid.Cols(1).Caption = "SiteDescription"
        grid.Cols(2).Caption = "SiteCode"

        grid.Cols(0).Name = "IsInGroup"
        grid.Cols(1).Name = "SiteDescription"
        grid.Cols(2).Name = "SiteCode"
        grid.Cols(2).Visible = False

        ' Cutting the grid back to its single header row removes earlier site rows, so calling
        ' this again does not duplicate them. AddItem then appends the main-site row that the With
        ' block below fills.
        grid.Rows.Count = 1
        grid.AddItem("")

        Dim Server As String = _comodFiles.AppCredentials.Server
        Dim Username As String = _comodFiles.AppCredentials.Username
        Dim InstallCode As String = _comodFiles.AppCredentials.InstallCode
        Dim GarviDex As clGarviDexSettings = _comodFiles.GarviDex

        ' With at least five command-line arguments, index 0 replaces the server and index 3
        ' replaces the username.
        If My.Application.CommandLineArgs.Count > 4 Then
            Server = My.Application.CommandLineArgs(0)
            Username = My.Application.CommandLineArgs(3)
            Dim SiteKey As String = My.Application.CommandLineArgs(4)
        End If

        ' The main-site row takes the server and username that may have been replaced from the
        ' command line, not values from a site record.
        With grid.Rows(grid.Rows.Count - 1)
            .Item("IsInGroup") = True
            .Item("SiteDescription") = _comodFiles.Access.MainSiteName
            .Item("SiteCode") = Server & "||" & Username
        End With

        ' Only sites that pass IsSiteAvailable get a row. The row is added before the Try, so an
        ' exception while filling it leaves the row with whatever cells were already set.
        For Each s As clAccess.Site In _comodFiles.Access.Sites

            If IsSiteAvailable(_comodFiles.Access, s.Username) Then

                grid.AddItem("")
                Try

                    With grid.Rows(grid.Rows.Count - 1)
                        .Item("IsInGroup") = True
                        .Item("SiteDescription") = s.Name
                        .Item("SiteCode") = s.Server & "||" & s.Username
                    End With

                Catch ex As Exception

                End Try

            End If

        Next

        grid.AutoSizeCols()
        ' Sorts rows by the description column alone, and the main-site row is included, so it
        ' need not stay first.
        grid.Cols(1).Sort = SortFlags.Ascending
        grid.Sort(SortFlags.UseColSort, 1, 1)

        ' Places the splitter just past the two visible columns plus 10 pixels. Widths of 40 and
        ' 150 give 200.
        Me.SplitContainer1.SplitterDistance = grid.Cols(0).Width + grid.Cols(1).Width + 10

        grid = Nothing

        LoadStaffList()

    End Sub

    ''' <summary>
    ''' Filters only on Enter or Backspace, and only when not loading and grdTimeSheets has an
    ''' "IsForFiltering" column.
    ''' </summary>
    Private Sub OnFilterKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Me._isLoading Then Exit Sub
        If Me.grdTimeSheets.Cols.IndexOf("IsForFiltering") < 0 Then Exit Sub
        Dim aFilter As String = Me.cmbStaffList.Text
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Back Then
            If Me.grdTimeSheets.Cols.IndexOf("IsForFiltering") >= 0 Then
                Me.DoFiltering()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the key and refresh handlers, this runs even while _isLoading is True.
    ''' </summary>
    Private Sub OnFilterChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.grdTimeSheets.Cols.IndexOf("IsForFiltering") >= 0 Then
            Me.DoFiltering()
        End If
    End Sub

    ''' <summary>
    ''' Same checks as the key handler, but with no key test.
    ''' </summary>
    Private Sub OnFilterRefresh(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me._isLoading Then Exit Sub
        If Me.grdTimeSheets.Cols.IndexOf("IsForFiltering") < 0 Then Exit Sub
        Dim aFilter As String = Me.cmbStaffList.Text
        If Me.grdTimeSheets.Cols.IndexOf("IsForFiltering") >= 0 Then
            Me.DoFiltering()
        End If
    End Sub

    Private Sub HandleLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' After SetupGrid, inverts column 0 of every row from 1 down, skipping header row 0. Rows that
    ''' LoadSiteList set to True all become False.
    ''' </summary>
    Private Sub InitializeRowChecks(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.SetupGrid()

        Dim i As Integer
        For i = 1 To Me.grdsites.Rows.Count - 1
            Me.grdsites.Rows(i).Item(0) = Not Me.grdsites.Rows(i).Item(0)
        Next

    End Sub

    Private Sub OnExpandToggleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ToggleExpansion()
    End Sub

    ''' <summary>
    ''' Flips the current row's checkbox only when the click lands in column 0.
    ''' </summary>
    Private Sub ToggleRowCheck(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdsites.Click
        If Me.grdsites.Col = 0 Then
            Me.grdsites(Me.grdsites.Row, 0) = Not Me.grdsites(Me.grdsites.Row, 0)
        End If

    End Sub

    ''' <summary>
    ''' Both this checkbox change and OnExpandToggleClick go to ToggleExpansion.
    ''' </summary>
    Private Sub OnCollapseToggleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkexpstaff.CheckedChanged
        Me.ToggleExpansion()
    End Sub

    Private Sub OnGridSetup(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpStartDate.ValueChanged
        Me.SetupGrid()
    End Sub

    Private Sub OnGridReset(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.SetupGrid()
    End Sub

    ''' <summary>
    ''' Filters only when not loading and grdTimeSheets has a "Group" column.
    ''' </summary>
    Private Sub OnRoleComboChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStaffList.TextChanged

        If Me._isLoading Then Exit Sub

        If Me.grdTimeSheets.Cols.IndexOf("Group") < 0 Then Exit Sub

        Dim aGroup As String = Me.cmbStaffList.Text

        If Me.grdTimeSheets.Cols.IndexOf("Group") < 0 Then Exit Sub

        Me.DoFiltering()

    End Sub

    Private Sub OnExportClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Using aDialog As New SaveFileDialog
            With aDialog
                Dim aUtils As New Utils
                ' The suggested file name is the form caption, then " for Period ", both dates in
                ' dd/MM/yyyy form joined by " to ", then ".xls".
                Dim aTitle As String = Me.Text & " for Period " & Format(Me.dtpStartDate.Value, "dd/MM/yyyy") & " to " & Format(Me.dtpEndDate.Value, "dd/MM/yyyy")

                aTitle = aTitle & ".xls"

                .Title = "Save as Excel File"
                .FileName = aTitle

                If .ShowDialog = Windows.Forms.DialogResult.OK Then

                    Try

                        ' Writes the sheet named "2", including fixed header cells, and then
                        ' offers to open the file with Utils.LaunchDoc.
                        Me.grdTimeSheets.SaveExcel(.FileName, CStr(2), FileFlags.IncludeFixedCells)

                        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Would you like to view the exported data now?", MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.Yes Then
                            aUtils.LaunchDoc(.FileName)
                        End If

                    Catch ex As Exception
                        ' The error text appends the inner exception's message after " - More Info
                        ' - " when there is one, then a line break.
                        Dim aTitleEx As String = ex.Message

                        If Not ex.InnerException Is Nothing Then
                            aTitleEx = aTitleEx & " - More Info - " & ex.InnerException.Message
                        End If

                        aTitleEx += vbCrLf

                        MessageBox.Show(Me, aTitleEx)
                    End Try

                End If

            End With
        End Using
    End Sub

    Private Sub OnRefreshRequested(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Lets pending window messages run before _isLoading is checked and RefreshInfo is called.
        ' OnRefreshClick does the same.
        Application.DoEvents()
        If Not Me._isLoading Then
            Me.RefreshInfo()
        End If
    End Sub

    Private Sub OnRefreshClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Application.DoEvents()
        If Not Me._isLoading Then
            Me.RefreshInfo()
        End If
    End Sub

#End Region

End Class
End Namespace
