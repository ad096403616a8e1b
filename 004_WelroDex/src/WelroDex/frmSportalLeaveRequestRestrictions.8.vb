' This form code manages a date-exclusion grid and several companion grids for leave restrictions.
' On save, it collects grid rows by their status cell into two SQL fragments, one built from row
' IDs and one from each row's site, start, finish and another column's values. It sends the joined
' command to the server and then reloads the dates. Edit validation checks the exclusion dates for
' order and for overlap with other rows, then marks the row and raises a change flag. Column
' names, status values and SQL text all come from StringTable lookups by number, so cells are
' matched by those looked-up names.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmSportalLeaveRequestRestrictions
    Inherits System.Windows.Forms.Form

#Region "Save Functions"
    ''' <summary>
    ''' Rows are scanned from index 1 to the last row, so row 0 is skipped. A row whose status is
    ''' 185458 or 805322 adds its ID to deletes, and a row whose status is 8148 or 805322 adds its
    ''' row index to deletelist. A 805322 row therefore feeds both lists. Example: rows 1 to 3 with
    ''' statuses 185458, 8148 and 805322 and IDs 5, 0 and 7 give deletes = {"5","7"} and deletelist
    ''' = {2,3}.
    ''' </summary>
    Public Sub SaveDateRestrictions()
        ' When restrictions are inactive, a message is shown and no SQL is built or sent.
        If Not RestrictionsActive Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(805222), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim deletes As New List(Of String)

        Dim deletelist As New List(Of Integer)
        Dim wherestr As String = ""
        Dim where As String = ""
        Dim sqlUtils As New Utils

        Dim q As Integer
        For q = 1 To grdExclusions.Rows.Count - 1

            If grdExclusions(q, StringTable.StringTable.GetMessageText(791126)) = StringTable.StringTable.GetMessageText(185458) OrElse grdExclusions(q, StringTable.StringTable.GetMessageText(791126)) = StringTable.StringTable.GetMessageText(805322) Then
                ' The ID must be above 0, so rows with an ID of 0 never enter the ID-based
                ' fragment.
                If grdExclusions(q, StringTable.StringTable.GetMessageText(801734)) > 0 Then
                    deletes.Add(grdExclusions(q, StringTable.StringTable.GetMessageText(801734)).ToString)
                End If
            End If

            If grdExclusions(q, StringTable.StringTable.GetMessageText(791126)) = StringTable.StringTable.GetMessageText(8148) OrElse grdExclusions(q, StringTable.StringTable.GetMessageText(791126)) = StringTable.StringTable.GetMessageText(805322) Then
                deletelist.Add(q)
            End If
        Next

        If deletes.Count > 0 Then
            ' MakeSel turns the ID strings into one fragment, which is appended after two
            ' string-table pieces.
            Dim sel As String = sqlUtils.MakeSel(deletes)
            wherestr = StringTable.StringTable.GetMessageText(805340)
            wherestr = wherestr & StringTable.StringTable.GetMessageText(805426) & sel
        End If

        If deletelist.Count > 0 Then
            where = StringTable.StringTable.GetMessageText(805512)
            where = where & StringTable.StringTable.GetMessageText(805598)

            ' stmp is a template whose placeholders are replaced once per row, giving one entry
            ' per row in deletelist.
            Dim stmp As String = StringTable.StringTable.GetMessageText(805738)
            Dim sql2 As String = ""
            Dim str As String = ""
            For est As Integer = 0 To deletelist.Count - 1
                ' Despite its name, col holds a grid row index taken from deletelist.
                Dim col As Integer = deletelist(est)
                str = stmp
                ' Every entry after the first has one token of the template swapped for another,
                ' so the first entry differs from the rest.
                If est > 0 Then
                    str = str.Replace(StringTable.StringTable.GetMessageText(805854), StringTable.StringTable.GetMessageText(16838))
                End If
                ' Each value passes through EscapeSqlText before it is put into the template. The
                ' start and finish dates are first formatted with the 17108 format string.
                str = str.Replace(StringTable.StringTable.GetMessageText(44198), EscapeSqlText(sqlUtils, GetSiteCodeForSportal()))
                str = str.Replace(StringTable.StringTable.GetMessageText(556472), EscapeSqlText(sqlUtils, Format(grdExclusions(col, StringTable.StringTable.GetMessageText(67464)), StringTable.StringTable.GetMessageText(17108))))
                str = str.Replace(StringTable.StringTable.GetMessageText(556494), EscapeSqlText(sqlUtils, Format(grdExclusions(col, StringTable.StringTable.GetMessageText(67484)), StringTable.StringTable.GetMessageText(17108))))
                str = str.Replace(StringTable.StringTable.GetMessageText(805874), EscapeSqlText(sqlUtils, CStr(grdExclusions(col, StringTable.StringTable.GetMessageText(87932)))))
                sql2 = sql2 & str
                ' The 16830 separator goes between entries but not after the last one, so three
                ' rows give two separators.
                If est < deletelist.Count - 1 Then
                    sql2 = sql2 & StringTable.StringTable.GetMessageText(16830)
                End If
            Next
            where = where & sql2
        End If

        Dim sql As String = ""
        ' The 805898 joining piece is added only when the ID fragment exists. With row entries
        ' alone, sql is just the where text.
        If wherestr <> "" Then
            sql = wherestr & StringTable.StringTable.GetMessageText(805898)
        End If
        sql = sql & where

        If Trim(sql) = "" Then Exit Sub
        ' When server changes are disabled, the method returns before the command and before
        ' LoadDates, so the grid keeps its edited rows.
        If Cloud.Session.modSession.DisableChangesToDataOnServer Then Exit Sub

        modSportal.Run_SportalSqlCmd(sql)
        ' LoadDates refreshes the grid from the server after the command has run.
        LoadDates()
    End Sub

#End Region

    Private Sub HandleFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' The single case means CheckReloadOrExit runs only while RestrictionsActive is True.
        Select Case True
            Case RestrictionsActive
                CheckReloadOrExit()

        End Select
    End Sub

    Private Sub ValidateGridEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs)

        ' A row count of 1 leaves only row 0, so the edit is cancelled.
        If (grdExclusions.Rows.Count) = 1 Then
            e.Cancel = True
            Exit Sub
        End If
        Dim iEnabled As Integer = -1
        With grdExclusions
            iEnabled = .Cols.IndexOf(StringTable.StringTable.GetMessageText(320574))
            ' Edits in the enabled column skip all date checks and go straight to ResizeCols.
            If e.Col <> iEnabled Then
                Dim iStart As Integer = .Cols.IndexOf(StringTable.StringTable.GetMessageText(67464))
                Dim iFinish As Integer = .Cols.IndexOf(StringTable.StringTable.GetMessageText(67484))
                Dim rowID As Object = .Item(e.Row, StringTable.StringTable.GetMessageText(805906))
                Dim sd As Date
                Dim fd As Date
                ' The dates combine the editor's pending text for the edited column with the
                ' stored value of the other column. CDate throws if either is not a date.
                If e.Col = iStart Then
                    sd = CDate(.Editor.Text)
                    fd = CDate(.Item(e.Row, iFinish))
                ElseIf e.Col = iFinish Then
                    sd = CDate(.Item(e.Row, iStart))
                    fd = CDate(.Editor.Text)
                End If

                ' Apart from the enabled column, only column 0 and the start and finish columns
                ' may be edited. Column 0 passes but gets no date checks.
                If e.Col = 0 Or e.Col = iStart Or e.Col = iFinish Then
                Else
                    e.Cancel = True
                    Exit Sub
                End If

                If e.Col = iStart Or e.Col = iFinish Then
                    Dim iDup As Integer = -1
                    ' A result of -1, or the edited row itself, means no other row overlaps. Then
                    ' a start after the finish is rejected, for example a start on the 10th and a
                    ' finish on the 5th gives Compare > 0.
                    iDup = RowOverlappedIndex(sd, fd, CStr(rowID))
                    If iDup = -1 OrElse iDup = e.Row Then
                        If Date.Compare(sd, fd) > 0 Then
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(806028), MsgBoxStyle.OkOnly, Nothing)
                            e.Cancel = True
                        End If
                    Else
                        ' The overlapping row is restyled so the user can see which row conflicts.
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(805928), MsgBoxStyle.OkOnly, Nothing)
                        .Rows(iDup).Style = .Styles(StringTable.StringTable.GetMessageText(786876))
                        e.Cancel = True
                    End If

                    ' This runs even when the edit was cancelled above, so the row is still marked
                    ' with status 805322 and the change flag is still raised.
                    grdExclusions(e.Row, StringTable.StringTable.GetMessageText(801798)) = StringTable.StringTable.GetMessageText(805322)
                    grdExclusions.Rows(e.Row).Style = grdExclusions.Styles(StringTable.StringTable.GetMessageText(791126))

                    SetInfoChanged(eWhatAcctivity.LeaveDateRestrictions, True)
                End If
            End If
        End With
        ' Every path reaches ResizeCols except the header-only and disallowed-column exits.
        ResizeCols()
    End Sub

    ''' <summary>
    ''' The start and finish columns are held at a width of 100, whatever autosizing did.
    ''' </summary>
    Public Sub ResizeCols()
        With grdExclusions
            Dim iStart As Integer = .Cols.IndexOf(StringTable.StringTable.GetMessageText(67464))
            Dim iFinish As Integer = .Cols.IndexOf(StringTable.StringTable.GetMessageText(67484))

            .Cols(iStart).Width = 100
            .Cols(iFinish).Width = 100

        End With
    End Sub

    Private Sub HandleLeaveCountRestrictionsLoad(sender As System.Object, e As EventArgs) Handles btnRefreshLimits.Click
        LoadLeaveCountRestrictions()
    End Sub

    Private Sub AutomatedEmailMessageRefreshBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.LoadEmailDepts()
    End Sub

    Private Sub HandleLeaveVisibilityLoad(sender As System.Object, e As EventArgs)
        LoadLeaveVisibility()
    End Sub

    ''' <summary>
    ''' The key is the row's 26730 cell, a 33444 separator and the column name. For grdAccrualCodes
    ''' it is looked up in _allowedRowValues, and for any other sender in _allowedColumnValues. A
    ''' grid without the 26730 column is never restricted.
    ''' </summary>
    Private Sub HandleExclusionBeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdLeaveCodes.BeforeEdit
        Dim cellKey As String = ""
        With CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
            If .Cols.IndexOf(StringTable.StringTable.GetMessageText(26730)) >= 0 Then
                Dim colName As String = .Cols(e.Col).Name
                cellKey = CStr(.Item(e.Row, StringTable.StringTable.GetMessageText(26730))) & StringTable.StringTable.GetMessageText(33444) & colName
                If sender Is grdAccrualCodes Then
                    If Not _allowedRowValues.Contains(cellKey) Then
                        e.Cancel = True
                    End If
                Else
                    If Not _allowedColumnValues.Contains(cellKey) Then
                        e.Cancel = True
                    End If
                End If
            End If
        End With
    End Sub

    Private Sub HandleDeptLimitBeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        With grdDeptLimits
            If .Cols.IndexOf(StringTable.StringTable.GetMessageText(44968)) >= 0 Then
                ' Once the 44968 column exists, any cell holding a negative value cannot be
                ' edited, whichever column is being edited.
                If .Item(e.Row, e.Col) < 0 Then
                    e.Cancel = True
                End If
            End If
        End With
    End Sub

    Private Sub grdLeaveVisibility_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        ' The column check is made on grdAccrualCodes, not on the sender. Without that column, the
        ' method returns before flagging any change.
        If Me.grdAccrualCodes.Cols.IndexOf(StringTable.StringTable.GetMessageText(26730)) >= 0 Then
        Else
            Exit Sub
        End If
        SetInfoChanged(eWhatAcctivity.LeaveVisibility, True)
        grdAccrualCodes.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' After an edit, each of these handlers flags its own activity as changed and autosizes the
    ''' matching grid.
    ''' </summary>
    Private Sub HandleMaxCountsChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)

        SetInfoChanged(eWhatAcctivity.LeaveMaxCounts, True)
        grdDeptLimits.AutoSizeCols()
    End Sub

    Private Sub HandleEmailAddressChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)

        SetInfoChanged(eWhatAcctivity.LeaveEmailAddress, True)
        grdEmailNotifications.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' The LeaveVisibility flag is set here too, but the grid resized is grdLeaveCodes.
    ''' </summary>
    Private Sub HandleVisibilityRowChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        SetInfoChanged(eWhatAcctivity.LeaveVisibility, True)
        With grdLeaveCodes
            .AutoSizeCols()
        End With
    End Sub

End Class
End Namespace
