' Handles three actions on a leave and unavailability form: exporting to a calendar export dialog,
' expanding or collapsing staff groups, and opening a leave editor for a double-clicked grid row.
' The export handler works out an end date from whichever sources are included and passes it, with
' the include flags, to the export form. The double-click handler derives a date range from the
' clicked row, its group, or a run of per-day rows. After the editor returns OK, it saves leave,
' rereads leave and availability, then reapplies filters, so the grid shows the saved data.
Imports WelroDex.clEmployee
Imports WelroDex._comodMain
Imports WelroDex._comodForms
Imports C1.Win.C1FlexGrid
Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

    Private Sub ExportVcalClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim includeLeave As Boolean
        Dim includeAvailability As Boolean
        Dim lastLeaveDate, lastAvailabilityDate, exportToDate As Date
        Dim frm As Form

        ' Leave is included only when at least one leave date exists and it is not excluded;
        ' availability needs at least two grid rows and must not be excluded.
        includeLeave = gLeaveDates.Count > 0 AndAlso Not chkExcludeLeaveBooking.Checked
        includeAvailability = grdAvailability.Rows.Count > 1 AndAlso Not chkExcludeUnAvailability.Checked

        ' With neither source included, a message is shown and no export dialog opens.
        If Not (includeLeave Or includeAvailability) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(688590), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Try
            Dim today As Date = Now
            ' Both end dates default to one year from now and are replaced only when their source
            ' is included.
            lastLeaveDate = today.AddYears(1)
            today = Now
            lastAvailabilityDate = today.AddYears(1)
            exportToDate = New Date(1900, 1, 1)

            If gLeaveDates IsNot Nothing And includeLeave Then
                ' The last entry of gLeaveDates is taken as the leave end date.
                lastLeaveDate = gLeaveDates(gLeaveDates.Count - 1).getDateOfLeave
            End If

            If Avail.Count > 0 And includeAvailability Then
                ' Sorting a clone keeps Avail's own order intact; comparing second to first sorts
                ' by EndDate descending. Example: end dates 3 March and 9 June put 9 June at index
                ' 0.
                Dim sortedAvail As clAvailability = Clone(Of clAvailability)(Avail)
                sortedAvail.Sort(Function(first, second) Date.Compare(second.EndDate, first.EndDate))
                lastAvailabilityDate = sortedAvail(0).EndDate
            End If

            If includeLeave Then
                If includeAvailability Then
                    ' The later date wins, and a tie takes the leave date. Example: leave ending
                    ' 10 August and availability ending 2 July export up to 10 August.
                    If Date.Compare(lastLeaveDate, lastAvailabilityDate) >= 0 Then
                        exportToDate = lastLeaveDate
                    Else
                        exportToDate = lastAvailabilityDate
                    End If
                Else
                    exportToDate = lastLeaveDate
                End If
            ElseIf includeAvailability Then
                exportToDate = lastAvailabilityDate
            End If

            ' The export range always starts at the current time.
            frm = New frmExportVcal(Now, exportToDate, includeAvailability, includeLeave)
            Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
            CType(frm, frmExportVcal).ShowDialog()
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ShowByDayChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Starting at Rows.Fixed skips header rows; each group node follows chkExpAllStaff.
        For i As Integer = grdStaffOnLeave.Rows.Fixed To grdStaffOnLeave.Rows.Count - 1
            If grdStaffOnLeave.Rows(i).IsNode Then
                grdStaffOnLeave.Rows(i).Node.Expanded = chkExpAllStaff.Checked
            End If
        Next
    End Sub

    Private Sub GridCellDoubleClick(sender As Object, e As EventArgs)
        Dim hti As C1.Win.C1FlexGrid.HitTestInfo
        Dim lastName, firstName As String

        Dim xdte1, xdte2, xdte3 As Date
        Dim isNode As Boolean
        Dim sfrm As Form

        Dim row2get As Integer
        Dim row As String

        Dim cr As C1.Win.C1FlexGrid.CellRange
        Dim topRow, botRow As Integer

        ' Needs an Employee ID column, a selected row past row 0, and a hit test that lands on a
        ' cell.
        If grdStaffOnLeave.Cols.IndexOf("Employee ID") < 0 Then Exit Sub
        If grdStaffOnLeave.Row < 1 Then Exit Sub

        hti = Me.grdStaffOnLeave.HitTest()
        If hti.Row < 0 Or hti.Column < 0 Then Exit Sub

        ' lastName holds the Employee ID value. When it is empty but the Last column has text, as
        ' on a group row, the ID comes from the next row.
        lastName = CStr(grdStaffOnLeave.Rows(grdStaffOnLeave.Row)("Employee ID"))
        firstName = CStr(grdStaffOnLeave.Rows(grdStaffOnLeave.Row)("Last"))

        If lastName Is Nothing AndAlso firstName <> "" Then
            lastName = CStr(grdStaffOnLeave.Rows(grdStaffOnLeave.Row + 1)("Employee ID"))
        End If

        ' xdte1 starts at the latest possible date and xdte2 at year 1000, so the first dated row
        ' sets both the minimum and the maximum.
        xdte3 = CDate("01/01/1000")
        xdte1 = Date.MaxValue
        xdte2 = CDate("01/01/1000")

        isNode = grdStaffOnLeave.Rows(hti.Row).IsNode

        If chkShowByDay.Checked Then
            ' Finds the employee's first row from the clicked row down. The loop then walks
            ' consecutive rows while both the ID and this column value match, skipping
            ' Date.MinValue entries. Example: rows dated 4, 5 and 6 May give xdte1 4 May and xdte2
            ' 6 May.
            row2get = grdStaffOnLeave.FindRow(lastName, hti.Row, 0, False, True, False)
            row = CStr(grdStaffOnLeave.Item(row2get, StringTable.StringTable.GetMessageText(564648)))

            Do While row2get <= grdStaffOnLeave.Rows.Count - 1
                If grdStaffOnLeave.Rows(row2get)("Employee ID") = lastName Then
                    If grdStaffOnLeave.Item(row2get, StringTable.StringTable.GetMessageText(564648)) = row Then
                        If grdStaffOnLeave.Rows(row2get)(StringTable.StringTable.GetMessageText(682116)) <> Date.MinValue Then
                            If xdte1 > grdStaffOnLeave.Rows(row2get)(StringTable.StringTable.GetMessageText(682116)) Then
                                xdte1 = CDate(grdStaffOnLeave.Rows(row2get)(StringTable.StringTable.GetMessageText(682116)))
                            End If
                            If xdte2 < grdStaffOnLeave.Rows(row2get)(StringTable.StringTable.GetMessageText(682116)) Then
                                xdte2 = CDate(grdStaffOnLeave.Rows(row2get)(StringTable.StringTable.GetMessageText(682116)))
                            End If
                        End If
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
                row2get += 1
            Loop
        ElseIf Not isNode Then
            ' A detail row supplies its own FromDate and ToDate.
            xdte1 = CDate(grdStaffOnLeave.Item(hti.Row, "FromDate"))
            xdte2 = CDate(grdStaffOnLeave.Item(hti.Row, "ToDate"))
        Else
            'find the rows of this group
            cr = grdStaffOnLeave.Rows(hti.Row).Node.GetCellRange()
            ' The node's range includes the node row itself, so detail rows start one below it. A
            ' group with no detail rows exits.
            topRow = cr.TopRow + 1
            botRow = cr.BottomRow

            If topRow > botRow Then Exit Sub

            xdte1 = CDate(grdStaffOnLeave.Item(topRow, "FromDate"))
            xdte2 = CDate(grdStaffOnLeave.Item(botRow, "ToDate"))
        End If

        ' Both editor forms get the same range, employee ID and arguments.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            sfrm = New frmLeaveSpecific(xdte1, xdte2, Me, "", lastName, StringTable.StringTable.GetMessageText(12132), True)
        Else
            sfrm = New frmNewLookLeaveSpecific(xdte1, xdte2, Me, "", lastName, StringTable.StringTable.GetMessageText(12132), True)

        End If

        If DialogResult.OK = sfrm.ShowDialog(Me) Then
            xdte3 = Now
            ' Leave is saved under the current year before the reload and filter pass.
            SaveLeaveDates(xdte3.Year.ToString, Nothing, Nothing)
            ReadLeaveAndAvailability(True)
            _filtersApplied = True
            ApplyFilters()
        End If
        sfrm = Nothing

    End Sub

End Class
End Namespace
