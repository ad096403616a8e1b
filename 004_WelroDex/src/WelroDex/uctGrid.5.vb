' Handles the inner grid's display and editing events for this user control. It formats cell
' values by the column's type from mGrid.mColInfo, and it sends multiline text cells to a separate
' edit box instead of the in-cell editor. It re-raises data errors, double-clicks and row entry as
' the control's own usr events. Column layouts are turned into a tab- and line-feed-separated
' string and back, and assigning usrAdvanced rebuilds usrColumns from such a string.
Imports System.ComponentModel

Namespace WelroDex
Partial Public Class uctGrid
    Inherits UserControl

#Region "'Column Controls"

    Private Sub mGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim mask, sCommas As String
        ' Header cells have ColumnIndex -1, and columns beyond mColInfo are left as the grid
        ' formats them.
        If e.ColumnIndex > -1 AndAlso e.ColumnIndex < mGrid.mColInfo.Count Then
            mask = ""
            sCommas = ""
            If mbIncludeCommasInNumerics Then
                ' With commas on, the NUMERIC_2_DP mask becomes "#,##0.00", so 1234.5 displays as
                ' "1,234.50"; without them it displays as "1234.50".
                sCommas = "#,##"
            End If
            Dim _type As enumType = mGrid.mColInfo(e.ColumnIndex).Type
            Select Case _type
                Case enumType.NUMERIC_0_DP
                    mask = sCommas & "0"
                    ' The GoTo lets the 0 and 2 decimal cases share the numeric code; the 4
                    ' decimal case reaches the label by falling through.
                    GoTo DoNumeric
                Case enumType.NUMERIC_2_DP
                    mask = sCommas & "0.00"
                    GoTo DoNumeric
                Case enumType.NUMERIC_4_DP
                    mask = sCommas & "0.0000"
