' Builds a report of each user's access rights per site. On load it lets only admins or system
' engineers continue, fetches the user list from the security API into UserList, and fills
' grdStaff with one row per user per site access item; the row can be ticked and filtered by
' email. LoadSteps puts the site selection form into the wizard, and any change there reloads the
' staff grid. GetData walks the same UserList, keeping users ticked in grdStaff (when staff
' selection is on) and sites chosen in SiteListForm, and writes one row of permission flags per
' user and site, grouped by User then Site. The shared GarviDex and Access settings are cloned
' first and put back from those clones at the end.
Imports ObsaTo.Core
Imports WelroDex.SecurityUtilsv2_0

Namespace WelroDex
Public Class frmRGUserAccess
    Inherits frmRGBaseReport

    Public UpdateNeeded As Boolean = False
    Public Event RefreshSiteList()

    ''' <summary>
    ''' Grid that blanks a cell whose value matches the cell in the row above and drops the border
    ''' between them, so runs of repeated values read as one grouped block.
    ''' </summary>
    Public Class GroupByGrid
        Inherits DataGridView

        Protected Overrides Sub OnCellFormatting(ByVal args As System.Windows.Forms.DataGridViewCellFormattingEventArgs)

            MyBase.OnCellFormatting(args)

            ' Row 0 has no row above it to compare with, so it always shows its value.
            If args.RowIndex = 0 Then Exit Sub

            If EqualBelow(args.RowIndex, args.ColumnIndex) Then
                args.Value = String.Empty
                args.FormattingApplied = True
            End If

        End Sub

        ''' <summary>
        ''' Compares cell (a, b) with the cell in row a - 1. Two Nothing values count as equal
        ''' through the Is check, one Nothing against a value is not equal, and anything else is
        ''' compared by its ToString text. For example, "North" above "North" gives True and the
        ''' lower cell is blanked.
        ''' </summary>
        Private Function EqualBelow(ByVal a As Integer, ByVal b As Integer) As Boolean

            EqualBelow = False

            Dim cell1, cell2 As DataGridViewCell

            cell1 = Me.Rows(a).Cells(b)
            cell2 = Me.Rows(a - 1).Cells(b)

            If cell1.Value Is cell2.Value Then
                EqualBelow = True
            ElseIf cell1.Value Is Nothing OrElse cell2.Value Is Nothing Then
                EqualBelow = False
            Else
                EqualBelow = cell1.Value.ToString() = cell2.Value.ToString()
            End If

        End Function

        Protected Overrides Sub OnCellPainting(ByVal args As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
            MyBase.OnCellPainting(args)

            ' Bottom borders are always removed; only the top border decides where a line is
            ' drawn.
            args.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None

            If args.RowIndex < 1 OrElse args.ColumnIndex < 0 Then Exit Sub

            ' The grid's own top border is kept only where the value changes from the row above,
            ' so a line marks each group boundary.
            If Me.EqualBelow(args.RowIndex, args.ColumnIndex) Then
                args.AdvancedBorderStyle.Top = DataGridViewAdvancedCellBorderStyle.None
            Else
                args.AdvancedBorderStyle.Top = MyBase.AdvancedCellBorderStyle.Top
            End If
        End Sub
    End Class

    Private ReportKey As String = ""
    Private ReportName As String = ""

    Private Utils As New Utils

    Private SiteListForm As New frmRGSiteListSelection

    ''' <summary>
    ''' UpdateNeeded is True only while LoadUsers rebuilds the grid.
    ''' </summary>
    Public UserAccess As AccessUser

    Private SitesList As SortedList(Of String, clGarviDexSettings)
    Private SitesfileList As New SortedList(Of String, clsSiteFiles)

    ''' <summary>
    ''' Filled by GetUserList in the Load handler; LoadUsers and GetData both read it. Each entry
    ''' holds a user and its per-site access items.
    ''' </summary>
    Private UserList As New modAPISecurityv2_0.UserList

    Public UserInfo As frmAccess_API.UserInfo

    Private SortedCheckList As New SortedList(Of String, String)

    ''' <summary>
    ''' Rebuilt by MakeDataTable on every GetData call, so each report run starts with no rows.
    ''' </summary>
    Private MyDataTable As New DataTable

    Public Event GridSelectionChanged(sender As Object, e As EventArgs)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    'Hides the parts of the site selection that this report does not use
    Private Sub SetupSiteList()
        SiteListForm._tpTsDate.TabVisible = False
        SiteListForm._tpaddfilter.ShowTabs = False
        SiteListForm._tpaddfilter.Visible = False
        SiteListForm.ucGBBatches.Visible = False
        SiteListForm.chkAdvFilter.Checked = False
        SiteListForm.pnlTick.Location = New Point(0, 0)
        SiteListForm.HideCentralDate = True
    End Sub

    Private Sub frmRGUserAccess_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        SetupSiteList()

        ' Loading is raised only while the title is set and the form is skinned.
        Loading = True

        ReportID = ReportKey
        ' The title takes the form "ReportName (ATL-ReportKey)".
        ReportTitle = ReportName & " (ATL-" & ReportKey & ")"

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        Loading = False

        ' Users who are neither admin nor system engineer get a message and the form is closed.
        If Not _comodFiles.Access.IsAdmin() Then
            If Not _comodFiles.Access.IsSystemEngineer Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
                Me.Close()
            End If
        End If

        modAPISecurityv2_0.GetUserList(Me, Cloud.Session.modSession.Username, _comodFiles.Access.UserName, _comodFiles.Access.Password, _comodFiles.Access.PureAPIMasqueradingAs, UserList, False, False)

        ' Leaves only the fixed header row. The grid stays hidden until the staff selection box is
        ' ticked.
        Me.grdStaff.Rows.Count = 1
        Me.grdStaff.Visible = False

        LoadUsers()
    End Sub

    Public Overrides Sub LoadSteps()
        Dim CurStep As Integer
        CurStep = -1

        ' Step 0 hosts the site selection form; ValidTabInfo checks this step by index 0.
        CurStep = AddStep("Select Sites", "Please select the sites you wish to include on this report", 0, Nothing)

        AddCollectorToStep(CurStep, Me.SiteListForm, DockStyle.Fill)

        CurStep = AddStep("Site selection", "", 2, tpPreferences)

        ' Every change to the site selection rebuilds the staff grid through LoadUsers.
        AddHandler SiteListForm.GridSelectionChanged, AddressOf SiteListForm_GridSelectionChanged

    End Sub

    Private Sub SiteListForm_GridSelectionChanged(sender As Object, e As System.EventArgs)
        LoadUsers()
    End Sub

    Public Overrides Function ValidTabInfo(TabIndex As Integer) As Boolean
        Dim ErrorMessages As List(Of String)
        Dim ErrorMessage As String

        ValidTabInfo = True

        ErrorMessages = New List(Of String)

        Select Case TabIndex
            Case 0
                ' Tab 0 fails when SiteListForm(False) returns 0.
                If SiteListForm(False) = 0 Then
                    ErrorMessages.Add("Please select at least ONE SITE to generate the report on.")
                    ValidTabInfo = False
                End If
        End Select

        ' The return value is decided here by whether any message was collected, whatever was set
        ' above.
        ValidTabInfo = (ErrorMessages.Count = 0)

        ErrorMessage = ""

        For Each cError As String In ErrorMessages
            ' All messages are joined with line breaks and shown in a single dialog.
            ErrorMessage = ErrorMessage & cError & vbCrLf
        Next

        If ErrorMessage <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ErrorMessage, MsgBoxStyle.Exclamation, Nothing)
        End If

    End Function

    'Function to setup the datatable to be used to load the staff grid
    Private Function GetTempTable() As DataTable


        Dim dt As DataTable

        dt = New DataTable

        With dt.Columns
            ' The column order matters: ToggleCheckChanged writes the tick by column index 0, so
            ' "Select" must stay first.
            .Add("Select", GetType(Boolean))
            .Add("User", GetType(String))
            .Add("UserName", GetType(String))
            .Add("Email", GetType(String))
        End With

        Return dt

    End Function

    'Formats the staff grid once the data has been loaded
    Private Sub GridCleanupSetup()
        Dim fg As C1.Win.C1FlexGrid.C1FlexGrid
        Dim sd As C1.Win.C1FlexGrid.CellStyle
        Dim row As Integer
        Dim maxrow As Integer

        fg = grdStaff

        ' The tree is drawn in column 0. With no fixed columns, the Select column is an ordinary
        ' editable column.
        fg.Tree.Column = 0
        fg.Cols.Fixed = 0
        fg.AutoSizeCols()

        fg.Cols("Select").Width = 50
        fg.Cols("UserName").Visible = True
        fg.Cols("Email").Visible = True

        ' The style is created only once and reused on later reloads.
        If fg.Styles.Contains("GrayStyle") = False Then
            fg.Styles.Add("GrayStyle").BackColor = Color.AliceBlue
        End If
        sd = fg.Styles("GrayStyle")

        ' Spill merging lets the text of a group node row run on into the empty cells beside it.
        grdStaff.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Spill

        maxrow = grdStaff.Rows.Count - 1
        ' The loop starts at 1 to skip the header row; only node (group) rows get the shaded style
        ' and merging.
        For row = 1 To maxrow
            If grdStaff.Rows(row).IsNode = True Then
                fg.Rows.Item(row).Style = sd
                fg.Rows(row).AllowMerging = True
            End If
        Next row

        fg = Nothing
    End Sub

    'Loads the users and their sites into the staff grid
    Public Sub LoadUsers()

        Dim t As DataTable
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid
        Dim rw As DataRow

        t = GetTempTable()

        ' UpdateNeeded marks the rebuild in progress; it goes back to False at the end.
        UpdateNeeded = True

        Me.grdStaff.Redraw = False

        g = Me.grdStaff
        g.DataSource = Nothing
        g.BeginUpdate()

        For ctr = 0 To Me.UserList.Items.Count - 1
            ' One table row per site access item. "User" holds the item's Name, while UserName and
            ' Email come from the owning user, so a user with three items gives three rows.
            For ctr2 = 0 To Me.UserList.Items(ctr).Items.Count - 1
                rw = t.NewRow
                rw("Select") = True
                rw("User") = UserList.Items(ctr).Items(ctr2).Name
                rw("UserName") = UserList.Items(ctr).Username
                rw("Email") = UserList.Items(ctr).Email
                t.Rows.Add(rw)
            Next
        Next

        Dim dv As New DataView(t)
        ' An empty sort keeps the rows in build order: user by user, then each user's items.
        dv.Sort = ""
        t = dv.ToTable()

        g.DataSource = t
        g.EndUpdate()
        GridCleanupSetup()

        Me.grdStaff.DataSource = t
        g = Nothing

        ' Ticking chkToggle can fire ToggleCheckChanged. ApplyFilter then sets every visible row's
        ' Select to the toggle state anyway, so a reload leaves all rows that match the filter
        ' ticked.
        Me.chkToggle.Checked = True

        ApplyFilter()

        Me.grdStaff.Redraw = True

        UpdateNeeded = False


    End Sub

    ''' <summary>
    ''' Returns the Email of each non-node row that is both ticked and visible. A user with several
    ''' site rows gives the same email several times. GetData only tests membership, so the repeats
    ''' do no harm.
    ''' </summary>
    Public ReadOnly Property SelectedUsers() As List(Of String)

        Get
            SelectedUsers = New List(Of String)

            Dim row As Integer
            Dim maxrow As Integer

            maxrow = Me.grdStaff.Rows.Count - 1

            Dim ItemValue As String

            ' Starts at 1 to skip the header row.
            For row = 1 To maxrow
                If Me.grdStaff.Rows(row).IsNode = False Then

                    ItemValue = Me.grdStaff(row, "Email")
                    If (CType(Me.grdStaff(row, "Select"), Boolean) = True AndAlso Me.grdStaff.Rows(row).Visible = True) Then
                        SelectedUsers.Add(ItemValue)
                    End If
                End If
            Next

        End Get

    End Property

    'Filters the grid when text typed into text box
    Public Sub ApplyFilter()
        Dim a As String
        ' Matching is case-insensitive: both the filter text and each email are lowered before the
        ' substring test.
        a = Me.txtfilter.Text.ToLower

        Me.grdStaff.BeginUpdate()

        'Show the staff rows whose email contains the filter text
        For ctr = Me.grdStaff.Rows.Fixed To _
                        Me.grdStaff.Rows.Count - 1

            ' Node rows are shown here; the second pass hides those left with no visible staff
            ' beneath.
            If Me.grdStaff.Rows(ctr).IsNode = True Then
                Me.grdStaff.Rows(ctr).Visible = True
            Else
                Dim val As String
                val = Me.grdStaff(ctr, "Email").ToString.ToLower

                ' An empty filter shows every row. Otherwise the email must contain the text, so
                ' "ann" matches an email containing "Joann".
                Dim isOk As Boolean = a = "" OrElse val.Contains(a)

                Me.grdStaff.Rows(ctr).Visible = isOk

                ' Visible rows take the toggle's state and hidden rows are unticked, so
                ' SelectedUsers never includes filtered-out staff. Ticks set by hand on single
                ' rows are replaced each time the filter runs.
                If Me.grdStaff.Rows(ctr).Visible = True Then
                    Me.grdStaff(ctr, "Select") = Me.chkToggle.Checked
                Else
                    Me.grdStaff(ctr, "Select") = False
                End If
            End If
        Next

        'Group rows without any visible staff rows beneath them are hidden
        Dim ListOfHiddenRows As New List(Of C1.Win.C1FlexGrid.Row)

        For ctr = Me.grdStaff.Rows.Fixed To _
                        Me.grdStaff.Rows.Count - 1

            Dim HasVisibleRows As Boolean = False

            ' Scans the rows below a visible node up to the next node. The node stays visible only
            ' if at least one non-node row in that range is visible.
            If Me.grdStaff.Rows(ctr).IsNode And Me.grdStaff.Rows(ctr).Visible Then
                For ctr2 = ctr + 1 To Me.grdStaff.Rows.Count - 1
                    If Me.grdStaff.Rows(ctr2).IsNode = False Then
                        If Me.grdStaff.Rows(ctr2).Visible = True Then
                            HasVisibleRows = True
                            Exit For
                        End If
                    End If
                    If Me.grdStaff.Rows(ctr2).IsNode = True Then Exit For
                Next

                Me.grdStaff.Rows(ctr).Visible = HasVisibleRows
            End If

            ' Both hidden staff rows and hidden nodes are recorded, so their state can be put back
            ' after the column filters run.
            If Me.grdStaff.Rows(ctr).Visible = False Then
                ListOfHiddenRows.Add(Me.grdStaff.Rows(ctr))
            End If
        Next

        ' Applying the grid's column filters can change row visibility, so the rows hidden by the
        ' text filter are hidden again afterwards.
        If Me.grdStaff.FilterDefinition <> "" Then
            Me.grdStaff.ApplyFilters()
        End If

        'Keep the hidden rows hidden after the column filters are applied
        For Each r As C1.Win.C1FlexGrid.Row In ListOfHiddenRows
            r.Visible = False
        Next
        Me.grdStaff.EndUpdate()

    End Sub

    Private Sub ToggleCheckChanged(sender As Object, e As EventArgs) Handles chkToggle.CheckedChanged

        Dim fg As C1.Win.C1FlexGrid.C1FlexGrid
        Dim row As Integer
        Dim maxrow As Integer

        fg = grdStaff
        maxrow = fg.Rows.Count - 1

        ' Only visible non-node rows change, by column index 0 (Select). Rows hidden by the filter
        ' stay unticked.
        For row = 1 To maxrow
            If fg.Rows(row).IsNode Then Continue For
            If fg.Rows(row).Visible Then
                fg.Item(row, 0) = Me.chkToggle.Checked
            End If
        Next

        fg = Nothing

        ' The sender is the toggle checkbox and no event args are passed.
        RaiseEvent GridSelectionChanged(Me.chkToggle, Nothing)

    End Sub

    Public Sub MakeDataTable()
        MyDataTable = New DataTable
        ' The columns are added without a type, so they default to String. The column order sets
        ' the report's column layout.
        With MyDataTable
            .Columns.Add("User")
            .Columns.Add("Site")
            .Columns.Add("Admin")
            .Columns.Add("View Financials")
            .Columns.Add("View Admin Financials")
            .Columns.Add("Deny Modify Rosters")
            .Columns.Add("Deny Unfinalise Rosters")
            .Columns.Add("Submit Timesheet")
            .Columns.Add("Complete End of Day")
            .Columns.Add("Deny Modify End of Day")
            .Columns.Add("Deny Review Confirmed End of Day")
            .Columns.Add("Modify Staff List")
            .Columns.Add("Allow Print Payrolls")
            .Columns.Add("Deny Modify Clock Times")
            .Columns.Add("Allow Showing Sales Percentage")
            .Columns.Add("Controlling Access")
            .Columns.Add("Deny Access Leave")
            .Columns.Add("Deny Assign Staff Dept")
            .Columns.Add("Departments")
            .Columns.Add("Cross Roster Check")
            .Columns.Add("Cross Availability Check")
        End With


    End Sub

    ''' <summary>
    ''' Builds one row per included user per selected site. The shared GarviDex and Access settings
    ''' are put back from copies before returning.
    ''' </summary>
    Public Overrides Function GetData() As DataTable
        Dim CurrentUser As String
        Dim LocFiles As clGarviDexSettings
        Dim AccessCopy As clAccess
        Dim SelectedUserList As List(Of String)
        Dim SiteList As modAPISecurityv2_0.SitesDepartmentList
        Dim u As modAPISecurityv2_0.AuthDetails
        Dim SiteAccess As modAPISecurityv2_0.AuthDetails.Item
        Dim dNewRow As DataRow
        Dim Location As String
        Dim ctr, ctr1 As Integer
        Dim DeptCtr As Integer
        Dim Found As Boolean

        ' The table is reset here, so calling GetData again never appends to the previous run's
        ' rows.
        MakeDataTable()

        CurrentUser = Cloud.Session.modSession.Username

        'Keep copies of the current settings so they can be restored afterwards
        LocFiles = _comodMain.Clone(_comodFiles.GarviDex)
        AccessCopy = _comodMain.Clone(_comodFiles.Access)

        ShowTotalsAtTop = True

        ' Read once before the loop, so the property's grid scan runs only once per call.
        SelectedUserList = SelectedUsers

        SiteList = New modAPISecurityv2_0.SitesDepartmentList
        ' The site and department list is used further down to decide whether a site has
        ' departments to report.
        modAPISecurityv2_0.GetSitesDepartmentList(Me, _comodFiles.Access.UserName, _comodFiles.Access.Password, _comodFiles.Access.PureAPIMasqueradingAs, SiteList, True, True)

        For u1 = 0 To UserList.Items.Count - 1
            u = UserList.Items(u1)

            ' When staff selection is off, every user is included. When it is on, only users whose
            ' email is ticked and visible in grdStaff are included.
            If Me.ucchkSelStaff(False) = False OrElse SelectedUserList.Contains(UserList.Items(u1).Email) Then

                For u2 = 0 To UserList.Items(u1).Items.Count - 1
                    SiteAccess = u.Items(u2)

                    ' An access item is reported only if its Name is a key in the selected sites
                    ' list.
                    If SiteListForm.SelectedSitesList(False).ContainsKey(UserList.Items(u1).Items(u2).Name) Then
                        dNewRow = MyDataTable.NewRow
                        dNewRow.Item("User") = UserList.Items(u1).Username & " (ATL-" & UserList.Items(u1).Email & ")"

                        Location = ""
                        ' The site label is the Name of the Access site whose Username equals the
                        ' item Name. If none matches and the item Name equals the app credentials
                        ' username, the main site name is used instead; otherwise the label stays
                        ' empty.
                        For ctr = 0 To _comodFiles.Access.Sites.Count - 1
                            If _comodFiles.Access.Sites(ctr).Username = SiteAccess.Name Then
                                Location = _comodFiles.Access.Sites(ctr).Name
                                Exit For
                            End If
                        Next

                        If Location = "" AndAlso SiteAccess.Name = _comodFiles.AppCredentials.Username Then
                            Location = _comodFiles.Access.MainSiteName
                        End If

                        dNewRow.Item("Site") = Location

                        'Roles (Permissions)
                        dNewRow.Item("Admin") = If(SiteAccess.Permissions.IsAdmin, "Yes", "No")

                        ' For admins, every permission column except the cross checks is written
                        ' as an empty string rather than Y or No.
                        If SiteAccess.Permissions.IsAdmin Then
                            dNewRow.Item("View Financials") = ""
                            dNewRow.Item("View Admin Financials") = ""
                            dNewRow.Item("Deny Modify Rosters") = ""
                            dNewRow.Item("Deny Unfinalise Rosters") = ""
                            dNewRow.Item("Submit Timesheet") = ""
                            dNewRow.Item("Complete End of Day") = ""
                            dNewRow.Item("Deny Modify End of Day") = ""
                            dNewRow.Item("Deny Review Confirmed End of Day") = ""
                            dNewRow.Item("Modify Staff List") = ""
                            dNewRow.Item("Allow Print Payrolls") = ""
                            dNewRow.Item("Deny Modify Clock Times") = ""
                            dNewRow.Item("Allow Showing Sales Percentage") = ""
                            dNewRow.Item("Controlling Access") = ""
                            dNewRow.Item("Deny Modify Clock Times") = ""
                            dNewRow.Item("Deny Access Leave") = ""
                            dNewRow.Item("Deny Assign Staff Dept") = ""
                            dNewRow.Item("Departments") = ""
                        Else
                            ' Each flag is a bitwise test on the Desktop mask: if the named bit is
                            ' set, the result is non-zero and the cell shows "Y", otherwise "No".
                            dNewRow.Item("View Financials") = If((SiteAccess.Permissions.Desktop And enumUserPerm.SEE_FINANCIALS) <> 0, "Y", "No")
                            dNewRow.Item("View Admin Financials") = If((SiteAccess.Permissions.Desktop And enumUserPerm.SEE_ADMIN_FINANCIALS) <> 0, "Y", "No")
                            dNewRow.Item("Deny Modify Rosters") = If((SiteAccess.Permissions.Desktop And enumUserPerm.DENY_MODIFY_ROSTERS) <> 0, "Y", "No")
                            dNewRow.Item("Deny Unfinalise Rosters") = If((SiteAccess.Permissions.Desktop And enumUserPerm.DENY_UNFINALISE_ROSTERS) <> 0, "Y", "No")
                            dNewRow.Item("Submit Timesheet") = If((SiteAccess.Permissions.Desktop And enumUserPerm.SUBMIT_TIMESHEETS) <> 0, "Y", "No")
                            dNewRow.Item("Complete End of Day") = If((SiteAccess.Permissions.Desktop And enumUserPerm.COMPLETE_END_OF_DAY) <> 0, "Y", "No")
                            dNewRow.Item("Deny Modify End of Day") = If((SiteAccess.Permissions.Desktop And enumUserPerm.DENY_MODIFY_END_OF_DAY) <> 0, "Y", "No")
                            dNewRow.Item("Deny Review Confirmed End of Day") = If((SiteAccess.Permissions.Desktop And enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) <> 0, "Y", "No")
                            dNewRow.Item("Modify Staff List") = If((SiteAccess.Permissions.Desktop And enumUserPerm.MODIFY_STAFF_LIST) <> 0, "Y", "No")
                            dNewRow.Item("Allow Print Payrolls") = If((SiteAccess.Permissions.Desktop And enumUserPerm.PROCESS_PAYROLLS) <> 0, "Y", "No")
                            dNewRow.Item("Deny Modify Clock Times") = If((SiteAccess.Permissions.Desktop And enumUserPerm.DENY_ROSTER_SETUP) <> 0, "Y", "No")
                            dNewRow.Item("Allow Showing Sales Percentage") = If((SiteAccess.Permissions.Desktop And enumUserPerm.SHOW_SALES_PERCENTAGE) <> 0, "Y", "No")
                            dNewRow.Item("Controlling Access") = If((SiteAccess.Permissions.Desktop And enumUserPerm.DENY_ROSTER_SETUP) <> 0, "Y", "No")
                            dNewRow.Item("Deny Modify Clock Times") = If((SiteAccess.Permissions.Desktop And enumUserPerm.DENY_MODIFY_CLOCK_TIMES) <> 0, "Y", "No")
                            dNewRow.Item("Deny Access Leave") = If((SiteAccess.Permissions.Desktop And enumUserPerm.DENY_ACCESS_LEAVE) <> 0, "Y", "No")
                            dNewRow.Item("Deny Assign Staff Dept") = If((SiteAccess.Permissions.Desktop And enumUserPerm.DENY_ASSIGN_STAFF_DEPT) <> 0, "Y", "No")

                            'Departments are only listed when the site has departments set up
                            Found = False
                            ' Finds the site whose _id equals the item Name. Found is True only
                            ' when that site has at least one department; the search stops at the
                            ' first match either way.
                            If SiteList IsNot Nothing Then
                                For DeptCtr = 0 To SiteList.Items.Count - 1
                                    If SiteList.Items(DeptCtr)._id = SiteAccess.Name Then
                                        If SiteList.Items(DeptCtr).Departments.Count > 0 Then
                                            Found = True
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If

                            If Found AndAlso SiteAccess.Permissions.Depts IsNot Nothing Then
                                If SiteAccess.Permissions.Depts.Count > 0 Then
                                    For ctr1 = 0 To SiteAccess.Permissions.Depts.Count - 1
                                        ' The cell starts as DBNull, so the first department gets
                                        ' no leading space. The & operator treats DBNull as an
                                        ' empty string, so departments "A" and "B" give "A B".
                                        If Not IsDBNull(dNewRow.Item("Departments")) AndAlso dNewRow.Item("Departments") <> "" Then
                                            dNewRow.Item("Departments") &= " "
                                        End If
                                        dNewRow.Item("Departments") &= SiteAccess.Permissions.Depts(ctr1).ToString()
                                    Next
                                Else
                                    dNewRow.Item("Departments") = ""
                                End If
                            Else
                                dNewRow.Item("Departments") = ""
                            End If
                        End If

                        ' The cross-check columns are filled for every row, admins included.
                        dNewRow.Item("Cross Roster Check") = If(SiteAccess.CrossRosterCheck, "Enabled", "Disabled")
                        dNewRow.Item("Cross Availability Check") = If(SiteAccess.CrossAvailCheck, "Enabled", "Disabled")

                        MyDataTable.Rows.Add(dNewRow)
                    End If

                    SiteAccess = Nothing
                Next
            End If

            u = Nothing
        Next

        ' Groups the report by User and then by Site, with no grand total row.
        GridActions.addColumn("User", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True
        GridActions.addColumn("Site", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True
        GridActions.ShowGrandTotal = False

        _ReportGroup.ShowGroups = True

        CompilerShims.RosterHelpers.UnlockForm(Nothing, CurrentUser, True, False)

        ' Puts back the settings cloned at the start, so any changes made to the shared settings
        ' while the data was gathered do not outlast this call.
        _comodFiles.GarviDex = _comodMain.Clone(LocFiles)
        _comodFiles.Access = _comodMain.Clone(AccessCopy)

        Return MyDataTable

    End Function

    Private Sub SelStaffCheckedChanged(sender As Object, e As EventArgs) Handles ucchkSelStaff.CheckedChanged
        ' The staff grid is shown only while staff selection is on, matching the only case in
        ' which GetData uses the ticked users.
        If Me.ucchkSelStaff(False) = False Then
            Me.grdStaff.Visible = False
        Else
            Me.grdStaff.Visible = True
        End If
    End Sub

    Private Sub FilterChanged(sender As Object, e As EventArgs) Handles txtfilter.TextChanged
        ' Each text change reruns the whole filter, which also resets the Select ticks of the rows
        ' that stay visible.
        ApplyFilter()
    End Sub


End Class
End Namespace
