' A sales panel that sits beside a roster editor: it shows budget and projected wage figures, and
' its department combo controls which departments are shown. Initialise must run first. It copies
' grid settings, calls ExtInitialise, connects InfoLoaded to ShowProjWages, runs RefreshMe, and
' sets up the reload button and the department combo. Checking or selecting departments rebuilds
' msDepartmentFilter, and ShopLvlDeptFilter_FilterRebuild sorts it, stores it in LocOpts and
' passes it to SetDepartmentFilter. The save, publish and print actions find the RosterEditor by
' searching recursively down from the parent form.
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class uctNewLookSales

#Region "Properties"

    ''' <summary>
    ''' Backed directly by the new-look numeric up-down, so a changed value raises its ValueChanged
    ''' event, which forwards to updTotalBudgetWages_ValueChanged.
    ''' </summary>
    Protected Overrides Property TotalBudgetWages() As Decimal
        Get
            Return nupdTotalBudgetWages.Value
        End Get
        Set(ByVal Value As Decimal)
            nupdTotalBudgetWages.Value = Value
        End Set
    End Property

#End Region

#Region "Initialisation"

    Public Sub New()
        InitializeComponent()
        ' The theme is applied only when ENABLE_REBRAND is set, and only after InitializeComponent
        ' has created the controls it recolours.
        If ENABLE_REBRAND Then
            UpdateBrandTheme()
        End If
    End Sub

    Public Sub Initialise(ByRef Roster As clRoster, ByRef RosterAPIv1_0 As SolriNia.Core.Roster, ByRef RosterAPIv2_0 As ObsaTo.Core.Roster, ByVal DepartmentFilter As List(Of String))

        ' Grid settings are copied from grdSales onto ngrSales before ExtInitialise runs.
        Global.AppSettings.ControlHelpers.CopyFlexGridSettings(grdSales, ngrSales, True)

        ExtInitialise(Roster, RosterAPIv1_0, RosterAPIv2_0, Me.Width, Me.Height)

        cboDepartments.CheckBoxes = GlobalSettings.Roster.MultiDepts

        ' The caller's filter is kept only when sales are split by department at site level;
        ' otherwise msDepartmentFilter is left as it was.
        If SiteSettings.SiteLevelSalesByDepartment Then
            msDepartmentFilter = DepartmentFilter
        End If

        ' Removing before adding leaves exactly one subscription, so calling Initialise again does
        ' not run ShowProjWages twice per InfoLoaded.
        RemoveHandler InfoLoaded, AddressOf ShowProjWages
        AddHandler InfoLoaded, AddressOf ShowProjWages

        RefreshMe()

        ' The same remove-then-add pattern applies here. The new-look reload button is wired up,
        ' and replaces btnReloadSalesData, only when all three conditions hold; otherwise the
        ' new-look button is hidden.
        RemoveHandler nbtReloadSalesData.Click, AddressOf btnReloadSalesData_Click
        If GarviDex.UsingRalderex AndAlso GlobalSettings.UsingPOSInterface AndAlso LocOpts.ProcessSalesOnThisPC Then
            AddHandler nbtReloadSalesData.Click, AddressOf btnReloadSalesData_Click
            btnReloadSalesData.Visible = False
        Else
            nbtReloadSalesData.Visible = False
        End If

        If SiteSettings.SiteLevelSalesByDepartment Then
            cboDepartments.Visible = True
            PopulateDepartmentCombo()
        Else
            cboDepartments.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' The panels are always recoloured, but the grid is restyled only in dark mode.
    ''' </summary>
    Public Sub UpdateBrandTheme()
        Me.BackColor = REBRAND_BG
        pnlTop.BackColor = REBRAND_MAGENTA
        pnlBelowTop.BackColor = REBRAND_MAGENTA
        pnlNewLookSales.BackColor = REBRAND_BG

        If UseRebrandDarkMode() Then
            With ngrSales
                .BackColor = REBRAND_BG
                .ForeColor = REBRAND_FG
                .Styles.Alternate.ForeColor = REBRAND_ALT_ROW
                .Styles.Frozen.BackColor = REBRAND_FG
            End With
        End If
    End Sub

    Private Sub pnlMain_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnlMain.Paint
        ' Uses the same radius of 16 as the Resize handler, so the painted outline matches the
        ' clipped region.
        DrawRoundedRectangle(pnlMain, e.Graphics, REBRAND_MAGENTA, 16)
    End Sub

    Private Sub pnlMain_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles pnlMain.Resize

        ' After a resize, the region is reshaped and the border redrawn at once on a Graphics
        ' taken from the handle; the Finally block disposes it even if drawing throws.
        Dim g As Graphics = Graphics.FromHwnd(pnlMain.Handle)

        Try
            SetRoundedRegion(pnlMain, 16)
            DrawRoundedRectangle(pnlMain, g, REBRAND_MAGENTA, 16)
        Finally
            If Not g Is Nothing Then
                g.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first search that returns the first RosterEditor in Controls order, or Nothing if none
    ''' lies under FromControl. For example, form &gt; panel &gt; editor: the form fails the test,
    ''' the panel is searched, and its editor child is returned back up the chain.
    ''' </summary>
    Public Function GetNewLookRosterControl(ByVal FromControl As Object) As Control
        ' Use a recursive search through the child controls to find the roster editor.
        Dim c As Control = Nothing

        If TypeOf FromControl Is Global.RosterForms2.RosterEditor Then
            Return DirectCast(FromControl, Control)
        End If

        If FromControl.Controls.Count > 0 Then
            ' Iterate through all children and test
            For Each ChildControl As Object In FromControl.Controls
                c = GetNewLookRosterControl(ChildControl)
                If Not c Is Nothing Then
                    Return c
                End If
            Next
        End If

        Return Nothing

    End Function

