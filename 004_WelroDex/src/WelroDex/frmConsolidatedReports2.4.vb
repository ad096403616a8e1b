' Builds two dynamic menus on the consolidated reports form: a recently used menu whose entries
' forward clicks to menu items that already exist, and a custom reports menu with matching
' favourites entries. ShowRecentlyUsed collects page keys from the roster helpers and fetches the
' user's recent reports as a DataTable. It splits the table into two row sets and copies each row
' whose key names an item found in the main menu strip. ClickRelay holds that found item, so
' clicking the copy clicks the original. AddCustomReports reads the reports for the current or
' masqueraded site code and tags each menu and favourite entry with its report object.
Namespace WelroDex
Partial Public Class frmConsolidatedReports2
    Inherits System.Windows.Forms.Form

#Region " frmConsolidated - Recently Used Reports "

    Public Sub ShowRecentlyUsed()

        Dim reportsfolder As DataTable = Nothing

        ' Distinct page keys, passed to the recent report lookup and also serialized into the
        ' audit message.
        Dim reportsList2 As _
            New List(Of String)

        Dim userName As String = _comodFiles.Access.UserName

        ' Runs before PageIndexes is read, so the keys collected below are those present after the
        ' refresh.
        CompilerShims.RosterHelpers.RefreshSiteAccess(Me)

        ' A key already in the list is skipped, so each key is passed once.
        For i As Integer = 0 To CompilerShims.RosterHelpers.PageIndexes.Count - 1
            If Not reportsList2.Contains(CompilerShims.RosterHelpers.PageIndexes.Keys(i)) Then
                reportsList2.Add(CompilerShims.RosterHelpers.PageIndexes.Keys(i))
            End If
        Next

        ' Failures are swallowed so a missing item never stops the rebuild; key 508092 is the name
        ' given to the custom submenu below, and 508112 that of the top recent menu.
        Try
            Me.MainMenuStrip.Items.RemoveByKey(StringTable.StringTable.GetMessageText(508092))
        Catch ex As Exception

        End Try

        Try
            Me.MainMenuStrip.Items.RemoveByKey(StringTable.StringTable.GetMessageText(508112))
        Catch ex As Exception

        End Try

        ' When this returns Nothing the whole menu build below is skipped.
        reportsfolder = modSportal.Get_RecentlyUsed_Reports(userName, reportsList2)

        Try

            ' Any serialization or send failure in the audit is ignored, so it cannot block the
            ' menu.
            Dim myXML As String = GenericXmlSerializer.SerializeObject(Of List(Of String))(reportsList2)
            modSportal.AuditToEmail(userName & _
                                    StringTable.StringTable.GetMessageText(76976) & _
                                    StringTable.StringTable.GetMessageText(4832) & _
                                    myXML, "")

        Catch ex As Exception

        End Try

        If reportsfolder IsNot Nothing Then

            Dim recentMenu1 As New ToolStripMenuItem
            recentMenu1.Text = StringTable.StringTable.GetMessageText(508136)
            recentMenu1.Name = StringTable.StringTable.GetMessageText(508112)

            ' Two filter expressions split the table into two row arrays; each non-empty array
            ' gets its own submenu and is queued in reportsList.
            Dim recentcustomreports As DataRow() = reportsfolder.Select(StringTable.StringTable.GetMessageText(508156))
            Dim recentreports As DataRow() = reportsfolder.Select(StringTable.StringTable.GetMessageText(508180))

            ' Holds the DataRow arrays as Object; the loop tells them apart by reference against
            ' recentreports.
            Dim reportsList As _
                New List(Of Object)

            Dim recentCustomMenu As ToolStripMenuItem = Nothing
            Dim recentReportsMenu As ToolStripMenuItem = Nothing

            ' An empty selection leaves its submenu Nothing and adds nothing to reportsList, so
            ' parentMenu in the loop is never Nothing.
            If recentcustomreports.Length > 0 Then
                reportsList.Add(recentcustomreports)
                recentCustomMenu = New ToolStripMenuItem
                recentCustomMenu.Name = StringTable.StringTable.GetMessageText(508092)
                recentCustomMenu.Text = StringTable.StringTable.GetMessageText(508204)
            End If

            If recentreports.Length > 0 Then
                reportsList.Add(recentreports)
                recentReportsMenu = New ToolStripMenuItem
                recentReportsMenu.Name = StringTable.StringTable.GetMessageText(508234)
                recentReportsMenu.Text = StringTable.StringTable.GetMessageText(508258)
            End If

            Dim showHeader As Boolean = False
            Dim parentMenu As ToolStripMenuItem
            Dim itemNamePrefix As String
            Dim headerText As String
            Dim updateRecents As Boolean
            Dim itemIndex As Integer
            Dim relay As ClickRelay = Nothing

            ' Example: if only the second filter matches rows, reportsList holds one array, it is
            ' identified as recentreports, and its entries go under recentReportsMenu with the
            ' second name prefix.
            For Each reportentry As Object In reportsList

                parentMenu = recentCustomMenu
                itemNamePrefix = StringTable.StringTable.GetMessageText(508280)
                headerText = StringTable.StringTable.GetMessageText(37930)

                ' Is compares references, so the array object itself decides which submenu, prefix
                ' and header apply.
                If reportentry Is recentreports Then
                    itemNamePrefix = StringTable.StringTable.GetMessageText(508310)
                    parentMenu = recentReportsMenu
                    headerText = StringTable.StringTable.GetMessageText(508332)
                End If

                updateRecents = False
                itemIndex = 0

                If showHeader Then
                    Dim headerLabel As New ToolStripLabel
                    headerLabel.Text = headerText
                    parentMenu.DropDownItems.Add(headerLabel)
                    showHeader = False
                End If

                ' Iterates late bound over the DataRow array; reportfolder(...) reads a column by
                ' name through the row's default indexer.
                For Each reportfolder As Object In reportentry

                    ' The column value is both the key used to find the original menu item and the
                    ' copy's displayed text; rows with no matching item are skipped.
                    Dim reportKey As String = CStr(reportfolder(StringTable.StringTable.GetMessageText(508360)))
                    Dim foundItem As Object = FindMenuItem(Me.MainMenuStrip, reportKey)

                    If foundItem IsNot Nothing Then

                        If TypeOf foundItem Is ToolStripMenuItem Then

                            FormatValue(reportfolder(StringTable.StringTable.GetMessageText(508390)), StringTable.StringTable.GetMessageText(508410))

                            Dim recentMenu2 As New ToolStripMenuItem
                            recentMenu2.Name = itemNamePrefix & itemIndex.ToString
                            ' Enabled and Tag are read late bound by property name from the found
                            ' item, so the copy takes the original's values as they are at build
                            ' time.
                            recentMenu2.Enabled = CBool(CallByName(foundItem, StringTable.StringTable.GetMessageText(29776), CallType.Get))
                            recentMenu2.Tag = CallByName(foundItem, StringTable.StringTable.GetMessageText(29394), CallType.Get)
                            recentMenu2.Text = reportKey
                            parentMenu.DropDownItems.Add(recentMenu2)
                            updateRecents = True

                            ' A new relay per entry: the constructor copies the previous target,
                            ' which is then overwritten, so each handler keeps its own item and
                            ' earlier entries keep theirs.
                            relay = New ClickRelay(relay)
                            relay._menuItem = DirectCast(foundItem, ToolStripMenuItem)
                            AddHandler recentMenu2.Click, AddressOf relay.RaiseMenuClick

                        End If

                    End If

                Next

                ' A submenu is attached only when at least one of its rows matched a menu item.
                If updateRecents Then
                    recentMenu1.DropDownItems.Add(parentMenu)
                End If

            Next

            ' The top menu is added only if some submenu was attached.
            If recentMenu1.HasDropDownItems Then
                mnuStrip.Items.Add(recentMenu1)
            End If

        End If

    End Sub

