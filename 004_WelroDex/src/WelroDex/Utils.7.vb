' Fills combo boxes with tab-joined value and display strings, selects entries in them, and
' provides small string, number and SQL-text helpers plus a width-based line wrapper for the
' partial Utils class. LoadCombo builds each item by joining a row's columns with tabs. SetComb
' finds an unbound item by comparing a tab field of each item, read through StrField. For a
' DataTable-bound combo, SetComb builds a Select filter with EscapeSql and passes the matched
' row's text to FindComboItemIndex.
Namespace WelroDex
Partial Public Class Utils
    Sub LoadCombo(ByVal ParentForm As Form, ByVal CombBox As Object, ByVal Sql As String, ByVal DbCon As Object, ByVal ClearList As Boolean)
        'Loads a combo with data from a two column recordset
        'it is assumed that column zero has the value you want and column 1 is the displayed value
        Dim ColValue As String
        Dim CCount As Integer
        Try
            ' Only a SqlConnection is handled; any other connection object leaves the combo
            ' unchanged and shows no message.
            If TypeOf DbCon Is SqlClient.SqlConnection Then
                'Sql Server
                Dim CmdSql As New SqlClient.SqlCommand
                Dim SqlRdr As SqlClient.SqlDataReader
                CmdSql.Connection = DbCon
                CmdSql.CommandText = Sql
                SqlRdr = CmdSql.ExecuteReader
                Try
                    If ClearList Then CombBox.Items.Clear()
                    Do Until SqlRdr.Read = False
                        ' Each row becomes one item: column 0, then each later non-null column
                        ' appended after a tab, but only once the value is non-empty. Row
                        ' ("7","Red") gives "7" & vbTab & "Red"; row (NULL,"Red") adds an empty
                        ' item.
                        ColValue = ""
                        For CCount = 0 To SqlRdr.FieldCount - 1
                            If Not IsDBNull(SqlRdr(CCount)) Then
                                If CCount = 0 Then
                                    ColValue = SqlRdr(CCount)
                                ElseIf CCount = 1 And ColValue <> "" Then
                                    ColValue = ColValue + vbTab + SqlRdr(CCount)
                                ElseIf ColValue <> "" Then
                                    ColValue = ColValue + vbTab + SqlRdr(CCount)
                                End If
                            End If
                        Next
                        CombBox.Items.Add(ColValue)
                    Loop
                Finally
                    ' Runs even when Items.Add or a string conversion throws, so the reader is
                    ' closed before the outer Catch reports the error.
                    SqlRdr.Close()
                    SqlRdr = Nothing
                    CmdSql.Dispose()
                    CmdSql = Nothing
                End Try
            End If
        Catch excp As Exception
            ' Errors go to the user with the control name and SQL rather than being rethrown, so
            ' callers never see a failure.
            MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, excp.Message + vbCrLf + CombBox.name + " SQL: " + Sql, MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub
    Sub SetComb(ByVal CombBox As ComboBox, ByVal Item As String)
        Dim Dummy
        Dim CC As Integer
        Dim ItemCode As String
        ' Unbound combos are scanned in order, case-insensitively; the first match wins and no
        ' match clears the selection.
        If CombBox.DataSource Is Nothing Then
            'combobox is unbound
            Dim MaxItem As Integer = CombBox.Items.Count - 1
            For CC = 0 To MaxItem
                Dummy = CombBox.Items(CC)
                If UCase(StrField(Dummy, vbTab, 1)) = UCase(Item) Then
                    CombBox.SelectedIndex = CC
                    Exit Sub
                End If
            Next
            CombBox.SelectedIndex = -1
        Else
            ItemCode = ""
            If TypeOf CombBox.DataSource Is DataTable Then
                Dim DBTable As DataTable = CombBox.DataSource
                Dim Dr() As DataRow
                Dim Col As String = DBTable.Columns(0).ColumnName
                If Item <> "" Then
                    ' Quotes are doubled so Item "O'Neil" filters as 'O''Neil'. With columns (Id,
                    ' Name) and row (7, "Red"), Item "7" yields ItemCode "Red"; a single-column
                    ' table uses column 0 itself.
                    Dr = DBTable.Select(Col & " = '" & EscapeSql(Item) & "'")
                    If Dr.Length > 0 Then
                        ItemCode = Dr(0).Item(Math.Min(1, DBTable.Columns.Count - 1))
                        CC = FindComboItemIndex(CombBox, ItemCode)
                        CombBox.SelectedIndex = CC
                    Else
                        CombBox.SelectedIndex = -1
                    End If
                Else
                    CombBox.SelectedIndex = -1
                End If
            Else
                CombBox.SelectedIndex = -1
            End If
        End If
    End Sub
    Function strcount(ByVal Checkme As String, ByVal Delim As String) As Integer
        'retums the number of times the char in delim is in the string
        Dim Cnt As Integer = 0
        Dim Index As Integer = -1
        ' Each pass finds the next occurrence and drops text through its first character; InStr
        ' returns 0 when none is left, ending the loop. "a,b,c" with "," gives 2, and "aaa" with
        ' "aa" gives 2 because matches may overlap.
        Do
            Index = InStr(Checkme, Delim)
            If Index Then
                Cnt = Cnt + 1
            End If
            Checkme = Mid(Checkme, Index + 1)
        Loop While Index <> 0
        Return Cnt
    End Function
    Function DBValue(ByVal Item) As Object
        'converts a string so it can be used in a database
        If IsDBNull(Item) Then
            ' DBNull becomes an empty string; any other value passes through unchanged.
            Return ""
        Else
            Return Item
        End If
    End Function
    Function StripCtlChars(ByVal fromString As String) As String
        ' Only CR-LF pairs are removed; a lone CR or LF stays.
        Return Replace(fromString, vbCrLf, "")

    End Function
    Function Squote(ByVal Item As String) As String
        'wraps a field in single quotes
        Squote = "'" + Item + "'"
    End Function
    Function Dquote(ByVal Item As String) As String
        'wraps a field in double quotes
        Dquote = """" + Item + """"
    End Function
    Function EscapeSql(ByVal Item As String) As String
        Return Item.Replace("'", "''")
    End Function
    Function FSep() As String
        'separates the fields of a values list
        Return ", "
    End Function
    Function ToDbl(ByVal Item) As Double
        Dim ItemString As String
        ItemString = CStr(Item)
        If ItemString = "" Then
            ToDbl = 0D
        Else
            ' Commas, dollar signs and tabs are stripped, then Val reads the leading number:
            ' "$1,234.50" gives 1234.5 and "12abc" gives 12.
            ItemString = Replace(Item, ",", "")
            ItemString = Replace(ItemString, "$", "")
            ItemString = Replace(ItemString, vbTab, "")
            ToDbl = Val(ItemString)
        End If
    End Function
    Public Function LineWrap(ByVal LineItem As String, ByVal MaxWidth As Integer, ByVal FontItem As System.Drawing.Font) As Array
        Dim SingleLine As String
        ' Two slots from the start, so a one-line result keeps a second slot set to Nothing. Empty
        ' input returns two Nothing entries; after two or more breaks the array has exactly
        ' ItemCount+1 entries.
        Dim ReturnItem(1) As String
        Dim ItemCount As Integer
        Dim CharCount As Integer
        Dim CheckChar As String
        Dim TextItem As TextBox
        Dim TestWidth As Size
        Dim StrLen As Integer
        SingleLine = ""
        ' The "||", CR-LF and "~" markers become tabs and are measured as characters; they do not
        ' force line breaks.
        LineItem = Replace(LineItem, "||", vbTab)
        LineItem = Replace(LineItem, vbCrLf, vbTab)
        LineItem = Replace(LineItem, "~", vbTab)
        StrLen = Len(LineItem)
        TextItem = New TextBox
        TextItem.Font = FontItem
        TextItem.Width = MaxWidth * 1000            'force Textbox's size to be greater than maxwidth
        ItemCount = 0
        For CharCount = 1 To StrLen
            CheckChar = Mid(LineItem, CharCount, 1)
            TestWidth = Textwidth(TextItem, SingleLine & CheckChar)
            ' Greedy wrapping: when the next character would push the Textwidth result past
            ' MaxWidth, the line is stored and that character starts the next one. A first
            ' character wider than MaxWidth therefore stores an empty line.
            If TestWidth.Width > MaxWidth Then
                ReturnItem(ItemCount) = SingleLine
                SingleLine = ""
                ItemCount = ItemCount + 1
                ReDim Preserve ReturnItem(ItemCount)
            End If
            SingleLine = SingleLine & CheckChar
        Next
        If SingleLine <> "" Then ReturnItem(ItemCount) = SingleLine
        TextItem.Dispose()
        Return ReturnItem
    End Function
End Class
End Namespace
