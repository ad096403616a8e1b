' Supplies the grid control's column kinds, the delegate signatures for its events, a row comparer
' for sorting, a small row-and-text holder, and a design-time modal editor for a string property.
' The comparer orders DataGridViewRow objects by looking up each column's kind in the shared
' colInfo list: text-like kinds compare as strings, DATE as dates, IMAGE as always equal, and the
' numeric kinds as doubles, with an optional second column breaking ties. The editor gets the
' designer's dialog service, opens uctGridfrmAdvanced on the current string and returns the edited
' string unless the dialog was cancelled.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel

Namespace WelroDex
Partial Public Class uctGrid
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' CompareCells branches on these values: the six text-like kinds share one string comparison,
    ''' and only the numeric kinds reach its Case Else.
    ''' </summary>
    Public Enum enumType
        [TEXT] = 0
        [NUMERIC_0_DP] = 1
        [NUMERIC_2_DP] = 2
        [NUMERIC_4_DP] = 3
        [COMBO] = 4
        [CHECKBOX] = 5
        [DATE] = 6
        [MULTILINE_TEXT] = 7
        [BUTTON] = 8
        [EDITABLE_COMBO] = 9
        [IMAGE] = 10
    End Enum

#Region "Events"

    ''' <summary>
    ''' The ByRef Handled and Cancel parameters in these signatures let a handler pass a decision
    ''' back to the code that raised the event.
    ''' </summary>
    Public Delegate Sub PaintBackgroundEventHandler(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal gridBounds As Rectangle, ByRef Handled As Boolean)
    Public Delegate Sub usrButtonClickedEventHandler(ByVal ColIndex As Integer, ByVal RowIndex As Integer)
    Public Delegate Sub usrCellValueChangedEventHandler(ByVal ColIndex As Integer, ByVal RowIndex As Integer, ByVal OldValue As String, ByVal NewValue As String, ByRef Cancel As Boolean)
    Public Delegate Sub usrDataErrorEventHandler(ByRef e As DataGridViewDataErrorEventArgs)
    Public Delegate Sub usrDoubleClickEventHandler(ByVal sender As Object, ByVal ColIndex As Integer, ByVal RowIndex As Integer)
    Public Delegate Sub usrRowEnterEventHandler(ByVal sender As Object, ByVal ColIndex As Integer, ByVal RowIndex As Integer)
    Public Delegate Sub usrRowLeavingEventHandler(ByVal sender As Object, ByVal ColIndex As Integer, ByVal RowIndex As Integer, ByRef Cancel As Boolean)
    Public Delegate Sub usrRowOrderChangedEventHandler(ByVal OldRowIndex As Integer, ByVal NewRowIndex As Integer)
    Public Delegate Sub usrRowOrderChangingEventHandler(ByVal OldRowIndex As Integer, ByVal NewRowIndex As Integer)

#End Region