#End Region

#Region " frmConsolidated - connect to panels for SAM and SUP - add custom reports "

    '2019.07.03 - adds custom reports
    ''' <summary>
    ''' Forwards a click on a recent-report entry to the report's own menu item. Each entry gets
    ''' its own relay, made from the previous one.
    ''' </summary>
    Private NotInheritable Class ClickRelay
        ''' <summary>
        ''' Item whose PerformClick is raised; the caller assigns it right after construction.
        ''' </summary>
        Friend _menuItem As ToolStripMenuItem

        Friend Sub New(ByVal Previous As ClickRelay)
            ' With no previous relay the target stays Nothing until assigned, and RaiseMenuClick
            ' then does nothing.
            If Previous IsNot Nothing Then _menuItem = Previous._menuItem
        End Sub

        Friend Sub RaiseMenuClick(ByVal sender As Object, ByVal e As EventArgs)
            If _menuItem IsNot Nothing Then _menuItem.PerformClick()
        End Sub
    End Class

    Public Sub AddCustomReports()

        Dim cstReportsList As New clCustomReportsList

        Dim curSiteCode As String = _comodFiles.Access.UserName

        Dim cstReportsTopItem As ToolStripMenuItem
        Dim cstReportsSubItem As ToolStripMenuItem
        Dim favItem As ToolStripMenuItem
        Dim updateRecents As Boolean
        Dim thisSiteIndex As Integer

        ' A non-empty masquerade code replaces the user name as the site code used to read
        ' reports.
        If _comodFiles.Access.PureAPIMasqueradingAs <> "" Then
            curSiteCode = _comodFiles.Access.PureAPIMasqueradingAs
        End If

        cstReportsList.ReadCustomReportsForUser(curSiteCode)

        Try

            ' Same key as the top item built below, so a repeated call replaces the menu rather
            ' than adding a second one.
            Me.MainMenuStrip.Items.RemoveByKey(StringTable.StringTable.GetMessageText(508442))

        Catch ex As Exception

        End Try

        ' With no reports the old menu is still removed, while the favourites are left unchanged.
        If cstReportsList.Count > 0 Then

            cstReportsTopItem = New ToolStripMenuItem
            cstReportsTopItem.Name = StringTable.StringTable.GetMessageText(508442)
            cstReportsTopItem.Text = StringTable.StringTable.GetMessageText(508462)

            updateRecents = False

            '2019.07.11 - removes existing favorites - this only gets applied
            '             when changing between sites that have custom reports
            Me.cmFav.Items.Clear()

            For Each cstreport As clCustomReportsList.clCustomReport In cstReportsList

                ' Reports with an empty FormName get neither a menu entry nor a favourite.
                If cstreport.FormName <> "" Then

                    ' Linear search for the first site whose Username equals the report's site
                    ' code; -1 means no match and no site name is appended.
                    thisSiteIndex = -1

                    For i As Integer = 0 To _comodFiles.Access.Sites.Count - 1

                        If _comodFiles.Access.Sites(i).Username = cstreport.SiteCode Then
                            thisSiteIndex = i
                            Exit For
                        End If

                    Next

                    cstReportsSubItem = New ToolStripMenuItem
                    cstReportsSubItem.Name = cstreport.CustomReportId

                    ' Removes every occurrence of the id suffix before appending it once, so a
                    ' name that already carries it ends with exactly one copy; the name is changed
                    ' on the report object itself.
                    cstreport.CustomReportName = cstreport.CustomReportName.Replace(
                                                               StringTable.StringTable.GetMessageText(44902) & cstreport.CustomReportId & StringTable.StringTable.GetMessageText(16844),
                                                               "")

                    cstReportsSubItem.Text =
                        cstreport.CustomReportName &
                        StringTable.StringTable.GetMessageText(44902) & cstreport.CustomReportId & StringTable.StringTable.GetMessageText(16844)

                    If thisSiteIndex >= 0 Then
                        cstReportsSubItem.Text &=
                            StringTable.StringTable.GetMessageText(508486) &
                            _comodFiles.Access.Sites(thisSiteIndex).Name
                    End If

                    ' The report object is stored in Tag on both the menu entry and its favourite,
                    ' so the shared handlers can reach it through the sender.
                    cstReportsSubItem.Tag = cstreport
                    cstReportsTopItem.DropDownItems.Add(cstReportsSubItem)

                    updateRecents = True

                    AddHandler cstReportsSubItem.Click, AddressOf RunCustomReport

                    favItem = New ToolStripMenuItem
                    ' Favourite text is a fixed prefix plus the full menu text, including the id
                    ' suffix and any site name.
                    favItem.Text = StringTable.StringTable.GetMessageText(456490) & cstReportsSubItem.Text
                    favItem.Tag = cstreport
                    AddHandler favItem.Click, AddressOf FavouritesMouseDown
                    Me.cmFav.Items.Add(favItem)

                End If

            Next

            ' Set only when an entry was added, so a list holding only reports without a FormName
            ' adds no empty menu.
            If updateRecents Then
                Me.MainMenuStrip.Items.Add(cstReportsTopItem)
            End If

        End If

    End Sub

#End Region


End Class
End Namespace
