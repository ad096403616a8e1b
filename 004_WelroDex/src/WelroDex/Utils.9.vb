' Builds column descriptions from objects by reflection, writes a Select statement from a list of
' names, and merges DataTables by an inner join or by flattening a parent table with its related
' child rows. The two column builders share a caller-owned list passed by reference. They create
' that list when it is Nothing and append to it as they recurse into list and array members.
' Nested members get dotted prefixes, so a list field Items whose elements have a property Id
' yields the column "Items.Id".
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Reflection

Imports System.Runtime.CompilerServices
Namespace WelroDex
Partial Public Class Utils


#Region "  2.2.1 Modifications - removed unused code from utils.vb"

#Region "   Column/Table Utils"


    ''' <summary>
    ''' ListofColumns gets a name and type for each public property and field, and the returned list
    ''' holds this level's names in sorted order. A list-typed field adds no entry of its own. Only
    ''' its first element's columns go into ListofColumns, and none of those names reach the
    ''' returned list. Properties are never expanded.
    ''' </summary>
    Public Function MakeListOfColumns(ThisObject As Object, ByRef ListofColumns As Object, PrependString As String) As List(Of String)
        If ListofColumns Is Nothing Then
            ListofColumns = New List(Of clDtColInfo)
        End If
        Dim Dcis As New List(Of String)
        Dim t As Type = ThisObject.GetType
        ' This tests the base type, so it matches a class that inherits List(Of T), not a plain
        ' List(Of T). Such an object is described by its first element.
        If ThisObject.GetType.BaseType.IsGenericType AndAlso ThisObject.GetType.BaseType.GetGenericTypeDefinition() Is GetType(List(Of )) Then
            ' it is a List
            Dim l As List(Of String) = MakeListOfColumns(ThisObject(0), ListofColumns, PrependString)
            If l IsNot Nothing Then Dcis.AddRange(l)
            Return Dcis
        End If

        Dim Props() As PropertyInfo = t.GetProperties
        Dim Fields() As FieldInfo = t.GetFields
        For Each p In Props
            Dim n As String = If(PrependString <> "", PrependString & p.Name, p.Name)
            Dim n_value = New clDtColInfo(n, p.PropertyType)
            ListofColumns.add(n_value)

            Dcis.Add(n)
        Next
        For Each f In Fields
            Dim n As String = If(PrependString <> "", PrependString & f.Name, f.Name)
            Dim n_value = New clDtColInfo(n, f.FieldType)
            If f.FieldType.IsGenericType AndAlso f.FieldType.GetGenericTypeDefinition() Is GetType(List(Of )) Then
                ' it is a List
                AddElementColumns(f.GetValue(ThisObject), ListofColumns, n & ".")
            Else
                ListofColumns.add(n_value)
                Dcis.Add(n)
            End If
        Next
        ' Sorting runs after both loops, so property and field names come back interleaved
        ' alphabetically.
        Dcis.Sort()
        Return Dcis
    End Function
    ''' <summary>
    ''' This is limited to public instance members. A list or array member gets its own column
    ''' before its element's columns are added. Names are returned unsorted. Any exception ends the
    ''' walk silently, returning the names gathered so far while ListofColumns keeps what was
    ''' already appended.
    ''' </summary>
    Public Function MakeListOfColumns1(ThisObject As Object, ByRef ListofColumns As Object, PrePendString As String) As List(Of String)

        If ListofColumns Is Nothing Then
            ListofColumns = New List(Of clDtColInfo)
        End If
        ' This list is made new on each call, so only the names from this call are returned.
        Dim ColumnNames As New List(Of String)

        Try

            If ThisObject.GetType.BaseType.IsGenericType AndAlso ThisObject.GetType.BaseType.GetGenericTypeDefinition() Is GetType(List(Of )) Then
                ' it is a List 
                ColumnNames.AddRange(MakeListOfColumns(ThisObject(0), ListofColumns, PrePendString))
                Return ColumnNames
            End If

            Dim Props() As PropertyInfo = ThisObject.GetType.GetProperties(BindingFlags.Instance Or BindingFlags.Public)
            For Each p In Props
                Dim n As String = If(PrePendString <> "", PrePendString & p.Name, p.Name)
                Dim n_value = New clDtColInfo(n, p.PropertyType)


                ' Compiler-special properties are excluded, and so is any property whose declaring
                ' type name contains MongoDB in any letter case.
                If Not p.IsSpecialName AndAlso Not p.DeclaringType.ToString.ToUpper.Contains("MongoDB".ToUpper) Then
                    If p.PropertyType.IsGenericType AndAlso p.PropertyType.GetGenericTypeDefinition() Is GetType(List(Of )) Then
                        ' it is a List 
                        ListofColumns.add(n_value)
                        ' Element columns are built by MakeListOfColumns, so deeper levels follow
                        ' that method's rules.
                        AddElementColumns(p.GetValue(ThisObject, Nothing), ListofColumns, n & ".")
                    ElseIf p.PropertyType.IsArray Then
                        ' it is an array 
                        ListofColumns.add(n_value)
                        AddElementColumns(p.GetValue(ThisObject, Nothing), ListofColumns, n & ".")
                    Else
                        ListofColumns.add(n_value)
                    End If
                    ColumnNames.Add(n_value.Name)
                End If

            Next
            Dim Fields() As FieldInfo = ThisObject.GetType.GetFields(BindingFlags.Instance Or BindingFlags.Public)
            For Each f In Fields
                Dim n As String = If(PrePendString <> "", PrePendString & f.Name, f.Name)
                Dim n_value = New clDtColInfo(n, f.FieldType)
                If f.FieldType.IsGenericType AndAlso f.FieldType.GetGenericTypeDefinition() Is GetType(List(Of )) Then
                    ' it is a List     
                    ListofColumns.add(n_value)
                    AddElementColumns(f.GetValue(ThisObject), ListofColumns, n & ".")
                ElseIf f.FieldType.IsArray Then
                    ' it is an array     
                    ListofColumns.add(n_value)
                    AddElementColumns(f.GetValue(ThisObject), ListofColumns, n & ".")

                Else
                    ListofColumns.add(n_value)

                End If
                ColumnNames.Add(n_value.Name)
            Next
        Catch ex As Exception

        End Try

        Return ColumnNames
    End Function
    ''' <summary>
    ''' The first element stands as the sample for the whole collection. An empty collection, a
    ''' non-IList value or a Nothing first element adds nothing. Arrays qualify because they
    ''' implement IList.
    ''' </summary>
    Private Sub AddElementColumns(Value As Object, ListofColumns As Object, PrependString As String)
        Dim items As IList = TryCast(Value, IList)
        If items IsNot Nothing AndAlso items.Count > 0 AndAlso items(0) IsNot Nothing Then
            MakeListOfColumns(items(0), ListofColumns, PrependString)
        End If
    End Sub
    ''' <summary>
    ''' Blank entries are skipped, so {"a", "", "b"} yields "Select ", the processed "a", a comma,
    ''' the processed "b" and ";". An empty list gives "Select ;".
    ''' </summary>
    Public Function MakeSel(FromList As List(Of String)) As String
        Dim strSQL As String = ""
        Dim first As Boolean = True

        For i = 0 To FromList.Count - 1
            If FromList(i) <> "" Then
                If Not first Then
                    strSQL &= ","
                End If
                strSQL &= Squote(EscapeSql(FromList(i)))
                first = False
            End If
        Next
        strSQL = "Select " & strSQL & ";"
        Return strSQL
    End Function

#Region "--Join 2 Datatables into 1 result"
    ''' <summary>
    ''' Nested-loop inner join. Each t1 row pairs with every t2 row for which all joinOn predicates
    ''' return True. With no predicates this gives the full cross product, and unmatched rows are
    ''' dropped.
    ''' </summary>
    Public Function JoinDataTables(t1 As DataTable, t2 As DataTable,
            ByVal ParamArray joinOn As Func(Of DataRow, DataRow, Boolean)()) As DataTable
        Dim result As New DataTable()

        For Each column As DataColumn In t1.Columns
            ' Columns are matched by name only, and a shared name keeps t1's data type.
            If result.Columns(column.ColumnName) Is Nothing Then
                result.Columns.Add(column.ColumnName, column.DataType)
            End If
        Next

        For Each column As DataColumn In t2.Columns
            If result.Columns(column.ColumnName) Is Nothing Then
                result.Columns.Add(column.ColumnName, column.DataType)
            End If
        Next

        For Each row1 As DataRow In t1.Rows
            Dim rows2 = From row2 In t2.AsEnumerable
                        Where joinOn.All(Function(condition) condition(row1, row2))
            For Each row2 As DataRow In rows2
                Dim newRow As DataRow = result.NewRow

                For Each column As DataColumn In t1.Columns
                    newRow(column.ColumnName) = row1(column.ColumnName)
                Next
                ' t2 values are written after t1's, so the t2 value wins for a shared column name.
                For Each column As DataColumn In t2.Columns
                    newRow(column.ColumnName) = row2(column.ColumnName)
                Next
                result.Rows.Add(newRow)
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Each row, whether from Rows or from all rows, is copied by ordinal into OutputTable columns
    ''' named table, dot, column, which must already exist. Each row is followed at once by its
    ''' related child rows, found recursively, so the output is depth-first.
    ''' </summary>
    Private Function CopyRowsWithChildren(OutputTable As DataTable, ChildTables As DataTable, Optional Rows As IEnumerable = Nothing) As List(Of DataRow)
        Dim Oitems As New List(Of DataRow)
        With ChildTables
            For Each Row As DataRow In If(Rows, .Rows)
                Dim oitem As DataRow = OutputTable.NewRow
                For v As Integer = 0 To .Columns.Count - 1
                    Dim colName As String = .TableName & "." & .Columns(v).ColumnName
                    oitem.Item(colName) = Row.Item(v)
                Next
                OutputTable.Rows.Add(oitem)
                If .ChildRelations.Count > 0 Then
                    ' Only the first relation and its first child column are followed. The key is
                    ' read from this table's output column of the same name.
                    Dim relCol As String = .ChildRelations(0).ChildColumns(0).ColumnName
                    Dim colName As String = .TableName & "." & relCol
                    Dim o As Object = oitem.Item(colName)
                    ' Doubling the single quotes turns key O'Neil on column CustName into
                    ' CustName='O''Neil'.
                    Dim filter As String = relCol & "='" & o.ToString.Replace("'", "''") & "'"
                    CopyRowsWithChildren(OutputTable, .ChildRelations(0).ChildTable, .ChildRelations(0).ChildTable.Select(filter))
                End If
            Next
        End With
        Return Oitems

    End Function


#End Region


#End Region

#End Region

End Class
End Namespace
