' Utility routines shared by the WelroDex forms and data code: path trimming and directory checks,
' conversion of field values between text and database columns, field validation, single-value
' queries, and filling a printer list. SetFields and the first CheckField overload compare against
' the same looked-up string from GetStringById(31428): SetFields stores DBNull when the field text
' matches it in upper case, and CheckField then declines to copy a default that matches it.
' GetValue works with either a SqlClient or an OleDb connection.
Option Explicit On
Imports System.IO
Imports System.Data.SqlClient

Namespace WelroDex
Partial Public Class Utils

    Public Shared Function StripFilename(ByVal Item As String) As String
        Dim RtnStr As String
        Dim strItem As Integer

        ' InStrRev returns 0 when no backslash exists, so Mid(Item, 1, 0) yields an empty string;
        ' for "C:\data\file.txt" the last backslash is at 8, giving "C:\data\".
        strItem = 1
        strItem = InStrRev(Item, "\", -1, CompareMethod.Binary)
        RtnStr = Mid(Item, 1, strItem)

        Return RtnStr
    End Function


#Region "GetFileCount"
    Public Function GetFileCount(ByVal strPath As String) As Integer
        Dim intFileCount As Integer

        Try
            ' Counts only the files directly in strPath, not subfolders; any failure is rethrown
            ' with the original exception kept as InnerException.
            intFileCount = Directory.GetFiles(strPath).Length
            Return intFileCount
        Catch exp As Exception
            Throw New Exception("Error Retrieving File Count" & vbCrLf & exp.Message, exp)
        End Try

    End Function
#End Region

    Public Shared Function EnsureDir(ByVal DirName As String, ByVal CreateIt As Boolean) As Boolean
        Dim fi As String

        If DirName Is Nothing Then
            EnsureDir = False
            Exit Function
        End If

        ' Only the part up to the last backslash is checked, so "C:\out\report.txt" tests
        ' "C:\out\" and a path without a trailing backslash tests its parent folder.
        fi = StripFilename(DirName)
        If FileIO.FileSystem.DirectoryExists(fi) Then
            EnsureDir = True
            Exit Function
        End If

        ' When CreateIt is set, missing folders along the path are created and True is returned;
        ' otherwise a missing folder gives False.
        If CreateIt Then
            Directory.CreateDirectory(fi)
            EnsureDir = True
            Exit Function
        End If

        EnsureDir = False
    End Function

    Public Function GetNetworkComputers() As List(Of String)
        Return Nothing
    End Function

    ''' <summary>
    ''' WhichWay "OUT" (exact, case-sensitive) formats the column value rscol into the FieldValue
    ''' text; any other value writes FieldValue back into rscol.
    ''' </summary>
    Public Sub SetFields(ByRef FieldValue As String, ByRef SqlDataType As System.Type, ByRef rscol As Object, ByVal FormatString As String, ByVal FieldLen As Integer, ByVal WhichWay As String)

        FormatString = Trim(FormatString)

        If WhichWay = "OUT" Then
            ' A DBNull column becomes an empty string before any formatting.
            If IsDBNull(rscol) Then
                FieldValue = ""
                Exit Sub
            End If

            ' Dates default to the ISO "yyyy-MM-dd" pattern, while the integer types and the
            ' floating or decimal types each take a default pattern from GetStringById when no
            ' FormatString is given.
            If SqlDataType Is GetType(Date) Then
                If FormatString <> "" Then
                    FieldValue = Format(rscol, FormatString)
                Else
                    FieldValue = Format(rscol, "yyyy-MM-dd")
                End If
            ElseIf SqlDataType Is GetType(Byte) Then
                If FormatString = "" Then
                    FieldValue = Format(rscol, CStr(GetStringById(31406)))
                Else
                    FieldValue = Format(rscol, FormatString)
                End If
            ElseIf SqlDataType Is GetType(Short) Then
                If FormatString = "" Then
                    FieldValue = Format(rscol, CStr(GetStringById(31406)))
                Else
                    FieldValue = Format(rscol, FormatString)
                End If
            ElseIf SqlDataType Is GetType(Integer) Then
                If FormatString = "" Then
                    FieldValue = Format(rscol, CStr(GetStringById(31406)))
                Else
                    FieldValue = Format(rscol, FormatString)
                End If
            ElseIf SqlDataType Is GetType(Long) Then
                If FormatString <> "" Then
                    FieldValue = Format(rscol, FormatString)
                Else
                    FieldValue = Format(rscol, CStr(GetStringById(31406)))
                End If
            ElseIf SqlDataType Is GetType(Single) Then
                If FormatString = "" Then
                    FieldValue = Format(rscol, CStr(GetStringById(31420)))
                Else
                    FieldValue = Format(rscol, FormatString)
                End If
            ElseIf SqlDataType Is GetType(Double) Then
                If FormatString = "" Then
                    FieldValue = Format(rscol, CStr(GetStringById(31420)))
                Else
                    FieldValue = Format(rscol, FormatString)
                End If
            ElseIf SqlDataType Is GetType(Decimal) Then
                If FormatString = "" Then
                    FieldValue = Format(rscol, CStr(GetStringById(31420)))
                Else
                    FieldValue = Format(rscol, FormatString)
                End If
            Else
                If FormatString = "" Then
                    FieldValue = Format(rscol, "")
                Else
                    FieldValue = Format(rscol, FormatString)
                End If
            End If

            ' The formatted text is trimmed so padding from the pattern does not reach the caller.
            FieldValue = Trim(FieldValue)
            Exit Sub
        End If

        ' The upper-cased field text is compared with the looked-up string from
        ' GetStringById(31428), so the comparison works only if that string is itself upper case;
        ' on a match the column is set to DBNull.
        If UCase(FieldValue) = CStr(GetStringById(31428)) Then
            rscol = DBNull.Value
            Exit Sub
        End If

        ' Blank or whitespace-only input is stored as DBNull rather than an empty string.
        If FieldValue.ToString.Trim() = "" Then
            rscol = DBNull.Value
            Exit Sub
        End If

        If TypeOf FieldValue Is String Then
            rscol = Trim(FieldValue)
        Else
            rscol = FieldValue
        End If
    End Sub

    ''' <summary>
    ''' Fills an empty ProposedValue from DefaultValue and fails only when both are empty and
    ''' Mandatory is exactly "Y", setting ErrTxt.
    ''' </summary>
    Public Function CheckField(ByVal DefaultValue As String, ByVal Mandatory As String, ByRef ProposedValue As String, ByRef ErrTxt As String) As Boolean
        CheckField = True

        If ProposedValue = "" Then
            If DefaultValue = "" Then
                If Mandatory = "Y" Then
                    CheckField = False
                    ErrTxt = "Error, Mandatory Field Not Entered"
                End If
            Else
                ' A default that matches GetStringById(31428) is left out, so ProposedValue stays
                ' empty and SetFields later writes DBNull.
                If UCase(DefaultValue) = CStr(GetStringById(31428)) Then
                    Return CheckField
                End If
                ProposedValue = DefaultValue
            End If
        End If

        Return CheckField
    End Function

    ''' <summary>
    ''' Validates by the field's edit name: the name from GetStringById(31502) checks length against
    ''' MaxLen, "_txtDateEnd" must parse as a date, and "AGE" must be numeric; other names always
    ''' pass.
    ''' </summary>
    Public Function CheckField(ByVal FieldEdit As String, ByVal MaxLen As Double, ByVal FieldValue As String, ByRef ErrTxt As String) As Boolean
        Dim FieldName As String

        ' Empty values pass without checks, so a mandatory test has to come from the first
        ' overload.
        If FieldValue = "" Then
            Return True
        End If

        CheckField = True
        FieldName = FieldEdit
        Select Case FieldName
            Case CStr(GetStringById(31502))
                If Len(FieldValue) > MaxLen Then
                    CheckField = False
                    ErrTxt = "Error, Entry is Too Long"
                End If
            Case "_txtDateEnd"
                If Not IsDate(FieldValue) Then
                    CheckField = False
                    ErrTxt = "Error, Validation Failed"
                End If
            Case "AGE"
                If Not IsNumeric(FieldValue) Then
                    CheckField = False
                    ErrTxt = "Error, Data Type is Numeric"
                End If
            Case Else
                CheckField = True
        End Select
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as a string: "" for DBNull, Nothing when no rows
    ''' come back, and "" for a Nothing or unsupported connection; an empty sql throws.
    ''' </summary>
    Public Function GetValue(ByVal sql As String, ByVal DBCon As Object) As Object

        Dim SqlRst As SqlClient.SqlDataReader
        Dim OleRst As OleDb.OleDbDataReader


        If sql = "" Then
            Throw New Exception("Error, No Sql String Passed to GetValue()")
        End If

        If DBCon Is Nothing Then
            Return ""
        End If

        If TypeOf DBCon Is SqlConnection Then
            Dim sqlcmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
            sqlcmd.CommandText = sql
            ' A timeout of 0 makes ADO.NET wait without limit for the query.
            sqlcmd.CommandTimeout = 0
            sqlcmd.Connection = CType(DBCon, SqlConnection)
            ' ExecuteReader needs the connection already open; this method neither opens nor
            ' closes it.
            SqlRst = sqlcmd.ExecuteReader
            Try
                If SqlRst.HasRows Then
                    SqlRst.Read()
                    If IsDBNull(SqlRst(0)) Then
                        GetValue = ""
                    Else
                        GetValue = CStr(SqlRst(0))
                    End If
                Else
                    GetValue = Nothing
                End If
            Finally
                ' The reader is closed in Finally, so the connection can take further commands
                ' even when reading or the conversion fails.
                SqlRst.Close()
            End Try
        ElseIf TypeOf DBCon Is OleDb.OleDbConnection Then
            Dim olecmd As OleDb.OleDbCommand = New OleDb.OleDbCommand
            olecmd.CommandText = sql
            olecmd.CommandTimeout = 0
            olecmd.Connection = CType(DBCon, OleDb.OleDbConnection)
            OleRst = olecmd.ExecuteReader
            Try
                If OleRst.HasRows Then
                    OleRst.Read()
                    If Not IsDBNull(OleRst(0)) Then
                        GetValue = CStr(OleRst(0))
                    Else
                        GetValue = ""
                    End If
                Else
                    GetValue = Nothing
                End If
            Finally
                OleRst.Close()
            End Try
        Else
            GetValue = ""
        End If

    End Function

    Sub LoadPrinters(ByVal CmbPlist As System.Windows.Forms.ComboBox)
        Dim PrintHandler As System.Drawing.Printing.PrinterSettings
        ' A new PrinterSettings points at the system default printer, whose name is passed to
        ' SetComb after the list of installed printers has been added.
        PrintHandler = New System.Drawing.Printing.PrinterSettings()
        Dim SelectedPrinter As String

        For Each SelectedPrinter In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            CmbPlist.Items.Add(SelectedPrinter)
        Next

        SetComb(CmbPlist, PrintHandler.PrinterName)
        PrintHandler = Nothing
    End Sub

End Class
End Namespace
