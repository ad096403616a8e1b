Namespace ExternalHosting
''' <summary>
''' Changes several staff members at once: the staff list that opens it (the staff list, the
''' non-payroll staff list) applies a department to add, a department to take off and a pay group
''' to every staff member selected there. An empty choice leaves that part unchanged.
''' </summary>
Public Class DepartmentRosterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>The staff list that opens the dialog and applies what is chosen.</summary>
    Public Interface IStaffSelector
        Sub ExtStaffSetSelected(ByVal AddDepartment As String, ByVal RemoveDepartment As String, ByVal PayGroupName As String)
        Function GetStaffList() As ObsaTo.Core.StaffList
        Sub ShowExportForPayroll()
    End Interface

    Private ReadOnly _selector As IStaffSelector
    Private ReadOnly cboAddDepartment As New ComboBox()
    Private ReadOnly cboRemoveDepartment As New ComboBox()
    Private ReadOnly cboPayGroup As New ComboBox()
    Private WithEvents btnOK As New Button()
    Private ReadOnly btnCancel As New Button()

    Public Sub New(ByVal Selector As IStaffSelector)
        _selector = Selector

        SuspendLayout()
        Text = "Departments and pay group of the selected staff"
        ClientSize = New Size(380, 170)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent

        AddRow("Add to department", cboAddDepartment, 12)
        AddRow("Remove from department", cboRemoveDepartment, 44)
        AddRow("Set pay group", cboPayGroup, 76)

        ' The first, empty entry of each list means "leave unchanged".
        For Each combo As ComboBox In New ComboBox() {cboAddDepartment, cboRemoveDepartment}
            combo.Items.Add("")
            If WelroDex._comodFiles.Depts IsNot Nothing Then
                For i As Integer = 0 To WelroDex._comodFiles.Depts.Items.Count - 1
                    combo.Items.Add(WelroDex._comodFiles.Depts.Items(i).Name)
                Next
            End If
            combo.SelectedIndex = 0
        Next
        cboPayGroup.Items.Add("")
        If WelroDex._comodFiles.Groups IsNot Nothing AndAlso WelroDex._comodFiles.Groups.Current IsNot Nothing Then
            For Each g As WelroDex.clGroups.clGroup In WelroDex._comodFiles.Groups.Current.Groups
                cboPayGroup.Items.Add(g.Name)
            Next
        End If
        cboPayGroup.SelectedIndex = 0

        btnOK.Text = "OK"
        btnOK.Location = New Point(206, 128)
        btnCancel.Text = "Cancel"
        btnCancel.Location = New Point(292, 128)
        btnCancel.DialogResult = DialogResult.Cancel
        Controls.Add(btnOK)
        Controls.Add(btnCancel)
        AcceptButton = btnOK
        CancelButton = btnCancel
        ResumeLayout(False)
    End Sub

    Private Sub AddRow(ByVal caption As String, ByVal combo As ComboBox, ByVal top As Integer)
        Dim lbl As New Label()
        lbl.Text = caption
        lbl.AutoSize = True
        lbl.Location = New Point(12, top + 3)
        combo.DropDownStyle = ComboBoxStyle.DropDownList
        combo.Location = New Point(160, top)
        combo.Width = 208
        Controls.Add(lbl)
        Controls.Add(combo)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        _selector.ExtStaffSetSelected(CStr(cboAddDepartment.SelectedItem), CStr(cboRemoveDepartment.SelectedItem), CStr(cboPayGroup.SelectedItem))
        DialogResult = DialogResult.OK
    End Sub
End Class
End Namespace

Namespace WelroDex
Partial Public Class frmStaffNonPayroll_API

    ''' <summary>The non-payroll staff as loaded on this list.</summary>
    Public Function GetStaffList() As ObsaTo.Core.StaffList Implements ExternalHosting.DepartmentRosterForm.IStaffSelector.GetStaffList
        Return mL2StaffList
    End Function

    ''' <summary>
    ''' Non-payroll staff are never exported to payroll, so this list has no export to show.
    ''' </summary>
    Public Sub ShowExportForPayroll() Implements ExternalHosting.DepartmentRosterForm.IStaffSelector.ShowExportForPayroll
    End Sub
End Class
End Namespace
