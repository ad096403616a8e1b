' Shared helpers for a Windows Forms program: turning enums and list views into DataTables,
' testing whether two date ranges overlap, cutting delimited text out of strings, and converting
' text to and from a small HTML form. TextStringToHTML and HTMLToText share the same private
' entity constants, so changing one constant changes both directions. Instance members hold a
' silent-update flag and an IniFileMod made in the constructor. The list, date and lookup helpers
' are Shared and need no instance. Native kernel32, shell32 and advapi32 entry points are declared
' here in their ANSI forms.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace WelroDex
Partial Public Class Utils

    ''' <summary>
    ''' Pattern is a two-digit day, abbreviated month name and four-digit year, separated by spaces.
    ''' </summary>
    Public Const MyDateFormat = "dd MMM yyyy"

    Public SilentUpdate As Boolean

    Public inifile As IniFileMod

    Public SysInfo As System.Windows.Forms.SystemInformation

    Public Sub New()
        ' Each Utils instance starts with the flag off and gets its own IniFileMod.
        SilentUpdate = False
        inifile = New IniFileMod
    End Sub

    Private Declare Sub RtlMoveMemory Lib "kernel32" ( _
    ByVal destination As Object, _
    ByVal source As Object, _
    ByVal length As Long)

    Private Declare Function SetVolumeLabelA Lib "kernel32" ( _
    ByVal lpRootPathName As String, _
    ByVal lpVolumeName As String) As Long

    Private Declare Function GetVolumeInformationA Lib "kernel32" ( _
    ByVal lpRootPathName As String, _
    ByVal lpVolumeNameBuffer As String, _
    ByVal nVolumeNameSize As Long, _
    ByVal lpVolumeSerialNumber As Long, _
    ByVal lpMaximumComponentLength As Long, _
    ByVal lpFileSystemFlags As Long, _
    ByVal lpFileSystemNameBuffer As String, _
    ByVal nFileSystemNameSize As Long) As Long

    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" ( _
    ByVal hwnd As Integer, _
    ByVal lpOperation As String, _
    ByVal lpFile As String, _
    ByVal lpParameters As String, _
    ByVal lpDirectory As String, _
    ByVal nShowCmd As Integer _
    ) As Integer

    Public Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" ( _
    ByVal lpBuffer As String, _
    ByRef nSize As Integer _
    ) As Integer

    Public Declare Sub Sleep Lib "kernel32" ( _
    ByVal dwMilliseconds As Integer _
    )

    Private Declare Function SHFileOperationA Lib "shell32.dll" ( _
    ByRef lpFileOp As ColumnSpec _
    ) As Integer

    Public Function EnumToDataTable(ByVal EnumObject As Type, ByVal KeyField As String, ByVal ValueField As String) As DataTable
        Dim objDataTable As DataTable = Nothing, objDataRow As DataRow = Nothing
        If KeyField.Trim = String.Empty Then KeyField = "Key"
        If ValueField.Trim = String.Empty Then ValueField = "Value"
        objDataTable = New DataTable
        objDataTable.Columns.Add(New DataColumn(KeyField))
        objDataTable.Columns.Add(New DataColumn(ValueField))
        ' Enum.GetValues yields the values in order of their underlying numbers, and the key
        ' column stores the enum value itself.
        For Each EnumItem As Object In [Enum].GetValues(EnumObject)
            objDataRow = objDataTable.NewRow
            objDataRow(KeyField) = EnumItem
            ' The shown text swaps underscores for spaces and applies proper case, so a member
            ' NOT_STARTED is shown as "Not Started".
            objDataRow(ValueField) = StrConv(EnumItem.ToString.Replace("_", " "), VbStrConv.ProperCase)
            objDataTable.Rows.Add(objDataRow)
        Next
        Return objDataTable
    End Function

    Public Shared Function DTFromListView(ByVal lvw As ListView) As DataTable
        Dim DbCol As Integer = Nothing, LVwCol As Integer = Nothing, Val() As Object
        Dim LvwItem As ListViewItem = Nothing, ColHeader As ColumnHeader = Nothing
        DTFromListView = New DataTable
        With DTFromListView
            ' The column count comes from the headers, so every item needs at least that many
            ' subitems or SubItems(DbCol) throws.
            LVwCol = lvw.Columns.Count
            For Each ColHeader In lvw.Columns
                ' Header text becomes the column name; two headers with the same text make
                ' DataTable throw a DuplicateNameException.
                .Columns.Add(ColHeader.Text)
            Next
            For Each LvwItem In lvw.Items
                ReDim Val(LVwCol - 1)
                For DbCol = 0 To LVwCol - 1
                    Val(DbCol) = LvwItem.SubItems(DbCol).Text
                Next
                .Rows.Add(Val)
            Next
        End With
    End Function

    Public Shared Function DatesIntersect(ByVal Range1FromDate As Date, ByVal Range1ToDate As Date, ByVal Range2FromDate As Date, ByVal Range2ToDate As Date) As Boolean
        ' The result starts as True, so each Exit Function below returns True and only the
        ' fall-through returns False.
        DatesIntersect = True
        ' Only the date parts are compared and both ends are inclusive, so days 1–10 and 10–20
        ' overlap on day 10 and this first branch returns True.
        If Range1FromDate.Date <= Range2FromDate.Date AndAlso Range1ToDate.Date >= Range2FromDate.Date Then
            Exit Function
        ElseIf Range1FromDate.Date >= Range2FromDate.Date AndAlso Range1FromDate.Date <= Range2ToDate.Date Then
            Exit Function
        ElseIf Range1ToDate.Date >= Range2FromDate.Date AndAlso Range1ToDate.Date <= Range2ToDate.Date Then
            Exit Function
        End If
        Return False
    End Function

    Public Function RemoveTxtBetween(ByVal ForString As String, ByVal StartDelim As String, ByVal EndDelim As String) As String

        Dim mStr As String = ForString, SP_Pos As Integer = -1, EP_Pos As Integer = -1

        ' Each pass removes the first start delimiter up to and including the next end delimiter,
        ' e.g. "a[b]c" with "[" and "]" gives "a c".
        Do While mStr.Contains(StartDelim)
            SP_Pos = InStr(mStr, StartDelim, CompareMethod.Binary)
            ' The search for the end starts at the start delimiter's position, so only an end that
            ' follows it counts; if none is found the loop stops and the rest is left as is.
            EP_Pos = InStr(SP_Pos, mStr, EndDelim, CompareMethod.Binary)
            If SP_Pos > 0 AndAlso EP_Pos > 0 Then
                ' The removed span, delimiters included, is replaced by a single space so the
                ' words on either side stay apart.
                mStr = Mid(mStr, 1, SP_Pos - 1) & " " & Mid(mStr, EP_Pos + Len(EndDelim))
            Else
                Exit Do
            End If
        Loop

        Return mStr

    End Function

    Public Function TextStringToHTML(ByVal Item As String) As String
        ' "&" is escaped first so the ampersands in the entities written by the later replacements
        ' are not escaped a second time.
        Return Item.Replace("&", HTML_ampersand).Replace("$", HTML_dollar).Replace(" <> ", HTML_spaceGreaterthanLessthanspace).Replace(vbNewLine, "<br/>").Replace(vbCrLf, "<br/>").Replace(vbLf, "<br/>")
    End Function

    Public Function StripHTML(ByVal FromItem As String) As String
        ' The lazy match removes each tag on its own, and (.|\n) lets a tag span line breaks.
        Return Regex.Replace(FromItem, "<(.|\n)*?>", String.Empty)
    End Function

    Public Function HTMLToText(ByVal HTMLStr As String) As String
        Dim sbHTML As StringBuilder, LoopCount As Integer, DoTag As Boolean, StrArr() As String, TagArr() As String, RepArr() As String, Pos As Integer
        '-----------------------------------------------------------------------------
        StrArr = {"<DIV>", "<BR>", "<BR />", "<p dir=""ltr"">", "<p>", "</P>", HTML_ampersand, "size=2",
            HTML_dollar, HTML_spaceGreaterthanLessthanspace, "\n", "</Font>", HTML_space, "<br/ >"}
        '-----------------------------------------------------------------------------
        DoTag = False
        '-----------------------------------------------------------------------------
        For LoopCount = 0 To StrArr.Length - 1
            ' Both sides are upper-cased, so the marker test ignores case; when no marker is found
            ' the input is returned unchanged.
            If HTMLStr.ToUpper.Contains(StrArr(LoopCount).ToUpper) Then DoTag = True : Exit For
        Next
        '-----------------------------------------------------------------------------
        If DoTag Then
            '-----------------------------------------------------------------------------
            'Remove new lines since they are not visible in HTML
            HTMLStr = HTMLStr.Replace(vbCrLf, " ")
            HTMLStr = HTMLStr.Replace(vbNewLine, " ")
            HTMLStr = HTMLStr.Replace(vbLf, " ")
            HTMLStr = HTMLStr.Replace(vbCr, " ")
            '-----------------------------------------------------------------------------
            HTMLStr = Regex.Replace(HTMLStr, "&nbsp;", " ")
            '-----------------------------------------------------------------------------
            HTMLStr = Regex.Replace(HTMLStr, "<style.*?</style>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' Style and script blocks are removed with their contents, across lines, before the
            ' tag stripping, which would otherwise leave their inner text behind.
            HTMLStr = Regex.Replace(HTMLStr, "<script.*?</script>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            '-----------------------------------------------------------------------------
            'Replace special tags:
            sbHTML = New StringBuilder(HTMLStr)
            '-----------------------------------------------------------------------------
            TagArr = {"</P>", HTML_ampersand, "size=2", HTML_dollar, HTML_spaceGreaterthanLessthanspace,
                "\n", "</Font>", HTML_space, "<br/ >"}
            ' RepArr is read in parallel with TagArr by position, so both arrays must keep the
            ' same length and order; here "</P>" becomes a space and "size=2" becomes a new line.
            RepArr = {" ", "&", vbNewLine, "$", " <> ",
                vbNewLine, vbNewLine, vbNewLine, vbNewLine}
            '-----------------------------------------------------------------------------
            For Pos = 0 To TagArr.Length - 1
                ' StringBuilder.Replace is case-sensitive, unlike the detection test, so a
                ' lower-case "</p>" is not turned into a space here and is only removed by the
                ' final regex.
                sbHTML.Replace(TagArr(Pos), RepArr(Pos))
            Next
            '-----------------------------------------------------------------------------
            sbHTML.Replace("<br/>", vbNewLine)
            ' Only upper-case "<BR>" becomes a line break; other casings are dropped by the final
            ' regex with no break.
            sbHTML.Replace("<BR>", vbNewLine)
            sbHTML.Replace("<p dir=""ltr"">", vbNewLine)
            '-----------------------------------------------------------------------------
            'Remove remaining tags:
            HTMLToText = Regex.Replace(sbHTML.ToString, "<(.|\n)*?>", "")
        Else
            HTMLToText = HTMLStr
        End If

    End Function

    Friend Shared Function GetStringById(ByVal id As Integer) As Object
        ' The result is whatever StringTable.GetMessageText returns for the id, typed as Object.
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ' HTML entities TextStringToHTML writes and HTMLToText reads back.
    Private Const HTML_ampersand As String = "&amp;"
    Private Const HTML_dollar As String = "&#36;"
    Private Const HTML_spaceGreaterthanLessthanspace As String = " &lt;&gt; "
    ' The line break TextStringToHTML writes for a new line.
    Private Const HTML_space As String = "<br/>"

    ''' <summary>The query run on the caller's own connection.</summary>
    Public Function GetDataSet(ByVal ParentForm As Form, ByVal Sql As String, ByVal con As System.Data.SqlClient.SqlConnection) As DataSet
        ' Delegates to the four-argument overload, passing False as the last argument.
        Return GetDataSet(ParentForm, Sql, con, False)
    End Function

    ''' <summary>
    ''' The list index of a bound combo's entry: by its shown text, else by the row's second
    ''' column (the code column SetComb looks up); -1 when there is none.
    ''' </summary>
    Private Shared Function FindComboItemIndex(ByVal combo As ComboBox, ByVal itemCode As String) As Integer
        ' FindStringExact matches the whole display text and ignores case, so a match on shown
        ' text wins over a code match.
        Dim index As Integer = combo.FindStringExact(itemCode)
        If index <> -1 Then Return index
        For i As Integer = 0 To combo.Items.Count - 1
            ' Items that are not DataRowView, or rows with a single column, are skipped in the
            ' code search.
            Dim row As DataRowView = TryCast(combo.Items(i), DataRowView)
            If row IsNot Nothing AndAlso row.Row.Table.Columns.Count > 1 AndAlso row(1).ToString() = itemCode Then Return i
        Next
        Return -1
    End Function

    Private Shared Sub MsgBoxC1(ByVal owner As Form, ByVal message As String, ByVal title As String)
        ' Shows an OK-only message with the given owner and title through MessageBoxCompat.
        MessageDialogs.MessageBoxCompat.ShowMessage(owner, message, MsgBoxStyle.OkOnly, title)
    End Sub
End Class
End Namespace
