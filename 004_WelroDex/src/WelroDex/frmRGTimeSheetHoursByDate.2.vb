' Records department names with their colours and converts between a ListView's checked items and
' a comma-separated TextBox string, in both directions.
Namespace WelroDex
Partial Public Class frmRGTimeSheetHoursByDate
    Inherits WelroDex.frmRGBaseReport

    Dim DeptColors As SortedList(Of String, DeptColor)

    ''' <summary>
    ''' A name already present keeps its first colours; the name list and the colour map are checked
    ''' separately.
    ''' </summary>
    Public Sub AddDeptToList(ByVal Dept As String, ByVal Forecolor As Color, ByVal Backcolor As Color)
        If Not (_departmentList.Contains(Dept)) Then
            _departmentList.Add(Dept)
        End If
        If Not (DeptColors.ContainsKey(Dept)) Then
            DeptColors.Add(Dept, New DeptColor() With {.Forecolor = Forecolor, .Backcolor = Backcolor})
        End If
    End Sub

    Public Sub LBCheckToTB(ByVal LB As ListView, ByVal TB As TextBox)

        Dim csvstring As String
        csvstring = ""
        ' Checked texts are trimmed and joined with bare commas, e.g. "A" and "B " give "A,B".
        For i As Integer = 0 To LB.CheckedItems.Count - 1
            If csvstring <> "" Then csvstring = csvstring + ","
            csvstring = csvstring + LB.CheckedItems(i).Text.Trim
        Next
        TB.Text = csvstring

    End Sub

    Public Sub TBToLBChecked(ByVal LB As ListView, ByVal TB As TextBox)

        Dim TblCol As List(Of String) = TB.Text.Split(","c).ToList()
        ' Clear all checks first so only names found in the text stay checked; matching is by
        ' exact text.
        For i As Integer = 0 To LB.Items.Count - 1
            LB.Items(i).Checked = False
        Next

        For j As Integer = 0 To TblCol.Count - 1
            Dim aCol As String = TblCol(j)
            For k As Integer = 0 To LB.Items.Count - 1
                If LB.Items(k).Text = aCol Then
                    LB.Items(k).Checked = True
                    Exit For
                End If
            Next
        Next

    End Sub
End Class
End Namespace
