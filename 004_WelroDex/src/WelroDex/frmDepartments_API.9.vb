Namespace WelroDex
Partial Public Class frmDepartments_API
    Inherits System.Windows.Forms.Form

    Friend ChangesMadeFlag As Boolean        'Flag is set when changes are made

    Private Sub MoveDepartmentColumn(sender As System.Object, e As System.EventArgs)
        Dim I As Integer
        Dim NewItem2 As Object       'Item to be moved
        Dim J As Integer
        Dim SelCol As Integer
        If lvwDepartments.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select a department.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        ' Kept before removal so the same item can be reinserted at its new place.
        NewItem2 = lvwDepartments.SelectedItems(0)
        I = lvwDepartments.Items.IndexOf(NewItem2)
        J = I - 1
        SelCol = lvwDepartments.SelectedIndices(0) + 2
        If J >= 0 And J < lvwDepartments.Items.Count Then
            'First, swap the names in the List View and the Flex Grid
            lvwDepartments.Items.Remove(lvwDepartments.SelectedItems(0))
            lvwDepartments.Items.Insert(J, NewItem2)
            'Now swap the two columns in the FlexGrid- Moving right to left
            fgMain.Cols.Move(I + CheckColumnOffset, J + CheckColumnOffset)
        Else
            'The first item moves to the end of the list
            lvwDepartments.Items.Remove(lvwDepartments.SelectedItems(0))
            ' After the removal, Count is one less, so inserting at Count appends the item.
            lvwDepartments.Items.Insert(lvwDepartments.Items.Count, NewItem2)
            ' The first item wraps to the end, and its column goes to the grid's last column. This
            ' keeps the grid in step only while the department columns run to the end of the grid.
            fgMain.Cols.Move(I + CheckColumnOffset, fgMain.Cols.Count - 1)
        End If
    End Sub

    Private Sub ReorderColumns(sender As System.Object, e As System.EventArgs)
        Dim I As Integer
        Dim J As Integer
        Dim NewItem2 As Object       'Item to be moved
        Dim SelCol As Integer
        If lvwDepartments.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select a department.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        NewItem2 = lvwDepartments.SelectedItems(0)
        I = lvwDepartments.Items.IndexOf(NewItem2)
        J = I + 1
        SelCol = lvwDepartments.SelectedIndices(0) + 2
        If J >= 0 And J < lvwDepartments.Items.Count Then
            'First, swap the names in the List View and the Flex Grid
            lvwDepartments.Items.Remove(lvwDepartments.SelectedItems(0))
            lvwDepartments.Items.Insert(J, NewItem2)
            'Now swap the two columns in the FlexGrid- Moving left to right
            fgMain.Cols.Move(I + CheckColumnOffset, J + CheckColumnOffset)
        Else
            'The last item moves to the start of the list
            lvwDepartments.Items.Remove(lvwDepartments.SelectedItems(0))
            lvwDepartments.Items.Insert(0, NewItem2)
            ' The last item wraps to the start, which is the first department column at
            ' CheckColumnOffset.
            fgMain.Cols.Move(I + CheckColumnOffset, CheckColumnOffset)
        End If
    End Sub

    Private Sub ApplyListBackColor(sender As Object, e As EventArgs)
        lvwDepartments.BackColor = Color.AliceBlue
    End Sub

    Public Sub ChangesMade()
        ChangesMadeFlag = True
    End Sub

    Private Sub ActivateFormIfNeeded(sender As Object, e As EventArgs)
        ' Skinning is skipped while the form is open in the designer.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub OnSortColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles fgMain.AfterSort
        ' After a sort, the view scrolls back to the first data row.
        fgMain.TopRow = 1
    End Sub

    Private Sub OnGridCheckChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        Dim irow As Integer
        Dim AllChecked As Boolean
        With fgMain
            'The check row sets every row in its column
            If e.Row = CheckRowIndex Then
                For irow = .Rows.Fixed To .Rows.Count - 1
                    .SetCellCheck(irow, e.Col, .GetCellCheck(e.Row, e.Col))
                Next
                Exit Sub
            End If
            ' Unticking any row always clears the master tick for that column.
            If .GetCellCheck(e.Row, e.Col) = C1.Win.C1FlexGrid.CheckEnum.Unchecked Then
                .SetCellCheck(CheckRowIndex, e.Col, C1.Win.C1FlexGrid.CheckEnum.Unchecked)
                Exit Sub
            End If
            ' Otherwise the master is ticked only when no row in the column is unticked.
            AllChecked = True
            For irow = .Rows.Fixed To .Rows.Count - 1
                If .GetCellCheck(irow, e.Col) = C1.Win.C1FlexGrid.CheckEnum.Unchecked Then
                    AllChecked = False
                End If
            Next
            If AllChecked Then
                .SetCellCheck(CheckRowIndex, e.Col, C1.Win.C1FlexGrid.CheckEnum.Checked)
            End If
        End With
    End Sub

    Private Sub LoadDeptImage(sender As System.Object, e As System.EventArgs)
        Dim ofDeptImage As OpenFileDialog
        Dim FileName As String
        Dim bmpDept As Bitmap       'Bitmap of selected file
        Dim bmpNewImage As Bitmap   'Resized image to be saved
        Dim I As Integer         'Index to department image array
        Dim BASE64Image As String   'Holds the returned 64bit string to save

        Dim ImageSize As Integer = 64
        Dim sf As Single

        ofDeptImage = New OpenFileDialog()
        Dim Utils As New Utils
        ofDeptImage.Filter = "*.*|*.*"
        ofDeptImage.FilterIndex = 1
        ' Cancelling leaves the picture and stored image unchanged.
        If ofDeptImage.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        FileName = ofDeptImage.FileName
        pbDept.Load(FileName)
        bmpDept = New Bitmap(FileName)
        sf = CSng(bmpDept.Width / bmpDept.Height)            'Not used, but may be useful
        'The whole image is scaled to fit the square and centred on a white background
        bmpNewImage = New Bitmap(ImageSize, ImageSize)
        Using gr As Graphics = Graphics.FromImage(bmpNewImage)
        With gr
            ' The white fill shows in the bands left by a non-square image.
            .FillRectangle(Brushes.White, New Rectangle(New Point(0, 0), New Size(ImageSize, ImageSize)))
            Dim s1 As Single = CSng(bmpDept.Width / ImageSize)
            Dim s2 As Single = CSng(bmpDept.Height / ImageSize)
            Dim s3 As Single = Math.Max(s1, s2)
            ' Dividing both sides by the larger ratio makes the whole image fit inside the square.
            ' For example, a 200x100 image gives s3 = 3.125, a size of 64x32 and a location of
            ' (0,16).
            Dim newLocation As PointF = New PointF(0.5 * (ImageSize - bmpDept.Width / s3), 0.5 * (ImageSize - bmpDept.Height / s3))
            Dim newSize As SizeF = New SizeF(bmpDept.Width / s3, bmpDept.Height / s3)
            .DrawImage(bmpDept, New RectangleF(newLocation, newSize))
        End With
        End Using
        bmpDept.Dispose()

        pbDept.Image = bmpNewImage      'Display the new image

        '64Bit conversion
        BASE64Image = Utils.ConvertImageToBase64String(bmpNewImage, ".PNG")      'All images are converted to PNG to preserve graphic type 

        'find the index of the selected department in the DepartmentFiles object
        If lvwDepartments.SelectedItems.Count = 0 Then Exit Sub
        I = _comodFiles.Depts.IndexOf(lvwDepartments.SelectedItems(0).Text)
        ' If the department is not found, the picture is shown but nothing is stored for it.
        If I = -1 Then
            Exit Sub
        End If
        _comodFiles.Depts.Items(I).Image64bit = BASE64Image
    End Sub

    Private Sub ClearDeptImage(sender As System.Object, e As System.EventArgs)
        Dim I As Integer         'Index to department image array
        'find the index of the selected department in the DepartmentFiles object
        If lvwDepartments.SelectedItems.Count = 0 Then
            I = -1
        Else
            I = _comodFiles.Depts.IndexOf(lvwDepartments.SelectedItems(0).Text)
        End If
        If I <> -1 Then
            ' An empty string marks the department as having no image.
            _comodFiles.Depts.Items(I).Image64bit = ""
        End If
        ' The picture is cleared even when the department is not found.
        pbDept.Image = Nothing
    End Sub

End Class
End Namespace
