' Loads five database tables into in-memory lists of small string-only record classes. Each public
' loader follows the same steps: get a SQL Server connection from Utils.MakeSqlClientCon, open it
' if needed, run one fixed query through Utils.GetDataSet, and copy each row's leading columns, by
' position, into a new record. Results go back through ByRef parameters, and the Boolean return
' says whether the load got through. The module holds no fields, so the loaders share no state and
' can be called in any order. A private routine turns a DataTable into comma-separated text and
' saves it to a file the user picks.
Imports System.Data.SqlClient
Imports WelroDex

Namespace RosterData
Module RosterLoader


    ''' <summary>
    ''' Joins each break to its job assignment so the employee ID comes back with it. Returns False
    ''' with errstring set if the connection fails or no table comes back. retbreak is replaced only
    ''' after the query succeeds, so on those early exits the caller's list is left as it was.
    ''' </summary>
    Public Function LoadRosterEntries(ByVal frm As Form, ByVal connString As String, ByVal company As String, ByVal user As String, ByVal pass As String, ByRef retbreak As List(Of RosterEntry), ByRef errstring As String) As Boolean

        'get all the break info.

        Dim con As New SqlConnection
        ' The same Utils instance builds the connection and runs the query.
        Dim util As New Utils

        ' MakeSqlClientCon may write its own message into errstring. The failure branch below
        ' appends that message after connString, so that detail is kept.
        con = util.MakeSqlClientCon(connString, user, pass, company, StringTable.StringTable.GetMessageText(189908), "", errstring)

        If con Is Nothing Then
            errstring = String.Concat(StringTable.StringTable.GetMessageText(279806), connString, StringTable.StringTable.GetMessageText(72780), errstring)
            Return False
        End If

        ' The connection may already be open when it comes back. Opening it again would throw, so
        ' Open is called only when it is not open. An Open failure returns the full exception
        ' text.
        If con.State <> ConnectionState.Open Then
            Try
                con.Open()
            Catch ex As Exception
                errstring = String.Concat(StringTable.StringTable.GetMessageText(279544), connString, StringTable.StringTable.GetMessageText(72780), ex.ToString)
                Return False
            End Try
        End If

        Dim query As String

        ' Copying into RosterEntry is by position, so this column order fixes the mapping:
        ' BreakName goes to Column0, BreakID to Column1, and so on, ending with CompanyID in
        ' Column6.
        query = "select BreakName,BreakID, StartDateTime, EndDateTime, Reason, EmployeeID, Breaks.CompanyID FROM Breaks " & " Join JobAssignments on Breaks.JobAssignmentID = JobAssignments.ID"
        Dim breaks As DataTable

        ' The Finally block closes and disposes the connection on every way out of this block,
        ' including the Return False for a missing table.
        Try
        breaks = util.GetDataSet(frm, query, con, False).Tables(0)

        If breaks Is Nothing Then
            errstring = String.Concat("No Breaks found for ", connString)
            Return False
        End If

        retbreak = New List(Of RosterEntry)

        ' cntdisf is the last row index. An empty table gives -1, so the loop does not run, and an
        ' empty list is returned with True.
        Dim cntdisf As Integer = breaks.Rows.Count - 1

        For i = 0 To cntdisf

            Dim bbreak As New RosterEntry
            ' Item(...).ToString turns DBNull into an empty string. The date columns become text
            ' in the current culture's format.
            bbreak.Column0 = breaks.Rows(i).Item(0).ToString
            bbreak.Column1 = breaks.Rows(i).Item(1).ToString
            bbreak.Column2 = breaks.Rows(i).Item(2).ToString
            bbreak.Column3 = breaks.Rows(i).Item(3).ToString
            bbreak.Column4 = breaks.Rows(i).Item(4).ToString
            bbreak.Column5 = breaks.Rows(i).Item(5).ToString
            bbreak.Column6 = breaks.Rows(i).Item(6).ToString
            ' The query selects exactly seven columns, so Columns.Count is 7 and Column7 to
            ' Column9 stay Nothing. These guards let a wider SELECT fill them without an index
            ' error.
            If breaks.Columns.Count > 7 Then bbreak.Column7 = breaks.Rows(i).Item(7).ToString

            If breaks.Columns.Count > 8 Then bbreak.Column8 = breaks.Rows(i).Item(8).ToString
            If breaks.Columns.Count > 9 Then bbreak.Column9 = breaks.Rows(i).Item(9).ToString

            retbreak.Add(bbreak)

        Next

        Finally
        If con.State = ConnectionState.Open Then
            con.Close()
        End If
        con.Dispose()
        End Try

        ' Assigning to the function name sets the return value, which is True once every row has
        ' been copied.
        LoadRosterEntries = True

    End Function

    ''' <summary>
    ''' Reads every column of BreakTypes and keeps the first four, by position, as Code, Title,
    ''' Description and Category. Any further columns are ignored. The table must have at least four
    ''' columns, or Item(3) throws.
    ''' </summary>
    Public Function LoadLookupRecords(ByVal frm As Form, ByVal connString As String, ByVal company As String, ByVal user As String, ByVal pass As String, ByRef retbreaktype As List(Of LookupRecord), ByRef errstring As String) As Boolean

        Dim con As New SqlConnection

        Dim util As New Utils

        con = util.MakeSqlClientCon(connString, user, pass, company, StringTable.StringTable.GetMessageText(189908), "", errstring)

        If con Is Nothing Then
            errstring = String.Concat(StringTable.StringTable.GetMessageText(279806), connString, StringTable.StringTable.GetMessageText(72780), errstring)
            Return False
        End If

        If con.State <> ConnectionState.Open Then
            Try
                con.Open()
            Catch ex As Exception
                errstring = String.Concat(StringTable.StringTable.GetMessageText(279544), connString, StringTable.StringTable.GetMessageText(72780), ex.ToString)
                Return False
            End Try
        End If

        Dim query As String

        ' Because of "select *", the mapping below follows the column order defined on the table.
        query = "select * FROM BreakTypes"
        Dim breaktypes As DataTable

        breaktypes = util.GetDataSet(frm, query, con, False).Tables(0)

        ' "Is Nothing = True" tests the same thing as "Is Nothing".
        If breaktypes Is Nothing = True Then
            errstring = String.Concat("No break types found for ", connString)
            Return False
        End If

        retbreaktype = New List(Of LookupRecord)
        Dim cntdisf As Integer = breaktypes.Rows.Count - 1

        For i = 0 To cntdisf

            Dim bbreak As New LookupRecord
            bbreak.Code = breaktypes.Rows(i).Item(0).ToString
            bbreak.Title = breaktypes.Rows(i).Item(1).ToString
            bbreak.Description = breaktypes.Rows(i).Item(2).ToString
            bbreak.Category = breaktypes.Rows(i).Item(3).ToString

            retbreaktype.Add(bbreak)

        Next

        If con.State = ConnectionState.Open Then
            con.Close()
        End If

        LoadLookupRecords = True

    End Function

    ''' <summary>
    ''' Reads BreakTypeCallInState and maps its first four columns, by position, to Name, Email,
    ''' Role and Team. Connection handling and error reporting are the same as in the other loaders.
    ''' </summary>
    Public Function LoadContactRecords(ByVal frm As Form, ByVal connString As String, ByVal company As String, ByVal user As String, ByVal pass As String, ByRef retbreaktypestate As List(Of ContactRecord), ByRef errstring As String) As Boolean

        Dim con As New SqlConnection
        Dim util As New Utils

        con = util.MakeSqlClientCon(connString, user, pass, company, StringTable.StringTable.GetMessageText(189908), "", errstring)

        If con Is Nothing Then
            errstring = String.Concat(StringTable.StringTable.GetMessageText(279806), connString, StringTable.StringTable.GetMessageText(72780), errstring)
            Return False
        End If

        If con.State <> ConnectionState.Open Then
            Try
                con.Open()
            Catch ex As Exception
                errstring = String.Concat(StringTable.StringTable.GetMessageText(279544), connString, StringTable.StringTable.GetMessageText(72780), ex.ToString)
                Return False
            End Try
        End If

        Dim query As String

        query = "select * FROM BreakTypeCallInState"
        Dim breakstates As DataTable

        breakstates = util.GetDataSet(frm, query, con, False).Tables(0)

        If breakstates Is Nothing Then
            errstring = String.Concat("No break type states found for ", connString)
            Return False
        End If

        retbreaktypestate = New List(Of ContactRecord)

        Dim cntdisf As Integer = breakstates.Rows.Count - 1

        For i = 0 To cntdisf

            Dim bbreakstate As New ContactRecord
            bbreakstate.Name = breakstates.Rows(i).Item(0).ToString
            bbreakstate.Email = breakstates.Rows(i).Item(1).ToString
            bbreakstate.Role = breakstates.Rows(i).Item(2).ToString
            bbreakstate.Team = breakstates.Rows(i).Item(3).ToString
            retbreaktypestate.Add(bbreakstate)

        Next

        If con.State = ConnectionState.Open Then
            con.Close()
        End If

        LoadContactRecords = True

    End Function


    ''' <summary>
    ''' Reads AuditGroups and maps its first four columns, by position, to Street, City, Region and
    ''' PostalCode. The auditgroups list is replaced only once the table has been read.
    ''' </summary>
    Public Function LoadAddressRecords(ByVal frm As Form, ByVal connString As String, ByVal company As String, ByVal user As String, ByVal pass As String, ByRef auditgroups As List(Of AddressRecord), ByRef errstring As String) As Boolean

        Dim con As New SqlConnection
        Dim util As New Utils

        con = util.MakeSqlClientCon(connString, user, pass, company, StringTable.StringTable.GetMessageText(189908), "", errstring)

        If con Is Nothing Then
            errstring = String.Concat(StringTable.StringTable.GetMessageText(279806), connString, StringTable.StringTable.GetMessageText(72780), errstring)
            Return False
        End If

        If con.State <> ConnectionState.Open Then
            Try
                con.Open()
            Catch ex As Exception
                errstring = String.Concat(StringTable.StringTable.GetMessageText(279544), connString, StringTable.StringTable.GetMessageText(72780), ex.ToString)
                Return False
            End Try
        End If

        Dim query As String

        query = "select * FROM AuditGroups"
        Dim audit As DataTable

        audit = util.GetDataSet(frm, query, con, False).Tables(0)

        If audit Is Nothing Then
            ' Unlike the sibling loaders, this empty-result message comes from the string table
            ' rather than a literal.
            errstring = String.Concat(StringTable.StringTable.GetMessageText(280374), connString)
            Return False
        End If

        auditgroups = New List(Of AddressRecord)

        Dim cntdisf As Integer = audit.Rows.Count - 1

        For i = 0 To cntdisf

            Dim paig As New AddressRecord
            paig.Street = audit.Rows(i).Item(0).ToString
            paig.City = audit.Rows(i).Item(1).ToString
            paig.Region = audit.Rows(i).Item(2).ToString
            paig.PostalCode = audit.Rows(i).Item(3).ToString
            auditgroups.Add(paig)

        Next

        If con.State = ConnectionState.Open Then
            con.Close()
        End If

        LoadAddressRecords = True

    End Function

    ''' <summary>
    ''' Reads Certifications and maps its first four columns, by position, to Number, Kind, Label
    ''' and Extension in each PhoneRecord.
    ''' </summary>
    Public Function LoadPhoneRecords(ByVal frm As Form, ByVal connstring As String, ByVal company As String, ByVal user As String, ByVal pass As String, ByRef retcert As List(Of PhoneRecord), ByRef errstring As String) As Boolean

        Dim con As New SqlConnection
        Dim util As New Utils

        con = util.MakeSqlClientCon(connstring, user, pass, company, StringTable.StringTable.GetMessageText(189908), "", errstring)

        If con Is Nothing Then
            errstring = String.Concat(StringTable.StringTable.GetMessageText(279806), connstring, StringTable.StringTable.GetMessageText(72780), errstring)
            Return False
        End If

        If con.State <> ConnectionState.Open Then
            Try
                con.Open()
            Catch ex As Exception
                errstring = String.Concat(StringTable.StringTable.GetMessageText(279544), connstring, StringTable.StringTable.GetMessageText(72780), ex.ToString)
                Return False
            End Try
        End If

        Dim query As String = "select * from Certifications"

        Dim certification As DataTable

        certification = util.GetDataSet(frm, query, con, False).Tables(0)

        If certification Is Nothing Then
            errstring = String.Concat("No Certifications found for ", connstring)
            Return False
        End If

        retcert = New List(Of PhoneRecord)

        ' i is the loop index and c the last row index. For a table with 3 rows, c is 2 and the
        ' loop covers rows 0 to 2.
        Dim i, c As Integer
        c = certification.Rows.Count - 1
        For i = 0 To c

            Dim retc As New PhoneRecord
            retc.Number = certification.Rows(i).Item(0).ToString
            retc.Kind = certification.Rows(i).Item(1).ToString
            retc.Label = certification.Rows(i).Item(2).ToString
            retc.Extension = certification.Rows(i).Item(3).ToString

            retcert.Add(retc)
        Next i

        If con.State = ConnectionState.Open Then
            con.Close()
        End If

        LoadPhoneRecords = True

    End Function

    ''' <summary>
    ''' Writes a header line of column names, then one line per row with its values joined by commas
    ''' and lines split by CRLF. For columns A and B and one row (1, 2), the text is "A,B" followed
    ''' by CRLF and "1,2".
    ''' </summary>
    Private Sub exportDataTable(ByVal dt As DataTable, ByVal filename As String)

        Dim sb As String = ""
        Dim matchingrow As String

        For dcounter = 0 To dt.Columns.Count - 1

            ' sb is empty only before the first name, so commas fall between names, not before the
            ' first.
            If sb <> "" Then
                sb = String.Concat(sb, ",")
            End If

            sb &= dt.Columns(dcounter).ColumnName
        Next

        For i = 0 To dt.Rows.Count - 1

            ' With at least one column, the header makes sb non-empty, so every data row starts on
            ' a new line.
            If sb <> "" Then
                sb &= vbCrLf
            End If

            matchingrow = ""

            For colcnt = 0 To dt.Columns.Count - 1
                If colcnt > 0 Then
                    matchingrow = String.Concat(matchingrow, ",")
                End If
                matchingrow = String.Concat(matchingrow, dt.Rows(i).Item(colcnt).ToString)
            Next

            ' With two or more columns, a row always has at least one comma and so is appended.
            ' Only a single-column row whose value is empty adds nothing, which leaves a blank
            ' line after the break added above.
            If matchingrow <> "" Then
                sb = String.Concat(sb, matchingrow)
            End If

        Next

        ' The suggested file name is the given name plus a suffix from the string table. Nothing
        ' is written if the dialog is cancelled. Passing False to WriteAllText replaces an
        ' existing file rather than appending.
        Dim sf As New SaveFileDialog

        sf.FileName = String.Concat(filename, StringTable.StringTable.GetMessageText(26154))

        If sf.ShowDialog() = DialogResult.OK Then
            My.Computer.FileSystem.WriteAllText(sf.FileName, sb, False)
        End If

    End Sub

    ''' <summary>
    ''' Ten general slots filled by position. LoadRosterEntries uses Column0 to Column6 in its
    ''' query's column order, and the last three are set only when a result has more than seven
    ''' columns.
    ''' </summary>
    Public Class RosterEntry
        Public Column0 As String
        Public Column1 As String
        Public Column2 As String
        Public Column3 As String
        Public Column4 As String
        Public Column5 As String
        Public Column6 As String
        Public Column7 As String
        Public Column8 As String
        Public Column9 As String
    End Class

    ''' <summary>
    ''' Four strings filled by LoadLookupRecords from columns 0 to 3 of BreakTypes.
    ''' </summary>
    Public Class LookupRecord
        Public Code As String
        Public Title As String
        Public Description As String
        Public Category As String
    End Class

    ''' <summary>
    ''' Four strings filled by LoadContactRecords from columns 0 to 3 of BreakTypeCallInState.
    ''' </summary>
    Public Class ContactRecord
        Public Name As String
        Public Email As String
        Public Role As String
        Public Team As String
    End Class

    ''' <summary>
    ''' Four strings filled by LoadAddressRecords from columns 0 to 3 of AuditGroups.
    ''' </summary>
    Public Class AddressRecord
        Public Street As String
        Public City As String
        Public Region As String
        Public PostalCode As String
    End Class

    ''' <summary>
    ''' Four strings filled by LoadPhoneRecords from columns 0 to 3 of Certifications.
    ''' </summary>
    Public Class PhoneRecord
        Public Number As String
        Public Kind As String
        Public Label As String
        Public Extension As String
    End Class

End Module
End Namespace
