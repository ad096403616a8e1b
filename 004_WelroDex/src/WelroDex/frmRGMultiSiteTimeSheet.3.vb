' Lays out and validates the multi-site timesheet report grid. FormatHeadings builds a two-row
' fixed header, with captions in row 0 and "Hrs" or "Bal" in row 1. It then styles data cells and,
' if asked, hides columns that hold only zeros or blanks, and finishes by calling
' C1ReportGridLoaded to resize the rows. ValidTabInfo checks the input on one tab, shows all its
' messages in a single dialog and passes the selected sites to the staff selector. SiteGridChanged
' switches the date control between period and date-range modes by site count, then reloads staff.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGMultiSiteTimeSheet
    Inherits frmRGBaseReport

    Public Sub FormatHeadings()

        Dim HeaderCols As SortedList(Of String, String)
        Dim LastHeadingStart As Integer
        Dim ColName As String
        Dim ColHeading As String
        Dim HeadingCol As Integer
        Dim Col As Integer
        Dim IsBlank As Boolean
        Dim ColKey As String
        Dim MatchDefault As Boolean
        Dim MatchFixed As Boolean
        Dim RowNo As Integer
        Dim CellValue As Object
        Dim KeyCol As Integer
        Dim HeadingIndex As Integer

        ' Repainting is suspended so the many style and size changes below redraw once, when
        ' Redraw is restored at the end.
        ReportGrid.Redraw = False
        ReportGroup.RemoveGroupFilterRow()

        ReportGrid.Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
        ReportGrid.Styles.Fixed.WordWrap = True
        ReportGrid.AutoSizeRows()

        ' Each style is created only when absent, so later calls reuse the existing style instead
        ' of adding it again.
        If Not ReportGrid.Styles.Contains("Highlight") Then
            Dim HighlightStyle As CellStyle = ReportGrid.Styles.Add("Highlight", ReportGrid.Styles("Normal"))
            HighlightStyle.BackColor = GetHighlightColor()
            HighlightStyle.Font = New Font(HighlightStyle.Font, FontStyle.Italic)
        End If

        If Not ReportGrid.Styles.Contains("Heading1") Then
            Dim FixedColStyle As CellStyle = ReportGrid.Styles.Add("Heading1", ReportGrid.Styles("Normal"))
            FixedColStyle.BackColor = Color.Yellow
            FixedColStyle.Font = New Font(FixedColStyle.Font, FontStyle.Italic)
        End If

        ReportGrid.AllowFiltering = False
        ReportGrid.AllowMerging = AllowMergingEnum.FixedOnly
        ReportGrid.Rows(0).AllowMerging = True

        ' Resets to one fixed row and then inserts a second row, so row 0 holds captions and row 1
        ' holds the Hrs/Bal sub-labels.
        ReportGrid.Rows.Fixed = 1
        If ReportGrid.Rows.Fixed = 1 Then
            ReportGrid.Rows.Insert(1)
            ReportGrid.Rows.Fixed = 2
        End If

        ReportGrid.Rows(1).Style = ReportGrid.Rows(0).Style
        ReportGrid.Rows(0).AllowMerging = True
        ReportGrid.Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter

        HeaderCols = New SortedList(Of String, String)
        HeaderCols = Clone(ColumnCaptions)

        ' SortedList.Add throws if ColumnCaptions already has a "WorkSiteID" or "Balance" key.
        HeaderCols.Add("WorkSiteID", "WorkSiteID")
        HeaderCols.Add("Balance", "Balance")

        LastHeadingStart = HeaderCols.Count - 1

        ' For each key K, the hours column is named "K<br/>" and the balance column "K<br/>Bal".
        ' For example, key "Balance" looks up "Balance<br/>" and "Balance<br/>Bal". IndexOf
        ' returns -1 for a name not in the grid, and that heading is skipped.
        For HeadingIndex = 0 To LastHeadingStart

            ColName = HeaderCols.Keys(HeadingIndex) & "<br/>"
            ColHeading = HeaderCols.Keys(HeadingIndex) & "<br/>Bal"
            KeyCol = ReportGrid.Cols.IndexOf(ColName)
            HeadingCol = ReportGrid.Cols.IndexOf(ColHeading)

            If KeyCol >= 0 Then
                ' Before the caption is placed, each "<br>" marker in it is swapped for a fixed
                ' character.
                ReportGrid.Rows(0)(KeyCol) = HeaderCols.Values(HeadingIndex).Replace("<br>", ChrW(12296)).Trim
                ReportGrid.Rows(1)(KeyCol) = "Hrs"
                ReportGrid.AutoSizeCol(KeyCol)
            End If

            If HeadingCol >= 0 Then
                ReportGrid.Rows(0)(HeadingCol) = HeaderCols.Values(HeadingIndex).Replace("<br>", ChrW(12296)).Trim
                ReportGrid.Rows(1)(HeadingCol) = "Bal"
                ReportGrid.AutoSizeCol(HeadingCol)
            End If

        Next HeadingIndex

        ReportGrid.AutoSizeRow(0)
        ReportGrid.AutoSizeRow(1)

        ' Skips the group columns at the left. A Groups value of "Site,Employee" splits into 2
        ' entries, so the scan starts at column 2.
        For Col = ReportGroup.Groups.Split(","c).ToList.Count To ReportGrid.Cols.Count - 1

            IsBlank = True
            ColKey = ReportGrid.Cols(Col).Name
            ' Strips "Hrs" and "Bal" from the column name so it matches the caption dictionaries.
            ' When both match, the Heading1 style is set after Heading2 and wins.
            ColKey = ColKey.Replace("Hrs", "").Replace("Bal", "").Trim
            MatchDefault = HeadingCaptions.ContainsKey(ColKey)
            MatchFixed = ColumnHeadings.ContainsKey(ColKey)

            If ReportGrid.Cols(Col).Visible Then
                ' Scans data rows only: fixed header rows and group node rows are left alone. A
                ' read that throws is swallowed, and that cell stays unstyled.
                For RowNo = ReportGrid.Rows.Fixed To ReportGrid.Rows.Count - 1
                    If Not ReportGrid.Rows(RowNo).IsNode Then
                        Try
                            If Not IsDBNull(ReportGrid(RowNo, Col)) Then
                                CellValue = ReportGrid(RowNo, Col)
                                If CellValue IsNot Nothing Then
                                    ' A cell counts as blank only when its text is "0" or empty; any
                                    ' other non-null value marks the column as used.
                                    If Not (CellValue.ToString = "0" OrElse String.IsNullOrEmpty(CellValue.ToString)) Then
                                        IsBlank = False
                                    End If
                                    If MatchDefault Then
                                        ReportGrid.SetCellStyle(RowNo, Col, ReportGrid.Styles("Heading2"))
                                    End If
                                    If MatchFixed Then
                                        ReportGrid.SetCellStyle(RowNo, Col, ReportGrid.Styles("Heading1"))
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        ' Once a non-blank cell is found, the scan of this column stops unless
                        ' show-all is ticked or the column is a fixed one. Rows below that cell
                        ' then get no style.
                        If Not IsBlank And Not chkShowAllColumns.Checked And Not MatchFixed Then
                            Exit For
                        End If
                    End If
                Next RowNo

                ' Hides a column only when every cell scanned was blank. Columns already hidden
                ' are never scanned and keep their visibility.
                If chkRemoveBlankColumns.Checked Then
                    ReportGrid.Cols(Col).Visible = Not IsBlank
                End If
            End If

        Next Col

        ReportGrid.Redraw = True

        ' Called directly with Nothing arguments; the handler does not read them.
        C1ReportGridLoaded(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Autosizes all rows, then the two header rows again, so the wrapped captions in the fixed
    ''' rows fit.
    ''' </summary>
    Public Sub C1ReportGridLoaded(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ReportGrid.Redraw = False

        ReportGrid.AutoSizeRows()
        ReportGrid.AutoSizeRow(0)
        ReportGrid.AutoSizeRow(1)

        ReportGrid.Redraw = True

    End Sub

    ''' <summary>
    ''' Tab indexes other than 0–2 add no messages and pass. The result comes from the message count
    ''' alone, so the per-case flags only decide the staff-list update.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean

        Dim SaveTabInfo As Boolean = True
        Dim ReportDescriptor As String
        Dim Validation As List(Of String)
        Dim ValidationMsg As String

        Validation = New List(Of String)

        Select Case TabIndex
            Case 0
                ' SiteListSelection(False) is compared as a number; zero fails this tab.
                If SiteListSelection(False) = 0 Then
                    Validation.Add("No Sites were selected.")
                    SaveTabInfo = False
                End If

            Case 1
                ' A start date equal to the end date is accepted.
                SaveTabInfo = DateRangeOrPeriodSelection.dtpStart.Value <= DateRangeOrPeriodSelection.dtpEnd.Value
                If SaveTabInfo = False Then
                    Validation.Add("The start date is after the end date.")
                    SaveTabInfo = False
                End If
            Case 2
                SaveTabInfo = chkIncludePayrollStaff.Checked Or chkNonPayrollStaff.Checked
                If SaveTabInfo = False Then
                    Validation.Add("No Staff were selected.")
                    SaveTabInfo = False
                End If
        End Select

        If SaveTabInfo = True Then
            If SiteListSelection(False) > 0 Then
                ' The staff selector gets the chosen sites only after this tab passes, sites are
                ' selected and the selector reports it needs an update.
                If StaffSelection.UpdateNeeded = True Then
                    StaffSelection.SiteList = SiteListSelection.SelectedSitesGarviDexList
                End If
            End If
        End If

        SaveTabInfo = Validation.Count = 0

        ReportDescriptor = ""

        ' Messages are joined with CRLF so they appear in one dialog.
        For Each ValidationMsg In Validation
            ReportDescriptor = ReportDescriptor & ValidationMsg & vbCrLf
        Next

        If ReportDescriptor <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ReportDescriptor, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return SaveTabInfo
    End Function

    Public Sub SiteGridChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Period selection is offered for zero or one site, except at a payroll bureau in a centralised
        ' setup, which picks dates only (LoadSteps); several sites allow only a date range.
        If SiteListSelection(False) <= 1 Then
            DateRangeOrPeriodSelection.SiteList = SiteListSelection.SelectedSitesGarviDexList
            DateRangeOrPeriodSelection.ShowPeriodSel = Not (_comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau)
        Else
            DateRangeOrPeriodSelection.ShowPeriodSel = False
            DateRangeOrPeriodSelection.ShowDateSel = True
        End If
        ' Staff choices are reloaded after every site change, whichever date mode was chosen.
        LoadStaffSel(sender, e)

    End Sub
End Class
End Namespace
