' Shows a checklist dialog of departments from _comodFiles.Depts, limited to those the logged-in
' user may access unless all departments are accessible, with the names passed to the constructor
' pre-ticked. LoadDepts fills the list on Load, and OK stays enabled only while at least one item
' is ticked. OK copies the ticked names into SelectedDepartments, while Cancel leaves it empty.
Namespace WelroDex
Public Class frmDeptSelection

#Region "Properties"
    ''' <summary>
    ''' Stays empty until the dialog ends; OK and Cancel each replace it with a fresh list.
    ''' </summary>
    Public SelectedDepartments As New List(Of String)
    Friend _displayedDepartments As New List(Of String)
#End Region

    ''' <summary>
    ''' A Nothing argument keeps the empty default list; otherwise the caller's own list object is
    ''' held, so LoadDepts sorts that list in place.
    ''' </summary>
    Public Sub New(ByVal DisplayTheseDepartments As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not DisplayTheseDepartments Is Nothing Then _displayedDepartments = DisplayTheseDepartments
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        SelectedDepartments = New List(Of String)
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub framemoveSelection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Return
        If Not AppSettings.ControlHelpers.CaptureInProgress Then Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        ' When departments are not in use the form closes, and LoadDepts then adds no items,
        ' leaving OK disabled.
        If Not _comodFiles.Depts.Use Then
            Me.Close()
        End If
        LoadDepts()
    End Sub

    Private Sub chkSelall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelall.CheckedChanged
        Dim I As Integer
        For I = 0 To lvDepts.Items.Count - 1
            ' Each change raises lvDepts_ItemChecked, so OK follows the select-all box too.
            lvDepts.Items(I).Checked = chkSelall.Checked
        Next
    End Sub

    Public Sub LoadDepts()
        lvDepts.Items.Clear()
        _displayedDepartments.Sort()

        If _comodFiles.Depts.Use Then
            Dim mboolAllDeptsAccessible As Boolean = _comodFiles.Access.AllDepartmentsAccessible

            Me.SuspendLayout()

            Dim lviItem As ListViewItem

            'check permissions
            Dim I As Integer
            For I = 0 To _comodFiles.Depts.Items.Count - 1
                lviItem = New ListViewItem
                lviItem.Text = _comodFiles.Depts.Items(I).Name
                lviItem.Checked = _displayedDepartments.Contains(_comodFiles.Depts.Items(I).Name)
                ' Departments the user cannot access are never added, so they cannot be ticked or
                ' returned, even if named in the passed list.
                If mboolAllDeptsAccessible OrElse _
                    (_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(_comodFiles.Depts.Items(I).Name)) Then
                    lvDepts.Items.Add(lviItem)
                End If
            Next
            lvDepts.Columns(0).Width = 350
            lvDepts.Sort()
            Me.ResumeLayout()
        End If

        ' OK depends on what is ticked, and follows the ticks as they change.
        btnOk.Enabled = lvDepts.CheckedItems.Count > 0
    End Sub

    Private Sub lvDepts_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvDepts.ItemChecked
        btnOk.Enabled = lvDepts.CheckedItems.Count > 0
    End Sub

    Public Sub MakeSelectedDepartments()
        SelectedDepartments = New List(Of String)
        Dim I As Integer
        Dim Item As ListViewItem
        ' Names come back in the list view's current order, not the order they were passed in.
        For I = 0 To lvDepts.Items.Count - 1
            Item = lvDepts.Items(I)
            If Item.Checked Then SelectedDepartments.Add(Item.Text)
        Next
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        MakeSelectedDepartments()
        Me.DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
End Namespace
