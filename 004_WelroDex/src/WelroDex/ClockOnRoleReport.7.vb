' Shows a checkable grid of sites and, for the clock-on report type, sets up three filter check
' boxes of which at most one is ticked, and preselects leave role names. LoadSiteList fills
' grdsites with the main site and each available site, sorts the rows by name and sizes the
' splitter. It then picks the leave roles and calls LoadStaffList. OnFormShown sets the check
' boxes' visibility, defaults and layout before it attaches OnRoleCheckChanged, so those defaults
' do not run the exclusivity logic. Several check-box handlers rebuild the grid through SetupGrid
' or ToggleExpansion.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class ClockOnRoleReport
    Inherits System.Windows.Forms.Form

    Private _reportTable As New DataTable
    ''' <summary>
    ''' In clock-on mode LoadSiteList replaces this with the leave role names before the staff list
    ''' loads.
    ''' </summary>
    Private SelectedItems As New List(Of String)
    Private IsLoaded As Boolean = False
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer

    ''' <summary>
    ''' Expects rows sorted by col, so each run of equal values gets one node row above it holding
    ''' the shared value in the first non-fixed column. For example, the values A, A, B get one node
    ''' before the first A and one before B. After an insert the data row moves to i+1, and the next
    ''' pass reaches it with v already equal, so it is not grouped twice. A leading value of Nothing
    ''' equals the starting v and gets no node.
    ''' </summary>
    Private Sub CopyColumnValues(ByVal col As String, ByVal level As Integer)
        Dim v As Object = Nothing
        Dim i As Integer = grdExceptions.Rows.Fixed
        While i < grdExceptions.Rows.Count
            If Not grdExceptions.Rows(i).IsNode Then
                Dim vv As Object = grdExceptions(i, col)
                If Not Object.Equals(vv, v) Then
                    grdExceptions.Rows.InsertNode(i, level)
                    grdExceptions(i, grdExceptions.Cols.Fixed) = vv
                    v = vv
                End If
            End If
            i += 1
        End While
    End Sub

    Private Sub OnSpacerClick(sender As Object, e As EventArgs)
    End Sub

    Private Sub OnPanelResized(sender As Object, e As EventArgs)
    End Sub

    Private Sub OnLayoutChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub ForwardRoleEvent(sender As Object, e As EventArgs)
        RunReportWithProgress(sender, e)
    End Sub

    Public Sub LoadSiteList()
        With grdsites
            ' Each column's Name equals its localized caption, so the rows below can be indexed by
            ' that same message text.
            .Cols.Count = 3
            .Cols.Fixed = 0
            .Cols(0).Caption = StringTable.StringTable.GetMessageText(320574)
            Dim vType As Type = GetType(Boolean)
            .Cols(0).DataType = vType
            .Cols(1).Caption = StringTable.StringTable.GetMessageText(320590)
            .Cols(2).Caption = StringTable.StringTable.GetMessageText(496854)
            .Cols(0).Name = StringTable.StringTable.GetMessageText(320574)
            .Cols(1).Name = StringTable.StringTable.GetMessageText(320590)
            .Cols(2).Name = StringTable.StringTable.GetMessageText(496854)
            .Cols(2).Visible = True
            ' Keeps only the header row; AddItem then appends the row for the main site.
            .Rows.Count = 1
            .AddItem("")

            Dim sServer As String = AppCredentials.Server
            Dim sUser As String = AppCredentials.Username
            Dim sCode As String = AppCredentials.InstallCode
            Dim sDB As clGarviDexSettings = GarviDex

            ' Indexes 3 and 4 are read, so the command-line arguments are used only when at least
            ' five are given.
            If My.Application.CommandLineArgs.Count > 4 Then
                sServer = My.Application.CommandLineArgs(0)
                sUser = My.Application.CommandLineArgs(3)
                sCode = My.Application.CommandLineArgs(4)
            End If

            Dim mainRow As Row = .Rows(.Rows.Count - 1)
            mainRow(StringTable.StringTable.GetMessageText(320574)) = StringTable.StringTable.GetMessageText(323056)
            mainRow(StringTable.StringTable.GetMessageText(320590)) = Access.MainSiteName
            ' The third column joins server and user with a separator taken from the string table.
            mainRow(StringTable.StringTable.GetMessageText(496854)) = sServer & StringTable.StringTable.GetMessageText(32762) & sUser

            For Each s As clAccess.Site In Access.Sites
                ' Sites whose username is not available are left out of the grid.
                If Not Access.SiteIsAvailable(s.Username) Then Continue For

                .AddItem("")
                ' If filling a row throws, the row added by AddItem stays with whatever was
                ' written before the failure.
                Try
                    Dim r As Row = .Rows(.Rows.Count - 1)
                    r(StringTable.StringTable.GetMessageText(320574)) = StringTable.StringTable.GetMessageText(323056)
                    r(StringTable.StringTable.GetMessageText(320590)) = s.Name
                    r(StringTable.StringTable.GetMessageText(496854)) = s.Server & StringTable.StringTable.GetMessageText(32762) & s.Username
                Catch ex As Exception
                End Try
            Next

            .AutoSizeCols()
            .Cols(1).Sort = SortFlags.Ascending
            ' Sorts the data rows by the name column, including the main-site row.
            .Sort(SortFlags.UseColSort, 1, 1)
            ' Places the splitter 10 pixels past the check and name columns, after AutoSizeCols
            ' has set their widths.
            SplitContainer1.SplitterDistance = .Cols(0).Width + .Cols(1).Width + 10
        End With

        If _reportType = eReportType.clockon Then
            SelectedItems = GetLeaveRoles()
        End If
        LoadStaffList()
    End Sub

    Public Function GetLeaveRoles() As List(Of String)
        ' Uses the pay group in effect now. Names come first from leave roles, then from leave
        ' columns not already listed, so a name shared by both appears once.
        Dim group As clGroups.clPayGroup = Groups.GetPayGroupAt(Now)
        Dim result As New List(Of String)
        For Each r As clGroups.clRole In group.Roles
            If r.IsLeave Then
                result.Add(r.Name)
            End If
        Next
        For Each col As clGroups.clColumn In group.Columns
            If col.IsLeave AndAlso Not result.Contains(col.Name) Then
                result.Add(col.Name)
            End If
        Next

        ' With no leave names the user is told and the form closes, but the empty list is still
        ' returned and the caller goes on to LoadStaffList.
        If result.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(496870), MsgBoxStyle.OkOnly, Nothing)
            Me.Close()
        End If
        Return result

    End Function

    Private Sub OnCloseClicked(sender As Object, e As EventArgs)
        Close()
    End Sub

    Private Sub HideEmptyRows(sender As Object, e As EventArgs) Handles chkSelSites.CheckedChanged
        ' After rebuilding the grid, inverts the check value of every data row and skips header
        ' row 0.
        SetupGrid()
        For n As Integer = 1 To grdsites.Rows.Count - 1
            grdsites.Rows(n)(0) = Not grdsites.Rows(n)(0)
        Next
    End Sub

    Private Sub OnExpandClicked(sender As Object, e As EventArgs)
        ToggleExpansion()
    End Sub

    Private Sub EnsureFirstColumnSelected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdsites.Click
        ' Only clicks in the check column flip the current row's value.
        If grdsites.Col = 0 Then
            grdsites.SetData(grdsites.Row, 0, Not grdsites.Item(grdsites.Row, 0))
        End If
    End Sub

    Private Sub OnExpandToggled(sender As Object, e As EventArgs) Handles chkexpstaff.CheckedChanged
        ToggleExpansion()
    End Sub

    Private Sub OnRefreshRequested(sender As Object, e As EventArgs)
        SetupGrid()
    End Sub

    Private Sub OnReloadRequested(sender As Object, e As EventArgs)
        SetupGrid()
    End Sub

    ''' <summary>
    ''' The report type set here decides whether LoadSiteList, OnFormShown and OnRoleCheckChanged
    ''' apply their clock-on behavior.
    ''' </summary>
    Public Sub New(ByVal ReportType As eReportType)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _reportType = ReportType
    End Sub

    Private Sub OnFormShown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim bShowLeave As Boolean = True
        If _reportType = eReportType.clockon Then
            GetShowClockCheck(Me).Visible = False
            chkShowRoster.Visible = True
            ' Booked leave is offered only when leave booking is enabled.
            chkBookedLeave.Visible = bShowLeave And IsLeaveBookingEnabled()
            ChkShowPaid.Visible = True
            ' A top-level form starts on the roster view; an embedded one starts on booked leave.
            If TopLevel Then
                chkShowRoster.Checked = True
            Else
                chkShowRoster.Checked = False
                chkBookedLeave.Checked = True
            End If
            chkexpstaff.Checked = True

            ' Lays the three boxes out in a row from the hidden clock check's position, with
            ' 10-pixel gaps.
            chkShowRoster.Left = GetShowClockCheck(Me).Left
            ChkShowPaid.Left = chkShowRoster.Left + chkShowRoster.Width + 10
            chkBookedLeave.Left = ChkShowPaid.Left + ChkShowPaid.Width + 10

            AddHandler ChkShowPaid.CheckedChanged, AddressOf OnRoleCheckChanged
            AddHandler chkShowRoster.CheckedChanged, AddressOf OnRoleCheckChanged
            AddHandler chkBookedLeave.CheckedChanged, AddressOf OnRoleCheckChanged

            GetExpSiteCheck(Me).Text = StringTable.StringTable.GetMessageText(497036)
            chkexpstaff.Text = StringTable.StringTable.GetMessageText(497088)
        End If
    End Sub

    Private Sub OnRoleCheckChanged(sender As Object, e As EventArgs)
        ' Checking one box unchecks the other two. Unchecking a box changes nothing, so all three
        ' may end up clear. The unchecks made here re-enter this handler, but their Checked is
        ' false, so nothing cascades.
        If _reportType <> eReportType.clockon Then Exit Sub

        If sender Is chkShowRoster Then
            If chkShowRoster.Checked Then
                ChkShowPaid.Checked = False
                chkBookedLeave.Checked = False
            End If
        End If

        If sender Is ChkShowPaid Then
            If ChkShowPaid.Checked Then
                chkShowRoster.Checked = False
                chkBookedLeave.Checked = False
            End If
        End If

        If sender Is chkBookedLeave Then
            If chkBookedLeave.Checked Then
                chkShowRoster.Checked = False
                ChkShowPaid.Checked = False
            End If
        End If
    End Sub
End Class

End Namespace
