' Builds the department and role menus of the roster form from ColourSetsByName, one pass per
' colour-set name. Departments go to mnuDepts, while roles and pay groups go to mnuRoles, and
' every item is wired to SetDeptRole. Each entry also registers its fill and text colours under a
' key made of the set name, a resource string and the entry name. That key is used in the
' colour-pair dictionaries, in grdWeek1's named styles and, for departments and roles, in
' CellStyleCache, so later code can find an entry's colours by that key.
Imports WelroDex._comodFiles
Imports WelroDex._comodMain
Imports WelroDex.clClasses
Imports C1.Win.C1FlexGrid
Imports C1.C1Pdf

Namespace WelroDex
Partial Public Class frmManualRoster
    Inherits Form

    'these will be used when adding departments and roles to the menu
    '--------------------------------------------
    '--------------------------------------------


    Public Sub LoadDeptandRoles()

        ' Clearing both menus first lets this run again without stacking duplicate items.
        mnuDepts.DropDownItems.Clear()
        mnuRoles.DropDownItems.Clear()

        For Each tm As String In ColourSetsByName.Keys

            Dim tempRoster As clColours = ColourSetsByName(tm)

            Clone(tempRoster)

            ' If any sort throws, the exception is swallowed and the loops below use the lists in
            ' whatever order they are in.
            Try
                tempRoster.DepartmentColours.Sort(AddressOf clFunctions.SortDepts)
                tempRoster.RoleColours.Sort(AddressOf clFunctions.SortRoles)
                tempRoster.PayGroupColColours.Sort(AddressOf clFunctions.SortGroups)
            Catch ex As Exception
            End Try

            For Each du As clColours.clDeptColour In tempRoster.DepartmentColours

                Dim NewItem As ToolStripItem = mnuDepts.DropDownItems.Add(du.DepartmentName, Nothing, AddressOf SetDeptRole)

                Dim DeptColours As stColorPair
                DeptColours.BackGround = Color.FromArgb(du.FillColour)
                DeptColours.ForeGround = Color.FromArgb(du.TextColour)
                ' Department colours go into ColourPairs, while role and pay-group colours go into
                ' RoleColourPairs.
                ColourPairs.Add(tm & StringResources2.StringTable.GetMessageText(33444) & du.DepartmentName, DeptColours)

                NewItem.BackColor = Color.FromArgb(du.FillColour)
                NewItem.ForeColor = Color.FromArgb(du.TextColour)
                ' The item name starts with a department prefix, while role and pay-group items
                ' use a different prefix, then repeats the dictionary key. Every item sharing
                ' SetDeptRole therefore carries both its kind and its colour key in its name.
                NewItem.Name = StringResources2.StringTable.GetMessageText(702408) & tm & CStr(LookupString(33444)) & du.DepartmentName

                ' The new grid style is created from a base style whose name comes from resources,
                ' and then its colours are overwritten. CenterTop puts the text at the top centre
                ' of the cell.
                Dim cs As CellStyle = grdWeek1.Styles.Add(tm & StringResources2.StringTable.GetMessageText(33444) & du.DepartmentName, CStr(LookupString(32746)))
                cs.BackColor = NewItem.BackColor
                cs.ForeColor = NewItem.ForeColor
                cs.TextAlign = TextAlignEnum.CenterTop

                CellStyleCache.Add(tm & CStr(LookupString(33444)) & du.DepartmentName, cs)

            Next

            For Each du As clColours.clRoleColour In tempRoster.RoleColours

                'manage the colour for this department & role
                Dim NewItem As ToolStripItem = mnuRoles.DropDownItems.Add(du.RoleName, Nothing, AddressOf SetDeptRole)

                Dim RoleColours As stColorPair
                RoleColours.BackGround = Color.FromArgb(du.FillColour)
                RoleColours.ForeGround = Color.FromArgb(du.TextColour)
                RoleColourPairs.Add(tm & CStr(LookupString(33444)) & du.RoleName, RoleColours)

                NewItem.BackColor = Color.FromArgb(du.FillColour)
                NewItem.ForeColor = Color.FromArgb(du.TextColour)
                NewItem.Name = StringResources2.StringTable.GetMessageText(702416) & tm & CStr(LookupString(33444)) & du.RoleName

                Dim NewStyle As CellStyle = grdWeek1.Styles.Add(tm & CStr(LookupString(33444)) & du.RoleName, CStr(LookupString(32746)))

                NewStyle.BackColor = NewItem.BackColor
                NewStyle.ForeColor = NewItem.ForeColor
                NewStyle.TextAlign = TextAlignEnum.CenterTop

                ' If this role key is already cached, the first cached style is kept, and the new
                ' style is reachable only through grdWeek1.Styles.
                If Not CellStyleCache.ContainsKey(tm & CStr(LookupString(33444)) & du.RoleName) Then
                    CellStyleCache.Add(tm & CStr(LookupString(33444)) & du.RoleName, NewStyle)
                End If

            Next

            Dim blah = SiteSettings.Allowances 'just updating this for later

            ' Pay groups are added to the roles menu and RoleColourPairs, and their item names use
            ' the role prefix. Their grid styles are based on a different base style and are not
            ' added to CellStyleCache.
            For Each gr As clColours.clGroupColour In tempRoster.PayGroupColColours

                Dim newctx As ToolStripItem = mnuRoles.DropDownItems.Add(gr.PayGroupColName, Nothing, AddressOf SetDeptRole)

                Dim GroupColours As stColorPair
                GroupColours.BackGround = Color.FromArgb(gr.FillColour)
                GroupColours.ForeGround = Color.FromArgb(gr.TextColour)
                RoleColourPairs.Add(tm & StringResources2.StringTable.GetMessageText(33444) & gr.PayGroupColName, GroupColours)

                newctx.BackColor = Color.FromArgb(gr.FillColour)
                newctx.ForeColor = Color.FromArgb(gr.TextColour)
                newctx.Name = CStr(LookupString(702416)) & tm & CStr(LookupString(33444)) & gr.PayGroupColName

                Dim GroupStyle As CellStyle = grdWeek1.Styles.Add(tm & CStr(LookupString(33444)) & gr.PayGroupColName, grdWeek1.Styles(StringResources2.StringTable.GetMessageText(72544)))
                GroupStyle.BackColor = Color.FromArgb(gr.FillColour)
                GroupStyle.ForeColor = Color.FromArgb(gr.TextColour)
                GroupStyle.TextAlign = TextAlignEnum.CenterTop

            Next

        Next

    End Sub


End Class
End Namespace
