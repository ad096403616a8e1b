' Provides a dialog for editing a column layout held as a string. Initialise loads the type
' choices into the combo column and adds one grid row per column parsed by
' uctGrid.ConvertToColInfo. The user then edits, adds, deletes or reorders rows, and OK checks
' every width before closing. The caller then reads retValue, which rebuilds the string through
' uctGrid.ConvertFromColInfo. Initialise must run first, because enumTypes is created there and
' retValue and btnAdd depend on it.
Namespace WelroDex
Public Class uctGridfrmAdvanced
    Public EditorService As System.Windows.Forms.Design.IWindowsFormsEditorService
    ''' <summary>
    ''' Only btnOK assigns this, setting it to False; Cancel just closes and leaves it unchanged.
    ''' </summary>
    Public retCancelled As Boolean
    ''' <summary>
    ''' A name's position in this list is used as the numeric uctGrid.enumType value in both
    ''' directions, so the order must match the enum's values.
    ''' </summary>
    Private enumTypes As List(Of String)
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub Initialise(ByVal value As String)
        enumTypes = New List(Of String)
        enumTypes.Add("Text")
        enumTypes.Add("Money")
        enumTypes.Add("Number")
        enumTypes.Add("Entity Code")
        enumTypes.Add("Combo Box")
        enumTypes.Add("Date (Short)")
        enumTypes.Add("Date (Long)")
        enumTypes.Add("Date/Time (12 Hour)")
        enumTypes.Add("Date/Time (24 Hour)")
        enumTypes.Add("Time (12 Hour)")
        enumTypes.Add("Time (24 Hour)")
        ' Column 1 is the combo column, and clearing it first keeps a repeated Initialise from
        ' listing each name twice.
        Dim cbCol As DataGridViewComboBoxCell.ObjectCollection = CType(Me.grd.Columns(1), DataGridViewComboBoxColumn).Items
        cbCol.Clear()
        Dim enumMin As Integer = 0
        Dim enumMax As Integer = enumTypes.Count - 1
        For enumCnt As Integer = enumMin To enumMax
            cbCol.Add(enumTypes(enumCnt))
        Next
        cbCol = Nothing
        Dim ColInfoList As List(Of uctGrid.colInfo) = uctGrid.ConvertToColInfo(value)
        Dim colMin As Integer = 0
        Dim colMax As Integer = ColInfoList.Count - 1
        For col As Integer = colMin To colMax
            Dim row As Integer = Me.grd.Rows.Add()
            With Me.grd.Rows(row)
                .Cells(0).Value = ColInfoList(col).HeaderText
                ' The stored Type is used directly as a list index, so a value outside 0 to 10
                ' throws here.
                .Cells(1).Value = enumTypes(ColInfoList(col).Type)
                .Cells(2).Value = ColInfoList(col).Width
                .Cells(3).Value = ColInfoList(col).ReadOnly
            End With
        Next
    End Sub
    ''' <summary>
    ''' Does a linear search for the display name and returns its index as the enum, so "Combo Box"
    ''' gives 4. An unknown or empty name falls back to TEXT rather than failing.
    ''' </summary>
    Private Function ConverttoAccesType(ByVal typeName As String) As uctGrid.enumType
        Dim loc As Integer = 0
        Dim total As Integer = enumTypes.Count - 1

        For loc = 0 To total
            If enumTypes(loc) = typeName Then Return loc
        Next

        Return uctGrid.enumType.TEXT
    End Function
    ''' <summary>
    ''' Reads each row's cells in grid order, so the order set with the Up and Down buttons is the
    ''' column order saved. Empty width and read-only cells convert to 0 and False.
    ''' </summary>
    Public Function retValue() As String
        Dim ColInfoList As New List(Of uctGrid.colInfo)
        Dim rowMin As Integer = 0
        Dim rowMax As Integer = Me.grd.RowCount - 1
        Dim header As String
        Dim type As uctGrid.enumType
        Dim width As Integer
        Dim ro As Boolean
        For row As Integer = rowMin To rowMax
            header = CStr(Me.grd.Rows(row).Cells(0).Value)
            type = ConverttoAccesType(CStr(Me.grd.Rows(row).Cells(1).Value))
            width = CInt(Me.grd.Rows(row).Cells(2).Value)
            ro = CBool(Me.grd.Rows(row).Cells(3).Value)
            ColInfoList.Add(New uctGrid.colInfo(type, width, header, ro, True))
        Next
        Return uctGrid.ConvertFromColInfo(ColInfoList)
    End Function

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim newRow As Integer = Me.grd.Rows.Add()
        ' Starts the new row on the first type, "Text", so its combo cell is never blank.
        Me.grd.Rows(newRow).Cells(1).Value = enumTypes(0)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Rows are checked in order and the first one without a usable width stops the close. The
        ' dialog stays open with the user's edits.
        Dim rowMax As Integer = CInt(Me.grd.RowCount - 1)
        For row As Integer = 0 To rowMax
            'Test if this cell is empty
            Dim width As Integer = 0
            Try
                ' A value that cannot convert leaves width at 0, so it is rejected the same way as
                ' an empty cell.
                width = CInt(Me.grd.Rows(row).Cells(2).Value)
            Catch
            End Try
            If width = 0 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "A width must be entered for every column.", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        Next
        retCancelled = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' Only changes how the width column is displayed, not the stored value. Whole numbers are
    ''' shown, and 0 is shown as blank.
    ''' </summary>
    Private Sub grd_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles grd.CellFormatting
        If e.ColumnIndex <> 2 Then Exit Sub
        Try
            Dim dbl As Double
            Dim sng As Single
            ' Select Case True tests each case in order, so strings are handled before the numeric
            ' comparison is tried.
            Select Case True
                Case TypeOf e.Value Is String
                    If e.Value <> "" Then
                        sng = CSng(e.Value)
                        If sng = 0 Then
                            e.Value = ""
                        Else
                            ' Format with "0" rounds, so a typed "12.6" displays as 13.
                            e.Value = Format(sng, "0")
                        End If
                    End If
                Case e.Value = 0
                    e.Value = ""
                Case TypeOf e.Value Is Double
                    dbl = CDbl(e.Value)
                    e.Value = Format(dbl, "0")
                Case Else
                    sng = CSng(e.Value)
                    e.Value = Format(sng, "0")
            End Select
        Catch ex As Exception
            ' Any value that cannot be converted is shown blank rather than raising an error
            ' during painting.
            e.Value = ""
        End Try
    End Sub
    Private Sub btnDelete_Click(sender As Object, e As System.EventArgs) Handles btnDelete.Click
        'IF Cell not selected exit
        If grd.CurrentCell Is Nothing OrElse grd.CurrentCell.RowIndex = -1 Then Exit Sub
        ' Removes only the row of the current cell, even when several cells are selected.
        grd.Rows.RemoveAt(grd.CurrentCell.RowIndex)
    End Sub
    Private Sub btnUp_Click(sender As System.Object, e As System.EventArgs) Handles btnUp.Click
        If Me.grd.CurrentCell Is Nothing Then Exit Sub
        Dim row As Integer = CInt(Me.grd.CurrentCell.RowIndex)
        Dim col As Integer = CInt(Me.grd.CurrentCell.ColumnIndex)
        ' Moves a row by copying its values, removing it, inserting an empty row one place up and
        ' refilling it. For example, row 3 ends up at index 2, and the current cell follows it in
        ' the same column.
        If row > 0 Then
            Dim myRow(Me.grd.ColumnCount - 1) As Object
            'Copy the Current Row
            Dim myCol As Integer
            For myCol = 0 To Me.grd.ColumnCount - 1
                myRow(myCol) = Me.grd.Rows.Item(row).Cells(myCol).Value
            Next
            'Delete the old row
            Me.grd.Rows.RemoveAt(row)
            'Insert the new row
            Me.grd.Rows.Insert(row - 1)
            'Copy in the values
            For myCol = 0 To Me.grd.ColumnCount - 1
                Me.grd.Rows(row - 1).Cells(myCol).Value = myRow(myCol)
            Next
            Me.grd.CurrentCell = Me.grd.Rows(row - 1).Cells(col)
            Me.grd.Rows(row - 1).Cells(col).Selected = True
        End If
    End Sub

    Private Sub btnDown_Click(sender As System.Object, e As System.EventArgs) Handles btnDown.Click
        If Me.grd.CurrentCell Is Nothing Then Exit Sub
        Dim row As Integer = CInt(Me.grd.CurrentCell.RowIndex)
        Dim col As Integer = CInt(Me.grd.CurrentCell.ColumnIndex)
        ' After the removal the next row shifts up, so inserting at row+1 puts the moved row below
        ' it: A,B,C with A moved becomes B,A,C.
        If row < Me.grd.RowCount - 1 Then
            Dim myRow(Me.grd.ColumnCount - 1) As Object
            'Copy the Current Row
            Dim myCol As Integer
            For myCol = 0 To Me.grd.ColumnCount - 1
                myRow(myCol) = Me.grd.Rows.Item(row).Cells(myCol).Value
            Next
            'Delete the old row
            Me.grd.Rows.RemoveAt(row)
            'Insert the new row
            Me.grd.Rows.Insert(row + 1)
            'Copy in the values
            For myCol = 0 To Me.grd.ColumnCount - 1
                Me.grd.Rows(row + 1).Cells(myCol).Value = myRow(myCol)
            Next
            Me.grd.CurrentCell = Me.grd.Rows(row + 1).Cells(col)
            Me.grd.Rows(row + 1).Cells(col).Selected = True
        End If
    End Sub
End Class
End Namespace
