' Turns the costing grid into a read-only, sorted outline view with summed subtotal rows.
' NewLookSetGridStyle applies the theme font and colours and stripes the data rows. It then sorts
' on the first two columns and builds a tree, with optional group subtotals controlled by
' chkShowSubtotal plus an "Overall Total" row. Finally it freezes columns, sets alignment and
' formats, and recolours headers under the rebrand. Sorting must come before subtotalling because
' subtotals group consecutive equal values, and striping must be redone after it because inserted
' rows shift row indexes.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
    Partial Public Class uctBudget
        Inherits UserControl

        Protected Sub NewLookSetGridStyle()
            CType(grdCosting, C1FlexGrid).AllowEditing = False
            CType(grdCosting, C1FlexGrid).Cols(0).Visible = False

            Dim colWidth As Single = 12.0F

            'Setting theme cell style
            ApplyStyleColor(CType(grdCosting, C1FlexGrid).Styles.Normal, NewLook.Colours.modNewLookColours.REBRAND_FG)
            CType(grdCosting, C1FlexGrid).Styles.Normal.BackColor = GetBrandBackground()
            ApplyGridFont(GetParentForm(Me), CType(grdCosting, C1FlexGrid), GetCalcLabel(Me).Font, colWidth)

            Dim firstColumnName As String = StringResources2.StringTable.GetMessageText(235826)
            Dim secondColumnName As String = StringResources2.StringTable.GetMessageText(235862)

            ' The bold font goes only to the column looked up by message 181262; the other two
            ' columns then take that same style, but only when the first named column exists.
            With CType(grdCosting, C1FlexGrid)
                If .Cols.IndexOf(firstColumnName) >= 0 Then
                    .Cols(StringResources2.StringTable.GetMessageText(181262)).Style.Font = New Font(.Font, FontStyle.Bold)
                    .Cols(firstColumnName).Style = .Cols(StringResources2.StringTable.GetMessageText(181262)).Style
                    .Cols(secondColumnName).Style = .Cols(StringResources2.StringTable.GetMessageText(181262)).Style
                End If
                .Cols(0).Visible = True
            End With

            With CType(grdCosting, C1FlexGrid)
                'set colours
                For rowIndex As Integer = .Rows.Fixed To .Rows.Count - 1
                    If Not .Rows(rowIndex).IsNode Then
                        ' Rows are striped by index parity: with one fixed row, row 1 keeps the
                        ' normal colour and row 2 gets the alternate one.
                        If rowIndex Mod 2 = 0 Then
                            If AppSettings.ControlHelpers.CaptureInProgress AndAlso modRebrand.ENABLE_REBRAND Then
                                .Rows(rowIndex).StyleNew.BackColor = GetAltRowBackColor()
                            Else
                                .Rows(rowIndex).StyleNew.BackColor = FontApplier.GridStyler.SecondaryColor
                            End If
                        Else
                            .Rows(rowIndex).StyleNew.BackColor = .Styles.Normal.BackColor
                        End If
                    End If
                Next

                .SubtotalPosition = SubtotalPositionEnum.BelowData
                If chkShowSubtotal.Checked Then
                    ' Putting this column first among the scrollable columns makes it the group
                    ' column for the level-1 subtotals.
                    .Cols.Move(.Cols(StringResources2.StringTable.GetMessageText(319360)).Index, .Cols.Fixed + 0)
                End If

                'Sort rows
                .Sort(SortFlags.Ascending, 0, 1)

                'Outline Tree
                .Tree.Column = 0
                .Tree.Style = TreeStyleFlags.SimpleLeaf
                'have to set columns to subtotal
                For colIndex As Integer = .Cols.Fixed + 2 To .Cols.Count - 1
                    If chkShowSubtotal.Checked Then
                        .Subtotal(AggregateEnum.Sum, 1, .Cols.Fixed + 0, colIndex, StringResources2.StringTable.GetMessageText(35848))
                    End If
                    ' This runs for every summed column whether or not group subtotals are shown.
                    .Subtotal(AggregateEnum.Sum, 0, .Cols.Fixed + -1, colIndex, "Overall Total")
                Next
                .Tree.Show(2)

                ' After subtotalling, the moved column is shifted one place right if it still sits
                ' first.
                If .Cols(.Cols.Fixed).Name.Contains(StringResources2.StringTable.GetMessageText(319360)) Then
                    .Cols.Move(.Cols.Fixed, .Cols.Fixed + 1)
                End If

                'freeze cols
                .AllowFreezing = AllowFreezingEnum.Both
                ' Two frozen columns keep the label columns in view while the numeric columns
                ' scroll.
                .Cols.Frozen = 2
                .Cols.Fixed = 1
                .AllowMerging = AllowMergingEnum.FixedOnly
                .Rows(0).AllowMerging = True

                For colIndex As Integer = .Cols.Fixed To .Cols.Count - 1
                    ' The first scrollable column keeps its alignment; the right-align check below
                    ' overrides centring for matching names.
                    If colIndex > .Cols.Fixed AndAlso grdCosting.Cols(colIndex).Style IsNot Nothing Then
                        .Cols(colIndex).Style.TextAlign = TextAlignEnum.CenterCenter
                    End If
                    If (.Cols(colIndex).Name.Contains(StringResources2.StringTable.GetMessageText(247056)) Or .Cols(colIndex).Name.Contains(StringResources2.StringTable.GetMessageText(181262))) AndAlso .Cols(colIndex).Style IsNot Nothing Then
                        .Cols(colIndex).Style.TextAlign = TextAlignEnum.RightCenter
                    End If
                    If .Cols(colIndex).Name.Contains(StringResources2.StringTable.GetMessageText(573026)) Then
                        .Cols(colIndex).Format = StringResources2.StringTable.GetMessageText(17134)
                    Else
                        .Cols(colIndex).Format = StringResources2.StringTable.GetMessageText(552036)
                    End If
                Next

                For rowIndex As Integer = .Rows.Fixed To .Rows.Count - 1
                    If .Rows(rowIndex).IsNode Then
                        ' Subtotal nodes with an empty column 1 copy their caption from column 0,
                        ' since column 0 ends up zero width.
                        If grdCosting.Rows(rowIndex)(1) Is Nothing Then
                            Dim nodeCaption As Object = grdCosting.Rows(rowIndex)(0)
                            grdCosting.Rows(rowIndex)(1) = nodeCaption
                        End If
                    ElseIf rowIndex Mod 2 = 0 Then
                        If AppSettings.ControlHelpers.CaptureInProgress AndAlso modRebrand.ENABLE_REBRAND Then
                            .Rows(rowIndex).StyleNew.BackColor = GetAltRowBackColor()
                        Else
                            .Rows(rowIndex).StyleNew.BackColor = FontApplier.GridStyler.SecondaryColor
                        End If
                    Else
                        .Rows(rowIndex).StyleNew.BackColor = .Styles.Normal.BackColor
                    End If
                Next

                .Cols(0).Width = 0

                If AppSettings.ControlHelpers.CaptureInProgress AndAlso modRebrand.ENABLE_REBRAND Then
                    CType(grdCosting, C1FlexGrid).Styles.Fixed.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
                    CType(grdCosting, C1FlexGrid).Styles.Fixed.ForeColor = GetBrandForeground()
                    ' BelowData places the overall total last, so this colours that row.
                    CType(grdCosting, C1FlexGrid).Rows(grdCosting.Rows.Count - 1).Style.BackColor = If(UseRebrandDarkMode(), NewLook.Colours.modNewLookColours.REBRAND_DARK_GREY, Color.FromArgb(255, 221, 241, 214))
                End If
            End With

        End Sub

    End Class
End Namespace
