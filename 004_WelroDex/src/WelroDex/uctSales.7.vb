' Rebuilds the sales grid in four stages. First it collects the departments that pass both the
' department filter and the logged-in user's access rules. Next it fills SalesData with one
' clRosterSales per allowed department, or a single site-wide entry. It then recreates or reuses
' the C1FlexGrid and configures it mostly through late-bound CallByName calls whose member names
' come from GetResourceString and StringTable.StringTable.GetMessageText. Finally it sizes the
' rows from SalesData, writes each metric through the Update*IntoTable methods, and adds grand
' totals. CaptureInProgress reuses the existing grid, skips its placement steps and applies
' alternate row styling.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class uctSales
    Inherits UserControl

#Region "Populate Grid"


    ''' <summary>
    ''' Reads mPayUse, mRoster, mRosterAPIv1_0, mRosterAPIv2_0, mUseSub, mSubmittedInfo, miWidth and
    ''' miHeight, so these must be set before the call. Each call rebuilds SalesData from scratch.
    ''' Outside capture it also rebuilds the grid.
    ''' </summary>
    Private Sub PopulateGrid()

        ' The same roles list is handed to every clRosterSales built below, so all entries count
        ' worked hours against one role set.
        Dim roles As List(Of String) = _comodMain.GetRolesCountedInWorkedHours(mPayUse, False, True)
        Dim depts As New List(Of String)
        For dpt As Integer = 0 To _comodFiles.GarviDex.Departments.Count - 1
            Dim sDepartment As String = _comodFiles.GarviDex.Departments(dpt).Name
            ' A Nothing or empty msDepartmentFilter admits every department; otherwise only names
            ' it contains pass on to the access check.
            If msDepartmentFilter Is Nothing OrElse msDepartmentFilter.Count = 0 OrElse msDepartmentFilter.Contains(sDepartment) Then
                ' A department is accepted if any one condition holds: restrictions are off, the
                ' user is a system engineer, the user's AccessibleDepartments is empty, the list
                ' names the department, or the default site differs from the main site. For
                ' example, with restrictions on and a user limited to one department, only that
                ' department is added.
                If Not _comodFiles.Access.RestrictDepartments _
                    OrElse _comodFiles.Access.IsSystemEngineer _
                    OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 _
                    OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(sDepartment) _
                    OrElse App.RosterHelpers.DefaultSiteName <> _comodFiles.Access.MainSiteName Then
                    depts.Add(sDepartment)
                End If
            End If
        Next

        ' Clearing first keeps repeated calls from stacking entries on top of the previous build.
        SalesData.Clear()
        ' Per-department entries are built only when departments exist and the site setting asks
        ' for them. Otherwise a single entry with an empty department name covers the site. If
        ' every department is filtered out in department mode, SalesData ends up empty.
        If _comodFiles.GarviDex.Departments.Count > 0 AndAlso _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
            For dept As Integer = 0 To _comodFiles.GarviDex.Departments.Count - 1
                ' Iterating the department collection rather than depts keeps SalesData in
                ' department order, whatever order the filter lists them in.
                If depts.Contains(_comodFiles.GarviDex.Departments(dept).Name) Then
                    SalesData.Add(New clRosterSales(_comodFiles.GarviDex.Departments(dept).Name, App.RosterHelpers.RosterDate, mRoster, mRosterAPIv1_0, mRosterAPIv2_0, mUseSub, mSubmittedInfo, roles, True))
                End If
            Next
        Else
            SalesData.Add(New clRosterSales("", App.RosterHelpers.RosterDate, mRoster, mRosterAPIv1_0, mRosterAPIv2_0, mUseSub, mSubmittedInfo, roles, True))
        End If

        ' Outside capture the previous grid is disposed and replaced by a fresh instance. During
        ' capture the existing grid and its placement are kept.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            If grdSales IsNot Nothing Then CType(grdSales, C1FlexGrid).Dispose()
            grdSales = New C1FlexGrid()
        End If

        ' Holding the grid as Object makes the following CallByName calls late bound. Member names
        ' are resolved at run time from the string tables, so an unmatched name fails only when
        ' this line runs.
        Dim grid As Object = grdSales
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            ' Anchoring to all four edges makes the grid stretch with the control when it is
            ' resized.
            CallByName(grid, GetResourceString(1009060), CallType.Let, AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right)
        End If
        CallByName(grid, GetResourceString(29224), CallType.Let, GetResourceString(618676))
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            ' Assigns this control to a grid member by reference. This is skipped during capture,
            ' so a reused grid keeps its current assignment.
            CallByName(grid, GetResourceString(29424), CallType.Set, Me)
        End If
        CallByName(grid, GetResourceString(1009076), CallType.Method)
        CallByName(grid, GetResourceString(1009104), CallType.Let, VisualStyle.Office2010Blue)
        CallByName(grid, GetResourceString(28156), CallType.Set, New Font(CStr(GetResourceString(213860)), 8.5F))
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            ' Arguments are 3, 3, miWidth - 20 and miHeight - 130. For example, miWidth 800 and
            ' miHeight 600 give 3, 3, 780, 470. The same call is repeated after styling below.
            CallByName(grid, StringTable.StringTable.GetMessageText(1009130), CallType.Method, 3, 3, miWidth - 20, miHeight - 130)
        End If
        CallByName(grid, GetResourceString(1009152), CallType.Let, False)
        CallByName(grid, GetResourceString(1009178), CallType.Let, False)
        CallByName(grid, GetResourceString(1009204), CallType.Let, True)
        CallByName(grid, GetResourceString(1009234), CallType.Let, False)
        ' Row 0 receives the value 40 and, on the next line, a centred text alignment. Column 0 is
        ' given left alignment and the value 235 a few lines later.
        CallByName(CallByName(grid, GetResourceString(1004724), CallType.Get, 0), GetResourceString(29378), CallType.Let, 40)
        CallByName(CallByName(CallByName(grid, GetResourceString(1004724), CallType.Get, 0), GetResourceString(1009262), CallType.Get), GetResourceString(1004688), CallType.Let, TextAlignEnum.CenterCenter)
        CallByName(grid, StringTable.StringTable.GetMessageText(1009282), CallType.Let, CType(64, EditFlags))
        CallByName(CallByName(CallByName(grid, GetResourceString(1004660), CallType.Get, 0), StringTable.StringTable.GetMessageText(1009262), CallType.Get), GetResourceString(1004688), CallType.Let, TextAlignEnum.LeftCenter)
        CallByName(CallByName(grid, StringTable.StringTable.GetMessageText(1004660), CallType.Get, 0), GetResourceString(29364), CallType.Let, 235)
        CallByName(grid, GetResourceString(1009308), CallType.Let, SelectionModeEnum.Cell)
        CallByName(grid, GetResourceString(1009338), CallType.Let, HighLightEnum.Always)
        CallByName(CallByName(CallByName(CallByName(grid, StringTable.StringTable.GetMessageText(1004672), CallType.Get), StringTable.StringTable.GetMessageText(1009360), CallType.Get), StringTable.StringTable.GetMessageText(1009382), CallType.Get), GetResourceString(445492), CallType.Let, BorderStyleEnum.Raised)
        CallByName(CallByName(CallByName(grid, GetResourceString(1004672), CallType.Get), StringTable.StringTable.GetMessageText(1009360), CallType.Get), GetResourceString(28080), CallType.Let, Color.FromKnownColor(KnownColor.Highlight))
        CallByName(CallByName(CallByName(grid, GetResourceString(1004672), CallType.Get), GetResourceString(1009360), CallType.Get), StringTable.StringTable.GetMessageText(28102), CallType.Let, Color.FromKnownColor(KnownColor.HighlightText))
        ' The second style's fill and text colours are read back from the first style after the
        ' highlight colours are set above, so both styles share the system highlight pair.
        CallByName(CallByName(CallByName(grid, GetResourceString(1004672), CallType.Get), GetResourceString(1009398), CallType.Get), GetResourceString(28080), CallType.Let, CallByName(CallByName(CallByName(grid, GetResourceString(1004672), CallType.Get), StringTable.StringTable.GetMessageText(1009360), CallType.Get), StringTable.StringTable.GetMessageText(28080), CallType.Get))
        CallByName(CallByName(CallByName(grid, GetResourceString(1004672), CallType.Get), GetResourceString(1009398), CallType.Get), StringTable.StringTable.GetMessageText(28102), CallType.Let, CallByName(CallByName(CallByName(grid, StringTable.StringTable.GetMessageText(1004672), CallType.Get), StringTable.StringTable.GetMessageText(1009360), CallType.Get), StringTable.StringTable.GetMessageText(28102), CallType.Get))
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            ' Repeats the earlier call with the same arguments once all style changes are applied.
            CallByName(grid, GetResourceString(1009130), CallType.Method, 3, 3, miWidth - 20, miHeight - 130)
        End If
        ' The column collection's member is set to 0 and the row collection's to 1 before any
        ' columns are created below.
        CallByName(CallByName(grid, GetResourceString(1004660), CallType.Get), GetResourceString(29330), CallType.Let, 0)
        CallByName(CallByName(grid, StringTable.StringTable.GetMessageText(1004724), CallType.Get), GetResourceString(29330), CallType.Let, 1)
        CallByName(CallByName(grid, GetResourceString(1004660), CallType.Get), GetResourceString(1004710), CallType.Let, 0)
        CallByName(CallByName(grid, GetResourceString(1004660), CallType.Get), GetResourceString(1009412), CallType.Let, 1)

        ' Header text uses the normal style's font name in bold. Its size is fixed at 12 during
        ' capture and otherwise matches the normal style's size.
        Dim headerFont As New Font(CType(grdSales, C1FlexGrid).Styles.Normal.Font.Name, If(AppSettings.ControlHelpers.CaptureInProgress, 12.0F, CType(grdSales, C1FlexGrid).Styles.Normal.Font.Size), FontStyle.Bold)

        ' errorStyle is obtained by name from the style collection, passing another style as the
        ' second argument. It then gets the header font at regular weight and the error fill and
        ' text colours, converted from ARGB integers.
        Dim errorStyle As Object = CallByName(CallByName(grid, GetResourceString(1004672), CallType.Get), StringTable.StringTable.GetMessageText(29900), CallType.Get, StringTable.StringTable.GetMessageText(1008670), CallByName(CallByName(grid, GetResourceString(1004672), CallType.Get), GetResourceString(32746), CallType.Get))
        CallByName(errorStyle, GetResourceString(28156), CallType.Set, New Font(headerFont.Name, headerFont.Size, FontStyle.Regular))
        CallByName(errorStyle, GetResourceString(28080), CallType.Let, Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftFillColour))
        CallByName(errorStyle, StringTable.StringTable.GetMessageText(28102), CallType.Let, Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftTextColour))

        ' A header variant of the error colours, using the bold header font.
        Dim errorHeaderStyle As Object = CallByName(CallByName(grid, GetResourceString(1004672), CallType.Get), StringTable.StringTable.GetMessageText(29900), CallType.Get, GetResourceString(1008648))
        CallByName(errorHeaderStyle, StringTable.StringTable.GetMessageText(28156), CallType.Set, headerFont)
        CallByName(errorHeaderStyle, GetResourceString(28080), CallType.Let, Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftFillColour))
        CallByName(errorHeaderStyle, GetResourceString(28102), CallType.Let, Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftTextColour))

        ' The same late-bound call on the column collection is made once per column below. Each
        ' returned object is configured as one column, in the order they appear here.
        Dim firstCol As Object = CallByName(CallByName(grid, GetResourceString(1004660), CallType.Get), GetResourceString(29900), CallType.Get)
        CallByName(firstCol, StringTable.StringTable.GetMessageText(29224), CallType.Let, GetResourceString(29224))
        CallByName(firstCol, GetResourceString(1009428), CallType.Let, "")
        CallByName(firstCol, StringTable.StringTable.GetMessageText(1009446), CallType.Let, False)
        CallByName(CallByName(firstCol, GetResourceString(1009262), CallType.Get), GetResourceString(28156), CallType.Set, New Font(headerFont, FontStyle.Bold))

        ' Seven day columns get keys formed from a resource prefix plus the index 0 to 6. For
        ' RosterType 0 the caption is a date: for example, index 3 shows RosterDate plus three
        ' days. Any other type shows a weekday name offset by StartingWeekDayIndex.
        For weekday As Integer = 0 To 6
            Dim dayCol As Object = CallByName(CallByName(grid, GetResourceString(1004660), CallType.Get), GetResourceString(29900), CallType.Get)
            If App.RosterHelpers.RosterType = 0 Then
                CallByName(dayCol, StringTable.StringTable.GetMessageText(29224), CallType.Let, CStr(GetResourceString(1009474)) & CStr(weekday))
                CallByName(dayCol, StringTable.StringTable.GetMessageText(1009428), CallType.Let, Format(App.RosterHelpers.RosterDate.AddDays(weekday), CStr(GetResourceString(246070))))
            Else
                CallByName(dayCol, StringTable.StringTable.GetMessageText(29224), CallType.Let, CStr(GetResourceString(1009474)) & CStr(weekday))
                CallByName(dayCol, GetResourceString(1009428), CallType.Let, GetWeekdayName(weekday, _comodFiles.GarviDex.StartingWeekDayIndex, False))
            End If
        Next

        ' The total column after the first week always uses the same key. Its caption depends on
        ' whether the roster is fortnightly.
        Dim weekTotalCol As Object = CallByName(CallByName(grid, GetResourceString(1004660), CallType.Get), GetResourceString(29900), CallType.Get)
        CallByName(weekTotalCol, StringTable.StringTable.GetMessageText(29224), CallType.Let, StringTable.StringTable.GetMessageText(181262))
        CallByName(weekTotalCol, GetResourceString(1009428), CallType.Let, If(_comodFiles.GarviDex.FortnightlyRoster, GetResourceString(522296), GetResourceString(181262)))
        CallByName(weekTotalCol, GetResourceString(1009446), CallType.Let, False)
        CallByName(CallByName(weekTotalCol, GetResourceString(1009262), CallType.Get), GetResourceString(28156), CallType.Set, New Font(headerFont, FontStyle.Bold))

        ' Fortnightly rosters continue the index at 7 to 13, which keeps day-column keys unique
        ' and shows dates RosterDate plus 7 to 13 for RosterType 0.
        If _comodFiles.GarviDex.FortnightlyRoster Then
            For weekday As Integer = 7 To 13
                Dim dayCol As Object = CallByName(CallByName(grid, GetResourceString(1004660), CallType.Get), GetResourceString(29900), CallType.Get)
                If App.RosterHelpers.RosterType = 0 Then
                    CallByName(dayCol, GetResourceString(29224), CallType.Let, CStr(GetResourceString(1009474)) & CStr(weekday))
                    CallByName(dayCol, StringTable.StringTable.GetMessageText(1009428), CallType.Let, Format(App.RosterHelpers.RosterDate.AddDays(weekday), CStr(GetResourceString(246070))))
                Else
                    CallByName(dayCol, StringTable.StringTable.GetMessageText(29224), CallType.Let, CStr(GetResourceString(1009474)) & CStr(weekday))
                    CallByName(dayCol, GetResourceString(1009428), CallType.Let, GetWeekdayName(weekday, _comodFiles.GarviDex.StartingWeekDayIndex, False))
                End If
            Next

            ' This column's key and caption are the same resource string.
            Dim secondWeekCol As Object = CallByName(CallByName(grid, StringTable.StringTable.GetMessageText(1004660), CallType.Get), GetResourceString(29900), CallType.Get)
            CallByName(secondWeekCol, GetResourceString(29224), CallType.Let, GetResourceString(522338))
            CallByName(secondWeekCol, GetResourceString(1009428), CallType.Let, GetResourceString(522338))
            CallByName(secondWeekCol, StringTable.StringTable.GetMessageText(1009446), CallType.Let, False)
            CallByName(CallByName(secondWeekCol, StringTable.StringTable.GetMessageText(1009262), CallType.Get), GetResourceString(28156), CallType.Set, New Font(headerFont, FontStyle.Bold))

            ' Final total column for fortnightly rosters, keyed separately from the first week's
            ' total column.
            Dim fortnightTotalCol As Object = CallByName(CallByName(grid, StringTable.StringTable.GetMessageText(1004660), CallType.Get), GetResourceString(29900), CallType.Get)
            CallByName(fortnightTotalCol, GetResourceString(29224), CallType.Let, GetResourceString(34428))
            CallByName(fortnightTotalCol, GetResourceString(1009428), CallType.Let, StringTable.StringTable.GetMessageText(181262))
            CallByName(fortnightTotalCol, StringTable.StringTable.GetMessageText(1009446), CallType.Let, False)
            CallByName(CallByName(fortnightTotalCol, GetResourceString(1009262), CallType.Get), GetResourceString(28156), CallType.Set, New Font(headerFont, FontStyle.Bold))
        End If

        ' Each SalesData entry takes TOTAL_ROWS rows, plus one extra row. Department mode adds
        ' another TOTAL_ROWS block. For example, three departments give 3 * TOTAL_ROWS + 1, then 4
        ' * TOTAL_ROWS + 1 in total.
        CallByName(CallByName(grdSales, GetResourceString(1004724), CallType.Get), StringTable.StringTable.GetMessageText(26208), CallType.Let, SalesData.Count * TOTAL_ROWS + 1)
        If _comodFiles.GarviDex.Departments.Count > 0 AndAlso _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
            Dim salesRows As Object = CallByName(grdSales, GetResourceString(1004724), CallType.Get)
            CallByName(salesRows, GetResourceString(26208), CallType.Let, CallByName(salesRows, GetResourceString(26208), CallType.Get) + TOTAL_ROWS)
        End If

        ' Entries whose DepartmentName equals the resource string are skipped. Every other entry
        ' gets fifteen metrics written: projected, actual and variance for sales, wages, wage
        ' percent, hours, and sales per labour hour.
        For iRow As Integer = 0 To SalesData.Count - 1
            If SalesData(iRow).DepartmentName <> CStr(GetResourceString(189624)) Then
                UpdateProjectedSalesIntoTable(iRow)
                UpdateActualSalesIntoTable(iRow)
                UpdateSalesVarianceIntoTable(iRow)
                UpdateProjectedWagesIntoTable(iRow)
                UpdateActualWagesIntoTable(iRow)
                UpdateWagesVarianceIntoTable(iRow)
                UpdateProjectedWagePercentIntoTable(iRow)
                UpdateActualWagePercentIntoTable(iRow)
                UpdateWagePercentVarianceIntoTable(iRow)
                UpdateRosteredHoursIntoTable(iRow)
                UpdateActualHoursIntoTable(iRow)
                UpdateHoursVarianceIntoTable(iRow)
                UpdateProjectedSalesPerLabourHourIntoTable(iRow)
                UpdateActualSalesPerLabourHourIntoTable(iRow)
                UpdateSalesPerLabourHourVarianceHourIntoTable(iRow)
            End If
        Next

        ' Outside capture no rows stay fixed and the first row is frozen, so it stays visible
        ' while scrolling.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            CType(grdSales, C1FlexGrid).Rows.Fixed = 0
            CType(grdSales, C1FlexGrid).Rows.Frozen = 1
        End If

        ' Grand totals are computed only after every per-entry row has been written above.
        UpdateGrandTotals()

        CallByName(grdSales, StringTable.StringTable.GetMessageText(1009486), CallType.Method)
        CallByName(grdSales, StringTable.StringTable.GetMessageText(1009514), CallType.Method)
        ' Handlers are removed before being added. A grid reused during capture would otherwise
        ' receive a second subscription and fire each handler twice. Removing a handler that is
        ' not attached has no effect.
        RemoveHandler CType(grdSales, C1FlexGrid).AfterEdit, AddressOf grd_AfterEdit
        RemoveHandler CType(grdSales, C1FlexGrid).KeyDownEdit, AddressOf grdSales_KeyDownEdit
        RemoveHandler CType(grdSales, C1FlexGrid).KeyDown, AddressOf grdSales_keydown
        AddHandler CType(grdSales, C1FlexGrid).AfterEdit, AddressOf grd_AfterEdit
        AddHandler CType(grdSales, C1FlexGrid).KeyDownEdit, AddressOf grdSales_KeyDownEdit
        AddHandler CType(grdSales, C1FlexGrid).KeyDown, AddressOf grdSales_keydown

        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' SizeChanged is detached while NewLookSetGridStyle runs and reattached afterwards.
            ' This way the styling does not trigger NewLookAdjustGridSize, and the handler is
            ' attached exactly once.
            RemoveHandler CType(grdSales, C1FlexGrid).SizeChanged, AddressOf NewLookAdjustGridSize
            NewLookSetGridStyle()
            AddHandler CType(grdSales, C1FlexGrid).SizeChanged, AddressOf NewLookAdjustGridSize

            ' Without split sales, rows in the loop range are banded when their flag is false.
            ' Even indexes get SecondaryColor and odd indexes get the back colour of a named
            ' style. For example, row 4 is shaded and row 5 is not.
            If mbSplitSales = False Then
                Dim salesGrid As Object = grdSales
                CallByName(CallByName(CallByName(salesGrid, GetResourceString(1004672), CallType.Get), StringTable.StringTable.GetMessageText(1009542), CallType.Get), StringTable.StringTable.GetMessageText(28080), CallType.Let, FontApplier.GridStyler.SecondaryColor)
                Dim rowIndex As Object
                ' rowIndex is an Object, so the loop bounds, Mod and comparisons are evaluated
                ' late bound on whatever the row members return.
                For rowIndex = CallByName(CallByName(salesGrid, GetResourceString(1004724), CallType.Get), StringTable.StringTable.GetMessageText(1004710), CallType.Get) To CallByName(CallByName(salesGrid, GetResourceString(1004724), CallType.Get), GetResourceString(29330), CallType.Get) - 1
                    If Not CallByName(CallByName(salesGrid, GetResourceString(1004724), CallType.Get, rowIndex), GetResourceString(1004736), CallType.Get) Then
                        If rowIndex Mod 2 = 0 Then
                            CallByName(CallByName(CallByName(salesGrid, StringTable.StringTable.GetMessageText(1004724), CallType.Get, rowIndex), StringTable.StringTable.GetMessageText(1009262), CallType.Get), GetResourceString(28080), CallType.Let, FontApplier.GridStyler.SecondaryColor)
                        Else
                            CallByName(CallByName(CallByName(salesGrid, StringTable.StringTable.GetMessageText(1004724), CallType.Get, rowIndex), StringTable.StringTable.GetMessageText(1009262), CallType.Get), GetResourceString(28080), CallType.Let, CallByName(CallByName(CallByName(salesGrid, StringTable.StringTable.GetMessageText(1004672), CallType.Get), GetResourceString(32746), CallType.Get), GetResourceString(28080), CallType.Get))
                        End If
                    End If
                Next
            End If
        End If
    End Sub

#End Region


End Class
End Namespace
