' Shows the current user's leave requests in a tree-style grid and, for the selected request,
' fills a grid of related emails, a grid of bookings and an XML view of leave dates.
' LoadRequestGrid binds the request grid and attaches the Click handler that drives
' RefreshEmailGrid. RefreshEmailGrid reads the selected row and queries emails and bookings
' through Get_SportalTable. It then calls LoadSBookings for the same staff code and date range.
' Choosing an email row calls ShowEmailPreview, which copies that row's header fields and body
' into labels and a browser control.
Imports C1.Win.C1FlexGrid
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmLeaveRequestEnquiry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the query text by replacing placeholders, then binds the result to grdRequests.
    ''' </summary>
    Private Sub LoadRequestGrid(a As Object, b As EventArgs)
        Dim startDate As String
        Dim requests As DataTable
        Dim query As String

        query = "WebUsersLeaveRequests"
        ' Extra query text is appended only when chkskipexisting is unchecked.
        If Not chkskipexisting.Checked Then query = query & LookupTextById(695686)
        query = query.Replace("@USERNAME", Username)
        ' The date is given as two-digit day, then month, then four-digit year, in that order.
        startDate = DateTimePicker1.Value.ToString("dd/MM/yyyy")
        query = query.Replace("@STARTDATE", startDate)

        ' The Click handler is removed here and added again at the end, so repeated loads keep
        ' exactly one subscription instead of stacking duplicates.
        RemoveHandler grdRequests.Click, AddressOf RefreshEmailGrid
        requests = Get_SportalTable(query)
        grdRequests.DataSource = requests

        ' Grouping and freezing are skipped for an empty result, leaving a plain bound grid.
        If requests.Rows.Count > 0 Then
            With grdRequests
                .Redraw = False
                .Cols.Frozen = 2
                .Tree.Column = 1
                .Tree.Style = TreeStyleFlags.SimpleLeaf
                .Subtotal(AggregateEnum.Clear)
                ' Groups on column 0 and inserts a node row captioned "Leave Request" for each
                ' group; the tree is drawn in column 1. Column 0 is then hidden because it only
                ' serves as the group key.
                .Subtotal(AggregateEnum.None, 0, 0, 0, "Leave Request")
                .Cols(0).Visible = False
                .Redraw = True
            End With
        End If

        grdRequests.AutoSizeCols()
        grdRequests.AutoSizeRows()

        AddHandler grdRequests.Click, AddressOf RefreshEmailGrid
    End Sub

    ''' <summary>
    ''' Does nothing unless grdRequests.Row &gt; 0, because row 0 is the header row.
    ''' </summary>
    Private Sub RefreshEmailGrid(a As Object, b As EventArgs)
        Dim fromDate As String
        Dim toDate As String
        Dim startDate As String
        Dim bookings As DataTable
        Dim emails As DataTable
        Dim leaveStart As Date
        Dim rangeFrom As String
        Dim rangeTo As String
        Dim leaveReason As String

        If grdRequests.Row > 0 Then
            grdEmails.Redraw = False
            grdBookings.Redraw = False
            Try
                Using cursor As New DelayCursor(Me)
                    leaveReason = CStr(grdRequests.GetData(grdRequests.Row, "Leave Reason"))
                    leaveStart = CDate(grdRequests.GetData(grdRequests.Row, "Start Date"))
                    ' Each end of the range is formatted in two ways: the first pair goes into the
                    ' email query and is parsed back with CDate for LoadSBookings, and the second
                    ' pair goes into the bookings query.
                    fromDate = Format(grdRequests(grdRequests.Row, CStr(LookupTextById(67464))), LookupTextById(217818))
                    toDate = Format(grdRequests.GetData(grdRequests.Row, CStr(LookupTextById(67484))), LookupTextById(217818))
                    rangeFrom = Format(grdRequests.GetData(grdRequests.Row, CStr(LookupTextById(67464))), LookupTextById(670762))
                    rangeTo = Format(grdRequests(grdRequests.Row, CStr(LookupTextById(67484))), LookupTextById(670762))
                    startDate = leaveStart.ToString("yyyy-MM-dd")

                    ' Apostrophes in the leave reason are doubled before it replaces @LEAVEREASON.
                    emails = Get_SportalTable("WebUsersLeaveRequestsEmails".Replace("@LEAVEREASON", leaveReason.Replace("'", "''")).Replace("@STARTDATE", startDate).Replace(CStr(LookupTextById(698638)), fromDate).Replace(CStr(LookupTextById(698650)), toDate))

                    ' Detached while rebinding so that setting Row = 1 does not fire
                    ' OnEmailRowChanged; the preview is instead requested once, explicitly.
                    RemoveHandler grdEmails.AfterRowColChange, AddressOf OnEmailRowChanged
                    grdEmails.DataSource = emails
                    grdEmails.AutoSizeCols()
                    grdEmails.AutoSizeRows()

                    ' More than one row means at least one data row beyond the header.
                    If grdEmails.Rows.Count > 1 Then
                        grdEmails.Row = 1
                        If grdEmails.Cols.IndexOf(CStr(LookupTextById(698662))) > 0 Then
                            grdEmails.Cols(CStr(LookupTextById(698662))).Format = CStr(LookupTextById(86598))
                            grdEmails.Cols(CStr(LookupTextById(698682))).Format = CStr(LookupTextById(86598))
                        End If
                        ShowEmailPreview(a, Nothing)
                    Else
                        ' With no emails, the preview labels and browser are blanked so details
                        ' from the previous request are not left on screen.
                        lblTo.Text = ""
                        lblFrom.Text = ""
                        lblSubject.Text = ""
                        lblDateSent.Text = ""
                        PreviewBrowser.DocumentText = ""
                    End If
                    AddHandler grdEmails.AfterRowColChange, AddressOf OnEmailRowChanged

                    bookings = Get_SportalTable("WebUsersLeaveRequestsDetails".Replace("@STAFFCODE", CStr(grdRequests.GetData(grdRequests.Row, "Staff Code"))).Replace(CStr(LookupTextById(699928)), rangeFrom).Replace(CStr(LookupTextById(699942)), rangeTo))
                    grdBookings.DataSource = bookings

                    ' Column formats are applied only when the bookings query returned rows.
                    If bookings.Rows.Count > 0 Then
                        grdBookings.AutoSizeCols()
                        Try
                            grdBookings.Cols(CStr(LookupTextById(699956))).Format = CStr(LookupTextById(86598))
                            grdBookings.Cols(CStr(LookupTextById(683032))).Format = CStr(LookupTextById(86598))
                        Catch formatError As Exception

                        End Try
                    End If

                    ' The staff code and the first formatted date pair are passed on to fill the
                    ' XML view.
                    LoadSBookings(CStr(grdRequests(grdRequests.Row, "Staff Code")), CDate(fromDate), CDate(toDate))
                End Using
            Catch ex As Exception

            End Try
            ' Redraw is turned back on after the Try block, so it runs even when an exception was
            ' caught.
            grdEmails.Redraw = True
            grdBookings.Redraw = True
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds an XML string with one Leave element per entry returned by gLeaveDates, or lookup
    ''' text when there are none, and shows it in wbxml.
    ''' </summary>
    Public Sub LoadSBookings(ByVal mstaffCode As String, ByVal D1 As Date, ByVal d2 As Date)
        Dim leaves As List(Of clsLeaveDates.clsLeaveDate)
        Dim p As String

        leaves = gLeaveDates.getLeaveFromStaffAndDate(mstaffCode, D1, d2)

        p = "<?xml version="""" >" & "<Leaves>" & vbCrLf

        If leaves.Count > 0 Then
            For Each x As clsLeaveDates.clsLeaveDate In leaves
                p = p & "  <Leave " & x.toXML & "></Leave>"
            Next
        Else
            p = p & LookupTextById(700094)
        End If
        p = p & "</Leaves>"
        GenericXmlSerializer.SerializeObject(leaves)

        wbxml.DocumentText = p
    End Sub

    ''' <summary>
    ''' The browser is cleared and pending messages are processed before the new body is loaded, so
    ''' the previous email vanishes at once.
    ''' </summary>
    Private Sub ShowEmailPreview(ByVal a As Object, ByVal b As EventArgs)
        PreviewBrowser.DocumentText = ""
        Application.DoEvents()

        ' Row 0 is the header, so the labels are filled only for a data row.
        If grdEmails.Row >= 1 Then
            Try
                lblTo.Text = CStr(LookupTextById(700214) + grdEmails(grdEmails.Row, CStr(LookupTextById(700226))))
                lblFrom.Text = CStr(LookupTextById(700244) + grdEmails(grdEmails.Row, CStr(LookupTextById(700260))))
                lblSubject.Text = CStr("Subject : " + grdEmails(grdEmails.Row, "Subject"))
                lblDateSent.Text = LookupTextById(700332) & Format(grdEmails(grdEmails.Row, CStr(LookupTextById(700348))), CStr(LookupTextById(700370)))

                PreviewBrowser.DocumentText = CStr(grdEmails.GetData(grdEmails.Row, "Body"))
            Catch Ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs whenever the email selection changes.
    ''' </summary>
    Private Sub OnEmailRowChanged(a As Object, b As C1.Win.C1FlexGrid.RangeEventArgs)
        ShowEmailPreview(a, Nothing)
    End Sub

    ''' <summary>
    ''' Reuses RefreshEmailGrid when the request selection changes.
    ''' </summary>
    Private Sub OnRequestRowChanged(a As Object, b As C1.Win.C1FlexGrid.RangeEventArgs)
        RefreshEmailGrid(a, Nothing)
    End Sub

    Private Sub HandleAnalyseClick(a As Object, b As EventArgs)
        DoAnalyse()
    End Sub

End Class
End Namespace
