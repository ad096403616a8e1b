' Fills a roster form's date and department selectors, its department and role colour menus and a
' colour legend grid from the loaded settings, and handles clicks on those menu items. On load,
' InitForm runs LoadCombos and then InitLegendGrid. Both walk the same department, role and
' pay-group colour lists in _comodFiles. Each menu item and cell style is named by joining a
' resource prefix to the department or role name, and SetDeptRole checks a click against the
' department prefix. SetDeptRole then finds the block of roster rows that share the current row's
' key-column text.
Imports WelroDex.Cloud.Session.modSession
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class RetroRoster
    Inherits Form

    ''' <summary>
    ''' Holds the grid whose current row SetDeptRole uses as the start of its row scan.
    ''' </summary>
    Private grdRoster As C1FlexGrid

#Region "Form Functions"

    Public Sub LoadCombos()
        Dim Gets As List(Of String)
        Dim Dept As clGarviDexSettings.clDepartment

        ' The returned roster dates become the roster combo's entries in list order; the combo is
        ' cleared first so that repeated calls do not duplicate them.
        Gets = _comodMain.GetRosterFileDates(Me, CDate(StringResources2.StringTable.GetMessageText(1000112)), True, False, False, True, enumStatus.All, True, False, Nothing)
        ClearComboItems(GetComboItems(GetRosterCombo(Me)))
        For Each G In Gets
            CType(GetComboItems(GetRosterCombo(Me)), ComboBox.ObjectCollection).Add(G)
        Next

        ClearComboItems(GetComboItems(GetDeptCombo(Me)))
        ' A fixed resource entry goes in before the department names, so it sits at index 0, which
        ' is the entry selected at the end of this method.
        AddComboItem(GetComboItems(GetDeptCombo(Me)), StringResources2.StringTable.GetMessageText(1000138))

        For Each Dept In _comodFiles.Depts.Items
            AddComboItem(GetComboItems(cmbDepts), Dept.Name)
        Next

        ClearToolStripItems(GetDropDownItems(GetDeptsMenu(Me)))
        ClearToolStripItems(GetDropDownItems(GetRolesMenu(Me)))

        For Each DeptColour In _comodFiles.Colours.DepartmentColours
            ' Every department item is wired to SetDeptRole, so one handler serves both menus and
            ' tells them apart by item name.
            Dim tmp As ToolStripItem = CType(GetDropDownItems(GetDeptsMenu(Me)), ToolStripItemCollection).Add(DeptColour.DepartmentName, Nothing, AddressOf SetDeptRole)
            SetToolStripBackColor(tmp, ColorFromArgb(DeptColour.FillColour))
            SetToolStripForeColor(tmp, ColorFromArgb(DeptColour.TextColour))
            ' The department prefix on this name is what SetDeptRole tests with StartsWithText.
            tmp.Name = CStr(ConcatStrings(StringResources2.StringTable.GetMessageText(702408), DeptColour.DepartmentName))
        Next

        For Each RoleColour In _comodFiles.Colours.RoleColours
            Dim tmpRole As ToolStripItem = CType(GetDropDownItems(mnuRoles), ToolStripItemCollection).Add(RoleColour.RoleName, Nothing, AddressOf SetDeptRole)
            SetToolStripBackColor(tmpRole, ColorFromArgb(RoleColour.FillColour))
            SetToolStripForeColor(tmpRole, Color.FromArgb(RoleColour.TextColour))
            ' Role items get a different prefix, so a role click fails the department-prefix test
            ' in SetDeptRole.
            SetToolStripItemName(tmpRole, ConcatStrings(StringResources2.StringTable.GetMessageText(702416), RoleColour.RoleName))
        Next

        SetSelectedComboIndex(GetDeptCombo(Me), 0)
    End Sub

    Public Sub InitLegendGrid()
        Dim G As C1FlexGrid
        Dim Cnt As Integer
        Dim DeptStyle As CellStyle
        Dim RoleStyle As CellStyle
        Dim GroupStyle As CellStyle

        SetFixedRows(GetRows(grdLegend), 0)
        grdLegend.Rows.Count = 2
        ' The column count is one header column plus enough cells for the longer of two rows: the
        ' department row, or the role row with the pay groups after it.
        grdLegend.Cols.Count = If(_comodFiles.Colours.DepartmentColours.Count > _comodFiles.Colours.RoleColours.Count + CountGroupColours(_comodFiles.Colours.PayGroupColColours), CountDeptColours(_comodFiles.Colours.DepartmentColours), _comodFiles.Colours.RoleColours.Count + _comodFiles.Colours.PayGroupColColours.Count) + 1
        SetCellValue(grdLegend, 0, 0, StringResources2.StringTable.GetMessageText(302606))
        grdLegend(1, 0) = StringResources2.StringTable.GetMessageText(308134)

        ' New styles go into the week 1 grid's style collection, not the legend's. Each is named
        ' by prefix plus name, so that grid can find it by name as well.
        G = CType(GetWeek1Grid(Me), C1FlexGrid)
        Cnt = 1

        For Each DC In _comodFiles.Colours.DepartmentColours
            ' Each style is built from a base style looked up in the same collection, so that base
            ' style must already exist there before this runs.
            DeptStyle = CType(GetGridStyles(G), CellStyleCollection).Add(CStr(ConcatStrings(StringResources2.StringTable.GetMessageText(702408), DC.DepartmentName)), CType(GetGridStyles(G), CellStyleCollection)(StringResources2.StringTable.GetMessageText(72544)))
            DeptStyle.BackColor = ColorFromArgb(DC.FillColour)
            SetCellForeColor(DeptStyle, ColorFromArgb(DC.TextColour))
            DeptStyle.Name = StringResources2.StringTable.GetMessageText(702408) & DC.DepartmentName
            SetCellTextAlign(DeptStyle, TextAlignEnum.CenterTop)
            ApplyCellStyle(GetLegendGrid(Me), 0, Cnt, DeptStyle)
            CType(GetLegendGrid(Me), C1FlexGridBase)(0, Cnt) = DC.DepartmentName
            Cnt = Cnt + 1
        Next

        ' Roles restart at column 1, because they use row 1 while departments fill row 0.
        Cnt = 1

        For Each RC In _comodFiles.Colours.RoleColours
            RoleStyle = CType(AddCellStyle(GetGridStyles(G), ConcatStrings(StringResources2.StringTable.GetMessageText(702416), RC.RoleName), FindCellStyle(GetGridStyles(G), StringResources2.StringTable.GetMessageText(72544))), CellStyle)
            RoleStyle.BackColor = ColorFromArgb(RC.FillColour)
            SetCellForeColor(RoleStyle, ColorFromArgb(RC.TextColour))
            RoleStyle.Name = CStr(ConcatStrings(StringResources2.StringTable.GetMessageText(702416), RC.RoleName))
            SetCellTextAlign(RoleStyle, TextAlignEnum.CenterTop)
            CType(GetLegendGrid(Me), C1FlexGridBase).SetCellStyle(1, Cnt, RoleStyle)
            SetCellValue(grdLegend, 1, Cnt, RC.RoleName)
            Cnt = Cnt + 1
        Next

        With _comodFiles.SiteSettings.Allowances

        End With

        ' Pay groups continue on row 1 from the column after the last role, and they are named
        ' with the role prefix.
        For Each PG In _comodFiles.Colours.PayGroupColColours
            GroupStyle = CType(GetGridStyles(G), CellStyleCollection).Add(CStr(ConcatStrings(StringResources2.StringTable.GetMessageText(702416), PG.PayGroupColName)), CType(FindCellStyle(G.Styles, StringResources2.StringTable.GetMessageText(72544)), CellStyle))
            SetCellBackColor(GroupStyle, ColorFromArgb(PG.FillColour))
            SetCellForeColor(GroupStyle, ColorFromArgb(PG.TextColour))
            GroupStyle.Name = CStr(ConcatStrings(StringResources2.StringTable.GetMessageText(702416), PG.PayGroupColName))
            GroupStyle.TextAlign = TextAlignEnum.CenterTop
            ApplyCellStyle(grdLegend, 1, Cnt, GroupStyle)
            SetCellValue(grdLegend, 1, Cnt, PG.PayGroupColName)
            Cnt = Cnt + 1
        Next

        ' Columns are sized only after every name has been written, so the widths fit the longest
        ' text.
        AutoSizeGridColumns(GetLegendGrid(Me))
        G = Nothing
    End Sub

    ''' <summary>
    ''' LoadCombos runs before InitLegendGrid, but the shown code gives neither call any need for
    ''' the other's result.
    ''' </summary>
    Public Sub InitForm()

        LoadCombos()
        InitLegendGrid()

    End Sub
#End Region

#Region "Form Events"

    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Called before InitForm, so it takes effect before any combo, menu or grid is filled.
        SetCrossThreadCheck(False)
        InitForm()
    End Sub

#End Region

    Public Sub SetDeptRole(ByVal Sender As Object, ByVal e As EventArgs)
        Dim AddToName As Boolean
        Dim mnu As ContextMenuStrip
        Dim Cnt As Integer
        Dim R As Integer
        Dim ColString As String
        Dim CmpTmp As String
        Dim ColIndexStart As Integer
        Dim I As Integer
        Dim TSD As C1FlexGrid

        ' The result is true only when a late-bound property of the clicked item starts with the
        ' department prefix given to items in LoadCombos.
        AddToName = StartsWithText(LateGetProperty(Sender, Nothing, StringResources2.StringTable.GetMessageText(26222), New Object() {}, Nothing, Nothing, Nothing).ToString(), StringResources2.StringTable.GetMessageText(702408))
        GetMenuSourceControl(GetContextMenu(Me))
        mnu = TryCast(GetItemParent(TryCast(Sender, ToolStripItem)), ContextMenuStrip)

        If mnu IsNot Nothing Then
            GetMenuSourceControl(mnu)
        End If

        Cnt = 0

        TSD = grdRoster

        Cnt = GetCurrentRow(TSD)
        GetCurrentColumn(TSD)

        ' The current row's text in the key column is the value that marks its block of rows.
        ColString = CStr(ConvertToText(grdRoster(Cnt, StringResources2.StringTable.GetMessageText(537026))))
        ' The block's start is the first row, searching from row 0, whose text in a second named
        ' column matches that value.
        ColIndexStart = FindRowByText(grdRoster, ColString, 0, CType(FindColumnByName(TSD.Cols, StringResources2.StringTable.GetMessageText(67442)), Column).Index, False, False, False)

        R = Cnt
        CmpTmp = CStr(ConvertToText(grdRoster(Cnt, StringResources2.StringTable.GetMessageText(537026))))

        ' The scan moves down from the current row and stops after it reads a row whose text
        ' differs. It does not run when the current row is 0, which leaves R at -1 after the
        ' decrement.
        While CmpTmp = ColString And R > 0 And R < grdRoster.Rows.Count
            CmpTmp = CStr(grdRoster(R, StringResources2.StringTable.GetMessageText(537026)))
            R = R + 1
        End While

        ' For example, if the current row is 5 and rows 5 and 6 share the text, row 7 is read, R
        ' becomes 8, and this decrement leaves R at 7. If the scan runs past the last row, R ends
        ' on the last row.
        R = R - 1

        For I = ColIndexStart To R
            ConvertToBool((GetRowUserData(GetRowAt(GetRows(TSD), I)) = StringResources2.StringTable.GetMessageText(1000172)) And AddToName)
        Next

        ConvertToInt(GetRowUserData(CType(GetRows(grdRoster), RowCollection)(Cnt)))
        TSD = Nothing
    End Sub

    Public Sub InitRosterGrids(ByVal ForDate As DateTime)

    End Sub


End Class
End Namespace
