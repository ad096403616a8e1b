' Builds and exports a staff list with a form whose checkbox list, site grid and field grid shape
' what is shown. ApplyFiltersTo narrows the staff table by the checked statuses, and
' GetActiveStaff returns only active rows. Toggling a site clears the staff grid and disables Save
' through ResetData. The Save button then writes the staff grid, headers included, as Excel, CSV
' or tab-separated text.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmExportStaffToXL
    Inherits Form

    ''' <summary>
    ''' Rows always come from _staffTable, sorted managers first; ThisTable only decides the empty
    ''' case, where it is returned as is.
    ''' </summary>
    Public Function ApplyFiltersTo(ThisTable As DataTable) As DataTable
        Dim dt As DataTable = ThisTable

        If ThisTable.Rows.Count = 0 Then
            Return ThisTable
        Else
            Dim finalFilter As String = ""

            Dim filters As New List(Of String)
            finalFilter = ""
            filters.Clear()

            ' Each checked item adds one filter expression; unrecognised captions add none.
            For indx As Integer = 0 To chkboxes.CheckedItems.Count - 1
                Dim CurrentStatus As String = chkboxes.CheckedItems(indx).ToString.ToUpper
                If CurrentStatus = "Active".ToUpper Then
                    finalFilter = "tblStaff_Status = '1'"
                    finalFilter &= " "
                    filters.Add(finalFilter)
                ElseIf CurrentStatus = "New Starters".ToUpper Then
                    ' Keeps staff starting today or later, with the date written month-first in
                    ' the invariant culture as a DataTable date literal.
                    finalFilter = "tblStaff_StartDate >= #" & Now.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    finalFilter = finalFilter & " "
                    filters.Add(finalFilter)
                ElseIf CurrentStatus = "Inactive".ToUpper Then
                    finalFilter = "tblStaff_Status = '0'"
                    finalFilter = finalFilter & " "
                    filters.Add(finalFilter)
                ElseIf CurrentStatus = "Managers".ToUpper Then
                    finalFilter = "tblStaff_MgrMW = 1"
                    finalFilter &= " "
                    filters.Add(finalFilter)
                End If
            Next

            dt = _staffTable.Select("", "tblStaff_MgrMW desc").CopyToDataTable

            ' Filters are applied one after another, so together they act as AND. A filter that
            ' matches nothing is skipped and leaves dt unchanged. For example, with Active and
            ' Managers checked and no active managers, the active rows are returned.
            For Each finalFilter In filters
                Dim filterData As DataRow() = dt.Select(finalFilter, "tblStaff_MgrMW desc")
                If filterData.Length > 0 Then
                    dt = filterData.CopyToDataTable()
                End If
            Next

            Return dt
        End If
    End Function

    Public Function GetActiveStaff() As DataTable
        ' The result stays Nothing when no row is active, because CopyToDataTable cannot be called
        ' on an empty result.
        Dim dt As DataTable = Nothing
        Dim filter As String = ""
        filter = filter & "tblStaff_Status = '1'"
        filter = filter & " "
        Dim results() As DataRow = _staffTable.Select(filter)
        If results.Length > 0 Then
            dt = results.CopyToDataTable
        End If

        Return dt
    End Function

    Private Sub HandlePaint(sender As Object, e As PaintEventArgs)

    End Sub

    Private Sub OnExportClick(sender As Object, e As EventArgs)
        butRefresh.Left = SplitContainer1.SplitterDistance
    End Sub

    Private Sub AdjustFormTop(sender As Object, e As EventArgs) Handles Me.Shown
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Me.Top = Me.Top + 10000
    End Sub

    Private Sub LoadStaffSafely(sender As Object, e As EventArgs) Handles butRefresh.Click
        LoadStaffList()
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Staff list refreshed.", MsgBoxStyle.OkOnly, Nothing)
    End Sub

    Private Sub ToggleRowChecks(sender As Object, e As EventArgs) Handles chkSelSites.CheckedChanged
        ' Starts at row 1 to skip the header row. Each site's check is inverted rather than set to
        ' the checkbox state.
        For indx As Integer = 1 To grdsites.Rows.Count - 1
            grdsites.Rows(indx)(0) = Not grdsites.Rows(indx)(0)
            ResetData()
        Next
    End Sub

    Private Sub OnGridClickSelect(sender As Object, e As EventArgs) Handles grdsites.Click
        ' Only clicks in the check column toggle a site.
        If grdsites.Col <> 0 Then
            Return
        End If

        grdsites(grdsites.Row, 0) = Not grdsites(grdsites.Row, 0)
        ResetData()
    End Sub

    Private Sub ExportToExcel(sender As Object, e As EventArgs) Handles butSave.Click
        Dim fileName As String
        Dim dlg As SaveFileDialog
        Dim fileUtils As Utils

        fileName = "WelroDex_Staff_List_as " & Format(Now, "yyyyMMdd_HHmmss")
        dlg = New SaveFileDialog
        fileUtils = New Utils

        ' Index 0, 1 and 2 give .xlsx, .csv and .txt. Any other index adds no extension, and the
        ' matching Select below saves nothing.
        Select Case cmbSaveType.SelectedIndex
            Case 2
                fileName &= ".txt"
            Case 1
                fileName &= ".csv"
            Case 0
                fileName &= ".xlsx"
        End Select

        dlg.FileName = fileName

        If dlg.ShowDialog() <> DialogResult.OK Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, " Export was not completed.", MsgBoxStyle.OkOnly, Nothing)
            Return
        End If

        Try
            Select Case cmbSaveType.SelectedIndex
                Case 2
                    ' IncludeFixedCells writes the header row as well, so the file has column
                    ' captions.
                    grdStaff.SaveGrid(dlg.FileName, FileFormatEnum.TextTab, FileFlags.IncludeFixedCells)
                Case 1
                    grdStaff.SaveGrid(dlg.FileName, FileFormatEnum.TextComma, FileFlags.IncludeFixedCells)
                Case 0
                    grdStaff.SaveGrid(dlg.FileName, FileFormatEnum.Excel, FileFlags.IncludeFixedCells)
            End Select

            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The directory for Export to Excel cannot be found.  Please ensure Excel is installed on this computer and try again.", MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                fileUtils.LaunchDoc(dlg.FileName)
            End If
        Catch ex As Exception
            ' Any failure from SaveGrid or LaunchDoc ends up here and is reported, and the method
            ' returns normally.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message & " Export was not completed.", MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub

    Private Sub OnResetRequested(sender As Object, e As EventArgs)
        ResetData()
    End Sub

    ''' <summary>
    ''' Clears the staff grid and disables Save, so a selection change needs the grid refilled
    ''' before another export.
    ''' </summary>
    Public Sub ResetData()
        grdStaff.DataSource = Nothing
        butSave.Enabled = False
    End Sub

    Private Sub OnCancelClicked(sender As Object, e As EventArgs) Handles butExit.Click
        Me.Close()
    End Sub

    Private Sub CopyFieldToGrid(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdFields.Click
        If grdFields.Col <> 0 Then
            Return
        End If

        ' Toggles a field's check in column 0 only. Unlike the site grid, it does not reset the
        ' staff data.
        grdFields(grdFields.Row, 0) = Not grdFields(grdFields.Row, 0)
    End Sub
End Class
End Namespace
