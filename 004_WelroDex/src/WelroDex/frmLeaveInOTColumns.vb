' Shows a modal checklist of the given strings and hands back the ones the user ticks on OK. The
' constructor fills the list and blocks in ShowDialog, so callers read getCheckedItems after New
' returns. A select-all box and the item-check handler keep each other in step. A flag stops the
' select-all handler from undoing item choices.
Namespace WelroDex
Public Class frmLeaveInOTColumns

    Private lstCheckedItems As New List(Of String)
    Private onCheckAll As Boolean

    Public Sub New(ByVal s As List(Of String), formTitle As String)
        InitializeComponent()
        Me.Text = formTitle
        For Each item As String In s
            chklstbxColumns.Items.Add(item)
        Next
        ' This blocks until OK or Cancel closes the form, so the selection is final once New
        ' returns.
        Me.ShowDialog()

    End Sub

#Region "Miscellaneous"


    Public Function getCheckedItems() As List(Of String)
        ' This stays empty after Cancel, since only btnOK_Click fills it.
        Return lstCheckedItems
    End Function

#End Region 'Miscellaneous

#Region "Event Handlers"

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        For Each strColSelected As String In chklstbxColumns.CheckedItems
            lstCheckedItems.Add(strColSelected)
        Next
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub chkCheckAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkCheckAll.CheckedChanged
        ' The flag is set while the item handler clears this box, so one unticked item does not
        ' untick all the others.
        If Not onCheckAll Then
            Dim stop_Renamed As Integer = chklstbxColumns.Items.Count - 1
            For inc As Integer = 0 To stop_Renamed
                chklstbxColumns.SetItemChecked(inc, chkCheckAll.Checked)
            Next inc
        End If
    End Sub

    Private Sub chklstbxColumns_ItemCheck(sender As System.Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles chklstbxColumns.ItemCheck
        ' ItemCheck fires before the item changes, so the item being ticked still counts as
        ' unchecked. With 4 of 5 ticked the count is 1, so select-all turns on.
        If e.NewValue = CheckState.Checked AndAlso chkCheckAll.Checked = False Then
            Dim intCountItem As Byte = 0
            Dim stop_Renamed As Integer = chklstbxColumns.Items.Count - 1
            For inc As Integer = 0 To stop_Renamed
                If chklstbxColumns.GetItemChecked(inc) = False Then
                    intCountItem += CByte(1)
                End If
            Next inc
            chkCheckAll.Checked = (intCountItem < 2)
        ElseIf e.NewValue = CheckState.Unchecked Then
            If chkCheckAll.Checked = True Then
                onCheckAll = True
                chkCheckAll.Checked = False
                onCheckAll = False
            End If
        End If
    End Sub

    Private Sub frmLeaveInOTColumns_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region


End Class
End Namespace
