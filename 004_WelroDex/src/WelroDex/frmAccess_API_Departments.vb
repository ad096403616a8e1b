' Lets the user choose which departments an API key may use. The constructor lists every
' department with current ones ticked, and OK fills retDepts and clears retCancelled for the
' caller to read after the dialog closes.
Imports MessageDialogs

Namespace WelroDex
Public Class frmAccess_API_Departments

    Public retDepts As List(Of String)
    ''' <summary>
    ''' Stays True on Cancel or window close, so callers should check it before trusting retDepts.
    ''' </summary>
    Public retCancelled As Boolean = True

    Public Sub New(ByVal FullSiteName As String, ByVal CurrentDepts As List(Of String), ByVal AllDepts As List(Of String), ByVal [ReadOnly] As Boolean)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "Allowed Departments for " & FullSiteName & If([ReadOnly], " (Read Only)", "")
        If [ReadOnly] Then btnOK.Enabled = False
        For i As Integer = 0 To AllDepts.Count - 1
            grdDepts.usrRows.Add(Nothing, AllDepts(i), CurrentDepts.Contains(AllDepts(i)))
        Next
        ' An empty current list means no restriction, so the box starts unchecked.
        chkRestrict.Checked = CurrentDepts.Count > 0
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        retDepts = New List(Of String)
        ' Without restriction, retDepts is returned empty, meaning all departments.
        If Not (chkRestrict.Checked) Then
            'Default to all departments
            retCancelled = False
            Me.Close()
            Exit Sub
        End If
        For i As Integer = 0 To grdDepts.usrRows.Count - 1
            If (grdDepts(1, i).Value) Then
                retDepts.Add(CStr(grdDepts(0, i).Value))
            End If
        Next
        ' Zero ticked departments is refused and the dialog stays open.
        If (retDepts.Count = 0) Then
            MessageBoxCompat.ShowMessage(Me, "Please select at least one Department or uncheck 'Grant this API Key rights on a department-by-department basis'.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        retCancelled = False
        Me.Close()
    End Sub

End Class
End Namespace
