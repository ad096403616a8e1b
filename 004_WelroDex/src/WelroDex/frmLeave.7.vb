' Holds event handlers for the leave planner form's request grid and its export and print actions.
' A sort handler walks every data row of grdRequests: it cleans up and styles the CtrSent cell,
' then uses PHolOverlap to hide or show rows based on chkcomplex. Other handlers reload leaves,
' move the current row on right-click, export a vCalendar range and print the grid. Export depends
' on gLeaveDates having been filled elsewhere beforehand.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmLeave
    Inherits System.Windows.Forms.Form

    Public WithEvents chkcomplex As CheckBox

    ''' <summary>
    ''' The export range runs from the current time to the date of the last entry in gLeaveDates. It
    ''' needs at least one selected date, so an empty list only shows a message and returns.
    ''' </summary>
    Private Sub ExportLeaveCalendar(sender As System.Object, e As System.EventArgs)
        Dim eDate As Date

        If gLeaveDates.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No date selected", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Try
            eDate = gLeaveDates(gLeaveDates.Count - 1).getDateOfLeave
            Dim exportvcal As frmExportVcal = New frmExportVcal(Now, eDate, Me.chkIncludeUnavailability.Checked, True)
            Helpers2.SkinModule.SkinFormAndFitScreen(exportvcal, True)
            exportvcal.ShowDialog()
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub OnGridSortColumnEmpty(sender As System.Object, e As C1.Win.C1FlexGrid.SortColEventArgs)

    End Sub

    ''' <summary>
    ''' Called after a sort, this reapplies per-row formatting and the public-holiday filter to
    ''' every row below row 0.
    ''' </summary>
    Private Sub FormatGridRows(sender As System.Object, e As C1.Win.C1FlexGrid.SortColEventArgs)

        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim LastRow As Integer
        Dim Findval As String
        Dim row As Integer

        grid = Me.grdRequests

        LastRow = grid.Rows.Count - 1

        For row = 1 To LastRow
            ' UserData is cleared first, so a row without a holiday overlap carries an empty
            ' string rather than a value from the previous pass.
            grid.Rows(row).UserData = ""
            Findval = ""

            Dim sDate As String = Format(grid.Item(row, StringTable.StringTable.GetMessageText(67464)), StringTable.StringTable.GetMessageText(17108))
            Dim eDate As String = Format(grid.Item(row, StringTable.StringTable.GetMessageText(67484)), StringTable.StringTable.GetMessageText(17108))

            ' When CtrSent has text, three different markers are rewritten to the same replacement
            ' text and any tags are stripped. Both columns then take the intakedate style instead
            ' of the row striping.
            If Not String.IsNullOrEmpty(CStr(grid.Item(row, "CtrSent"))) Then
                grid.Item(row, "CtrSent") = grid.Item(row, "CtrSent").ToString.Replace(StringTable.StringTable.GetMessageText(12504), StringTable.StringTable.GetMessageText(12150))
                grid.Item(row, "CtrSent") = grid.Item(row, "CtrSent").ToString.Replace(StringTable.StringTable.GetMessageText(770396), StringTable.StringTable.GetMessageText(12150))
                grid.Item(row, "CtrSent") = grid.Item(row, "CtrSent").ToString.Replace(StringTable.StringTable.GetMessageText(70422), StringTable.StringTable.GetMessageText(12150))
                grid.Item(row, "CtrSent") = modSportal.StripTags(grid.Item(row, "CtrSent").ToString)

                grid.SetCellStyle(row, grid.Cols("ctrsent").Index, grid.Styles("intakedate"))
                grid.SetCellStyle(row, grid.Cols(StringTable.StringTable.GetMessageText(272256)).Index, grid.Styles("intakedate"))

            Else


                ' Rows without CtrSent text get striped styling, so row 1 uses Alternate and row 2
                ' uses Normal.
                If row Mod 2 <> 0 Then
                    grid.SetCellStyle(row, grid.Cols(StringTable.StringTable.GetMessageText(272256)).Index, grid.Styles.Alternate)
                    grid.SetCellStyle(row, grid.Cols("ctrsent").Index, grid.Styles.Alternate)
                Else
                    grid.SetCellStyle(row, grid.Cols(StringTable.StringTable.GetMessageText(272256)).Index, grid.Styles.Normal)
                    grid.SetCellStyle(row, grid.Cols("ctrsent").Index, grid.Styles.Normal)
                End If


            End If

            Dim PHList As New List(Of clPubHols.Entry)

            ' When PHolOverlap reports an overlap, the row's visibility follows chkcomplex and
            ' Findval, as left by the call, is kept in UserData.
            If PHolOverlap(sDate, eDate, Findval, PHList, True) Then
                If chkcomplex.Checked = True Then
                    grid.Rows(row).Visible = True
                Else
                    grid.Rows(row).Visible = False
                End If
                grid.Rows(row).UserData = Findval
            End If

        Next

        grid = Nothing
    End Sub

    Private Sub OnStaffLeaveRefresh(sender As System.Object, e As System.EventArgs)

        LoadStaffLeaves()
    End Sub

    Private Sub OnGridBeforeMouseDown(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs)

        ' Only right-clicks on non-fixed rows move the current row, so any action that follows a
        ' right-click applies to the row under the pointer.
        If e.Button <> MouseButtons.Right Then Exit Sub
        If Me.grdRequests.MouseRow < Me.grdRequests.Rows.Fixed Then Exit Sub
        Me.grdRequests.Row = Me.grdRequests.MouseRow

    End Sub

    Private Sub PrintRequestsGrid(sender As System.Object, e As System.EventArgs) Handles btnPrint.Click

        Dim clPrint As clGridPrint

        ' Column 0 is hidden only for the print job and shown again once Print returns.
        Me.grdRequests.Cols(0).Visible = False
        clPrint = New clGridPrint(Me.grdRequests, App.RosterHelpers.DefaultSiteName & StringTable.StringTable.GetMessageText(772618), "Leave Planner", True, True, Nothing, _comodFiles.Colours.Standard.AlternateRowBackColour, 1, Integer.MaxValue, True, 0)
        clPrint.Print()
        Me.grdRequests.Cols(0).Visible = True


    End Sub
End Class
End Namespace
