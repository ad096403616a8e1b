' Supports ListView display of query results. Two column-click handlers each flip a sort direction
' and install a ListViewComparer, but they keep that state in different places: the shared handler
' uses each ColumnHeader's Tag, and the instance handler uses a child Label named "Header".
' SqlPresentation picks a format string and alignment from a value's data type. LvSubBreak builds
' group-break keys as ':'-joined column values, and LvSubBreakDiff compares two keys in that
' layout field by field.
Imports System.Runtime.CompilerServices
Imports WelroDex.BridaToAPI2_1
Imports WelroDex.BridaToAPI2_0
Imports System.Drawing.Printing
Imports BridaTo
Imports System.Web.Script.Serialization
Imports WelroDex.BridaToAPI1_0
Imports System.Data.SqlClient
Imports System.Math
Imports System.Security.Cryptography

Namespace WelroDex
Partial Public Class Utils
    ''' <summary>
    ''' Sender is late-bound, so at run time it must expose Columns and ListViewItemSorter. A Tag of
    ''' "Ascending" makes the column sort descending, and the new order's name is written back to
    ''' the Tag.
    ''' </summary>
    Public Shared Sub lvcolumnClicknoresize(sender As Object, e As ColumnClickEventArgs)
        Dim NewColumn As ColumnHeader
        Dim colNew As Object
        Dim sort As SortOrder
        NewColumn = sender.Columns(e.Column)
        colNew = NewColumn
        If colNew IsNot Nothing Then
            If NewColumn.Equals(colNew) Then
                ' A clicked column with no Tag sorts ascending.
                If SortOrder.Ascending.ToString.Equals(colNew.Tag) Then
                    sort = SortOrder.Descending
                Else
                    sort = SortOrder.Ascending
                End If
                colNew.Tag = sort.ToString
            Else
                sender.Columns(0).Tag = sort.Ascending.ToString
                sort = SortOrder.Ascending
            End If
        Else
            sort = SortOrder.Ascending
        End If
        sender.ListViewItemSorter = New ListViewComparer(e.Column, sort)
    End Sub

    ''' <summary>
    ''' The Label text holds "column:order". Descending is chosen only when the stored order is
    ''' Ascending and the stored column is the clicked one. For example, "2:Ascending" plus a click
    ''' on column 2 gives "2:Descending", while a click on column 3 gives Ascending. Without the
    ''' Label the sort is always ascending and nothing is stored.
    ''' </summary>
    Public Sub LvColumnClick(Sender As System.Windows.Forms.ListView, e As System.Windows.Forms.ColumnClickEventArgs)
        Dim LvcHeader As System.Windows.Forms.Label
        Dim newSortOrder As System.Windows.Forms.SortOrder = SortOrder.Ascending
        Dim Col As Integer
        Dim oldCol As String
        Dim tsortorder As SortOrder
        If Sender.Controls.ContainsKey("Header") Then
            LvcHeader = Sender.Controls("Header")
            If LvcHeader.Text = "" Then
                Col = 0
                oldCol = ""
                tsortorder = SortOrder.Ascending
            Else
                ' StrField supplies the first and second ':' fields, and Val turns a non-numeric
                ' index into 0.
                Col = Val(StrField(LvcHeader.Text, ":", 1))

                oldCol = StrField(LvcHeader.Text, ":", 2)
                If oldCol = SortOrder.Ascending.ToString AndAlso Col = e.Column Then
                    oldCol = SortOrder.Descending.ToString
                    newSortOrder = SortOrder.Descending
                Else
                    newSortOrder = SortOrder.Ascending
                End If
            End If
        End If
        Sender.ListViewItemSorter = New ListViewComparer(e.Column, newSortOrder)
        If LvcHeader IsNot Nothing Then
            LvcHeader.Text = e.Column.ToString & ":" & newSortOrder.ToString
        End If
    End Sub

    Public Function SqlPresentation(Dtype As Type, Optional ItemValue As Object = Nothing) As tSqlPresent
        SqlPresentation = New tSqlPresent
        Select Case Dtype
            Case GetType(Decimal)
                SqlPresentation.FormatStr = "###,##0.00"
            Case GetType(DateTime)
                SqlPresentation.FormatStr = "ddd MMM d yyyy hh:mm:ss tt "
            Case GetType(Integer)
                SqlPresentation.FormatStr = "###,##0"
            Case GetType(Double)

                SqlPresentation.FormatStr = "###,##0.00"
            Case GetType(Boolean)
                SqlPresentation.FormatStr = ""
            Case GetType(String)
                SqlPresentation.FormatStr = ""
            Case Else

        End Select
        ' Once a format string is set, ReturnValue becomes the value's trimmed text. Only Decimal,
        ' below, then passes it through Format.
        If SqlPresentation.FormatStr <> "" Then
            SqlPresentation.ReturnValue = Trim(CStr(ItemValue))
        Else
            SqlPresentation.ReturnValue = ItemValue
        End If
        ' Numeric and date types align right, Boolean is centred, and everything else aligns left.
        Select Case Dtype
            Case GetType(Integer)
                SqlPresentation.ColAlignment = HorizontalAlignment.Right
            Case GetType(Double)
                SqlPresentation.ColAlignment = HorizontalAlignment.Right
            Case GetType(Decimal)
                SqlPresentation.ColAlignment = HorizontalAlignment.Right
                SqlPresentation.ReturnValue = Format(Trim(CStr(ItemValue)), SqlPresentation.FormatStr)
            Case GetType(Boolean)
                SqlPresentation.ColAlignment = HorizontalAlignment.Center
            Case GetType(String)
                SqlPresentation.ColAlignment = HorizontalAlignment.Left
            Case GetType(DateTime)
                SqlPresentation.ColAlignment = HorizontalAlignment.Right
            Case GetType(Type)
                SqlPresentation.ColAlignment = HorizontalAlignment.Left
            Case Else
                SqlPresentation.ColAlignment = HorizontalAlignment.Left
        End Select
        Return SqlPresentation

    End Function


    ''' <summary>
    ''' Messages follow the InnerException chain, outermost first, one per line. For example, "A"
    ''' wrapping "B" gives "A", vbCrLf, "B".
    ''' </summary>
    Public Function FullError(e As Exception) As String
        FullError = e.Message
        If e.InnerException IsNot Nothing Then
            FullError &= vbCrLf & FullError(e.InnerException)
        End If
    End Function


    ''' <summary>
    ''' Returns the index of the last differing field before the first matching one. For example,
    ''' "a:b:c" against "x:b:c" gives "0". A match at field 0, or no match at all, gives the last
    ''' index. CurrentBreak needs as many fields as are scanned.
    ''' </summary>
    Public Function LvSubBreakDiff(LastBreak As String, CurrentBreak As String, Comment As String) As String
        Dim GroupList() As String
        Dim DrList() As String
        Dim Dif As Integer
        Dim i As Integer
        GroupList = LastBreak.Split(":"c)
        DrList = CurrentBreak.Split(":"c)
        Dif = GroupList.Length - 1
        For i = 0 To GroupList.Length - 1
            If Trim(GroupList(i)).ToLower = DrList(i).Trim.ToLower Then Exit For
            Dif = i
        Next
        LvSubBreakDiff = CStr(Dif)
    End Function
    Public Function LvSubBreak(GroupList As List(Of String), Dr As DataRow) As String
        Dim i As Integer
        Dim str As String
        LvSubBreak = ""

        For i = GroupList.Count - 1 To 0 Step -1
            If IsDBNull(Dr(i)) Then
                str = ""
            Else
                str = Dr(i).ToString
            End If
            LvSubBreak &= str & ":"
        Next
        LvSubBreak = ""
        ' Only this loop shapes the result: each column's value, or "" for DBNull, is appended
        ' with a ':'.
        For Each str In GroupList
            If IsDBNull(Dr(str)) Then
                str = ""
            Else
                str = Dr(str).ToString
            End If
            LvSubBreak &= str & ":"
        Next
        ' For example, "West" and DBNull give "West::", then "West:". A lone ":" is kept because
        ' its length is 1.
        If LvSubBreak.Length > 1 Then
            LvSubBreak = Left(LvSubBreak, Len(LvSubBreak) - 1)
        End If
    End Function


End Class

End Namespace
