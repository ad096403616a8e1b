' Fills two week grids with a converted roster followed by one roster per site picked in cmbSites,
' and blanks a two-row shift when Delete is pressed in a grid. On a selection change the handler
' resets both grids and loads the converted roster. For each selected site it then either reads
' staff and the first-week roster through _comodSerialise after switching to that site, or takes
' them from the StaffByName and RostersByName caches. Afterwards it switches back to the site in
' Roster_key. The Delete handler finds the first column of the current header group, uses that
' cell's user data to pick the shift's two rows, and clears three columns in each. The remaining
' shared members are casting wrappers that let callers read and set the form's controls, and reach
' outside helpers, through Object arguments.
Imports System.Data.SqlClient
Imports ObsaTo.Core


Namespace WelroDex
Partial Public Class frmManualRoster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Site name handed to SwitchToSelectedSite at the end of OnSiteSelectionChanged, so it decides
    ''' which site is active once the grids are loaded.
    ''' </summary>
    Private Roster_key As String
    ''' <summary>
    ''' Shared, so every frmManualRoster sees the same value; IsInstanceNull and GetInstance read
    ''' it.
    ''' </summary>
    Private Shared Instance As frmManualRoster


    ''' <summary>
    ''' The grids are rebuilt on every change to cmbSites rather than patched. Deselecting a site
    ''' therefore drops its rows, and cached sites reload without a read.
    ''' </summary>
    Private Sub OnSiteSelectionChanged(ByVal sender As Object, ByVal e As ucChkcombo.SelChangedEventArgs)

        ' Using disposes the DelayCursor even if a read or load throws.
        Using New DelayCursor(Me)
            ' An upper bound of 1 gives two elements, one for each week grid.
            Dim gridArray(1) As C1.Win.C1FlexGrid.C1FlexGrid
            gridArray(0) = grdWeek1
            gridArray(1) = grdWeek2
            ' The bounds 0 To 1 match the two array entries; adding a grid means changing both the
            ' array size and this loop.
            For y As Integer = 0 To 1
                ' Both grids are reset to three rows before anything is loaded, so rows from the
                ' previous selection do not remain.
                SetRowCount(GetGridRows(gridArray(y)), 3)
            Next

            ' The converted roster is loaded before any site, and each selected site's roster is
            ' then added after it.
            LoadRoster(ConvertedRoster, "")

            ' Sites load in the order SelectedValues returns them. With nothing selected the body
            ' never runs, and only the converted roster is shown before the switch back.
            For intSelDept As Integer = 0 To Me.cmbSites.SelectedValues.Count - 1

                Dim strDept As Object = Me.cmbSites.SelectedValues(intSelDept)
                ' Declared with an initializer inside the loop, so each of these locals is reset
                ' to Nothing for every site and no value leaks from one site's read into the next.
                Dim rosterInfo As clRoster = Nothing
                Dim rstOld1 As SolriNia.Core.Roster = Nothing
                Dim rstOld2 As SolriNia.Core.Roster = Nothing

                Dim rstArray1 As ObsaTo.Core.Roster = Nothing
                Dim rstArray2 As ObsaTo.Core.Roster = Nothing

                Dim staff As clStaff = Nothing
                Dim stflist As ObsaTo.Core.StaffList = Nothing
                Dim stflist1 As ObsaTo.Core.StaffList = Nothing

                ' Staff and rosters are cached by site name. Once a site has been read, selecting
                ' it again uses the cache.
                If (Not StaffByName.ContainsKey(CStr(strDept))) Then
                    ' When the switch returns False, neither cache gains an entry and rstArray1
                    ' stays Nothing, so LoadRoster below gets Nothing for that site. The next
                    ' selection change tries the switch again because the site is still uncached.
                    If SwitchToSelectedSite(Nothing, CStr(strDept), _comodFiles.Access) Then

                        ' Checked again after switching, so the Add below never meets a key that
                        ' is already present; SortedList.Add throws ArgumentException on a
                        ' duplicate key.
                        If StaffByName.ContainsKey(CStr(strDept)) Then
                            staff = StaffByName.Item(CStr(strDept))
                        Else
                            ' Reads the site's staff, with strDept as the site and the flags as
                            ' given, into staff, stflist and stflist1. The Add below then caches
                            ' staff under the site name.
                            _comodSerialise.ReadStaff(Nothing, gbUsingSiteLevelDepartments, False, CStr(strDept), staff, stflist, stflist1, False, False, False, True, True, False, True, Nothing, False)
                            StaffByName.Add(CStr(strDept), staff)
                        End If

                        ' A site whose staff is already cached but whose roster is not still gets
                        ' its roster read here, so the two caches can fill at different times.
                        If (Not RostersByName.ContainsKey(CStr(strDept))) Then
                            ' Every site's roster is read from the start date of the roster
                            ' already shown, so all rows cover the same week.
                            Dim currentFirstday As Date = GetRosterStartDate(ConvertedRoster)
                            ' Uses the staff and stflist just obtained and writes the two old and
                            ' two new rosters plus rosterInfo into the arguments passed.
                            _comodSerialise.ReadRoster(Nothing, currentFirstday, staff, stflist, rstOld1, rstOld2, rstArray1, rstArray2, rosterInfo, False, False, False, True, True, False)
                            ' Only the first-week roster is cached; rstArray2 is read but not
                            ' kept.
                            RostersByName.Add(CStr(strDept), rstArray1)
                        End If

                    End If
                Else
                    ' Cache-hit path: no site switch and no read happen, so a site's data is read
                    ' at most once per form for as long as the caches hold it.
                    staff = StaffByName.Item(CStr(strDept))
                    ' Relies on a roster entry existing for every site with a staff entry; the
                    ' read path above adds the staff entry first and then the roster entry.
                    rstArray1 = RostersByName.Item(CStr(strDept))
                End If

                ' Each site's rows are loaded with the site name, whereas the converted roster was
                ' loaded with an empty name.
                LoadRoster(rstArray1, CStr(strDept))

            Next

            ' Switches back to the site named by Roster_key once the loop is done, so later reads
            ' use that site rather than the last one selected.
            SwitchToSelectedSite(Nothing, Roster_key, _comodFiles.Access)
        End Using

    End Sub


    Private Sub OnGridRowColChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)

    End Sub

    ''' <summary>
    ''' Signature takes EventArgs, but the handler works only for key events on a C1FlexGrid. Any
    ''' key other than Delete reaches the end with no change.
    ''' </summary>
    Private Sub OnGridKeyDown(ByVal sender As Object, ByVal e As EventArgs)
        Dim r As Integer
        Dim s As String
        Dim col As Integer
        Dim row As Integer
        Dim nextrow As Integer
        Dim lastcol As Integer
        Dim i As Integer
        Dim grdweek As C1.Win.C1FlexGrid.C1FlexGrid

        ' CType throws if sender is not a C1FlexGrid, and the DirectCast below throws unless e is
        ' a KeyEventArgs.
        grdweek = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        ' KeyData carries modifier bits, so Shift+Delete or Ctrl+Delete does not equal Keys.Delete
        ' and is ignored here.
        If GetKeyData(DirectCast(e, KeyEventArgs)) = Keys.Delete Then
            ' r is the cursor row at the time of the key press; the rows to clear are all worked
            ' out relative to it.
            r = grdweek.Row

            ' Returns without change when the grid lacks the column named by resource 181262.
            If grdweek.Cols.IndexOf(StringResources2.StringTable.GetMessageText(181262)) < 0 Then
                Exit Sub
            End If

            ' A column with no header text cannot be matched to its group, so the key is ignored.
            If grdweek(0, grdweek.Col) Is Nothing Then
                Exit Sub
            End If

            ' s is the header text in row 0 above the cursor; cells sharing that header form one
            ' group.
            s = CStr(grdweek(0, grdweek.Col))
            col = grdweek.Col
            ' lastcol is the cursor column, so the search below stops there. The cursor's own
            ' header equals s, so a match is always found. Example: if columns 4, 5 and 6 share a
            ' header and the cursor is in 5, col becomes 4.
            lastcol = GetGridCol(grdweek)

            ' Moves col to the leftmost column whose header text equals the current one. The
            ' shift's three cells are col, col + 1 and col + 2.
            For i = 0 To lastcol
                If s = GetGridCell(grdweek, 0, i) Then
                    col = i
                    Exit For
                End If
            Next

            FormatValue(s, ConfigValue)
            ' Both start at 0, so the row <> nextrow tests below stay False unless one of the
            ' marker branches sets them. User data matching no branch leaves the grid unchanged.
            row = 0
            nextrow = 0

            ' User data is read at the group's first column, col, not at the column the cursor was
            ' in.
            If GetGridUserData(grdweek, r, col) IsNot Nothing Then

                ' A Split in the cell's user data puts the shift's rows two and one above r. The
                ' two marker strings mark r as the first or the second row. Example: r = 5 with
                ' the first marker gives row 5 and nextrow 6.
                If TypeOf GetGridUserData(grdweek, r, col) Is ObsaTo.Core.Roster.Split Then
                    ' Example: r = 7 with a Split gives row 5 and nextrow 6, so both rows lie
                    ' above the cursor row.
                    row = r - 2
                    nextrow = r - 1
                ElseIf grdweek.GetUserData(r, col) = StringResources2.StringTable.GetMessageText(702462) Then
                    row = r
                    nextrow = r + 1
                ElseIf GetGridUserData(grdweek, r, col) = StringResources2.StringTable.GetMessageText(702474) Then
                    ' Example: r = 6 with the second marker gives row 5 and nextrow 6, the cursor
                    ' row being the shift's lower row.
                    nextrow = r
                    row = r - 1
                End If

                ' Both rows of the shift are cleared once a marker above has set them.
                ' Each gets empty text and the style named by resource 702514.
                If row <> nextrow Then
                    ' Clears the three cells col, col + 1 and col + 2 of the first row. The
                    ' indexer and SetGridCell are used side by side, and all three style lookups
                    ' use the same style name.
                    grdweek(row, col) = ""
                    SetGridCell(grdweek, row, col + 1, "")
                    grdweek(row, col + 2) = ""
                    grdweek.SetCellStyle(row, col, DirectCast(GetGridStyles(grdweek), C1.Win.C1FlexGrid.CellStyleCollection)(StringResources2.StringTable.GetMessageText(702514)))
                    grdweek.SetCellStyle(row, col + 1, DirectCast(GetGridStyles(grdweek), C1.Win.C1FlexGrid.CellStyleCollection)(StringResources2.StringTable.GetMessageText(702514)))
                    grdweek.SetCellStyle(row, col + 2, CType(GetCellStyleByName(grdweek.Styles, StringResources2.StringTable.GetMessageText(702514)), C1.Win.C1FlexGrid.CellStyle))
                End If

                ' Same condition as above, applied to the shift's second row, so both rows are
                ' always cleared together or not at all.
                If row <> nextrow Then
                    SetGridCell(grdweek, nextrow, col, "")
                    SetGridCell(grdweek, nextrow, col + 1, "")
                    SetGridCell(grdweek, nextrow, col + 2, "")
                    grdweek.SetCellStyle(nextrow, col, CType(GetCellStyleByName(grdweek.Styles, StringResources2.StringTable.GetMessageText(702514)), C1.Win.C1FlexGrid.CellStyle))
                    grdweek.SetCellStyle(nextrow, col + 1, CType(GetCellStyleByName(grdweek.Styles, StringResources2.StringTable.GetMessageText(702514)), C1.Win.C1FlexGrid.CellStyle))
                    grdweek.SetCellStyle(nextrow, col + 2, CType(GetCellStyleByName(GetGridStyles(grdweek), StringResources2.StringTable.GetMessageText(702514)), C1.Win.C1FlexGrid.CellStyle))
                End If

            End If
        End If

        grdweek = Nothing

    End Sub

    ''' <summary>
    ''' Each of these shared helpers casts its Object argument to the type it needs. A wrong type
    ''' throws InvalidCastException.
    ''' </summary>
    Friend Shared Sub DisposeObject(ByVal target As Object)
        ' Disposes any IDisposable passed as Object; other types throw InvalidCastException.
        DirectCast(target, IDisposable).Dispose()
    End Sub

    ''' <summary>
    ''' Calls the form's Dispose(Boolean) overload directly with the given flag.
    ''' </summary>
    Friend Shared Sub DisposeForm(ByVal target As Object, ByVal disposing As Boolean)
        DirectCast(target, frmManualRoster).Dispose(disposing)
    End Sub

    ''' <summary>
    ''' GetInstance returns Nothing while this is True.
    ''' </summary>
    Friend Shared Function IsInstanceNull() As Boolean
        Return Instance Is Nothing
    End Function

    Friend Shared Function GetInstance() As frmManualRoster
        Return Instance
    End Function

    ''' <summary>
    ''' Setters of this kind store the given control in the form's field; the value must be of that
    ''' field's exact control type or the cast throws.
    ''' </summary>
    Friend Shared Sub SetLabel2(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).Label2 = DirectCast(value, Label)
    End Sub

    Friend Shared Sub SetDeptsCombo(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).cmbDepts = DirectCast(value, ucChkcombo)
    End Sub

    Friend Shared Sub SetSplitContainer1(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).SplitContainer1 = DirectCast(value, SplitContainer)
    End Sub

    Friend Shared Sub SetGrdWeek1(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).grdWeek1 = DirectCast(value, C1.Win.C1FlexGrid.C1FlexGrid)
    End Sub

    Friend Shared Sub SetContextMenu(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).cxtMenu = DirectCast(value, ContextMenuStrip)
    End Sub

    Friend Shared Sub SetDeptsMenuItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).mnuDepts = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetD1MenuItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).D1ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetRolesMenuItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).mnuRoles = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetR1MenuItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).R1ToolStripMenuItem = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetInsertSplitMenuItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).InsertSplit = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetDeleteSplitMenuItem(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).DeleteSplit = DirectCast(value, ToolStripMenuItem)
    End Sub

    Friend Shared Sub SetWeekPanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).pnlWeek1 = DirectCast(value, Panel)
    End Sub

    Friend Shared Sub SetWeekLabel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).lblWeek1 = DirectCast(value, Label)
    End Sub

    Friend Shared Sub SetShowButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).bntshowwk1 = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetGrdWeek2(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmManualRoster).grdWeek2 = DirectCast(value, C1.Win.C1FlexGrid.C1FlexGrid)
    End Sub

    ''' <summary>
    ''' SuspendLayout calls nest on a control. Layout resumes only once a matching ResumeLayout has
    ''' been called for each.
    ''' </summary>
    Friend Shared Sub SuspendControlLayout(ByVal target As Object)
        DirectCast(target, Control).SuspendLayout()
    End Sub

    ''' <summary>
    ''' BeginInit should be matched by EndInit on the same object.
    ''' </summary>
    Friend Shared Sub BeginInitialize(ByVal target As Object)
        DirectCast(target, System.ComponentModel.ISupportInitialize).BeginInit()
    End Sub

    ''' <summary>
    ''' Getters like this return the form's control as Object so callers can pass it on to the other
    ''' wrappers here.
    ''' </summary>
    Friend Shared Function GetSplitContainer1(ByVal target As Object) As Object
        Return DirectCast(target, frmManualRoster).SplitContainer1
    End Function

    Friend Shared Function GetSplitPanel2(ByVal target As Object) As Object
        Return DirectCast(target, SplitContainer).Panel2
    End Function

    Friend Shared Function GetContextMenu(ByVal target As Object) As Object
        Return DirectCast(target, frmManualRoster).cxtMenu
    End Function

    Friend Shared Function GetWeekPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmManualRoster).pnlWeek1
    End Function

    ''' <summary>
    ''' Same effect as SuspendControlLayout: suspends layout on any Control passed.
    ''' </summary>
    Friend Shared Sub SuspendContainerLayout(ByVal target As Object)
        DirectCast(target, Control).SuspendLayout()
    End Sub

    Friend Shared Function GetTopPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmManualRoster).pnltop
    End Function

    Friend Shared Function GetControls(ByVal target As Object) As Object
        ' Returns the control's ControlCollection, which AddControl expects as its target.
        Return DirectCast(target, Control).Controls
    End Function

    Friend Shared Function GetSitesCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmManualRoster).cmbSites
    End Function

    Friend Shared Sub AddControl(ByVal target As Object, ByVal value As Object)
        ' Adding a control to a ControlCollection makes that control's owner its parent, removing
        ' the control from any earlier parent.
        DirectCast(target, Control.ControlCollection).Add(DirectCast(value, Control))
    End Sub

    Friend Shared Function GetLabel1(ByVal target As Object) As Object
        Return DirectCast(target, frmManualRoster).Label1
    End Function

    Friend Shared Sub SetDock(ByVal target As Object, ByVal value As DockStyle)
        DirectCast(target, Control).Dock = value
    End Sub

    Friend Shared Sub SetLocation(ByVal target As Object, ByVal value As Point)
        DirectCast(target, Control).Location = value
    End Sub

    Friend Shared Sub SetMargin(ByVal target As Object, ByVal value As Padding)
        DirectCast(target, Control).Margin = value
    End Sub

    ''' <summary>
    ''' Returns the resource text for the given id as Object, so callers can pass it directly to
    ''' SetName or SetText.
    ''' </summary>
    Friend Shared Function LookupString(ByVal index As Integer) As Object
        Return StringResources2.StringTable.GetMessageText(index)
    End Function

    Friend Shared Sub SetName(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Control).Name = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetSize(ByVal target As Object, ByVal value As Size)
        DirectCast(target, Control).Size = value
    End Sub

    Friend Shared Function GetLabel2(ByVal target As Object) As Object
        Return DirectCast(target, frmManualRoster).Label2
    End Function

    Friend Shared Sub SetAutoSize(ByVal target As Object, ByVal value As Boolean)
        ' Needs a Label, unlike SetName, SetSize and the other layout setters, which accept any
        ' Control.
        DirectCast(target, Label).AutoSize = value
    End Sub

    Friend Shared Sub SetTabIndex(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, Control).TabIndex = value
    End Sub

    Friend Shared Sub SetText(ByVal target As Object, ByVal value As Object)
        ' Needs a Label and a String value; other controls or non-string values throw on the
        ' casts.
        DirectCast(target, Label).Text = DirectCast(value, String)
    End Sub

    Friend Shared Function GetDeptsCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmManualRoster).cmbDepts
    End Function

    Friend Shared Sub SetAllowResizing(ByVal target As Object, ByVal value As Boolean)
        ' Setters like this write the ucChkcombo's underscore-named fields directly rather than
        ' going through a property.
        DirectCast(target, ucChkcombo)._AllowResizing = value
    End Sub

    Friend Shared Sub SetCheckOnClick(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ucChkcombo)._CheckOnClick = value
    End Sub

    Friend Shared Sub SetCollapsedHeight(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ucChkcombo)._CollapsedHeight = value
    End Sub

    Friend Shared Sub SetEmptyListText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, ucChkcombo)._EmptylistText = DirectCast(value, String)
    End Sub


    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        ' Passes both arguments to RosterHelpers.FormatValue and returns its result unchanged.
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    Friend Shared Function GetGridCell(ByVal grid As Object, ByVal row As Integer, ByVal col As Object) As Object
        ' Column is passed as Object, so either an index or a key can go through to the shared
        ' GetGridCell.
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetGridCell(grid, row, col)
    End Function

    Friend Shared Function GetGridStyles(ByVal grid As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.GetGridStyles(grid)
    End Function

    Friend Shared Function GetRosterStartDate(ByVal rosterItem As Object) As Date
        ' OnSiteSelectionChanged calls this with ConvertedRoster so every site's roster is read
        ' from the same start date.
        Return Global.CompilerShims.RosterHelpers.GetRosterStartDate(rosterItem)
    End Function

    Friend Shared Sub SetGridCell(ByVal grid As Object, ByVal row As Integer, ByVal col As Object, ByVal value As Object)
        Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.SetGridCell(grid, row, col, value)
    End Sub

    Friend Shared Sub SetRowColVisible(ByVal rowCol As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetRowColVisible(rowCol, visible)
    End Sub

    Friend Shared Sub SetRowCount(ByVal rows As Object, ByVal count As Integer)
        ' Called with a grid's rows and 3 to reset each week grid before loading.
        Global.Availability.Dialogs.AvailabilityForm.SetRowCount(rows, count)
    End Sub

    Friend Shared Function GetGridCol(ByVal target As Object) As Integer
        ' Returns the grid's current cursor column, not its column count; OnGridKeyDown uses it as
        ' the upper bound of its header search.
        Return DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).Col
    End Function

    Friend Shared Function GetGridCols(ByVal target As Object) As Object
        Return DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).Cols
    End Function

    Friend Shared Function GetKeyData(ByVal target As Object) As Keys
        ' Throws InvalidCastException unless the argument is a KeyEventArgs.
        Return DirectCast(target, KeyEventArgs).KeyData
    End Function

    Friend Shared Function GetGridRows(ByVal grid As Object) As Object
        Return Global.WelroDex.clsGenericAccrImport.GetGridRows(grid)
    End Function

    Friend Shared Function GetCellStyleByName(ByVal styles As Object, ByVal name As Object) As Object
        ' Looks up a style by name in a CellStyleCollection; the name is converted with CStr
        ' first.
        Return DirectCast(styles, C1.Win.C1FlexGrid.CellStyleCollection)(CStr(name))
    End Function

    Friend Shared Function GetGridUserData(ByVal grid As Object, ByVal row As Integer, ByVal col As Integer) As Object
        ' Reads the user data stored on one cell. OnGridKeyDown compares it against a Split type
        ' and two marker strings to find the shift's rows.
        Return DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase).GetUserData(row, col)
    End Function
End Class
End Namespace
