' Shows a dialog that lets the user reorder staff codes with Up and Down buttons or by drag and
' drop. The load handler first lists the codes from the supplied order, then appends current,
' non-terminated staff who are missing from that order. Each list item carries its staff code in
' Tag. Done rebuilds the code list from the items in their on-screen order, and Cancel only raises
' a flag, so the caller reads both public fields after the dialog closes.
Imports App

Namespace WelroDex
Public Class frmNewLookSortStaffMemberOrder

    ''' <summary>
    ''' On entry this is the caller's list. Done replaces it with a new list only when the new order
    ''' differs, so an unchanged order keeps the same reference.
    ''' </summary>
    Public retRosterStaffCodeOrder As List(Of String)
    ''' <summary>
    ''' Set only by Cancel. Done leaves it False, so the caller can tell the two exits apart.
    ''' </summary>
    Public retCancel As Boolean = False

    Public Sub New(ByVal RosterStaffCodeOrder As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        retRosterStaffCodeOrder = RosterStaffCodeOrder


    End Sub

    Private Sub nbtDone_Click(sender As Object, e As EventArgs) Handles nbtDone.Click

        Dim SortedstaffCodeList As List(Of String)
        Dim lvLength As Integer
        Dim I As Integer

        SortedstaffCodeList = New List(Of String)

        lvLength = nlvStaffs.Items.Count - 1

        For I = 0 To lvLength

            SortedstaffCodeList.Add(nlvStaffs.Items(I).Tag)

        Next

        ' The two lists are compared through their XML text. Equal strings mean the same codes in
        ' the same order, so the original reference is kept.
        Dim stringbuildorig = GenericXmlSerializer.SerializeObject(retRosterStaffCodeOrder)
        Dim stringbuildSorted = GenericXmlSerializer.SerializeObject(SortedstaffCodeList)

        If stringbuildorig <> stringbuildSorted Then

            retRosterStaffCodeOrder = SortedstaffCodeList

        End If

        Me.Close()


    End Sub

    Private Sub nbtDown_Click(sender As Object, e As EventArgs) Handles nbtDown.Click

        If nlvStaffs.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Select a Staff Member First", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim StaffItem As ListViewItem
        Dim StaffIdx As Integer

        StaffItem = nlvStaffs.SelectedItems.Item(0)

        ' This is the slot one below the current position, used after the item is removed. For
        ' example, with 3 items and index 2 selected, StaffIdx becomes 3, which is not less than
        ' 3, so the item wraps to the top.
        StaffIdx = nlvStaffs.Items.IndexOf(StaffItem) + 1

        ' The StaffIdx >= 0 test always passes here because IndexOf of a selected item is at least
        ' 0.
        If StaffIdx >= 0 And StaffIdx < nlvStaffs.Items.Count Then
            nlvStaffs.Items.Remove(nlvStaffs.SelectedItems.Item(0))
            nlvStaffs.Items.Insert(StaffIdx, StaffItem)
        Else
            nlvStaffs.Items.Remove(nlvStaffs.SelectedItems.Item(0))
            nlvStaffs.Items.Insert(0, StaffItem)
        End If

        StaffItem.Selected = True
        StaffItem.EnsureVisible()

    End Sub

    Private Sub nlvStaffs_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles nlvStaffs.ItemDrag
        Me.DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub nlvStaffs_DragEnter(sender As Object, e As DragEventArgs) Handles nlvStaffs.DragEnter
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub nlvStaffs_DragDrop(sender As Object, e As DragEventArgs) Handles nlvStaffs.DragDrop

        Dim nvlsender As ListView = DirectCast(sender, ListView)

        If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", False) Then

            ' The data is fetched by its type name, which is the format DoDragDrop registers for
            ' the dragged ListViewItem.
            Dim mydraggeditem As ListViewItem = e.Data.GetData("System.Windows.Forms.ListViewItem")

            'get location of mouse
            Dim myselectedindex As ListViewItem
            Dim myselectedpoint As Point

            myselectedpoint = nvlsender.PointToClient(New Point(e.X, e.Y))

            myselectedindex = nvlsender.GetItemAt(myselectedpoint.X, myselectedpoint.Y)

            ' A drop on empty space below the last item finds no target item, so nothing moves.
            If Not myselectedindex Is Nothing Then

                ' A clone is inserted before the target, which pushes the target down one place,
                ' so Index - 1 then points at the clone. For example, dragging index 4 onto index
                ' 1 puts the clone at 1 and the target at 2. The original item is removed
                ' afterwards.
                nvlsender.Items.Insert(myselectedindex.Index, mydraggeditem.Clone)
                nvlsender.Items(myselectedindex.Index - 1).Selected = True
                nvlsender.Items(myselectedindex.Index - 1).EnsureVisible()
                mydraggeditem.Remove()

            End If

        End If



    End Sub

    Private Sub nlvStaffs_DragOver(sender As Object, e As DragEventArgs) Handles nlvStaffs.DragOver



        If TypeOf sender Is ListView Then

            Dim mydropHtarget As ListView
            Dim clientpoint As Point
            Dim myhalfY As Integer

            Dim targetItem As ListViewItem

            mydropHtarget = DirectCast(sender, ListView)

            clientpoint = mydropHtarget.PointToClient(New Point(e.X, e.Y))

            ' This is the distance from the pointer to the control's bottom edge. With Height 200
            ' and Y 180 it is 20, which falls in the lower half and scrolls down by showing the
            ' next item. A Y of 30 gives 170, the upper half, which shows the previous item.
            myhalfY = mydropHtarget.Height - clientpoint.Y

            Select Case True
                Case myhalfY < mydropHtarget.Height / 2 And myhalfY > 0

                    targetItem = mydropHtarget.GetItemAt(clientpoint.X, clientpoint.Y)

                    If Not targetItem Is Nothing Then
                        If (targetItem.Index + 1) < mydropHtarget.Items.Count Then
                            mydropHtarget.Items(targetItem.Index + 1).EnsureVisible()
                        End If
                    End If

                Case myhalfY > mydropHtarget.Height / 2 And myhalfY < mydropHtarget.Height

                    targetItem = mydropHtarget.GetItemAt(clientpoint.X, clientpoint.Y)

                    If Not targetItem Is Nothing Then
                        If (targetItem.Index - 1) >= 0 Then
                            mydropHtarget.Items(targetItem.Index - 1).EnsureVisible()
                        End If
                    End If

                ' A pointer outside the control or exactly at the midpoint causes no scrolling.
                Case Else

            End Select


        End If


    End Sub

    Private Sub frmNewLookSortStaffMemberOrder_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim lItem As ListViewItem
        Dim myloop As Integer
        Dim mystaffloop As Integer

        ' Codes in the saved order keep their position. Codes not found in CurrentStaff (IndexOf
        ' returns -1) are dropped. Terminated staff are not filtered in this loop.
        For myloop = 0 To retRosterStaffCodeOrder.Count - 1

            Dim myitemstring As String = retRosterStaffCodeOrder(myloop)
            Dim Index As Integer


            Index = RosterHelpers.CurrentStaff.IndexOf(myitemstring, False)

            If Index = -1 Then Continue For

            lItem = New ListViewItem
            lItem.Tag = RosterHelpers.CurrentStaff(Index).Code
            lItem.Text = RosterHelpers.CurrentStaff(Index).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False)
            nlvStaffs.Items.Add(lItem)

        Next

        For mystaffloop = 0 To RosterHelpers.CurrentStaff.Count - 1

            ' This second pass appends only active staff whose codes were absent from the saved
            ' order.
            If RosterHelpers.CurrentStaff(mystaffloop).IsTerminated Then Continue For

            Dim myitemstring As String = RosterHelpers.CurrentStaff(mystaffloop).Code

            If retRosterStaffCodeOrder.Contains(myitemstring) Then Continue For

            lItem = New ListViewItem
            lItem.Tag = myitemstring
            lItem.Text = RosterHelpers.CurrentStaff(mystaffloop).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False)
            nlvStaffs.Items.Add(lItem)

        Next

    End Sub

    Private Sub nbtCancel_Click(sender As Object, e As EventArgs) Handles nbtCancel.Click
        retCancel = True
        Me.Close()
    End Sub

    Private Sub nlbtClear_Click(sender As Object, e As EventArgs) Handles nlbtClear.Click
        ' This empties the list, so a later Done returns an empty order unless the original order
        ' was empty too.
        nlvStaffs.Clear()
    End Sub


    Private Sub nbtUp_Click(sender As Object, e As EventArgs) Handles nbtUp.Click

        Dim myTargetIndex As Integer

        If nlvStaffs.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Select a Staff Member First", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim selectedItem As ListViewItem
        selectedItem = nlvStaffs.SelectedItems.Item(0)

        ' When the first item is selected this becomes -1, and the Else branch wraps the item to
        ' the bottom. Insert uses Items.Count taken after the removal, which is the end position.
        myTargetIndex = nlvStaffs.Items.IndexOf(selectedItem) - 1

        If myTargetIndex >= 0 And myTargetIndex < nlvStaffs.Items.Count Then
            nlvStaffs.Items.Remove(nlvStaffs.SelectedItems.Item(0))
            nlvStaffs.Items.Insert(myTargetIndex, selectedItem)
        Else
            nlvStaffs.Items.Remove(nlvStaffs.SelectedItems.Item(0))
            nlvStaffs.Items.Insert(nlvStaffs.Items.Count, selectedItem)
        End If

        selectedItem.Selected = True
        selectedItem.EnsureVisible()


    End Sub

End Class
End Namespace
