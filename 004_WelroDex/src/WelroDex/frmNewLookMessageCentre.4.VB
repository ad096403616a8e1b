Namespace WelroDex
Partial Public Class frmNewLookMessageCentre
    Inherits System.Windows.Forms.Form


    Public Sub LoadStaff()
        Dim DT As New DataTable
        Dim R As DataRow
        Dim Member As clStaff.Entry
        Dim Grouping As String
        Dim Mobile As String
        Dim lst As List(Of String)
        Dim DeptRow As Object
        Dim DeptName As String
        'Get staff details
        _selectedStaff = CType(ConvertToStaffForPrinting(_comodFiles.StaffAPI), clStaff)
        _selectedStaff.Sort(Not _comodFiles.LocOpts.ShowSurnameLast, False)
        'Clear the lists that are rebuilt below
        _deptNoteNames.Clear()
        _departmentGroups.Clear()

        DT.Columns.Add("Check", GetType(Boolean))

        DT.Columns.Add("FullName")
        DT.Columns.Add("Group")
        DT.Columns.Add("Mobile")
        DT.Columns.Add("Code")
        DT.Columns.Add("FirstName")
        DT.Columns.Add("Prohibit", GetType(Boolean))
        DT.Columns.Add("Changed", GetType(Boolean))
        DT.Columns.Add("PortalUser", GetType(Boolean))
        DT.Columns("Prohibit").DefaultValue = False
        DT.Columns("Changed").DefaultValue = False
        DT.Columns("PortalUser").DefaultValue = False

        'Put staff details into the list of values
        For X As Integer = 0 To _selectedStaff.Count - 1
            If IsEntryTerminated(_selectedStaff(X)) Then Continue For
            R = DT.NewRow
            Member = _selectedStaff(X)
            With Member
                R("Check") = False
                'Put the name in in the correct order
                If _comodFiles.LocOpts.ShowSurnameLast Then
                    R("FullName") = .FirstName & " " & .Surname
                Else
                    R("FullName") = .Surname & ", " & .FirstName
                End If
                R("Group") = FormatEntry(Member)
                Grouping = RosterRules2.StaffRosterHelpers.GetEntryEmail(Member)
                'Make sure the group is in the list
                If Not String.IsNullOrEmpty(FormatEntry(Member)) Then
                    If Not _groupedCodes.ContainsKey(Grouping) Then _groupedCodes.Add(Grouping, New List(Of String))
                    If Not _groupedCodes(Grouping).Contains(.Code) Then _groupedCodes(Grouping).Add(.Code)
                End If

                Mobile = ""
                If Not String.IsNullOrEmpty(FormatEntryLabel(Member)) Then
                    Mobile = RosterRules2.StaffRosterHelpers.GetMobileNo(Member)
                End If
                R("Mobile") = Trim(Replace(Replace(Mobile, " ", ""), "-", ""))
                R("Code") = .Code
                R("FirstName") = .FirstName.Trim()

                If IsValidStaffCode(.Code) Then
                    R("Changed") = True
                    If Not _deptNoteNames.Contains(.Code) Then _deptNoteNames.Add(.Code)
                Else
                    R("Changed") = False
                End If

                If _departmentList.Contains(Grouping) Then
                    R("Prohibit") = True
                Else
                    R("Prohibit") = False
                End If

                If _activePortalUsers.Contains(.Code) Then
                    R("PortalUser") = True
                Else
                    R("PortalUser") = False
                End If

                'Assign the staff member to their departments
                If _comodFiles.Depts.Use Then
                    lst = RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, .Code)
                    If lst IsNot Nothing AndAlso lst.Count > 0 Then
                        For Each Dept As String In lst
                            If Not _departmentGroups.ContainsKey(Dept) Then _departmentGroups.Add(Dept, New List(Of String))
                            If Not _departmentGroups(Dept).Contains(.Code) Then _departmentGroups(Dept).Add(.Code)
                        Next
                    End If
                End If

                'Add in to the list
                DT.Rows.Add(R)
            End With
        Next

        _staffTable = DT

        With nlGrdStaff
            .AllowEditing = False
            .DataSource = DT
            .Cols("Code").Visible = False
            .Cols("Group").Visible = False
            .Cols("Mobile").Visible = False
            .Cols("FirstName").Visible = False
            .Cols("Prohibit").Visible = False
            .Cols("Changed").Visible = False
            .Cols("PortalUser").Visible = False
            .AutoSizeCols()
        End With

        'Count the staff in each department
        For Each DeptRow In _departmentTable.Rows
            DeptName = CStr(DeptRow("Dept"))
            If _departmentGroups.ContainsKey(DeptName) Then
                DeptRow("Count") = _departmentGroups(DeptName).Count
            End If
        Next
    End Sub
    Public Sub SwitchToDataTable(ByVal WhichTable As DataTable)
        If WhichTable Is Nothing Then Exit Sub
        If WhichTable Is _staffTable Then

            With nlGrdStaff
                .AllowEditing = False
                .DataSource = _staffTable
                .Cols("Code").Visible = False
                .Cols("Group").Visible = False
                .Cols("Mobile").Visible = False
                .Cols("FirstName").Visible = False
                .Cols("Prohibit").Visible = False
                .Cols("Changed").Visible = False
                AutoSizeGridColumns(nlGrdStaff)
            End With

            FilterStaff()

        Else

            With nlGrdStaff
                .AllowEditing = False
                .DataSource = _departmentTable
                AutoSizeGridColumns(nlGrdStaff)
            End With

        End If

    End Sub
    Public Sub FilterStaff()
        Dim Departments As List(Of String) = SelectedDepartments()
        If nlGrdStaff.Cols.IndexOf("Check") < 0 Then Exit Sub
        Dim E As New ebutils
        Dim Code As String
        Dim Visible As Boolean
        With nlGrdStaff
            .Redraw = False
            For X As Integer = 1 To .Rows.Count - 1
                .Rows(X).Visible = True
                Code = CStr(.Item(X, "Code"))
                If CType(GetViewSelector(Me), ClientControls.ButtonListPanel).SelectedIndex <> 0 Then
                    Visible = False
                Else
                    Visible = Not String.IsNullOrEmpty(CStr(E.DBValue(.Item(X, "Group"))))
                End If
                Visible = Visible Or (CType(GetViewSelector(Me), ClientControls.ButtonListPanel).SelectedIndex = 1 AndAlso Not String.IsNullOrEmpty(CStr(E.DBValue(.Item(X, "Mobile")))))
                Visible = Visible Or CType(GetViewSelector(Me), ClientControls.ButtonListPanel).SelectedIndex = 2
                If _comodFiles.Depts.Use Then
                    Visible = Visible And Global.RosterComparisons.RosterComparison.HasCommonItems(Departments, RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, Code))
                End If
                .Rows(X).Visible = Visible
            Next
            .Redraw = True
        End With

        GetCountLabel(Me).Text = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, "Check", True).Count.ToString() & " selected"
    End Sub
    Public Function SelectedDepartments() As List(Of String)
        Dim R As New List(Of String)
        With cboDepartments
            For X As Integer = 0 To .CheckedItems.Count - 1
                R.Add(.CheckedItems(X))
            Next
        End With
        Return R
    End Function

    Private Sub OnDepartmentsChanged(ByVal sender As Object, ByVal e As EventArgs)
        FilterStaff()
    End Sub

End Class
End Namespace
