' Sets up the column layout of the two leave request grids, and finds which other staff have leave
' on which days within a date range. InitRequestGrids clears each grid's binding, rows and
' columns, then rebuilds 26 columns, so column indexes follow the order of the Add calls below.
' GetLeaveCollisions reads leave entries from the leave store on _comodMain and groups their days
' by staff code. The two methods share no state and can be called in either order.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Global.Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

    ''' <summary>
    ''' Both grids get the same styles and columns, so they stay interchangeable. The method can be
    ''' called again safely: styles are only added when missing, and the rows and columns are
    ''' cleared before they are rebuilt.
    ''' </summary>
    Public Sub InitRequestGrids()
        For Each CurrGrid As C1FlexGrid In {grdRequests, grdConfirmedDeclinedRequests}
            With CurrGrid
                ' Editing is switched off for the whole grid. The AllowEditing = True set on
                ' single columns below only takes effect if this flag is turned back on.
                .AllowEditing = False

                ' The Contains check means a repeated call reuses the named style instead of
                ' adding it a second time. The style is based on the style named by key 32746 and
                ' keeps that style's font family and size, with bold and italic cleared.
                If Not .Styles.Contains(CStr(LookupString(681626))) Then
                    With .Styles.Add(CStr(LookupString(681626)), CStr(LookupString(32746)))
                        .Font = New Font(.Font, FontStyle.Regular)
                    End With
                End If

                If Not .Styles.Contains(Global.StringTable.StringTable.GetMessageText(581066)) Then
                    ' This style has the same base style as the one above, and adds a top margin
                    ' of 3 pixels.
                    .Styles.Add(CStr(LookupString(581066)), CStr(LookupString(32746))).Margins.Top = 3
                End If

                ' Redraw is turned off while rows and columns are rebuilt, so the grid does not
                ' repaint after each change. It is only turned back on if it was on when the
                ' method started.
                Dim RedrawState As Boolean = .Redraw
                .Redraw = False
                ' The data source is detached before the row and column counts are set directly.
                .DataSource = Nothing
                .Cols.Fixed = 0
                ' Setting Count to 0 and then 1 removes every earlier row, including the old
                ' header. The single row that is left is then made the only fixed row, which acts
                ' as the header for the columns added below.
                .Rows.Count = 0
                .Rows.Count = 1
                .Rows.Fixed = 0
                .Rows.Fixed = 1
                .DataSource = Nothing
                ' Dropping all columns here means each call rebuilds exactly the 26 columns below
                ' and does not add to the old ones.
                .Cols.Count = 0

                Dim ColRow As Column = .Cols.Add
                ColRow.Caption = CStr(LookupString(320574))
                ' Every column's Name is copied from its caption, so columns can be looked up by
                ' that text.
                ColRow.Name = ColRow.Caption
                ColRow.DataType = GetType(Integer)
                ColRow.AllowEditing = True

                Dim ColId As Column = .Cols.Add
                ColId.Caption = CStr(LookupString(682068))
                ColId.Name = ColId.Caption
                ColId.DataType = GetType(String)
                ' The Styles indexer needs a style with this name to exist in this grid's
                ' collection.
                ColId.Style = CurrGrid.Styles(Global.StringTable.StringTable.GetMessageText(681626))

                Dim StaffRowIndexColumn As Column = .Cols.Add
                StaffRowIndexColumn.Caption = CStr(LookupString(495742))
                StaffRowIndexColumn.Name = StaffRowIndexColumn.Caption
                StaffRowIndexColumn.DataType = GetType(String)

                Dim ColCollision As Column = .Cols.Add
                ColCollision.Caption = CStr(LookupString(682142))
                ColCollision.Name = CStr(LookupString(682142))
                ColCollision.Visible = True

                Dim CollisionCol As Column = .Cols.Add
                CollisionCol.Caption = CStr(LookupString(178570))
                CollisionCol.Name = CollisionCol.Caption
                CollisionCol.DataType = GetType(String)
                CollisionCol.AllowEditing = False

                Dim Column6 As Column = .Cols.Add
                Column6.Caption = CStr(LookupString(178582))
                Column6.Name = Column6.Caption
                Column6.DataType = GetType(String)
                Column6.AllowEditing = False

                Dim LeaveDateColumnSD As Column = .Cols.Add
                LeaveDateColumnSD.Caption = Global.StringTable.StringTable.GetMessageText(67464)
                LeaveDateColumnSD.Name = LeaveDateColumnSD.Caption
                LeaveDateColumnSD.DataType = GetType(Date)
                LeaveDateColumnSD.AllowEditing = False

                Dim Column8 As Column = .Cols.Add
                Column8.Caption = CStr(LookupString(67484))
                Column8.Name = Column8.Caption
                Column8.DataType = GetType(Date)
                Column8.AllowEditing = False

                Dim Column9 As Column = .Cols.Add
                Column9.Caption = CStr(LookupString(682660))
                Column9.Name = Column9.Caption
                Column9.DataType = GetType(Integer)
                Column9.AllowEditing = False

                Dim LeaveDateColumnFull As Column = .Cols.Add
                LeaveDateColumnFull.Caption = CStr(LookupString(682702))
                LeaveDateColumnFull.Name = LeaveDateColumnFull.Caption
                LeaveDateColumnFull.DataType = GetType(Date)
                LeaveDateColumnFull.AllowEditing = True
                ' This column and ReasonCodeColumn both take their display format from message
                ' 86598.
                LeaveDateColumnFull.Format = CStr(LookupString(86598))

                Dim LeaveDateColumnTruncated As Column = .Cols.Add
                LeaveDateColumnTruncated.Caption = CStr(LookupString(682444))
                LeaveDateColumnTruncated.Name = LeaveDateColumnTruncated.Caption
                LeaveDateColumnTruncated.DataType = GetType(String)
                LeaveDateColumnTruncated.AllowEditing = False
                ' A width of 200 with a column-specific wrapping style lets long text spread over
                ' several lines instead of being cut off.
                LeaveDateColumnTruncated.Width = 200
                LeaveDateColumnTruncated.StyleNew.WordWrap = True

                Dim LeaveReasonColumn As Column = .Cols.Add
                LeaveReasonColumn.Caption = CStr(LookupString(682478))
                LeaveReasonColumn.Name = LeaveReasonColumn.Caption
                LeaveReasonColumn.DataType = GetType(String)
                LeaveReasonColumn.AllowEditing = False
                LeaveReasonColumn.Width = 200
                LeaveReasonColumn.StyleNew.WordWrap = True

                Dim Column13 As Column = .Cols.Add
                Column13.Caption = CStr(LookupString(566884))
                Column13.Name = Column13.Caption
                Column13.DataType = GetType(String)
                Column13.AllowEditing = False

                Dim ReasonCodeColumn As Column = .Cols.Add
                ReasonCodeColumn.Caption = CStr(LookupString(566910))
                ReasonCodeColumn.Name = ReasonCodeColumn.Caption
                ReasonCodeColumn.DataType = GetType(Date)
                ReasonCodeColumn.AllowEditing = False
                ReasonCodeColumn.Format = Global.StringTable.StringTable.GetMessageText(86598)

                Dim LeaveDatesColumn As Column = .Cols.Add
                LeaveDatesColumn.Caption = CStr(LookupString(682734))
                LeaveDatesColumn.Name = LeaveDatesColumn.Caption
                LeaveDatesColumn.DataType = GetType(Integer)
                LeaveDatesColumn.AllowEditing = False

                Dim LeaveStatusColumn As Column = .Cols.Add
                LeaveStatusColumn.Caption = CStr(LookupString(682780))
                LeaveStatusColumn.Name = LeaveStatusColumn.Caption
                LeaveStatusColumn.DataType = GetType(Integer)
                LeaveStatusColumn.AllowEditing = False

                Dim CreatedColumn As Column = .Cols.Add
                CreatedColumn.Caption = Global.StringTable.StringTable.GetMessageText(682806)
                CreatedColumn.Name = CreatedColumn.Caption
                CreatedColumn.DataType = GetType(String)
                CreatedColumn.AllowEditing = False

                Dim Column18 As Column = .Cols.Add
                Column18.Caption = CStr(LookupString(682844))
                Column18.Name = Column18.Caption
                Column18.DataType = GetType(Integer)
                Column18.AllowEditing = False

                Dim RowDeclinedColumn As Column = .Cols.Add
                RowDeclinedColumn.Caption = Global.StringTable.StringTable.GetMessageText(682880)
                RowDeclinedColumn.Name = RowDeclinedColumn.Caption
                RowDeclinedColumn.DataType = GetType(String)
                ' This column and CommentsColumn are still created, so they take up positions in
                ' the column order, but they are hidden from the user.
                RowDeclinedColumn.Visible = False

                Dim LeaveTypeColumn As Column = .Cols.Add
                LeaveTypeColumn.Caption = CStr(LookupString(114424))
                LeaveTypeColumn.Name = LeaveTypeColumn.Caption
                LeaveTypeColumn.DataType = GetType(String)
                LeaveTypeColumn.AllowEditing = False

                Dim Column21 As Column = .Cols.Add
                Column21.Caption = CStr(LookupString(682916))
                Column21.Name = Column21.Caption
                Column21.DataType = GetType(String)
                Column21.AllowEditing = False

                Dim Column22 As Column = .Cols.Add
                Column22.Caption = CStr(LookupString(43298))
                Column22.Name = Column22.Caption
                Column22.DataType = GetType(String)
                Column22.AllowEditing = False

                Dim Column23 As Column = .Cols.Add
                Column23.Caption = CStr(LookupString(67442))
                Column23.Name = Column23.Caption
                Column23.DataType = GetType(String)
                Column23.AllowEditing = False

                Dim Column24 As Column = .Cols.Add
                Column24.Caption = CStr(LookupString(682952))
                Column24.Name = Column24.Caption
                Column24.DataType = GetType(String)
                Column24.AllowEditing = False

                Dim CommentsColumn As Column = .Cols.Add
                CommentsColumn.Caption = Global.StringTable.StringTable.GetMessageText(681664)
                CommentsColumn.Name = CommentsColumn.Caption
                CommentsColumn.Visible = False

                Dim Column26 As Column = .Cols.Add
                Column26.Caption = CStr(LookupString(682166))
                Column26.Name = Column26.Caption
                Column26.AllowEditing = False

                ' If Redraw was off when the method started, it stays off, so the caller's setting
                ' is kept.
                If RedrawState Then
                    .Redraw = True
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Returns each staff code that has leave in the range with a split count above zero, mapped to
    ''' the distinct days of that leave. It is empty when no entry qualifies. Keys are kept sorted
    ''' by staff code, while each code's days stay in the order the entries were returned.
    ''' ExcludeStaffCode is left out.
    ''' </summary>
    Public Function GetLeaveCollisions _
       (ByVal FromDate As Date, _
        ByVal ToDate As Date, _
        ByVal ExcludeStaffCode As String) _
       As SortedList(Of String, List(Of Date))

        ' SortedList keeps its keys ordered with the default string comparer as entries are added,
        ' so the keys need no sorting afterwards.
        Dim CollisionList As New SortedList(Of String, List(Of Date))
        Dim LeaveDateList As Generic.List(Of clsLeaveDates.clsLeaveDate) = _comodMain.gLeaveDates.getLeaveFromDates(FromDate, ToDate)

        For DateCount As Integer = 0 To LeaveDateList.Count - 1
            ' Date drops the time of day, so two entries for the same staff on the same day at
            ' different times count as one day.
            Dim CollisionDate As Date = LeaveDateList(DateCount).getDateOfLeave.Date
            Dim CollisionStaffCode As String = LeaveDateList(DateCount).getStaffCode

            ' Entries whose split count is zero or below are skipped. String.Equals compares the
            ' codes exactly and is case-sensitive, so a code that differs only in case from
            ' ExcludeStaffCode is still included. For example, entries S2 with split 1 and S2 with
            ' split 2 on day 5, plus S1 with split 0 on day 5, give just S2 mapped to day 5.
            If LeaveDateList(DateCount).getSplitCount > 0 AndAlso Not String.Equals(CollisionStaffCode, ExcludeStaffCode) Then
                ' The list for a staff code is only created when the first qualifying entry for
                ' that code is seen, so staff without such entries never appear as keys.
                If Not CollisionList.ContainsKey(CollisionStaffCode) Then
                    CollisionList.Add(CollisionStaffCode, New List(Of Date))
                End If

                ' Contains scans the staff code's list from the start, so a day is added only
                ' once. Days keep the order in which they were first seen.
                If Not CollisionList(CollisionStaffCode).Contains(CollisionDate) Then
                    CollisionList(CollisionStaffCode).Add(CollisionDate)
                End If
            End If
        Next

        ' A new list is built on every call, so callers can change the result without affecting
        ' later calls.
        Return CollisionList
    End Function

End Class
End Namespace
