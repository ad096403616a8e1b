Imports System
Imports System.IO
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports System.ServiceModel
Imports System.Math

Imports SolriNia
Imports ObsaTo

Imports System.Linq

Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl


#Region " Department Sales & Wages Forecasts "


    Public Sub LoadSalesbyDepartment(daysIndex As Int32)

        ' This sizing is overwritten per department at the assignment from MyDataLines.
        Dim salesValues(daysIndex) As Double
        'Remember the sales value could be positive or negative as POS sources can support quick refunds,
        'after the close of the day your sales forecast should be the net amount of POS transaction
        'remembering that whilst a wage per minute figure may rarely work on a grand net basis it can
        'be very useful to be able to select only sales departments for a particular wage group and arrive
        'a an sales average dollar per minute figure
        Dim MyDataLines As clUnSortedList(Of String, Double())

        Dim deptNames As List(Of String)
        Dim DeptName As String
        Dim departmentNameIndex As Int32
        Dim RowIndex As Int32
        Dim EvArgs As C1.Win.C1FlexGrid.RowColEventArgs

        MyDataLines = App.RosterHelpers.CurrentSales.LoadSalesForDepartment(_comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType, App.RosterHelpers.RosterDate, daysIndex, New List(Of String))

        ' No data lines means the grid is left as it was.
        If MyDataLines Is Nothing Then
            Exit Sub
        End If

        deptNames = New List(Of String)
        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then
            deptNames = _comodMain.Clone(_comodFiles.GarviDex.CostCentres)
        Else
            deptNames = _comodMain.Clone(_comodFiles.GarviDex.GetAllDepartmentNames)
        End If
        ' A non-empty filter replaces the department list outright. Any POS department outside it
        ' gets index -1 and is skipped.
        If msDepartmentFilter.Count > 0 Then
            deptNames = msDepartmentFilter
        End If

        ' The same property is set False here and True after the fill, followed by the method
        ' call. Keep these paired around the loop.
        CallByName(grdSales, CStr(GetResourceString(1010322)), CallType.Let, False)

        'Each set of data lines has an offset to the appropriate department - using the 
        'data lines we can quickly fill the info without having to search,  This whole
        'roster function is a bit display orientated so be carefull
        For keyIndex As Int64 = 0 To MyDataLines.Count - 1
            DeptName = MyDataLines.Keys(CInt(keyIndex))

            'Get the department Index in list.
            departmentNameIndex = deptNames.IndexOf(DeptName)
            salesValues = MyDataLines(DeptName)
            If departmentNameIndex >= 0 Then
                ' Each department owns a block of LINES_PER_DEPARTMENT rows, and its position in
                ' deptNames picks the block. For example, index 2 with 4 lines per department, an
                ' offset of 1 and a grid value of 1 gives row 2*4 + 1 + 1 = 10.
                RowIndex = CInt((departmentNameIndex * LINES_PER_DEPARTMENT) + ACT_SALES_LINE_OFFSET + CallByName(CallByName(grdSales, StringTable.StringTable.GetMessageText(82354), CallType.Get), CStr(GetResourceString(527512)), CallType.Get))

                If TypeOf grdSales Is C1FlexGrid Then
                    ' This only applies when grdSales is a C1FlexGrid. A department with no
                    ' matching row in column 1 is skipped, even though its computed row exists.
                    If CType(grdSales, C1FlexGrid).FindRow(DeptName & GetResourceString(4832), 1, 0, False, False, False) < 0 Then
                        Continue For
                    End If
                End If

                'assign sales for this department
                For dayIndex As Int32 = 0 To 6
                    ' First-week days 0 to 6 go to columns 1 to 7. salesValues needs at least 7
                    ' values.
                    Me.grdSales(RowIndex, dayIndex + 1) = FormattedCellValue(RowIndex, salesValues(dayIndex))

                    'This might be in a different roster file so first get the day index - may not start at 0
                    Dim iDay As Int32 = IndexOfSalesData(DeptName)
                    If iDay <> -1 Then
                        SalesData(iDay).ActualSales(dayIndex) = salesValues(dayIndex)
                    End If

                    EvArgs = New C1.Win.C1FlexGrid.RowColEventArgs(RowIndex, dayIndex + 1)
                    ' Totals are recalculated after every cell, so each day's value must be
                    ' written to the grid first.
                    grd_AfterEdit(grdSales, EvArgs)
                Next

                If _comodFiles.GarviDex.FortnightlyRoster Then
                    'second week of the fortnight
                    For dayIndex As Int32 = 7 To 13
                        ' Second-week days 7 to 13 go to columns 9 to 15, so column 8 is skipped
                        ' between the weeks. salesValues must hold 14 values here, or the index
                        ' fails.
                        Me.grdSales(RowIndex, dayIndex + 2) = FormattedCellValue(RowIndex, salesValues(dayIndex))

                        Dim iDayRoster As Int32 = IndexOfSalesData(DeptName)
                        If iDayRoster <> -1 Then
                            SalesData(iDayRoster).ActualSales(dayIndex) = salesValues(dayIndex)
                        End If

                        EvArgs = New C1.Win.C1FlexGrid.RowColEventArgs(RowIndex, dayIndex + 2)
                        grd_AfterEdit(grdSales, EvArgs)
                    Next
                End If
            End If
        Next

        CallByName(grdSales, CStr(GetResourceString(1010322)), CallType.Let, True)
        CallByName(grdSales, CStr(GetResourceString(494748)), CallType.Method)
    End Sub

    Private Sub LoadSales(daysIndex As Int32)

        Dim salesValues(daysIndex) As Double
        Dim EvArgs As C1.Win.C1FlexGrid.RowColEventArgs

        Select Case _comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType
            Case enmSalesType.RALDEREX, enmSalesType.Z_SOFTWARE, enmSalesType.BRIDATO_API, enmSalesType.BLUIZE, enmSalesType.MYOB

            Case enmSalesType.DOSHII

            Case enmSalesType.LOTS

            Case enmSalesType.HANDL

        End Select

        ' The department path is used only when POS sales of this type exist. Otherwise the
        ' whole-site figures go to row 2 below.
        If _comodFiles.GarviDex.SeparateSalesByDepartment OrElse _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
            If App.RosterHelpers.CurrentSales.HasSalesOfType(_comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType) Then
                LoadSalesbyDepartment(daysIndex)
                Exit Sub
            End If
        End If

        salesValues = CType(App.RosterHelpers.CurrentSales.LoadSalesForDay(_comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType, App.RosterHelpers.RosterDate, daysIndex), Double())

        'assign the daily sales to the relevent lines
        For dayIndex As Int32 = 0 To 6
            ' Whole-site actual sales always go to row 2 and SalesData(0).
            Me.grdSales(2, dayIndex + 1) = FormattedCellValue(2, salesValues(dayIndex))
            SalesData(0).ActualSales(dayIndex) = salesValues(dayIndex)

            EvArgs = New C1.Win.C1FlexGrid.RowColEventArgs(2, dayIndex + 1)
            grd_AfterEdit(grdSales, EvArgs)
        Next

        If _comodFiles.GarviDex.FortnightlyRoster Then
            'second week of the fortnight
            For dayIndex As Int32 = 7 To 13
                Me.grdSales(2, dayIndex + 2) = FormattedCellValue(2, salesValues(dayIndex))
                SalesData(0).ActualSales(dayIndex) = salesValues(dayIndex)

                EvArgs = New C1.Win.C1FlexGrid.RowColEventArgs(2, dayIndex + 2)
                grd_AfterEdit(grdSales, EvArgs)
            Next
        End If

    End Sub