#End Region

#Region "Department Filtering"

    ''' <summary>
    ''' Rebuilds both the combo and AllDepartments from GarviDex.Departments, pre-checking each
    ''' department found in LastSelectedDepartments.
    ''' </summary>
    Private Sub PopulateDepartmentCombo()

        Dim DeptName As String

        cboDepartments.Items.Clear()
        AllDepartments = New List(Of String)

        ' Add the drop-down items
        For DeptIndex As Integer = 0 To GarviDex.Departments.Count - 1
            DeptName = GarviDex.Departments(DeptIndex).Name

            ' A department is skipped only when all of these hold: restrictions are on, the user
            ' is not a system engineer, the user's accessible list is non-empty and lacks it, and
            ' the default site is the main site. An empty accessible list hides nothing.
            If Access.RestrictDepartments AndAlso Not Access.IsSystemEngineer Then
                ' Restrict access to departments not allowed.
                If Access.Users(Access.LoggedInUserIndex).AccessibleDepartments.Count <> 0 AndAlso Not Access.Users(Access.LoggedInUserIndex).AccessibleDepartments.Contains(DeptName) AndAlso Global.App.RosterHelpers.DefaultSiteName = Access.MainSiteName Then
                    Continue For
                End If
            End If

            cboDepartments.AddItem(DeptName, LocOpts.Roster.LastSelectedDepartments.Contains(DeptName))
            AllDepartments.Add(DeptName)
        Next

        ' In single-select mode a checked "All" entry goes at index 0, but only when at least one
        ' department was added, so a user with no visible departments gets a hidden combo.
        If cboDepartments.Items.Count > 0 Then
            If Not GlobalSettings.Roster.MultiDepts Then
                cboDepartments.InsertItem(0, "All", True)
            End If
        End If

        If cboDepartments.Items.Count <= 0 Then
            cboDepartments.Visible = False
            Exit Sub
        End If

        ' Restores the saved selection only when exactly one department was saved; otherwise index
        ' 0, which is "All".
        If Not GlobalSettings.Roster.MultiDepts Then
            ' Previously selected item
            If LocOpts.Roster.LastSelectedDepartments.Count = 1 Then
                cboDepartments.SelectedItem = LocOpts.Roster.LastSelectedDepartments(0)
            Else
                cboDepartments.SelectedIndex = 0
            End If
        End If

        If LocOpts.Roster.LastSelectedDepartments Is Nothing Then Exit Sub

        ' The grid filter is rebuilt from the combo only when something was saved or all
        ' departments were flagged as selected.
        If LocOpts.Roster.LastSelectedDepartments.Count > 0 OrElse LocOpts.Roster.AllDepartmentsSelected Then
            ShopLvlDeptFilter_RebuildFilterFromSiteLvlCombo()
        End If

    End Sub

#End Region

