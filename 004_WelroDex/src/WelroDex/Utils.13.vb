' Holds shared WinForms helpers: reading and writing text files, searching and filling a ListView,
' handling column-header clicks, and estimating a finish time. The string-based loader fetches a
' table and hands it to the DataTable overload. That overload builds the columns and rows and
' hooks the column-click handler. The handler then sorts the list through a comparer keyed on the
' clicked column. File and load failures are reported through a message box against the given
' form, except where noted.
#Region "Imports"
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports System.Math
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports C1.C1Pdf
Imports System.Security.Cryptography.X509Certificates
Imports System.IO.Compression
Imports C1.Win.C1Chart
Imports System.Net.Mail
Imports System.Web
Imports System.Security.Principal
Imports System.ServiceModel
Imports System.Web.Script.Serialization
Imports MessageDialogs

#End Region

Namespace WelroDex
Partial Public Class Utils

#Region "File & File Management"

    ''' <summary>
    ''' When AppendToFile is False the file is overwritten. On any failure the error text is shown
    ''' and False is returned rather than thrown.
    ''' </summary>
    Public Function SaveTofile(ByVal ParentForm As Form, ByVal Filename As String, ByVal Data As String, Optional ByVal AppendToFile As Boolean = False) As Boolean
        Try
            Dim wRdr As New StreamWriter(Filename, AppendToFile)
            wRdr.Write(Data)
            wRdr.Close()
            wRdr.Dispose()
            Return True
        Catch ex As Exception
            MessageBoxCompat.ShowMessage(ParentForm, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Data is assigned only if ReadToEnd completes, so on failure the caller's value stays as it
    ''' was. Silent suppresses the message box but still returns False.
    ''' </summary>
    Public Function Readfile(ByVal ParentForm As Form, ByVal Filename As String, ByRef Data As String, Optional ByVal Silent As Boolean = False) As Boolean
        Try
            Dim aRdr As New StreamReader(Filename)
            Data = aRdr.ReadToEnd()
            aRdr.Close()

            Return True
        Catch ex As Exception
            If Not Silent Then MessageBoxCompat.ShowMessage(ParentForm, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try

    End Function

#End Region

#Region "ListView"

    ''' <summary>
    ''' Does a case-insensitive substring match against sub-item col of each row and returns the
    ''' index of the first hit, or -1 if none. For example, searching "ab" matches "xABy". A col
    ''' beyond a row's sub-items throws.
    ''' </summary>
    Public Function FindItem(ByVal LvControl As ListView, ByVal item As String, ByVal col As Integer) As Integer
        Dim FoundIndex As Integer = -1
        LvControl.FindItemWithText(item)
        For Each lvItem As ListViewItem In LvControl.Items
            If lvItem.SubItems(col).Text.ToUpper().Contains(item.ToUpper()) Then
                FoundIndex = lvItem.Index
                Exit For
            End If
        Next
        Return FoundIndex
    End Function

    ''' <summary>
    ''' Every error here is swallowed, including a failed query or a result with no tables, so the
    ''' list is simply left as it was.
    ''' </summary>
    Public Sub LoadListView(ByVal ParentForm As Form, ByVal LVControl As ListView, ByVal Sql As String, ByVal dbCon As SqlConnection, Optional ByVal ViewType As View = View.Details)
        Try
            LVControl.LabelWrap = True
            Dim dTable As DataTable = GetDataSet(ParentForm, Sql, dbCon).Tables(0)
            LoadListView(ParentForm, LVControl, dTable, ViewType)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears and rebuilds the list from the table. Each DataColumn becomes a header, and each
    ''' DataRow becomes an item whose cells are formatted by SqlPresentation.
    ''' </summary>
    Public Sub LoadListView(ByVal ParentForm As Form, ByVal lvControl As ListView, ByVal Dt As DataTable, Optional ByVal ViewType As View = View.Details)
        Dim FirstCol As Boolean
        Try
            With lvControl
                .Items.Clear()
                .Columns.Clear()
                .Scrollable = True
                .FullRowSelect = True
                .View = ViewType
            End With

            For Each dCol As DataColumn In Dt.Columns
                Dim colHeader As ColumnHeader = lvControl.Columns.Add(dCol.ColumnName)
                colHeader.Name = dCol.ColumnName
                colHeader.Text = FormalCase(dCol.ColumnName)
                colHeader.TextAlign = SqlPresentation(dCol.DataType, Nothing).ColAlignment
                ' A width of -2 tells the ListView to size the column to fit its header text.
                colHeader.Width = -2
            Next

            For Each dRow As DataRow In Dt.Rows
                Dim lvItem As New ListViewItem
                FirstCol = True
                For Each col As DataColumn In Dt.Columns
                    Dim CellValue As Object = dRow(col.ColumnName)
                    ' Stays empty if SqlPresentation throws, so one unformattable cell does not
                    ' abort the load.
                    Dim DisplayValue As Object = ""
                    Try
                        DisplayValue = SqlPresentation(col.DataType, CellValue).ReturnValue
                    Catch ex As Exception
                    End Try
                    With lvItem
                        ' The first column's value becomes the item's own Text and the rest become
                        ' sub-items. This keeps each sub-item index equal to its column index,
                        ' which FindItem and the comparer rely on.
                        If FirstCol Then
                            .Text = DisplayValue.ToString()
                        Else
                            .SubItems.Add(DisplayValue.ToString())
                        End If
                        FirstCol = False
                    End With
                Next
                lvControl.Items.Add(lvItem)
            Next

            lvControl.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            ' Removing before adding keeps a single subscription when the same control is loaded
            ' more than once.
            RemoveHandler lvControl.ColumnClick, AddressOf lvcolumnClicka
            AddHandler lvControl.ColumnClick, AddressOf lvcolumnClicka
        Catch ex As Exception
            MessageBoxCompat.ShowMessage(ParentForm, ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Works entirely by late binding on sender, with member names looked up by id from the string
    ''' table. It picks the new order: ascending for the first click or for a different column. For
    ''' the same column, a test on the last column's stored value chooses descending or ascending.
    ''' </summary>
    Public Sub lvcolumnClicka(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
        Dim NewOrder As SortOrder
        Dim ClickedColumn As ColumnHeader = CType(CallByName(sender, CStr(GetStringById(34184)), CallType.Get, e.Column), ColumnHeader)
        Dim LastColumn As Object = CallByName(sender, CStr(GetStringById(29394)), CallType.Get)

        If LastColumn Is Nothing Then
            NewOrder = SortOrder.Ascending
        Else
            If ClickedColumn.Equals(LastColumn) Then
                If CBool(CallByName(CallByName(LastColumn, CStr(Global.StringTable.StringTable.GetMessageText(32438)), CallType.Get), CStr(Global.StringTable.StringTable.GetMessageText(34202)), CallType.Get, Global.StringTable.StringTable.GetMessageText(34226))) Then
                    NewOrder = SortOrder.Descending
                Else
                    NewOrder = SortOrder.Ascending
                End If
            Else
                NewOrder = SortOrder.Ascending
            End If
            ' Rewrites the previously sorted column's value from a member called with argument 2,
            ' before the new column is marked.
            CallByName(LastColumn, CStr(Global.StringTable.StringTable.GetMessageText(32438)), CallType.Let, CallByName(CallByName(LastColumn, CStr(GetStringById(32438)), CallType.Get), CStr(GetStringById(32450)), CallType.Get, 2))
        End If

        LastColumn = ClickedColumn
        If NewOrder = SortOrder.Ascending Then
            ' Prepends one of two string-table prefixes, chosen by the new order, to the clicked
            ' column's value.
            CallByName(LastColumn, CStr(Global.StringTable.StringTable.GetMessageText(32438)), CallType.Let, GetStringById(34226) & CallByName(LastColumn, CStr(GetStringById(32438)), CallType.Get))
        Else
            CallByName(LastColumn, CStr(GetStringById(32438)), CallType.Let, GetStringById(34234) & CallByName(LastColumn, CStr(GetStringById(32438)), CallType.Get))
        End If

        CallByName(sender, CStr(GetStringById(29394)), CallType.Set, LastColumn)
        CallByName(sender, CStr(GetStringById(34242)), CallType.Get)
        ' A new ListViewComparer for the clicked column index and chosen order is assigned through
        ' a looked-up member. Then column resizing and a final method are invoked.
        CallByName(sender, CStr(GetStringById(34242)), CallType.Set, New ListViewComparer(e.Column, NewOrder))
        CallByName(sender, CStr(GetStringById(34282)), CallType.Method, ColumnHeaderAutoResizeStyle.HeaderSize)
        CallByName(sender, CStr(GetStringById(34320)), CallType.Method)
    End Sub

#End Region

#Region "Project Specific Stuff"

    Public Function ETA(ByVal StartTime As DateTime, ByVal Done As Long, ByVal Todo As Long) As DateTime
        Dim pct As Double
        Dim elapsed As Long
        Dim remaining As Long

        ' DateDiff counts minute boundaries crossed, so a run under a minute usually gives 0 and
        ' falls through to the fixed estimate.
        elapsed = DateDiff(DateInterval.Minute, StartTime, Now)
        If elapsed > 0 AndAlso Done > 0 Then
            pct = elapsed / Done
            remaining = CLng((Todo - Done) * pct)
            Return DateAdd(DateInterval.Minute, remaining, Now())
        End If

        ' With no measurable elapsed time, or nothing done yet, there is no rate to extrapolate,
        ' so a flat 100 minutes from now is returned.
        Return DateAdd(DateInterval.Minute, 100, Now())
    End Function

#End Region

End Class

End Namespace