#End Region

    Protected Sub updTotalBudgetWages_ValueChanged(sender As Object, e As System.EventArgs)
        ' The Decimal total is narrowed to Single for the roster.
        mRosterAPIv2_0.BudgetWages = CType(TotalBudgetWages, Single)
    End Sub

    Protected Sub btnSpreadEvenlyAccross_Click(sender As Object, e As EventArgs)
        Dim daysToSpreadAcross As Int32
        Dim spreadATotal As Single

        'Need to have a RowColEventArgs variable defined with the appropriate row and column
        'this variable is passed to grd_AfterEdit - it is used to recalculate
        'the totals after the sales have been edited.
        Dim EvArgs As C1.Win.C1FlexGrid.RowColEventArgs

        daysToSpreadAcross = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

        'get the total that we have to spread across
        spreadATotal = CSng(Math.Round(TotalBudgetWages / New Decimal(daysToSpreadAcross + 1), 2))

        If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then

            ' Answering No leaves the grid and the projected sales unchanged.
            If MessageBox.Show(Me, CStr(GetResourceString(1010338)) & SALES_TXT & StringTable.StringTable.GetMessageText(1010408) & SALES_TXT & StringTable.StringTable.GetMessageText(23088), StringTable.StringTable.GetMessageText(143256), MessageBoxButtons.YesNo) = DialogResult.Yes Then

                For dayIndex As Int32 = 0 To 6
                    'the last day takes the rounding difference so that the days add up to the total
                    If dayIndex = daysToSpreadAcross AndAlso Not _comodFiles.GarviDex.FortnightlyRoster Then
                        spreadATotal = CSng(TotalBudgetWages) - spreadATotal * daysToSpreadAcross
                    End If

                    'spread the amount evenly over the week
                    CallByName(CallByName(grdSales, StringTable.StringTable.GetMessageText(1004724), CallType.Get, 1), CStr(GetResourceString(529106)), CallType.Let, dayIndex + 1, FormattedCellValue(1, spreadATotal))
                    ' Projected sales always go to row 1 and SalesData(0), whichever branch runs.
                    SalesData(0).ProjectedSales(dayIndex) = spreadATotal

                    'update the totals to/from here
                    EvArgs = New C1.Win.C1FlexGrid.RowColEventArgs(1, dayIndex + 1)
                    grd_AfterEdit(grdSales, EvArgs)
                Next

                If _comodFiles.GarviDex.FortnightlyRoster Then
                    'do for the second wk
                    For dayIndex As Int32 = 7 To 13
                        If dayIndex = daysToSpreadAcross Then
                            ' This is reached only on day 13. For 1000 over a fortnight that is
                            ' 1000 - 71.43 * 13 = 71.41.
                            spreadATotal = CSng(TotalBudgetWages) - spreadATotal * daysToSpreadAcross
                        End If

                        CallByName(CallByName(grdSales, CStr(GetResourceString(1004724)), CallType.Get, 1), StringTable.StringTable.GetMessageText(529106), CallType.Let, dayIndex + 2, FormattedCellValue(1, spreadATotal))
                        SalesData(0).ProjectedSales(dayIndex) = spreadATotal

                        'update the totals to/from here
                        EvArgs = New C1.Win.C1FlexGrid.RowColEventArgs(1, dayIndex + 2)
                        grd_AfterEdit(grdSales, EvArgs)
                    Next
                End If
            End If
        Else
            'spread evenly over period
            For dayIndex As Int32 = 0 To 6
                'the last day takes the rounding difference so that the days add up to the total
                If dayIndex = daysToSpreadAcross AndAlso Not _comodFiles.GarviDex.FortnightlyRoster Then
                    spreadATotal = CSng(TotalBudgetWages) - spreadATotal * daysToSpreadAcross
                End If

                '<----load the data into the grid
                CallByName(CallByName(grdSales, CStr(GetResourceString(1004724)), CallType.Get, 1), StringTable.StringTable.GetMessageText(529106), CallType.Let, dayIndex + 1, FormattedCellValue(1, spreadATotal))
                SalesData(0).ProjectedSales(dayIndex) = spreadATotal

                'update the totals to/from here
                EvArgs = New C1.Win.C1FlexGrid.RowColEventArgs(1, dayIndex + 1)
                grd_AfterEdit(grdSales, EvArgs)
            Next

            If _comodFiles.GarviDex.FortnightlyRoster Then
                'do for the second wk
                For dayIndex As Int32 = 7 To 13
                    If dayIndex = daysToSpreadAcross Then
                        spreadATotal = CSng(TotalBudgetWages) - spreadATotal * daysToSpreadAcross
                    End If

                    CallByName(CallByName(grdSales, CStr(GetResourceString(1004724)), CallType.Get, 1), StringTable.StringTable.GetMessageText(529106), CallType.Let, dayIndex + 2, FormattedCellValue(1, spreadATotal))
                    SalesData(0).ProjectedSales(dayIndex) = spreadATotal

                    'update the totals to/from here
                    EvArgs = New C1.Win.C1FlexGrid.RowColEventArgs(1, dayIndex + 2)
                    grd_AfterEdit(grdSales, EvArgs)
                Next
                'end of the second week for fortnightlies.
            End If
        End If

    End Sub
End Class
End Namespace
