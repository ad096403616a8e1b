' Lets the user pick either a department or an activity from one combo box, and returns the choice
' through SelectedItem and DialogResult. The caller sets UseDepts before the form loads, and Load
' uses it to choose which list fills the box. OK or a double click stores the selection and closes
' the form. Cancel clears it. When the site setting makes a choice mandatory, Closing asks the
' user to confirm before closing with no selection.
Imports WelroDex.Cloud.Session
Imports RosterRules2
Imports MessageDialogs
Imports Helpers2

Namespace WelroDex
Public Class frmClockRoleSelect
    Public SelectedItem As String
    Public UseDepts As Boolean
    Private SelectedDept As String

    Private Sub frmClockRoleSelect_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Sub LoadDepartments()
        cmbroles.Items.Clear()
        Dim depts As List(Of String)
        ' Departments are looked up for the current session user. Each one is added in the order
        ' returned.
        depts = StaffRosterHelpers.GetStaffDepartments(modSession.Username, SelectedDept)
        For i = 0 To depts.Count - 1
            cmbroles.Items.Add(depts.Item(i))
        Next
        Dim selectdeptFromDB As String
        selectdeptFromDB = StaffRosterHelpers.GetFirstDepartmentName(modSession.Username, SelectedDept)
        If cmbroles.Items.Count > 0 Then
            ' The department stored for the user is preselected when there is one. Otherwise the
            ' first item is selected.
            If selectdeptFromDB <> "" Then cmbroles.SelectedItem = selectdeptFromDB Else cmbroles.SelectedIndex = 0
        End If
    End Sub
    Sub LoadRoles()
        'Load Allowances
        With Me.cmbroles
            .Items.Clear()
            Dim x As Integer
            For x = 0 To _comodFiles.SiteSettings.Allowances.Count - 1
                ' Inactive allowances are left out. Only names are added, so SelectedItem returns
                ' an allowance name.
                If _comodFiles.SiteSettings.Allowances.Item(x).Inactive = True Then
                Else
                    .Items.Add(_comodFiles.SiteSettings.Allowances.Item(x).Name)
                End If
            Next
            If .Items.Count > 0 Then .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' The OK button and a double click share this handler. With nothing selected, it shows a
    ''' message and puts focus back on the list.
    ''' </summary>
    Private Sub cmbroles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbroles.DoubleClick, butOk.Click
        If cmbroles.SelectedIndex >= 0 Then
            Me.SelectedItem = cmbroles.SelectedItem
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            cmbroles.Focus()
        End If
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        ' An empty string tells the caller, and the Closing check, that nothing was chosen.
        Me.SelectedItem = ""
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmroles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' UseDepts must already be set here, because it decides the caption and which list is
        ' loaded.
        If UseDepts Then
            Label1.Text = "Departments:"
            Me.Text = "Select Department"
            LoadDepartments()
        Else
            Label1.Text = ""
            Me.Text = "Select Activity"
            LoadRoles()
        End If
    End Sub

    Private Sub frmClockRoleSelect_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim msg As String
        Dim strRoleList As String

        If _comodFiles.SiteSettings.ClockRoleDeptMandatory Then
            strRoleList = ""
            If UseDepts Then
                strRoleList = "a department"
            Else
                strRoleList = "an activity"
            End If
            ' An unset SelectedItem also compares equal to "" in VB, so closing the window any way
            ' other than OK reaches this prompt.
            If Me.SelectedItem = "" Then
                msg = "Mandatory settings are enabled. Please select " + strRoleList + " and click OK to proceed."
                msg += " "
                msg = msg + "Click Yes to cancel."
                If MessageBoxCompat.ShowMessage(Me, msg, MsgBoxStyle.YesNo, "Mandatory Settings") = Windows.Forms.DialogResult.No Then
                    ' Answering No keeps the form open. Answering Yes lets it close with no
                    ' selection.
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If

    End Sub

End Class
End Namespace
