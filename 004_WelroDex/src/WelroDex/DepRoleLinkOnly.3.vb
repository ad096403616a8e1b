' Builds DataTables of departments, active allowance names, or department-allowance pairs, and
' stores them in form fields. LoadFromSource always collects the active allowance names first. It
' then removes every allowance from each department that is not in that list, so every load call
' changes department data, whichever table is asked for. LoadLinks, LoadDepartments and LoadRoles
' each pass it one of the three keys it recognises. SetMenuWording copies view-dependent captions
' onto both the AddTo/RemoveFrom items and their list menu twins.
Namespace WelroDex
Partial Public Class DepRoleLinkOnly
    Inherits System.Windows.Forms.Form

    ' repeat lvadd and lvremove, the list menu items InitializeComponent creates (DepRoleLinkOnly.vb)
#If False Then
    Friend WithEvents _addRoleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _removeMenuItem As System.Windows.Forms.ToolStripMenuItem
#End If

#Region "Loading Methods"
    ''' <summary>
    ''' Only "Departments", "Allowance" and "Role" build anything; any other value returns a table
    ''' with no columns and no rows.
    ''' </summary>
    Public Function LoadFromSource(WhichOne As String) As DataTable
        Dim dtReturns As New DataTable

        Dim TItems As New List(Of String)
        Dim colNames As New List(Of String)

        Dim cnt As Integer
        Dim ttlAllowances = _comodFiles.SiteSettings.Allowances.Count - 1
        ' Inactive allowances are skipped, so colNames keeps only active names, in settings order.
        For cnt = 0 To ttlAllowances
            If _comodFiles.SiteSettings.Allowances(cnt).Inactive Then
                Continue For
            End If
            colNames.Add(_comodFiles.SiteSettings.Allowances.Item(cnt).Name)
        Next

        ' These are declared As Object, so members such as Allowances and Name are resolved late,
        ' at run time.
        Dim oDepartment As Object
        Dim Row As Object

        For Each oDepartment In _comodFiles.Depts.Items
            If oDepartment.Allowances IsNot Nothing Then
                ' The loop runs from the end so that RemoveAt never shifts an index still to be
                ' visited. With three items, removing index 2 leaves indices 1 and 0 unchanged.
                For Row = oDepartment.Allowances.Count - 1 To 0 Step -1
                    Dim dPrnt As String
                    dPrnt = oDepartment.Allowances(Row)
                    If colNames.Contains(dPrnt) Then
                    Else
                        oDepartment.Allowances.RemoveAt(Row)
                    End If
                Next
            End If

            ' A department is listed even when its Allowances is Nothing.
            TItems.Add(oDepartment.Name)
        Next

        If WhichOne = "Departments" Then
            Dim colLR As New DataColumn
            colLR.ColumnName = "Name"
            colLR.DataType = GetType(String)
            dtReturns.Columns.Add(colLR)

            Dim ttl = TItems.Count - 1
            Dim ti As Integer
            For ti = 0 To ttl
                Dim r As DataRow = dtReturns.NewRow()
                r("Name") = TItems(ti)
                dtReturns.Rows.Add(r)
            Next
        End If

        If WhichOne = "Allowance" Then
            Dim colL As New DataColumn
            colL.ColumnName = "Name"
            colL.DataType = GetType(String)
            dtReturns.Columns.Add(colL)

            Dim ttlC = colNames.Count - 1
            Dim ci As Integer
            For ci = 0 To ttlC
                Dim r As DataRow = dtReturns.NewRow()
                r("Name") = colNames(ci)
                dtReturns.Rows.Add(r)
            Next
        End If

        If WhichOne = "Role" Then
            Dim colDep As New DataColumn
            colDep.ColumnName = "Department"
            colDep.DataType = GetType(String)
            dtReturns.Columns.Add(colDep)

            Dim colAll As New DataColumn
            colAll.ColumnName = "Allowance"
            colAll.DataType = GetType(String)
            dtReturns.Columns.Add(colAll)

            Dim oLinkDept As Object
            ' Makes one row per remaining department-allowance pair, so a department with two
            ' surviving allowances gives two rows and one with Nothing gives none. r(0) and r(1)
            ' follow the Department/Allowance column order added above.
            For Each oLinkDept In _comodFiles.Depts.Items
                If oLinkDept.Allowances IsNot Nothing Then
                    For Each o As Object In oLinkDept.Allowances
                        Dim r As DataRow = dtReturns.NewRow()
                        r(0) = oLinkDept.Name
                        r(1) = o
                        dtReturns.Rows.Add(r)
                    Next
                End If
            Next
        End If

        Return dtReturns
    End Function

#End Region
#Region "Menu Related Calls"
    Public Sub SetMenuWording()
        ' Every view other than DepartmentTree gets the role wording.
        If UserView = tUserView.DepartmentTree Then
            AddTo.Text = "Add to"
            lvadd.Text = AddTo.Text
            RemoveFrom.Text = "List"
            lvremove.Text = RemoveFrom.Text
        Else
            AddTo.Text = "Roles"
            lvadd.Text = AddTo.Text
            RemoveFrom.Text = "Remove from Department"
            lvremove.Text = RemoveFrom.Text
        End If
    End Sub
#End Region
#Region "Department Level Methods"
    Public Sub LoadLinks()

        ' _userTable receives the two-column Department/Allowance table.
        _userTable = LoadFromSource("Role")

    End Sub

    Public Sub LoadDepartments()
        _departmentTable2 = LoadFromSource("Departments")
    End Sub
#End Region
#Region "Role Related Methods"
    Public Sub LoadRoles()
        ' _departmentTable receives the one-column table of active allowance names.
        _departmentTable = LoadFromSource("Allowance")

    End Sub

    Public Sub LoadRoles_forLink()

    End Sub
#End Region
#Region "Tree View Related Methods"
    Public Sub ShowLinks()

    End Sub
#End Region

#Region "Data Load Methods for API"
    Public Sub LoadStuff()

    End Sub

#End Region

End Class
End Namespace
