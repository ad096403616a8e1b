' Lists the report groups whose menus are usable and fills up to 20 report buttons with the
' reports of the group picked in nssMain. RefreshReports puts the group names into nssMain and
' then calls GenerateReportsToBeShown, which reads the selection back and maps each name to its
' menu item. Both methods must use the same group names, because the name is the only link between
' them. Each shown button keeps its menu item in Tag, so a click on the button runs that menu
' item's own click handling.
Namespace WelroDex
Partial Public Class frmNewLookReports
    Inherits frmConsolidatedReports2

    ''' <summary>
    ''' The list is rebuilt from scratch on every call, so groups appear or vanish as their menu
    ''' items change. Each name added here must match a Case in GenerateReportsToBeShown, or
    ''' selecting it shows no buttons.
    ''' </summary>
    Protected Overrides Sub RefreshReports()
        ' Build the list of report groups that are available from the menus.

        Dim reports As New List(Of String)
        Dim reportsMenu As ToolStripMenuItem
        Dim i As Integer

        ' Passing True leaves out a group that is checked and enabled but has no drop-down items.
        If VisibleAndHasItems(HRReportsToolStripMenuItem, True) Then
            reports.Add(CStr(ResolveFromIndex(29752)))
        End If
        If VisibleAndHasItems(RosteredHoursToolStripMenuItem, True) Then
            reports.Add(CStr(ResolveFromIndex(500112)))
        End If
        If VisibleAndHasItems(ClockTimesToolStripMenuItem, True) Then
            reports.Add(CStr(ResolveFromIndex(226374)))
        End If
        If VisibleAndHasItems(TimesheetHoursToolStripMenuItem, True) Then
            reports.Add(CStr(ResolveFromIndex(502472)))
        End If
        If VisibleAndHasItems(SalesWagesToolStripMenuItem, True) Then
            reports.Add(CStr(ResolveFromIndex(598256)))
        End If
        If VisibleAndHasItems(StaffPortalReportsToolStripMenuItem, True) Then
            reports.Add(CStr(ResolveFromIndex(916956)))
        End If
        If VisibleAndHasItems(tsSiteSpecificReports, True) Then
            reports.Add(CStr(ResolveFromIndex(506030)))
        End If

        ' These top-level menus are looked up by key first, because Items(key) returns Nothing for
        ' an absent key and VisibleAndHasItems reads rootItem.Checked without a null check.
        If MainMenuStrip.Items.ContainsKey(StringTable.StringTable.GetMessageText(508442)) AndAlso
            VisibleAndHasItems(DirectCast(MainMenuStrip.Items(CStr(ResolveFromIndex(508442))), ToolStripMenuItem), True) Then
            reports.Add(StringTable.StringTable.GetMessageText(508462))
        End If

        If MainMenuStrip.Items.ContainsKey(StringTable.StringTable.GetMessageText(505984)) AndAlso
            VisibleAndHasItems(DirectCast(mnuStrip.Items(CStr(ResolveFromIndex(505984))), ToolStripMenuItem), True) Then
            reports.Add(CStr(ResolveFromIndex(506030)))
        End If

        ' Only the two sub-groups inside this menu are offered, never the menu itself.
        If MainMenuStrip.Items.ContainsKey(CStr(ResolveFromIndex(508112))) Then
            reportsMenu = DirectCast(MainMenuStrip.Items(CStr(ResolveFromIndex(508112))), ToolStripMenuItem)

            If reportsMenu.DropDownItems.ContainsKey(CStr(ResolveFromIndex(508092))) AndAlso
                VisibleAndHasItems(DirectCast(reportsMenu.DropDownItems(CStr(ResolveFromIndex(508092))), ToolStripMenuItem), True) Then
                reports.Add(StringTable.StringTable.GetMessageText(508204))
            End If

            If reportsMenu.DropDownItems.ContainsKey(CStr(ResolveFromIndex(508234))) AndAlso
                VisibleAndHasItems(DirectCast(reportsMenu.DropDownItems(CStr(ResolveFromIndex(508234))), ToolStripMenuItem), True) Then
                reports.Add(StringTable.StringTable.GetMessageText(508258))
            End If
        End If

        ' The items are set before the selection is checked, so the index test below compares
        ' against the new list.
        nssMain.SetItems(reports)

        If reports.Count <> 0 Then
            ' A selection that is still in range is kept. For example, with index 5 selected and
            ' only 3 groups now listed, the selection falls back to 0.
            If nssMain.SelectedIndex > reports.Count - 1 Then
                nssMain.SelectedIndex = 0
            End If
            GenerateReportsToBeShown()
        Else
            ' Nothing to show: hide all the report buttons.
            For i = 0 To 19
                DirectCast(nlpReports.Controls(StringTable.StringTable.GetMessageText(916984) & CStr(i)), NewButton).Visible = False
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Only Checked and Enabled are tested. An unchecked or disabled item is always False, whatever
    ''' its children.
    ''' </summary>
    Private Function VisibleAndHasItems(ByVal rootItem As ToolStripMenuItem, ByVal checkItems As Boolean) As Boolean
        ' The menu item counts when it is checked and enabled; if checkItems is set
        ' it must also have items beneath it.

        If rootItem.Checked Then
            If rootItem.Enabled Then
                If Not checkItems Then
                    Return True
                End If
                ' With checkItems set, a checked and enabled item with zero drop-down items gives
                ' False, and one with any items gives True.
                Return rootItem.DropDownItems.Count > 0
            End If
        End If
        Return False
    End Function

    Private Sub GenerateReportsToBeShown()
        ' Fill the report buttons with the reports of the selected group.

        Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            Dim reportsMenu As ToolStripMenuItem = Nothing
            Dim reportName As String
            Dim menuItems As List(Of ToolStripMenuItem)
            Dim addParent As Boolean
            Dim btn As NewButton

            ' The text read here is matched against the same names RefreshReports added.
            reportName = nssMain(False)

            ' There is no Case Else. A name that matches nothing leaves reportsMenu as Nothing, so
            ' menuItems stays empty and every button is hidden.
            Select Case reportName
                Case StringTable.StringTable.GetMessageText(29752)
                    reportsMenu = HRReportsToolStripMenuItem
                Case CStr(ResolveFromIndex(500112))
                    reportsMenu = RosteredHoursToolStripMenuItem
                Case CStr(ResolveFromIndex(226374))
                    reportsMenu = ClockTimesToolStripMenuItem
                Case CStr(ResolveFromIndex(502472))
                    reportsMenu = TimesheetHoursToolStripMenuItem
                Case CStr(ResolveFromIndex(598256))
                    reportsMenu = SalesWagesToolStripMenuItem
                Case CStr(ResolveFromIndex(916956))
                    reportsMenu = StaffPortalReportsToolStripMenuItem
                Case CStr(ResolveFromIndex(506030))
                    reportsMenu = DirectCast(MainMenuStrip.Items(CStr(ResolveFromIndex(505984))), ToolStripMenuItem)
                Case CStr(ResolveFromIndex(508462))
                    reportsMenu = DirectCast(MainMenuStrip.Items(CStr(ResolveFromIndex(508442))), ToolStripMenuItem)
                Case StringTable.StringTable.GetMessageText(508204)
                    reportsMenu = DirectCast(DirectCast(MainMenuStrip.Items(CStr(ResolveFromIndex(508112))), ToolStripMenuItem).DropDownItems(CStr(ResolveFromIndex(508092))), ToolStripMenuItem)
                Case StringTable.StringTable.GetMessageText(508258)
                    reportsMenu = DirectCast(DirectCast(MainMenuStrip.Items(CStr(ResolveFromIndex(508112))), ToolStripMenuItem).DropDownItems(CStr(ResolveFromIndex(508234))), ToolStripMenuItem)
            End Select

            menuItems = New List(Of ToolStripMenuItem)

            If reportsMenu IsNot Nothing Then
                ' Nesting is flattened by one level. For example, take a group holding A with no
                ' children, a separator, and B with children B1 (checked and enabled) and B2
                ' (unchecked). It yields A and B1, so B1 replaces B.
                For i As Integer = 0 To reportsMenu.DropDownItems.Count - 1
                    ' Items under the group that are not ToolStripMenuItems, such as separators,
                    ' are skipped. Passing False here lets a plain report item count without
                    ' children of its own.
                    If TypeOf reportsMenu.DropDownItems(i) Is ToolStripMenuItem AndAlso
                        VisibleAndHasItems(DirectCast(reportsMenu.DropDownItems(i), ToolStripMenuItem), False) Then
                        ' addParent starts True for each item and is cleared as soon as one child
                        ' is added. So a sub menu whose children all fail is shown as itself.
                        addParent = True

                        ' A sub menu shows its own items instead of itself.
                        If TypeOf reportsMenu.DropDownItems(i) Is ToolStripMenuItem AndAlso
                            DirectCast(reportsMenu.DropDownItems(i), ToolStripMenuItem).DropDownItems.Count > 0 Then
                            For j As Integer = 0 To DirectCast(reportsMenu.DropDownItems(i), ToolStripMenuItem).DropDownItems.Count - 1
                                If TypeOf DirectCast(reportsMenu.DropDownItems(i), ToolStripMenuItem).DropDownItems(j) Is ToolStripMenuItem AndAlso
                                    VisibleAndHasItems(DirectCast(DirectCast(reportsMenu.DropDownItems(i), ToolStripMenuItem).DropDownItems(j), ToolStripMenuItem), False) Then
                                    menuItems.Add(DirectCast(DirectCast(reportsMenu.DropDownItems(i), ToolStripMenuItem).DropDownItems(j), ToolStripMenuItem))
                                    addParent = False
                                End If
                            Next j
                        End If

                        If addParent Then
                            menuItems.Add(DirectCast(reportsMenu.DropDownItems(i), ToolStripMenuItem))
                        End If
                    End If
                Next i
            End If

            ' Only the first 20 collected items get buttons; any further items are not shown. Each
            ' button named with the prefix and 0 to 19 must exist, or the cast gives Nothing and
            ' setting btn.Text fails.
            For i As Integer = 0 To 19
                btn = DirectCast(nlpReports.Controls(CStr(ResolveFromIndex(916984)) & CStr(i)), NewButton)
                If i < menuItems.Count Then
                    btn.Text = menuItems(i).Text
                    ' The menu item kept in Tag is what the click handler runs.
                    btn.Tag = menuItems(i)
                    btn.TextAlign = ContentAlignment.MiddleLeft
                    btn.Visible = True
                Else
                    btn.Visible = False
                End If
            Next i
        End Using
    End Sub

    Private Sub nbtReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        nbtReport_13.Click, nbtReport_9.Click, nbtReport_18.Click, nbtReport_4.Click, nbtReport_2.Click

        ' PerformClick runs the menu item's own click handling, so a button acts just like
        ' choosing the report from the menu. Tag must hold a ToolStripItem, which
        ' GenerateReportsToBeShown sets on every visible button.
        DirectCast(DirectCast(sender, NewButton).Tag, ToolStripItem).PerformClick()
    End Sub

End Class
End Namespace
