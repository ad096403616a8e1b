' Fills one row of the sales grid from a list of values, applying headings, edit permission,
' colours and optional wage-tolerance highlighting. The caller's row index is shifted before the
' row is touched. Each value is then written into a column found by name, and the last value goes
' to a separately named column. When split sales is on, each written cell gets its own style so
' its colours can be set independently. Finally the row's node flag and heading suffix reflect
' whether amounts show as dollars.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl


    ' TASK 240615_021: added new parameter for showing amounts as dollars (and not percentage)
    Private Sub _AddRow(ByVal IsReadOnly As Boolean, _
                        ByVal RowIndex As Integer, _
                        ByVal Heading As String, _
                        ByVal HeaderTag As String, _
                        ByVal TextColour As System.Drawing.Color, _
                        ByVal FillColour As System.Drawing.Color, _
                        ByVal Values As List(Of Single), _
                        ByVal ValueForeColour As System.Drawing.Color, _
                        ByVal ValueBackColour As System.Drawing.Color, _
                        ByVal IsWagePercentage As Boolean, Optional ByVal showDollars As Boolean = False)

        ' The upper bound is 14 or 7, so the loop below runs over 15 or 8 slots. Only the first
        ' Values.Count of them are written.
        Dim values_to_loop_over(If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7)) As String
        Dim week_column As Integer
        Dim week_cell As Object
        Dim column_name As String
        Dim week_total_value As Object
        Dim NewGUID As System.Guid
        Dim NewGUIDString As String

        week_column = CallByName(CallByName(grdSales, StringTable.StringTable.GetMessageText(1009880), CallType.Get, ""), StringTable.StringTable.GetMessageText(444310), CallType.Get)

        ' The row actually written is the caller's index plus this offset. The split-sales test
        ' below subtracts it again to recover the caller's position.
        RowIndex += grdSales.Rows.DefaultSize

        ' In split mode, every row except the one at the projected-sales position within its
        ' department block gets an indented heading.
        If mbSplitSales AndAlso ((RowIndex - grdSales.Rows.DefaultSize) Mod LINES_PER_DEPARTMENT) <> PROJ_SALES_LINE_OFFSET Then
            Heading = SPACER + Heading
        End If

        grdSales.Rows(RowIndex).AllowEditing = Not IsReadOnly
        CallByName(grdSales.Rows(RowIndex), StringTable.StringTable.GetMessageText(529106), CallType.Let, 0, Heading)
        ' Stores the caller's tag on the row so it can be identified later without parsing the
        ' heading.
        grdSales.Rows(RowIndex).UserData = HeaderTag

        ' TASK: 201213_037: make the text and fill colours configurable
        ' TASK 201416_022: split sales percentage amounts across 2 lines to make data entry easier
        If mbSplitSales Then
            grdSales.Rows(RowIndex).Style.ForeColor = TextColour
            grdSales.Rows(RowIndex).Style.BackColor = FillColour
        End If

        For cell_ref = 0 To values_to_loop_over.Length - 1

            week_cell = grdSales.Rows(RowIndex)
            If cell_ref < Values.Count Then
                column_name = StringTable.StringTable.GetMessageText(595032) + cell_ref.ToString()
                ' Columns are found by a name built from a fixed prefix plus the value's position.
                week_column = CInt(CallByName(grdSales.Cols, StringTable.StringTable.GetMessageText(16690), CallType.Get, column_name))
                ' The final value is redirected to a separately named column rather than its
                ' numbered one. With 8 weekly values, value 7 lands there.
                If cell_ref = Values.Count - 1 Then
                    week_column = CInt(CallByName(grdSales.Cols, StringTable.StringTable.GetMessageText(16690), CallType.Get, StringTable.StringTable.GetMessageText(181262)))
                End If
                ' A negative lookup result means no such column, and that value is silently
                ' skipped.
                If week_column >= 0 Then
                    CallByName(week_cell, StringTable.StringTable.GetMessageText(529106), CallType.Let, week_column, FormattedCellValue(RowIndex, Values(cell_ref)))
                    ' Reads any style already attached to this cell.
                    week_total_value = grdSales.GetCellRange(RowIndex, week_column).Style
                    NewGUID = System.Guid.NewGuid()
                    NewGUIDString = NewGUID.ToString()

                    ' TASK: 201213_037: make the text and fill colours configurable
                    ' TASK 201416_022: split sales percentage amounts across 2 lines to make data entry easier
                    If week_total_value Is Nothing AndAlso mbSplitSales Then
                        If Not CallByName(CallByName(grdSales, StringTable.StringTable.GetMessageText(1004672), CallType.Get), StringTable.StringTable.GetMessageText(73004), CallType.Get, NewGUIDString) Then
                            week_total_value = CallByName(CallByName(grdSales, StringTable.StringTable.GetMessageText(1004672), CallType.Get), StringTable.StringTable.GetMessageText(29900), CallType.Get, NewGUIDString, CallByName(CallByName(grdSales, StringTable.StringTable.GetMessageText(1004672), CallType.Get), StringTable.StringTable.GetMessageText(32746), CallType.Get))
                            CallByName(week_total_value, StringTable.StringTable.GetMessageText(28156), CallType.Let, New Object() {Nothing})
                        End If
                        week_total_value = CallByName(grdSales, StringTable.StringTable.GetMessageText(1004672), CallType.Get, NewGUIDString)
                    End If

                    If mbSplitSales Then
                        CallByName(grdSales, StringTable.StringTable.GetMessageText(702486), CallType.Method, RowIndex, week_column, week_total_value)
                    End If

                    ' Highlighting takes priority over split colours. With a tolerance of 30, a
                    ' value of 32.5 or exactly 0 is highlighted.
                    If IsWagePercentage AndAlso _comodFiles.SiteSettings.HighlightAboveWageTolerance AndAlso (Values(cell_ref) > _comodFiles.SiteSettings.WagePercentTolerance OrElse Values(cell_ref) = 0.0) Then
                        CallByName(grdSales, StringTable.StringTable.GetMessageText(702486), CallType.Method, RowIndex, week_column, CallByName(grdSales, StringTable.StringTable.GetMessageText(1004672), CallType.Get, StringTable.StringTable.GetMessageText(1008670)))
                    ElseIf mbSplitSales Then
                        ' Only the slot at the array's last index (14 or 7) takes the row colours.
                        ' This requires Values to fill every slot.
                        If cell_ref = values_to_loop_over.Length - 1 Then
                            week_total_value.ForeColor = TextColour
                            week_total_value.BackColor = FillColour
                        Else
                            week_total_value.ForeColor = ValueForeColour
                            week_total_value.BackColor = ValueBackColour
                        End If
                    End If
                End If
            End If
            week_cell = Nothing
        Next

        grdSales.Rows(RowIndex).IsNode = Not showDollars
        ' The Contains check stops the suffix being appended again when the same row is refilled.
        If showDollars AndAlso Not grdSales(RowIndex, 0).ToString.Contains(StringTable.StringTable.GetMessageText(36696)) Then grdSales(RowIndex, 0) &= StringTable.StringTable.GetMessageText(578876)

    End Sub
End Class
End Namespace
