' Builds a grid of current staff drawn from two payrolls. Staff for the first payroll code are
' read, and each one without a set termination date becomes a row. The same is then done for a
' second code into the same table, which is finally bound to the staff grid.
Namespace WelroDex
Partial Public Class frmExportStaffToXL
    Inherits System.Windows.Forms.Form

    Private Sub Button1_Click(ByVal sender As System.Object, _
  ByVal e As System.EventArgs)

        Dim staff As clStaff = Nothing
        Dim staffextend As clStaffExt = Nothing
        Dim stafflist As New ObsaTo.Core.StaffList()

        ' pcode is passed to the read and also written into each row's PAYROLL column, so every
        ' row shows which payroll it came from.
        Dim pcode As String = "PAYROLL_A"

        'read staff files

        _comodSerialise.ReadStaffAcrossSites(Nothing, pcode, staff, Nothing, stafflist, True, False, staffextend)

        Dim dt As DataTable

        ' One table holds both payrolls.
        dt = New DataTable()
        dt.Columns.Add("PAYROLL", GetType(String))
        dt.Columns.Add("CODE")
        dt.Columns.Add("FIRST NAME")
        dt.Columns.Add("SURNAME")
        dt.Columns.Add("DEPARTMENT")
        dt.Columns.Add("SITE")
        Dim dr As DataRow
        For Each st In staff
            If Not st.TermDateSet Then
                dr = dt.NewRow
                dr("PAYROLL") = pcode
                dr("CODE") = st.Code
                dr("FIRST NAME") = st.FirstName
                dr("SURNAME") = st.Surname
                ' The department stays empty when the extension lists none; otherwise only the
                ' first listed department is shown.
                If staffextend.GetDepartments(st.Code).Count > 0 Then
                    dr("DEPARTMENT") = staffextend.GetDepartments(st.Code)(0)
                End If
                ' Only the first site is shown, so Sites needs at least one entry.
                dr("SITE") = st.Sites(0)
                dt.Rows.Add(dr)
            End If
        Next

        Dim staff2 As clStaff = Nothing
        Dim staffextend2 As clStaffExt = Nothing
        Dim pcode2 As String = "PAYROLL_B"
        Dim stafflist2 As New ObsaTo.Core.StaffList()

        ' The second read uses fresh variables, so the first payroll's results are left intact.
        _comodSerialise.ReadStaffAcrossSites(Nothing, pcode2, staff2, Nothing, stafflist2, True, False, staffextend2)

        For Each st In staff2
            If Not st.TermDateSet Then
                dr = dt.NewRow
                dr("PAYROLL") = pcode2
                dr("CODE") = st.Code
                dr("FIRST NAME") = st.FirstName
                dr("SURNAME") = st.Surname
                If staffextend2.GetDepartments(st.Code).Count > 0 Then
                    dr("DEPARTMENT") = staffextend2.GetDepartments(st.Code)(0)
                End If
                dr("SITE") = st.Sites(0)
                dt.Rows.Add(dr)
            End If
        Next

        grdStaff.Clear()
        grdStaff.DataSource = dt


    End Sub
End Class
End Namespace