#Region "Shop Level Department Filtering"
    ' (ShopLvlDeptFilter_)

    Private Sub ShopLvlDeptFilter_RebuildFilterFromSiteLvlCombo()
        ' Rebuilds the grid dept filter by looking at the site lvl combo
        msDepartmentFilter = New List(Of String)

        ' For "All", the filter stays empty when every department is accessible or the user has
        ' none. Otherwise it holds the user's accessible departments without duplicates; for
        ' example, accessible {Bar, Kitchen} gives [Bar, Kitchen].
        If cboDepartments.SelectedItem = "All" Then
            If Access.AllDepartmentsAccessible() Then Exit Sub
            If Not Global.App.RosterHelpers.HasAccessibleDepartment() Then Exit Sub

            For i As Integer = 0 To Access.Users(Access.LoggedInUserIndex).AccessibleDepartments.Count - 1
                If Not msDepartmentFilter.Contains(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(i)) Then
                    msDepartmentFilter.Add(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(i))
                End If
            Next
        ElseIf GlobalSettings.Roster.MultiDepts Then
            ' Multi-select mode: the filter becomes the checked items, in combo order.
            msDepartmentFilter.Clear()

            ' Add selected items in combo to filter
            For i As Integer = 0 To cboDepartments.CheckedItems.Count - 1
                msDepartmentFilter.Add(cboDepartments.CheckedItems(i))
            Next
        Else
            ' Single-select mode: the filter holds one entry, which is overwritten by the selected
            ' department when there is one.
            If msDepartmentFilter.Count = 0 Then
                msDepartmentFilter.Add("")
            End If

            If cboDepartments.SelectedItem IsNot Nothing Then
                msDepartmentFilter(0) = cboDepartments.SelectedItem
            End If
        End If

    End Sub

#End Region

