' Helper routines for Windows Forms: a combo box key handler that completes typed text from the
' list items, saving and restoring a form's position, size and window state through an ini file,
' capitalising each word of a string, and rendering a C1FlexGrid or a DataTable as an HTML table
' string. SetFormInfo is called with "Dir" to write a form's geometry and with "Init" to read and
' apply it. The ini section is the form's type name plus its window state. The update-check
' functions return fixed values.
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Drawing.Printing
Imports C1.C1Pdf
Imports System.Data.SqlTypes
Imports C1.Win.C1FlexGrid



Namespace WelroDex
Partial Public Class Utils

#Region "DateFunctions"

#End Region
#Region "TextBoxFunctions"
    ' ******************************************************************************************************

    Public Sub MySearchCombo(sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim sl As System.Windows.Forms.ComboBox = Nothing
        Dim s As String = ""
        Dim lX As Int32 = -1
        ' Completion only runs for the editable DropDown style; DropDownList and Simple boxes keep
        ' their default key handling.
        If CType(sender, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList Then Exit Sub
        If CType(sender, ComboBox).DropDownStyle = ComboBoxStyle.Simple Then Exit Sub
        ' Backspace (code 8) is left unhandled so deletion works normally; every other key is
        ' consumed and the text is set by the code below.
        If Asc(e.KeyChar) <> 8 Then
            e.Handled = True
            sl = sender
            ' Taking text only up to SelectionStart drops any completion highlighted earlier, e.g.
            ' "Lo" typed with "ndon" selected plus key "n" gives "Lon".
            s = sl.Text.Substring(0, sl.SelectionStart) + e.KeyChar

            ' s is the text typed so far plus the key just pressed; the first item starting with it
            ' is selected and the rest of its text is highlighted.
            lX = sl.FindString(s)
            If lX > -1 Then
                sl.SelectedIndex = lX
                sl.SelectionStart = s.Length
                sl.SelectionLength = sl.Text.Length - s.Length
            Else
                ' With no matching item the key stays swallowed, so the text does not change.
                Beep()
                e.Handled = True
            End If
        End If
    End Sub
#End Region
    Sub DoLocation(ByVal DoWhat As String, ByVal Mode As Int32)
        Dim method() As String = New String() {"Cloud_Dev.Form1.DoSaveLocation", "Cloud_Dev.Form1.DoFormLoadLocation"}
        Dim MethodName As String = method(Mode - 1)
        Dim ini As New IniFileMod
    End Sub
    ' Set Form Location (Mod)
    Public Shared Sub eSetFormInfoFormClosing(Sender As System.Object, e As System.EventArgs)
        SetFormInfo(CType(Sender, Form), "Dir", "")
    End Sub
    Public Shared Sub SetFormInfo(ByVal FormItem As Form, ByVal Direction As String, Optional ByVal Inifilename As String = "")
        Dim sSection As String
        Dim ini As IniFileMod
        Dim FDim As tFormLocationinfo
        ' The full type name keeps each form class in its own section.
        sSection = FormItem.GetType.ToString
        ini = New IniFileMod
        FDim = Nothing
        ' An empty name leaves IniFileMod's default AppBasedIniFile in place.
        If Inifilename <> "" Then
            ini.AppBasedIniFile = Inifilename
        End If

        ' The first Select fills FDim, either from the form or from the ini file; the second
        ' writes it out or applies it.
        Select Case Direction
            Case "Dir"
                With FormItem
                    FDim.top = .Top
                    FDim.left = .Left
                    FDim.height = .Height
                    FDim.width = .Width
                    FDim.state = .WindowState
                    sSection &= FDim.state.ToString
                End With
            Case "Init"
                sSection &= Trim(CStr(CInt(FormItem.WindowState)))
                FDim.Info = ini.ReadIni(ini.AppBasedIniFile, ini.AppBasedName, sSection)
        End Select
        Select Case Direction
            Case "Dir"
                ini.WriteIni(ini.AppBasedIniFile, ini.AppBasedName, sSection, FDim.Info)
            Case "Init"
                ' An empty entry means nothing was stored, so the form keeps its current geometry.
                If FDim.Info <> "" Then
                    With FormItem
                        .Top = FDim.top
                        .Left = FDim.left
                        .Height = FDim.height
                        .Width = FDim.width
                        .WindowState = FDim.state
                    End With
                End If
        End Select
    End Sub

    Public Function NeedUpdate(ByVal Appname As String) As Boolean
        ' Always reports that no update is needed.
        Return False
    End Function
    Public Function CheckUpdates(ByVal AppName As String, ByVal LibPath As String) As String
        Return CheckUpdates(AppName, LibPath, False)
    End Function
    Public Function CheckUpdates(ByVal AppName As String, ByVal LibPath As String, ByVal SilentUpdate As Boolean) As String

        ' Always returns an empty string, whatever SilentUpdate is.
        Return ""

    End Function

#Region "FormalCase"
    ''' <summary>
    ''' Upper-cases the first character and lower-cases the rest; if the result has spaces, each
    ''' space-separated field is passed through again and the pieces are rejoined with single
    ''' spaces, e.g. "hELLO wORLD" becomes "Hello world" and then "Hello World".
    ''' </summary>
    Public Function FormalCase(ByVal Item As String) As String
        Dim LoopCount As Int32
        Dim Additions As String
        Dim newstring As String
        newstring = UCase(Left(Item, 1)) + LCase(Mid(Item, 2, Len(Item)))
        Dim Counter As Int32
        Dim inWordCount As Int32
        If newstring.Count(Function(X As Char) X = " ") > 0 Then
            Counter = 1
            Additions = vbNullString
            inWordCount = strcount(newstring, " ") + 1
            For LoopCount = 1 To inWordCount
                Additions = Additions & " " & FormalCase(StrField(newstring, " ", Counter))
                Counter += 1
            Next

            ' Trim removes the leading space added before the first field.
            Return Trim(Additions)
        Else
            Return newstring
        End If
    End Function
#End Region


#Region "C1GridtoHTML"
    ''' <summary>
    ''' Only visible rows and columns are written, starting at row 0, so the grid's fixed header
    ''' rows are included.
    ''' </summary>
    Public Function C1GridtoHTML(ByVal grd As C1.Win.C1FlexGrid.C1FlexGrid, Optional ByVal Colorise As Boolean = False) As String
        Dim row As Int32
        Dim Col As Int32
        Dim ss As String
        'Set Up Each Control
        row = 0
        Col = 0

        ss = "<table>"

        With grd
            For row = 0 To .Rows.Count - 1
                If .Rows(row).Visible Then
                    ss = ss & "<tr>"
                    For Col = 0 To .Cols.Count - 1
                        If .Cols(Col).Visible Then
                            ' Cells are written raw when the column has no Format or the cell
                            ' holds a string; otherwise they pass through DBValue and the column's
                            ' Format. Or evaluates both sides.
                            If IsNothing(.Cols(Col).Format) Or TypeOf grd(row, Col) Is String Then
                                ss = ss & "<td>" & .Rows(row)(Col) & "</td>"
                            Else
                                ss = ss & "<td>" & Format(DBValue(.Rows(row)(Col)), .Cols(Col).Format) & "</td>"
                            End If
                        End If
                    Next
                    ss = ss & "</tr>"
                End If
            Next
        End With
        ss = ss & "</table>"
        Return ss
    End Function
#End Region

    ''' <summary>
    ''' Writes a header row of column names and then one row per DataRow, looking up the ShowColumns
    ''' entries by name in DT.
    ''' </summary>
    Public Function DTToHTML(ByVal DT As DataTable, ByVal ShowColumns As List(Of String), ByVal ColWidths As List(Of String)) As String
        Dim row As Int32 = 0
        Dim Col As Int32 = 0
        Dim retstring As String = "<table>"
        Dim ColHeadder As String
        retstring += "<tr>"
        'ColWidths is a list that contains the width of each column
        If ShowColumns Is Nothing Then
            ShowColumns = New List(Of String) 'In case it was sent with just nothing
            ColWidths = New List(Of String)
            For col = 0 To DT.Columns.Count - 1
                ShowColumns.Add(DT.Columns(col).ColumnName.ToUpper)
                ColWidths.Add("")
            Next
        End If

        For col = 0 To ShowColumns.Count - 1
            ColHeadder = DT.Columns(ShowColumns(col)).ColumnName.ToUpper
            If ShowColumns.Contains(ColHeadder, StringComparer.OrdinalIgnoreCase) Then
                retstring = retstring & "<TD>" & DT.Columns(ShowColumns(col)).ColumnName & "</TD>"
            End If

        Next
        retstring &= "</tr>"
        For row = 0 To DT.Rows.Count - 1
            retstring &= "<tr>"
            For col = 0 To ShowColumns.Count - 1
                ColHeadder = DT.Columns(ShowColumns(col)).ColumnName.ToUpper
                Dim Disp As Object = DBValue(DT.Rows(row)(ColHeadder))


                ' ColWidths needs an entry for each ShowColumns entry; a non-empty value becomes a
                ' percentage, e.g. "25" gives <td width=25%>.
                If ColWidths(col) <> "" Then
                    retstring &= "<td width=" & ColWidths(col) & "%>"
                Else
                    retstring &= "<td>"
                End If


                retstring &= Disp.ToString & "</td>"
            Next
            retstring &= "</tr>"
        Next

        retstring &= "</table>"
        Return retstring

    End Function


End Class
End Namespace