#Region "Private Class"
    Partial Public Class rowInfo
    End Class

    Private Class SortRequest
        Implements System.Collections.IComparer

        ''' <summary>
        ''' Holds 1 for ascending or -1 for descending, and is multiplied into the comparison
        ''' results to flip their sign.
        ''' </summary>
        Private _sortDirection As Integer = 1
        Private _primaryColumn As Integer
        ''' <summary>
        ''' A value of -1 means there is no tie-breaking column.
        ''' </summary>
        Private _secondaryColumn As Integer = -1
        ''' <summary>
        ''' Indexed by the same column index used for the row's Cells, so its entries must line up
        ''' with the grid's columns.
        ''' </summary>
        Private _columns As List(Of colInfo)

        Public Sub New(ByVal columnIndex As Integer, ByVal order As SortOrder, ByVal columns As List(Of colInfo), ByVal secondaryColumnIndex As Integer)
            _primaryColumn = columnIndex
            _secondaryColumn = secondaryColumnIndex
            _columns = columns
            ' SortOrder.None matches neither branch and keeps the default of 1, so it sorts as
            ' ascending.
            If order = SortOrder.Descending Then
                _sortDirection = -1
            ElseIf order = SortOrder.Ascending Then
                _sortDirection = 1
            End If
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim row1 As DataGridViewRow = DirectCast(x, DataGridViewRow)
            Dim row2 As DataGridViewRow = DirectCast(y, DataGridViewRow)
            Dim result As Integer = CompareCells(row1, row2, _primaryColumn)
            ' The secondary column is consulted only on a tie, including ties from IMAGE columns,
            ' which always compare as equal.
            If result = 0 AndAlso _secondaryColumn <> -1 Then
                result = CompareCells(row1, row2, _secondaryColumn)
            End If
            Return result
        End Function

        Private Function CompareCells(ByVal row1 As DataGridViewRow, ByVal row2 As DataGridViewRow, ByVal colIndex As Integer) As Integer
            Dim result As Integer = 0

            ' Nothing values sort first when ascending and last when descending; for example,
            ' Nothing against "A" ascending gives -1.
            If row1.Cells(colIndex).Value Is Nothing Then
                If row2.Cells(colIndex).Value Is Nothing Then
                    Return 0
                Else
                    Return -_sortDirection
                End If
            ElseIf row2.Cells(colIndex).Value Is Nothing Then
                Return _sortDirection
            End If

            Select Case _columns(colIndex).Type
                Case enumType.TEXT, enumType.COMBO, enumType.CHECKBOX, enumType.MULTILINE_TEXT, enumType.BUTTON, enumType.EDITABLE_COMBO
                    Dim text1 As String = row1.Cells(colIndex).Value.ToString()
                    Dim text2 As String = row2.Cells(colIndex).Value.ToString()
                    ' The sign from String.Compare is multiplied by the direction, so "A" against
                    ' "B" gives a negative result ascending and a positive one descending.
                    result = String.Compare(text1, text2) * _sortDirection

                Case enumType.DATE
                    ' Declared as Object so that Nothing can mark a value that CDate could not
                    ' convert.
                    Dim date1 As Object = Nothing
                    Dim date2 As Object = Nothing
                    Try
                        date1 = CDate(row1.Cells(colIndex).Value)
                    Catch ex As Exception
                    End Try
                    Try
                        date2 = CDate(row2.Cells(colIndex).Value)
                    Catch ex As Exception
                    End Try
                    ' Unconvertible dates are ranked like Nothing values: before valid dates when
                    ' ascending.
                    If date1 IsNot Nothing Then
                        If date2 IsNot Nothing Then
                            result = DateTime.Compare(CDate(date1), CDate(date2)) * _sortDirection
                        Else
                            result = -_sortDirection
                        End If
                    ElseIf date2 IsNot Nothing Then
                        result = _sortDirection
                    Else
                        result = 0
                    End If

                Case enumType.IMAGE
                    Return 0

                Case Else
                    ' Double keeps about 15 significant digits, so values such as 16777216 and
                    ' 16777217 stay distinct.
                    Dim number1 As Double = 0
                    Dim number2 As Double = 0
                    ' A value that CDbl cannot convert stays 0, so non-numeric text sorts as zero;
                    ' "abc" against 5 ascending gives -1.
                    Try
                        number1 = CDbl(row1.Cells(colIndex).Value)
                    Catch ex As Exception
                    End Try
                    Try
                        number2 = CDbl(row2.Cells(colIndex).Value)
                    Catch ex As Exception
                    End Try
                    ' Equal numbers take the first branch, so the check below must run after it to
                    ' reset ties to 0.
                    If number1 <= number2 Then
                        result = -_sortDirection
                    Else
                        result = _sortDirection
                    End If
                    If number1 = number2 Then
                        result = 0
                    End If
            End Select

            Return result
        End Function
    End Class

    ''' <summary>
    ''' Pairs a grid row with a piece of text in a single object.
    ''' </summary>
    Private Class CellContext
        Public Row As DataGridViewRow
        Public Text As String

        Public Sub New(ByVal Row As DataGridViewRow, ByVal Text As String)
            Me.Row = Row
            Me.Text = Text
        End Sub
    End Class
#End Region

End Class
Public Class uctGridAdvancedEditor
    Inherits System.Drawing.Design.UITypeEditor

    ''' <summary>
    ''' Modal makes the designer offer a button that opens a dialog rather than a drop-down.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return System.Drawing.Design.UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                                         ByVal provider As System.IServiceProvider, _
                                         ByVal value As Object) As Object
        Dim editorService As System.Windows.Forms.Design.IWindowsFormsEditorService = _
                DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)),  _
                System.Windows.Forms.Design.IWindowsFormsEditorService)

        ' Without the dialog service the incoming value is returned unchanged.
        If Not editorService Is Nothing Then
            ' DirectCast requires the property value to be a String or Nothing; any other type
            ' throws.
            Dim iValue As String = DirectCast(value, String)

            Dim aEditor As New uctGridfrmAdvanced

            aEditor.Initialise(iValue)

            ' The form gets the service before it is shown, so it can use that service while the
            ' dialog is open.
            aEditor.EditorService = editorService

            editorService.ShowDialog(aEditor)

            ' On cancel the original string is returned, so the property keeps its old value.
            If aEditor.retCancelled = False Then
                Return aEditor.retValue()
            Else
                Return iValue
            End If
        End If

        Return value
    End Function
End Class
End Namespace
