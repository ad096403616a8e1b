' Lets the user pick one employee from a key-to-name list passed in by the caller, shown in a
' combo box ordered by name. The dialog closes with Yes only after the user confirms a prompt that
' names the chosen employee and the current employee name given to the constructor; Cancel closes
' it with No.
Namespace WelroDex
Public Class frmNewLookSelectEmployee
    Dim AllEmployees As New SortedList(Of String, String)
    Dim CurrentSelectedEmployeeName As String = ""

    Public Sub New(CurrentEmployeeName As String, ByVal AllEmployees As SortedList(Of String, String))
        InitializeComponent()
        CurrentSelectedEmployeeName = CurrentEmployeeName
        Me.AllEmployees = AllEmployees
    End Sub

    Private Sub frmNewLookSelectEmployee_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim dt As New DataTable
        With dt
            .Columns.Add("Key")
            .Columns.Add("Name")
        End With
        ' Rows are added in the SortedList's key order, so they still need re-sorting by name
        ' below.
        For i = 0 To AllEmployees.Count - 1
            Dim Key As String = AllEmployees.Keys(i)
            Dim Value As String = AllEmployees.Item(Key)
            Dim dr As DataRow = dt.NewRow
            dr("Key") = Key
            dr("Name") = Value
            dt.Rows.Add(dr)
        Next
        ' CopyToDataTable throws on an empty row set, so an empty list skips the name sort.
        If dt.Rows.Count > 0 Then
            dt = dt.Select("", "Name").CopyToDataTable
        End If
        nlcbEmployees.DataSource = dt
        nlcbEmployees.DisplayMember = "Name"
        nlcbEmployees.ValueMember = "Key"
        nlcbEmployees.PopupThreshold = 30
        If nlcbEmployees.Items.Count > 0 Then
            nlcbEmployees.SelectedIndex = 0
        End If

    End Sub

    Private Sub nbtDone_Click(sender As Object, e As EventArgs) Handles nbtDone.Click
        ' With nothing selected, Done does nothing and the dialog stays open.
        If nlcbEmployees.SelectedIndex <> -1 Then
            ' The prompt shows FNT when FortnightlyRoster is true, otherwise DLY; answering No
            ' keeps the dialog open.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Set Employee Data As: " & nlcbEmployees.Text & " " & If(_comodFiles.GarviDex.FortnightlyRoster, "FNT", "DLY") & " Roster - Placed Shifts for:" & vbNewLine & vbNewLine & CurrentSelectedEmployeeName, MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                Me.DialogResult = Windows.Forms.DialogResult.Yes
                Me.Close()
            End If
        End If

    End Sub

    Private Sub nbtCancel_Click(sender As Object, e As EventArgs) Handles nbtCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub


End Class
End Namespace