#Region "New Look Methods"

    Public Sub ShowProjWages(ByVal ProjWagesValue As String, ByVal CostPerLabourHour As String)
        ' Users allowed to see sales percentages but not financials see "-" in both labels instead
        ' of the figures.
        If Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
            ProjWagesValue = "-"
            CostPerLabourHour = "-"
        End If

        lblNewLookWeeklyCost.Text = ProjWagesValue
        lblNewLookCostPerHour.Text = CostPerLabourHour
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim r As Global.RosterForms2.RosterEditor = GetNewLookRosterControl(Me.ParentForm)

        ' Saving is refused with a message only when all of these hold: republishing is not
        ' optional for this user, the current roster is published, it is a normal roster, and it
        ' differs from the generated roster within the accessible departments.
        If Not modRosterPublishing.RosterRepublishOptional(Cloud.Session.modSession.Username) Then
            If RosterUtilsv2_0.modAPIRosterv2_0.Published(r.CurrentRoster) Then
                If Global.App.RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then
                    If Global.RosterComparisons.RosterComparison.HasDifferencesV2_1(r.GeneratedRoster, r.CurrentRoster, Access.AccessibleDepartments()) Then
                        Dim Message As String = ""
                        Message = Message & ""
                        Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, Message, MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' Validation comes before saving, and each step stops on failure, so an invalid roster is
        ' never saved and no confirmation is shown.
        If Not r.ValidateRoster() Then Exit Sub

        If Not r.SaveRoster() Then Exit Sub

        ' The confirmation shown depends on the roster type; other types get none.
        Select Case Global.App.RosterHelpers.RosterType
            Case enumRosterType.NORMAL_ROSTER
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "", MsgBoxStyle.OkOnly, Nothing)
            Case enumRosterType.ROTATING_ROSTER
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "", MsgBoxStyle.OkOnly, Nothing)
            Case enumRosterType.TEMPLATE
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "", MsgBoxStyle.OkOnly, Nothing)
        End Select
    End Sub

    Private Sub nupdTotalBudgetWages_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nupdTotalBudgetWages.ValueChanged
        ' Forwards to the existing handler so the new-look control behaves the same as the
        ' original one.
        updTotalBudgetWages_ValueChanged(sender, e)
    End Sub

    Private Sub nbtnSpreadEvenlyAccross_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbtnSpreadEvenlyAccross.Click
        btnSpreadEvenlyAccross_Click(sender, e)
    End Sub

    Private Sub btnSavePublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Triggers the roster editor's own publish/save button, which is found by name anywhere
        ' beneath it; the code expects at least one match.
        DirectCast(GetNewLookRosterControl(Me.ParentForm).Controls.Find("nbtnPublishSaveAs", True)(0), NewButton).PerformClick()
    End Sub

    Private Sub picPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picPrint.Click
        ' Sends or prints through ExtSend, using the parent form.
        ExtSend(Me.ParentForm)
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Keeps msDepartmentFilter in step with check changes. For a single item it uses e.NewValue
    ''' for that item rather than relying on CheckedItems.
    ''' </summary>
    Private Sub cboDepartments_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles cboDepartments.ItemCheck
        If msDepartmentFilter Is Nothing Then
            msDepartmentFilter = New List(Of String)
        End If

        If cboDepartments.CheckedItems.Count = 0 Then
            msDepartmentFilter.Clear()
        End If

        ' An index of -1 is treated as a whole-list change, so the filter is rebuilt from every
        ' checked item.
        If e.Index = -1 Then
            msDepartmentFilter = New List(Of String)

            For i As Integer = 0 To cboDepartments.CheckedItems.Count - 1
                msDepartmentFilter.Add(cboDepartments.CheckedItems(i))
            Next
        Else
            If e.NewValue = CheckState.Checked Then
                If Not msDepartmentFilter.Contains(CStr(cboDepartments.Items(e.Index))) Then
                    msDepartmentFilter.Add(CStr(cboDepartments.Items(e.Index)))
                End If
            Else
                ' Remove the unchecked item from the filter
                For i As Integer = msDepartmentFilter.Count - 1 To 0 Step -1
                    If cboDepartments.Items(e.Index) = msDepartmentFilter(i) Then
                        msDepartmentFilter.RemoveAt(i)
                    End If
                Next
            End If

            ' An emptied filter falls back to the user's accessible departments when access is
            ' restricted. For example, with accessible {Bar}, unchecking the last item gives
            ' [Bar].
            If msDepartmentFilter.Count = 0 Then
                If Not Access.AllDepartmentsAccessible() AndAlso Global.App.RosterHelpers.HasAccessibleDepartment() Then
                    ' Restricting accessible departments.
                    For i As Integer = 0 To Access.Users(Access.LoggedInUserIndex).AccessibleDepartments.Count - 1
                        If Not msDepartmentFilter.Contains(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(i)) Then
                            msDepartmentFilter.Add(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(i))
                        End If
                    Next
                End If
            End If
        End If

        ShopLvlDeptFilter_FilterRebuild()
    End Sub

    ''' <summary>
    ''' Sorts the filter into combo order, saves the choice to local options, then applies it. With
    ''' 5 departments and all 5 in the filter, AllDepartmentsSelected becomes True and the saved
    ''' list is emptied.
    ''' </summary>
    Private Sub ShopLvlDeptFilter_FilterRebuild()
        ' Updates the saved department filter to the current state of the department filter combobox

        msDepartmentFilter.Sort(AddressOf DeptComboSortComparer)

        ' Local options are re-read before they are changed, so the write at the end starts from
        ' the stored values.
        ReadLocOpts(Me.ParentForm, "", "")

        LocOpts.Roster.AllDepartmentsSelected = msDepartmentFilter.Count = GarviDex.Departments.Count

        If Not LocOpts.Roster.AllDepartmentsSelected AndAlso msDepartmentFilter.Count <> 0 Then
            ' The saved list is the same List object as msDepartmentFilter, so later in-place
            ' changes to the filter also change it.
            LocOpts.Roster.LastSelectedDepartments = msDepartmentFilter
        Else
            LocOpts.Roster.LastSelectedDepartments = New List(Of String)

            ' In the "all" or empty case, with restricted access at the main site, both the saved
            ' list and the live filter receive the accessible departments.
            If Not Access.AllDepartmentsAccessible() AndAlso Global.App.RosterHelpers.DefaultSiteName = Access.MainSiteName Then
                For i As Integer = 0 To Access.Users(Access.LoggedInUserIndex).AccessibleDepartments.Count - 1
                    If Not LocOpts.Roster.LastSelectedDepartments.Contains(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(i)) Then
                        LocOpts.Roster.LastSelectedDepartments.Add(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(i))
                    End If

                    If Not msDepartmentFilter.Contains(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(i)) Then
                        msDepartmentFilter.Add(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(i))
                    End If
                Next
            End If
        End If

        ' Save
        WriteLocOpts(Me.ParentForm)

        ' The filter is applied only after the options are written.
        SetDepartmentFilter(msDepartmentFilter)
    End Sub

#End Region

    Private Sub cboDepartments_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDepartments.SelectedIndexChanged
        ' Multi-select changes arrive through ItemCheck, so this handler serves single-select
        ' only: "All" gives an empty filter, otherwise the filter holds one department.
        If GlobalSettings.Roster.MultiDepts Then Exit Sub

        msDepartmentFilter = New List(Of String)

        If Not cboDepartments.SelectedItem = "All" Then
            msDepartmentFilter.Add(cboDepartments.SelectedItem)
        End If

        ShopLvlDeptFilter_FilterRebuild()
    End Sub

    Private Function DeptComboSortComparer(ByVal x As String, ByVal y As String) As Integer
        ' Orders by position in the combo; names missing from it get IndexOf -1 and sort first.
        ' For example, with items [All, Bar, Kitchen], the filter [Kitchen, Bar] becomes [Bar,
        ' Kitchen].
        Return cboDepartments.Items.IndexOf(x).CompareTo(cboDepartments.Items.IndexOf(y))
    End Function

End Class
End Namespace