DoNumeric:
                    Try
                        If TypeOf e.Value Is String Then
                            ' An empty string is left unchanged; any other string goes through
                            ' CDbl, so unparsable text throws into the Catch and is blanked.
                            If e.Value <> "" Then
                                Dim number As Double
                                number = CDbl(e.Value)
                                If number <> 0 Then
                                    e.Value = Format(number, mask)
                                Else
                                    ' Zero, display nothing.
                                    e.Value = ""
                                End If
                            End If
                        ElseIf e.Value <> 0 Then
                            If TypeOf e.Value Is Double Then
                                Dim dValue As Double = CDbl(e.Value)
                                e.Value = Format(dValue, mask)
                            Else
                                ' Any numeric type other than Double is formatted through Decimal.
                                Dim decValue As Decimal = CDec(e.Value)
                                e.Value = Format(decValue, mask)
                            End If
                        Else
                            ' Zero, display nothing.
                            e.Value = ""
                        End If
                    Catch ex As Exception
                        ' The value is not numeric.
                        e.Value = ""    ' Display nothing.
                    End Try
                Case enumType.CHECKBOX
                    Dim Boolvalue As Boolean = False
                    Try
                        ' A value CBool cannot convert leaves Boolvalue False, so the checkbox
                        ' shows unchecked rather than raising an error.
                        Boolvalue = CBool(e.Value)
                    Catch ex As Exception
                    End Try
                    e.Value = Boolvalue
                Case enumType.DATE
                    Dim sFormattedDate As String = ""
                    If e.Value IsNot Nothing Then
                        Try
                            ' A null value or one CDate cannot convert leaves the cell showing an
                            ' empty string.
                            sFormattedDate = Format(CDate(e.Value), "yyyy-MM-dd")
                        Catch ex As Exception
                        End Try
                    End If
                    e.Value = sFormattedDate
            End Select
        End If
    End Sub

    Private Sub mGrid_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs)
        ' The pre-edit text is captured on every begin-edit, including ignored and cancelled ones.
        msCellValue = mGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue.ToString
        ' mbIgnoreEdit skips the multiline redirect for one edit only, because it is reset at the
        ' end of this method.
        If mbIgnoreEdit Then
        ElseIf mGrid.mColInfo(e.ColumnIndex).Type = enumType.MULTILINE_TEXT Then
            ' Cancelling stops the grid's own editor; the hold indices record which cell the
            ' overlaid txtEdit belongs to.
            e.Cancel = True
            miColHold = e.ColumnIndex
            miRowHold = e.RowIndex
            MoveEditBox(e.ColumnIndex, e.RowIndex)
            ' The box is read-only whenever the column is; otherwise it follows the individual
            ' cell's ReadOnly, read through the control's default indexer.
            txtEdit.ReadOnly = If(Not mGrid.mColInfo(e.ColumnIndex).ReadOnly, Me(e.ColumnIndex, e.RowIndex).ReadOnly, True)
            txtEdit.Text = Convert.ToString(mGrid.CurrentCell.Value)
            txtEdit.Visible = True
            txtEdit.Focus()
        End If
        mbIgnoreEdit = False
    End Sub

    Private WithEvents mtmrDragScroll As Timer

    <Editor(GetType(uctGridAdvancedEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property usrAdvanced As String
        Get
            Return ConvertFromColInfo(mGrid.mColInfo)
        End Get
        Set(value As String)
            usrColumns.Clear()
            Dim lstColInfo As List(Of colInfo) = ConvertToColInfo(value)
            ' Visible is read from the string but is not passed to usrColumns.Add.
            Dim Count As Integer = lstColInfo.Count - 1
            For i As Integer = 0 To Count
                Dim ci As colInfo = lstColInfo(i)
                usrColumns.Add(ci.Width, ci.HeaderText, ci.Type, ci.ReadOnly, Nothing, Nothing)
            Next
        End Set
    End Property

    Public Shared Function ConvertToColInfo(ByVal FromString As String) As List(Of colInfo)
        Dim ReturnInfo As New List(Of colInfo)
        ' Empty lines are dropped, and a line without exactly five tab-separated fields is skipped
        ' silently; Width and Type are converted implicitly from text, so non-numeric text there
        ' throws.
        Dim sCols() As String = FromString.Split(vbLf.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
        For i As Integer = 0 To sCols.Count - 1
            Dim sItems() As String = sCols(i).Split(vbTab)
            If sItems.Length = 5 Then
                Dim ci As New colInfo
                ci.Width = sItems(0)
                ci.HeaderText = sItems(1)
                ci.Type = sItems(2)
                ci.ReadOnly = sItems(3) = "1"
                ci.Visible = sItems(4) = "1"
                ReturnInfo.Add(ci)
            End If
        Next
        Return ReturnInfo
    End Function

    Public Shared Function ConvertFromColInfo(ByVal FromColInfo As List(Of colInfo)) As String
        Dim ReturnInfo As String = ""
        Dim Count As Integer = FromColInfo.Count - 1
        For i As Integer = 0 To Count
            If Not ReturnInfo = "" Then
                ReturnInfo &= vbLf
            End If
            Dim ci As colInfo = FromColInfo(i)
            ' A column 100 wide headed "Name" with type value 3, read-only and visible becomes
            ' "100", "Name", "3", "1", "1" joined by tabs, and columns are joined by line feeds.
            ReturnInfo &= ci.Width & vbTab & ci.HeaderText & vbTab & CInt(ci.Type) & vbTab & If(ci.ReadOnly, "1", "0") & vbTab & If(ci.Visible, "1", "0")
        Next
        Return ReturnInfo
    End Function

    Private Sub mGrid_DataError(ByVal sender As System.Object, ByVal e As DataGridViewDataErrorEventArgs)
        ' Redirect to a handler
        RaiseEvent usrDataError(e)
    End Sub

    Private Sub mGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Redirect to a handler (if we have one!)
        Dim iCol, iRow As Integer
        ' With no current cell, both indexes are reported as -1.
        If mGrid.CurrentCell Is Nothing Then
            iCol = -1
            iRow = -1
        Else
            iCol = mGrid.CurrentCell.ColumnIndex
            iRow = mGrid.CurrentCell.RowIndex
        End If
        RaiseEvent usrDoubleClick(Me, iCol, iRow)
    End Sub

    Private Sub mGrid_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles mGrid.RowEnter
        ' Entering the same row again raises nothing, so usrRowEnter fires only when the row
        ' changes.
        If e.RowIndex = miLastRowEnterIndex Then
            Exit Sub
        End If
        If mbIgnoreNextRowEnter Then
            ' The suppressed entry does not update miLastRowEnterIndex, so a later entry into that
            ' same row still raises the event.
            mbIgnoreNextRowEnter = False
            Exit Sub
        End If
        miLastRowEnterIndex = e.RowIndex
        RaiseEvent usrRowEnter(Me, e.ColumnIndex, e.RowIndex)
    End Sub

#End Region

End Class
End Namespace
