' Lets the user link roles to departments and saves those links back to the shared department
' settings. Roles are allowance names, optionally followed by worked role names. On load the form
' decides whether central control applies, then LoadDeptsList fills the department list and a
' per-department working copy of linked roles. Selecting a department rebuilds the role grid
' through LoadRoles and ShowLinkedRoles, and clicking a check cell updates the working copy
' through AddRemoveRole. Done writes the copies back with SaveInfo; Reset and closing the form
' both ask before discarding edits.
Imports ClockOn.Rules
Imports MessageDialogs

Namespace WelroDex
Public Class frmNewLookDeptRoleLinking


    Dim _Depts As New List(Of String)
    Dim _Roles As New List(Of String)
    ''' <summary>
    ''' Working copy of each department's linked role names, keyed by department name. Edits stay
    ''' here until SaveInfo assigns these lists back to the department items.
    ''' </summary>
    Dim _DeptsRoles As New SortedList(Of String, List(Of String))
    ''' <summary>
    ''' Set by AddRemoveRole and by the checkbox. It makes Reset and closing prompt, and makes Done
    ''' call SaveInfo.
    ''' </summary>
    Dim _Modified As Boolean = False
    ''' <summary>
    ''' Set only after a save, so code that opened the form can tell whether departments changed.
    ''' </summary>
    Public DeptsModified As Boolean = False
    ''' <summary>
    ''' True only when departments are centrally controlled and this location is not the payroll
    ''' bureau. It makes the form read departments on load and write user settings on save.
    ''' </summary>
    Dim _CentralControl As Boolean = False
    Dim _CanEdit As Boolean = True

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Private Sub frmGarvidexRoleDepartmentLinking_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If _comodFiles.Depts.CentralControl = True Then
            _CentralControl = Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau
        Else
            _CentralControl = False
        End If

        If _CentralControl Then
            ' A failed department read closes the form.
            If _comodSerialise.ReadDepartments(Me, True, True, True) = False Then
                Me.Close()
            End If
        End If

        ' The checkbox is shown only when both prompts are on, but its checked state is always
        ' loaded from the setting.
        If _comodFiles.SiteSettings.PromptForDeptAtClockon Then
            If _comodFiles.SiteSettings.PromptForRoleAtClockon Then
                nlForceLinkingAtClockon.Visible = True
            End If
        End If

        nlForceLinkingAtClockon.Checked = _comodFiles.SiteSettings.UseRoleLinkingAtClock

        Me.LoadDeptsList()

    End Sub




    Public Sub LoadDeptsList()

        ' _Roles must be filled before the pruning loop below checks each linked role against it.
        LoadRoles()

        _DeptsRoles.Clear()

        ' With departments off, _DeptsRoles stays empty and the list is not rebuilt.
        If _comodFiles.Depts.Use = False Then
            Return
        End If

        lvDepts.OverrideNewLookColor = True

        'add columns
        lvDepts.Columns.Clear()
        lvDepts.Columns.Add("Departments")
        lvDepts.Columns.Add("")

        lvDepts.Items.Clear()

        Dim cl As Integer = _comodFiles.Depts.Items.Count - 1

        For l As Integer = 0 To cl

            lvDepts.Items.Add(_comodFiles.Depts.Items(l).Name)

            Dim lsvRoles As New ListViewItem.ListViewSubItem

            If _comodFiles.Depts.Items(l).LinkedRoles.Count > 0 Then

                ' Walks backwards so RemoveAt does not shift entries not yet checked. For [A, X,
                ' B] with X unknown: B is kept, X is removed, then A is kept. This removes stale
                ' roles from the shared department data before any save.
                For lInnerCount As Integer = _comodFiles.Depts.Items(l).LinkedRoles.Count - 1 To 0 Step -1

                    If _Roles.Contains(_comodFiles.Depts.Items(l).LinkedRoles(lInnerCount)) = False Then
                        'this role not found in Roles
                        _comodFiles.Depts.Items(l).LinkedRoles.RemoveAt(lInnerCount)
                    End If

                Next

            End If

            lsvRoles.Text = ""

            If _comodFiles.Depts.Items(l).LinkedRoles.Count > 0 Then
                lsvRoles.Text = _comodFiles.Depts.Items(l).LinkedRoles.Count.ToString
            End If

            lvDepts.Items(lvDepts.Items.Count - 1).SubItems.Add(lsvRoles)

            _Depts.Add(_comodFiles.Depts.Items(l).Name)

            ' SortedList.Add throws on a duplicate key, so department names must be unique.
            ' AddRange copies the names into a new list, so grid edits leave the department item
            ' alone until SaveInfo.
            _DeptsRoles.Add(_comodFiles.Depts.Items(l).Name, New List(Of String))
            _DeptsRoles(_comodFiles.Depts.Items(l).Name).AddRange(_comodFiles.Depts.Items(l).LinkedRoles)

        Next

        lvDepts.Columns(0).Width = lvDepts.Width

        If lvDepts.Items.Count > 0 Then
            ' Selecting the first row raises SelectedIndexChanged, which rebuilds the grid with
            ' that department's ticks.
            lvDepts.Items(0).Selected = True
        End If


    End Sub


    Private Sub lvDepts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvDepts.SelectedIndexChanged

        LoadRoles()

    End Sub

    Public Sub LoadRoles()

        Dim cLst As List(Of String)

        ' The role list is built only while _Roles is empty; Reset replaces it with an empty list
        ' to force a rebuild. Allowances and worked roles are sorted separately, giving two sorted
        ' blocks, and names found in both are not merged.
        If _Roles.Count = 0 Then

            _Roles.Clear()

            For lCount As Integer = 0 To _comodFiles.SiteSettings.Allowances.Count - 1
                _Roles.Add(_comodFiles.SiteSettings.Allowances(lCount).Name)
            Next

            _Roles.Sort()

            If _comodFiles.GarviDex.Custom.IncludeTSRolesForLinking Then
                cLst = ClockOnHelpers.GetWorkedRoleNames()
                cLst.Sort()
                _Roles.AddRange(cLst)
            End If

        End If

        With grdRoles
            ' Editing is off, so check cells change only through grdRoles_Click.
            .AllowEditing = False

            'add columns
            .Cols.Fixed = 0
            .Rows.Fixed = 1
            .Cols.Count = 0

            Dim colCheck As C1.Win.C1FlexGrid.Column = .Cols.Add()
            colCheck.Caption = ""
            colCheck.Name = ""
            colCheck.DataType = GetType(System.Boolean)

            Dim colRole As C1.Win.C1FlexGrid.Column = .Cols.Add()
            colRole.Caption = "Allowance"
            colRole.Name = "Allowance"
            colRole.DataType = GetType(System.String)

            ' One header row plus one row per role, e.g. 5 roles give 6 rows with data in rows 1
            ' to 5.
            .Rows.Count = _Roles.Count + 1

            For lCount As Integer = 0 To _Roles.Count - 1

                .Item(lCount + 1, "") = False 'remember: 1 based not 0
                .Item(lCount + 1, "Allowance") = _Roles(lCount)

            Next

        End With

        ShowLinkedRoles()

    End Sub

    Public Sub ShowLinkedRoles()

        Dim cStrDept As String
        cStrDept = ""

        Dim colSels As System.Windows.Forms.ListView.SelectedListViewItemCollection = lvDepts.SelectedItems
        If colSels.Count = 0 Then Exit Sub

        cStrDept = colSels.Item(0).Text

        ' If the department has no working entry, every check cell keeps the False that LoadRoles
        ' set.
        If Not _DeptsRoles.ContainsKey(cStrDept) Then Exit Sub

        Dim cLstRoleIDS As List(Of String)
        cLstRoleIDS = _DeptsRoles.Item(cStrDept)

        With grdRoles

            For lCount As Integer = 1 To .Rows.Count - 1

                ' Ticks are matched by role name text, not by row position.
                .Item(lCount, "") = cLstRoleIDS.Contains(CStr(.Item(lCount, "Allowance")))

            Next

            .AutoSizeCols()

        End With

    End Sub

    ''' <summary>
    ''' Adding never creates a duplicate, and removing an absent role does nothing. Dept must
    ''' already be a key in _DeptsRoles, or the indexer throws.
    ''' </summary>
    Public Sub AddRemoveRole(ByVal Dept As String, ByVal Role As String, ByVal Add As Boolean)

        If Add Then

            If _DeptsRoles(Dept).Contains(Role) Then
            Else
                _DeptsRoles(Dept).Add(Role)
            End If

        Else

            If _DeptsRoles(Dept).Contains(Role) Then
                _DeptsRoles(Dept).Remove(Role)
            End If

        End If


        'Update the linked role count shown for this department
        Dim count As Integer
        ' Every row with this department name gets the new count, shown blank at zero, and a light
        ' yellow highlight marking it as changed.
        Dim i As Integer = lvDepts.Items.Count - 1

        For count = 0 To i

            Dim item As ListViewItem = lvDepts.Items(count)

            If item.Text = Dept Then

                With item.SubItems.Item(1)
                    .BackColor = System.Drawing.Color.LightYellow
                    .Text = If(_DeptsRoles(Dept).Count = 0, "", _DeptsRoles(Dept).Count.ToString)
                End With

            End If


        Next

        _Modified = True

    End Sub

    Private Sub grdRoles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdRoles.Click

        ' Ignores clicks outside the cells and on the header row; only column 0 toggles a link.
        If grdRoles.Col < 0 Then
            Exit Sub
        ElseIf grdRoles.Row < 1 Then
            Exit Sub
        ElseIf grdRoles.Col = 0 Then

            Dim blnCheck As Boolean
            blnCheck = CBool(grdRoles(grdRoles.Row, 0))

            If lvDepts.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            ' The new state is the inverse of the cell's current value. The working copy is
            ' updated first, then the cell shows the result.
            AddRemoveRole(lvDepts.SelectedItems(0).Text, CStr(grdRoles(grdRoles.Row, "Allowance")), Not blnCheck)

            grdRoles(grdRoles.Row, 0) = (Not blnCheck)

        End If

    End Sub

    Private Sub nbtCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nbtCancel.Click

        Me.Close()

    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click

        If _Modified = True Then

            ' Reset continues only on a No answer; any other answer keeps the edits.
            If MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.YesNo, Nothing) <> System.Windows.Forms.DialogResult.No Then
                Exit Sub
            End If

        End If

        ' Fresh collections make LoadDeptsList and LoadRoles rebuild everything from the current
        ' department data.
        _Depts = New List(Of String)
        _Roles = New List(Of String)
        _DeptsRoles = New SortedList(Of String, List(Of String))
        _Modified = False

        LoadDeptsList()

    End Sub

    Private Sub frmNewLookDeptRoleLinking_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If _Modified = True Then

            ' Closing is cancelled unless the user answers Yes. Done clears _Modified through
            ' SaveInfo first, so a saved form closes without asking.
            If MessageBoxCompat.ShowMessage(Me, "Exit without saving your changes", MsgBoxStyle.YesNo, Nothing) <> System.Windows.Forms.DialogResult.Yes Then
                e.Cancel = True
            End If

        End If

    End Sub

    Private Sub nbtDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nbtDone.Click

        If _Modified = True Then
            ' SaveInfo always returns True, so its result is not checked.
            SaveInfo()

        End If

        Me.Close()

    End Sub

    Public Function SaveInfo() As Boolean

        ' Each working list is sorted and then assigned to every department item with that name,
        ' so the item and _DeptsRoles share the same list afterwards.
        For Each cStrDept As String In _DeptsRoles.Keys

            Dim lst As List(Of String)
            lst = _DeptsRoles(cStrDept)
            lst.Sort()

            For lCount As Integer = 0 To _comodFiles.Depts.Items.Count - 1

                If _comodFiles.Depts.Items(lCount).Name = cStrDept Then
                    _comodFiles.Depts.Items(lCount).LinkedRoles = lst
                End If

            Next

        Next

        ' In site-setup mode a clone of the department items is also stored in the GarviDex
        ' settings.
        If _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE Then
            _comodFiles.GarviDex.Departments = _comodMain.Clone(Of clGarviDexSettings.clDepartments)(_comodFiles.Depts.Items)
        End If

        If _CentralControl Then

            Dim User As ObsaTo.Core.UserSettings = Nothing
            Dim Site As ObsaTo.Core.UserSettings = Nothing

            ' If reading user settings fails, nothing is converted or written, and the save still
            ' goes ahead.
            If WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Me, Cloud.Session.modSession.Username, User, Site, True, False) Then

                'Client changes to Payroll
                WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclDepartments(Site, _comodFiles.Depts)

                WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Me, Cloud.Session.modSession.Username, User, Site, True)

            End If

        End If

        ' The checkbox state is saved even when the checkbox is hidden.
        _comodFiles.SiteSettings.UseRoleLinkingAtClock = nlForceLinkingAtClockon.Checked

        modSportal.Send_LinkedRolesToSportal(Cloud.Session.modSession.Username, _comodFiles.Depts)

        _Modified = False

        ' Lets the caller see that the departments were saved.
        DeptsModified = True

        Return True

    End Function

    Private Sub nlForceLinkingAtClockon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nlForceLinkingAtClockon.CheckedChanged
        ' Any toggle counts as a change, even one that restores the original state.
        _Modified = True
    End Sub
End Class
End Namespace
