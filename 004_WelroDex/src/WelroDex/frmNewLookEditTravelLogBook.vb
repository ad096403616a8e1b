' Loads daily logbook entries for staff with UseLogBook set from the Sportal store, shows them in
' a grid and writes edited rows back. LoadLogBook fills the grid. BeforeEdit lets only the ModDate
' column be edited. AfterEdit accepts numeric or blank input there and flags the row through user
' data on column 0. Save builds one SQL batch per flagged row and sends them all in a single call.
Imports ObsaTo.Core
Imports WelroDex.MessageBox.modMessageBox
Imports WelroDex.Cloud.Session.modSession
Imports ObsaTo.Core.StaffList
Imports WelroDex.modSportal

Namespace WelroDex
Public Class frmNewLookEditTravelLogBook

    ''' <summary>
    ''' Shared helper: LoadLogBook uses it to build the staff IN list and CheckForChange uses it to
    ''' read cell values.
    ''' </summary>
    Private objUtils As New Utils

    Sub LoadLogBook(ByVal StartDate As Date, ByVal EndDate As Date, ByVal Stafflist As ObsaTo.Core.StaffList)

        Dim tblLogBook As DataTable
        Dim i As Integer
        Dim staff As List(Of String)

        ' Keeps only the header row, so no rows from an earlier load remain before rebinding.
        Me.grdLogBook.Rows.Count = 1
        staff = New List(Of String)

        ' Example: of three staff, if two have UseLogBook set, the IN list holds those two codes.
        For i = 0 To Stafflist.Items.Count - 1
            If Stafflist.Items(i).UseLogBook Then
                staff.Add(Stafflist.Items(i).Code)
            End If
        Next

        ' The result goes straight after "in" in the SQL, so it must already be a bracketed list.
        Dim sStaffSel As String = objUtils.MakeSel(staff)

        Dim sqlStaff As String


        'set up the sql to go off to sportal
        sqlStaff = "Select DailyLogBook.*, Staff.Name From DailyLogBook, Staff Where DailyLogBook.Code = Staff.Code"
        sqlStaff += " AND DailyLogBook.Code in " & sStaffSel & " and Date >= '@StartDate' and Date <= '@EndDate'"
        If Debugger.IsAttached Then StartDate = CDate("3/31/2016")

        ' The placeholders are swapped by plain text replacement, so the quotes written around
        ' them in the SQL end up around the formatted dates.
        tblLogBook = Get_SportalTable(sqlStaff.Replace("@StartDate", Format(StartDate, "")).Replace("@EndDate", Format(EndDate, "")))

        ' A missing or empty result skips the per-row pass, but the grid is still bound to it.
        If tblLogBook IsNot Nothing Then
            If tblLogBook.Rows.Count > 0 Then

                For Each x As Object In tblLogBook.Rows

                    If Not IsDBNull(x("")) Then
                        If Not IsDBNull(x("")) Then
                            x("") = x("") - x("")
                        End If
                    End If
                Next

            End If
        End If

        With grdLogBook
            .DataSource = tblLogBook
            ' Code and Date are hidden but stay in the grid, because nbtSave_Click reads them by
            ' name to build each row's key.
            .Cols("Code").Visible = False
            .Cols("Date").Visible = False
            .Cols("").Visible = False
            .AutoSizeCols()
            .Cols.Frozen = .Cols.IndexOf("")
        End With

    End Sub

    ''' <summary>
    ''' Blocks edits on the header row and on every column except ModDate; if ModDate is missing or
    ''' at index 0, every edit is blocked.
    ''' </summary>
    Private Sub grdLogBook_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdLogBook.BeforeEdit

        '0	Code
        '1	Date
        '2	Notes
        '3	ModUser
        '4	ModDate

        If e.Row > 0 Then
            If grdLogBook.Cols.IndexOf("ModDate") > 0 Then
                If e.Col <> grdLogBook.Cols.IndexOf("ModDate") Then
                    e.Cancel = True
                End If
            Else
                e.Cancel = True
            End If
        Else
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    Private Sub CheckForChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdLogBook.AfterEdit


        ' Edits to the header row are ignored.
        If e.Row <= 0 Then
            e.Cancel = True
            Exit Sub
        End If

        If grdLogBook.Cols.IndexOf("ModDate") > 0 Then
            If e.Col = grdLogBook.Cols.IndexOf("ModDate") Then
                Dim tmp As Object
                tmp = objUtils.DBValue(grdLogBook(e.Row, e.Col))

                ' Blank input is accepted so a value can be cleared. For example, "2.5" flags the
                ' row, while "abc" is blanked and leaves the row unflagged.
                If (IsNumeric(tmp)) OrElse tmp.ToString() = "" Then
                    grdLogBook.SetUserData(e.Row, 0, True)
                Else
                    grdLogBook(e.Row, e.Col) = ""
                    e.Cancel = True
                End If
            Else
                e.Cancel = True
            End If
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The template runs per row in its own transaction: it upserts Kiosk_Version for the access
    ''' user, then updates the DailyLogBook row matching Code and Date.
    ''' </summary>
    Private Sub nbtSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbtSave.Click

        Dim sSQL As String
        Dim sUpdate As String
        Dim i As Integer
        Dim sCode As Object
        Dim sDate As Object
        Dim sNotes As Object
        Dim sValue As String
        Dim sRow As String

        sSQL = "BEGIN TRANSACTION " & vbCrLf
        sSQL += " If Exists(Select UserName from Kiosk_Version where UserName = '@AccessUser') " & vbCrLf
        sSQL += "update Kiosk_Version SET LogBookDataVersion='3', LastDate = '@LastDate' where UserName = '@AccessUser'" & vbCrLf
        sSQL += " else INSERT INTO Kiosk_Version ([LastDate],[UserName],[DatabaseVersion],[LogBookDataVersion],[SystemType]) VALUES ('@LastDate','@AccessUser',0,3,0) " & vbCrLf
        sSQL += " update DailyLogBook set Notes = '@Notes', ModUser = '@ModUser', ModDate = '@ModDate' where Code = '@Code' and Date = '@Date' " & vbCrLf
        ' @@rowcount refers to the update just before it, so the insert runs only when no row
        ' matched that Code and Date.
        sSQL += "if @@rowcount = 0 insert DailyLogBook (Code, Date, Notes, ModUser, ModDate) Values('@Code', '@Date', '@Notes', '@ModUser', '@ModDate') " & vbCrLf
        sSQL += "COMMIT" & vbCrLf

        sUpdate = ""

        ' Starts at 1 to skip the header row.
        For i = 1 To grdLogBook.Rows.Count - 1

            sCode = grdLogBook(i, "Code")
            sDate = grdLogBook(i, "Date")
            sNotes = grdLogBook(i, "Notes")

            ' Only rows flagged by CheckForChange are written; untouched rows produce no SQL.
            If grdLogBook.GetUserData(i, 0) IsNot Nothing Then

                sValue = ""
                If Not IsDBNull(grdLogBook(i, "ModDate")) Then
                    sValue = CStr(grdLogBook(i, "ModDate"))
                End If

                If sValue = "" Then
                    sValue = ""
                ElseIf IsNumeric(sValue) Then
                    ' For example, "1.5" becomes "15000"; text that is not numeric skips the row.
                    sValue = CStr(CDbl(sValue) * 10000)
                    sValue = sValue.ToString()
                Else
                    Continue For
                End If

                'Update Log Book Data to Sportal
                sRow = sSQL
                ' Single quotes are doubled because each value is placed inside a quoted SQL
                ' literal.
                sRow = sRow.Replace("@Code", sCode.ToString().Replace("'", "''"))
                sRow = sRow.Replace("@Date", Format(CDate(sDate), "yyyyMMdd"))
                sRow = sRow.Replace("@ModUser", Username.Replace("'", "''"))
                sRow = sRow.Replace("@Notes", Convert.ToString(sNotes).Replace("'", "''"))
                sRow = sRow.Replace("@LastDate", Now.ToString(""))
                sRow = sRow.Replace("@ModDate", sValue)
                sRow = sRow.Replace("@AccessUser", _comodFiles.Access.UserName.Replace("'", "''"))
                ' Each row's batch is appended, so all flagged rows go out in one
                ' Run_SportalSqlCmd call.
                sUpdate = sUpdate & sRow & vbCrLf

            End If
        Next i

        ' When no row is flagged, no command is sent.
        If sUpdate <> "" Then
            Run_SportalSqlCmd(sUpdate)
        End If

        MessageBox.modMessageBox.Show(Me, "Logbook data has been successfully been saved", "")
        Me.Close()

    End Sub

    Private Sub nbtClose_Click(sender As Object, e As EventArgs) Handles nbtClose.Click
        Me.Close()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Sets which control-box buttons the custom title bar shows when the form loads.
        NewTitleBar1.SetControlBoxVisibility(True, False, True, True)
    End Sub
End Class
End Namespace
