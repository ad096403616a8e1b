' Builds the sales grid on the end-of-day form for the selected day and then may offer to pull in
' missing sales. The grid gets one column per cost centre or department, or a single sales column,
' plus an optional lotto column; it has a single row. Figures come from the timesheet day at
' mtTimesheetStartDate plus miDayIndexBase14, keyed by cost centre, department or lotto name. The
' cell-change handler is detached while the grid is rebuilt and filled, and reattached on every
' path that got past the first check. When the first cell is still blank, it either prompts for or
' starts ReloadSales, depending on whether the sales day is in the past.
Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

    Private Sub ConfigureSalesGrid(ByVal pbHideTimes As Boolean)
        Dim col1a As DataGridViewColumn
        Dim lsDepts As List(Of String)
        Dim k As Color
        Dim l As Color
        Dim bColumnPerDepartment As Boolean
        Dim sngCostCentreSales As Single
        Dim sngDeptSales As Single
        Dim sngSales As Single
        Dim sngLottoSales As Single
        Dim lShowHS As Boolean
        Dim dtNow As Date
        Dim dtSalesDay As Date
        Dim sInterface As String
        Dim sMsg As String

        '
        ' Nothing to do unless sales are shown, or sales are forced by cost centre
        '
        If Not (_comodFiles.SiteSettings.ShowSales OrElse (_comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre)) Then
            Return
        End If

        ' Filling cells below would otherwise raise HandleGridCellChanged for each value written,
        ' so the handler stays off until the grid is complete.
        RemoveHandler grdSales.CellValueChanged, AddressOf HandleGridCellChanged

        ' In by-department end-of-day without site-level department sales the grid is hidden; the
        ' handler must still be reattached before returning, or later edits would go unhandled.
        If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso Not _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
            grdSales.Visible = False
            AddHandler grdSales.CellValueChanged, AddressOf HandleGridCellChanged
            Return
        End If

        grdSales.Rows.Clear()
        grdSales.Columns.Clear()
        grdSales.Visible = True

        '
        ' Separate column for each department / cost centre ?
        '
        If (_comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0) OrElse (_comodFiles.GarviDex.SeparateSalesByDepartment AndAlso _comodFiles.GarviDex.Departments.Count > 0) Then
            ' Stays False, its default, unless departments or separate department sales are
            ' configured; the forced cost-centre setting can still turn it on below.
            bColumnPerDepartment = _comodFiles.SiteSettings.SiteLevelSalesByDepartment
        End If

        If Not bColumnPerDepartment Then
            bColumnPerDepartment = (_comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre)
        End If

        If bColumnPerDepartment Then
            lsDepts = New List(Of String)

            If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then
                ' Works on a clone, so the grid setup never shares the settings list itself.
                lsDepts = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.CostCentres)
            Else
                lsDepts = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.GetAllDepartmentNames())
            End If

            For c As Integer = 0 To lsDepts.Count - 1
                '
                ' Add separate column for each department / cost centre
                '
                col1a = New DataGridViewColumn
                col1a.HeaderText = lsDepts(c)
                col1a.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                col1a.DefaultCellStyle.Format = ""
                col1a.CellTemplate = New DataGridViewTextBoxCell
                col1a.CellTemplate.Style.Format = ""
                col1a.Width = 100

                ' k and l receive the department's fore and back colours, which are applied to the
                ' column's cells.
                _comodFiles.Colours.GetDeptColours(lsDepts(c), k, l)
                col1a.DefaultCellStyle.ForeColor = k
                col1a.DefaultCellStyle.BackColor = l

                ' Filtered-out columns are hidden rather than skipped, so each column's index
                ' still matches its position in lsDepts.
                If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso Not msDepartmentFilter.Contains(lsDepts(c)) Then
                    col1a.Visible = False
                End If

                grdSales.Columns.Add(col1a)
            Next c
        Else
            '
            ' Single sales column
            '
            col1a = New DataGridViewColumn
            col1a.HeaderText = CStr(LookupById(181262))
            col1a.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            col1a.DefaultCellStyle.Format = ""
            col1a.CellTemplate = New DataGridViewTextBoxCell
            col1a.CellTemplate.Style.Format = ""
            col1a.Width = 100
            grdSales.Columns.Add(col1a)
        End If

        If _comodFiles.GarviDex.ShowXLottoFigures Then
            col1a = New DataGridViewColumn
            col1a.HeaderText = CStr(LookupById(622094))
            col1a.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            col1a.DefaultCellStyle.Format = ""
            col1a.CellTemplate = New DataGridViewTextBoxCell
            col1a.CellTemplate.Style.Format = ""
            col1a.Width = 100
            grdSales.Columns.Add(col1a)
        End If

        ' The grid always has exactly one row; its header text depends on UseSales.
        grdSales.Rows.Add()
        grdSales.Rows(0).HeaderCell.Value = CStr(LookupById(237440)) & CStr(If(_comodFiles.SiteSettings.UseSales, StringTable.StringTable.GetMessageText(191182), LookupById(622112)))

        '
        ' Pour out actual sales to the datagrid
        '
        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then
            For ic As Integer = 0 To _comodFiles.GarviDex.CostCentres.Count - 1
                ' Cell ic is written for cost centre ic, matching the columns built from the same
                ' CostCentres list in the same order.
                sngCostCentreSales = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(_comodFiles.GarviDex.CostCentres(ic)).ActualSales

                ' Zero sales are shown as a blank cell, not "0"; the fetch prompt further down
                ' relies on a blank first cell.
                If sngCostCentreSales <> 0 Then
                    grdSales.Rows(0).Cells(ic).Value = Format(sngCostCentreSales, CStr(LookupById(17134)))
                Else
                    grdSales.Rows(0).Cells(ic).Value = ""
                End If
            Next ic

        ElseIf _comodFiles.SiteSettings.SiteLevelSalesByDepartment AndAlso bColumnPerDepartment Then
            For i As Integer = 0 To _comodFiles.GarviDex.Departments.Count - 1
                ' Cell i is filled from the department at index i of Departments.
                sngDeptSales = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(_comodFiles.GarviDex.Departments(i).Name).ActualSales

                If sngDeptSales <> 0 Then
                    grdSales.Rows(0).Cells(i).Value = Format(sngDeptSales, CStr(LookupById(17134)))
                Else
                    grdSales.Rows(0).Cells(i).Value = ""
                End If
            Next i

        Else
            ' Everything goes into the one sales column, read from the day's entry with an empty
            ' key.
            sngSales = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo("").ActualSales

            If sngSales <> 0 Then
                grdSales.Rows(0).Cells(0).Value = Format(sngSales, StringTable.StringTable.GetMessageText(17134))
            Else
                grdSales.Rows(0).Cells(0).Value = ""
            End If
        End If

        If _comodFiles.GarviDex.ShowXLottoFigures Then
            sngLottoSales = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(StringTable.StringTable.GetMessageText(189624)).ActualSales

            If sngLottoSales <> 0 Then
                ' The lotto column was added last, so its cell is found as Cells.Count - 1 rather
                ' than by a fixed index.
                grdSales.Rows(0).Cells(grdSales.Rows(0).Cells.Count - 1).Value = Format(sngLottoSales, CStr(LookupById(17134)))
            Else
                grdSales.Rows(0).Cells(grdSales.Rows(0).Cells.Count - 1).Value = ""
            End If
        End If

        '
        ' Make room when the grid shows its horizontal scrollbar
        '
        If pbHideTimes Then
            lShowHS = False

            ' The grid's horizontal scrollbar is found among its child controls; only a visible
            ' one triggers the layout change.
            For Each oHS As HScrollBar In grdSales.Controls.OfType(Of HScrollBar)()
                If oHS.Visible Then
                    lShowHS = True
                    Exit For
                End If
            Next

            If lShowHS Then
                ' With the scrollbar showing, the times panel shrinks by 24 and the grid moves up
                ' and grows by 22. For example, Top 300 and Height 60 become Top 278 and Height
                ' 82.
                _pnlTimes.Height -= 24
                grdSales.Top -= 22
                grdSales.Height += 22
                Me.vscMain.Height -= 22
            End If
        End If

        '
        ' No sales yet - offer to fetch them from the POS interface
        '
        If _comodFiles.GarviDex.UsingRalderex AndAlso _comodFiles.LocOpts.ProcessSalesOnThisPC Then
            dtNow = Now

            ' A blank first cell means no sales were found for the day, because zero is shown as
            ' blank above.
            If Trim(Convert.ToString(grdSales.Rows(0).Cells(0).Value)) = "" Then
                ' The interface's display name is picked by using PosInterfaceType as an index
                ' into the list of names.
                sInterface = POSSalesSettings.SalesInterfaceNames()(CInt(_comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType))
                dtSalesDay = BaseDate.AddDays(_dayOffset)

                ' A sales day of today or later gets a Yes/No prompt first. A past day reloads
                ' without asking. For example, yesterday compares as -1 against today's date and
                ' goes straight to ReloadSales.
                If Date.Compare(dtSalesDay.Date, dtNow.Date) >= 0 Then
                    sMsg = CStr(LookupById(622140)) & sInterface & CStr(LookupById(4832)) & CStr(If(_comodFiles.SiteSettings.UseSales, LookupById(522544), StringTable.StringTable.GetMessageText(522516))) & CStr(LookupById(622190))

                    If WelroDex.MessageBox.modMessageBox.Show(Me, sMsg, StringTable.StringTable.GetMessageText(143256), MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = DialogResult.Yes Then
                        ReloadSales()
                    End If
                Else
                    ReloadSales()
                End If
            End If
        End If

        ' Reattached only after every cell is filled, including anything ReloadSales wrote.
        AddHandler grdSales.CellValueChanged, AddressOf HandleGridCellChanged

    End Sub

End Class
End Namespace
