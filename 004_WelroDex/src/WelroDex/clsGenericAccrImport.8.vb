' Flattens an XML tree into rows of strings whose cells line up with a given list of column names.
' A cell's name is the underscore-joined path of element names, with the attribute name appended
' for attribute values. Values whose name is not in the list are dropped. ParseXmlNodeRows
' recurses through the tree and opens a fresh blank row for each non-text child. ParseXmlNodeSet
' writes one node into a row index tracked by the caller, then passes its children to
' ParseXmlNodeRows.
Imports System.Xml

Namespace WelroDex
Partial Public Class clsGenericAccrImport

    ''' <summary>
    ''' Writes into the last row. For example, &lt;a x="1"&gt;&lt;b&gt;hi&lt;/b&gt;&lt;/a&gt; with
    ''' pre "" puts "1" under "a_x" in row 0, then opens row 1 and puts "hi" under "a_b".
    ''' </summary>
    Private Shared Function ParseXmlNodeRows(root As XmlNode, indent As Integer, pre As String, ByRef columns As List(Of String), ByRef rows As List(Of List(Of String))) As Boolean
        Dim row_no As Integer

        Dim row As List(Of String)

        Dim i, z As Integer

        Dim this_colname As String

        Dim col As Integer

        Dim colname As String = ""
        Dim col_index As Integer

        Dim child_pre As String

        Dim new_row As List(Of String)

        Dim node As XmlNode

        Dim this As Object = Nothing

        row_no = rows.Count - 1

        ' An empty table gets one blank row, sized to the column count, so there is always a last
        ' row to index.
        If row_no < 0 Or rows.Count = 0 Then

            row = New List(Of String)

            For i = 0 To columns.Count - 1
                row.Add("")
            Next

            rows.Add(row)

            row_no = rows.Count - 1

        End If

        ' A text node's column name is just pre, which is the path of its parent element.
        If root.NodeType = XmlNodeType.Text Then

            this_colname = pre

            col = columns.IndexOf(this_colname)

            If col >= 0 Then

                rows(row_no)(col) = root.Value

            End If

            Return True

        End If

        ' Node types other than elements and documents, such as comments, write nothing.
        If Not (root.NodeType = XmlNodeType.Element Or root.NodeType = XmlNodeType.Document) Then Return True

        If root.Attributes IsNot Nothing Then

            ' Attributes go into the row that was last when this call began.
            For Each this In root.Attributes

                If pre = "" Then

                    colname = (root.Name & "_") + this.Name

                Else

                    colname = (pre & "_" & root.Name & "_") + this.Name

                End If

                col_index = columns.IndexOf(colname)

                If col_index >= 0 Then

                    rows(row_no)(col_index) = this.Value

                End If

            Next

        End If

        If pre = "" Then

            child_pre = root.Name

        Else

            child_pre = pre & "_" & root.Name

        End If

        For Each node In root.ChildNodes

            ' Each non-text child, including a comment or whitespace node, opens a new blank row
            ' before the recursion, so its attributes and text land there. Text children fill the
            ' current last row instead.
            If node.NodeType <> XmlNodeType.Text Then

                new_row = New List(Of String)

                For z = 0 To columns.Count - 1
                    new_row.Add("")
                Next

                rows.Add(new_row)

            End If

            ParseXmlNodeRows(node, indent + 1, child_pre, columns, rows)

        Next

        Return True

    End Function
    ''' <summary>
    ''' Unlike ParseXmlNodeRows, this writes the root's own text and attributes into rows(row_no)
    ''' and moves the caller's row_no forward.
    ''' </summary>
    Private Shared Function ParseXmlNodeSet(root As XmlNode, indent As Integer, pre As String, ByRef columns As List(Of String), ByRef rows As List(Of List(Of String)), ByRef row_no As Integer) As Boolean
        Dim row As List(Of String)
        Dim new_row As List(Of String)
        Dim colname As String = ""
        Dim col_index As Integer

        Dim i, z As Integer
        Dim this_colname As String
        Dim n As Integer
        Dim this As Object

        Dim col As Integer

        Dim child_pre As String

        Dim node As XmlNode

        If row_no < 0 Or rows.Count = 0 Then

            row = New List(Of String)

            For i = 0 To columns.Count - 1
                row.Add("")
            Next

            rows.Add(row)

            row_no = rows.Count - 1

        End If

        ' Pads the table so that row_no exists. With 3 rows and row_no 5, rows 3, 4 and 5 are
        ' added.
        If row_no > rows.Count - 1 Then

            For n = rows.Count To row_no

                new_row = New List(Of String)

                For z = 0 To columns.Count - 1
                    new_row.Add("")
                Next

                rows.Add(new_row)

            Next

        End If

        If Not (root.NodeType = XmlNodeType.Element Or root.NodeType = XmlNodeType.Document) Then

            If root.NodeType = XmlNodeType.Text Then

                this_colname = pre

                col = columns.IndexOf(this_colname)

                If col >= 0 Then

                    rows(row_no)(col) = root.Value

                End If

            End If

            Return True

        End If

        If root.Attributes IsNot Nothing Then

            For Each this In root.Attributes

                If pre = "" Then

                    colname = (root.Name & "_") + this.Name

                Else

                    colname = (pre & "_" & root.Name & "_") + this.Name

                End If

                col_index = columns.IndexOf(colname)

                If col_index >= 0 Then

                    rows(row_no)(col_index) = this.Value

                End If

            Next

        End If

        If pre = "" Then

            child_pre = root.Name

        Else

            child_pre = pre & "_" & root.Name

        End If

        ' The children write to the last rows, not to row_no.
        For Each node In root.ChildNodes

            ParseXmlNodeRows(node, indent + 1, child_pre, columns, rows)

        Next

        ' Moves row_no forward by the direct child count. With row 0 and two leaf element
        ' children, rows grows to 3 and row_no becomes 2.
        row_no = row_no + root.ChildNodes.Count

        Return True

    End Function

End Class
End Namespace
