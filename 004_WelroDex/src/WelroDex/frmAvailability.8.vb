' Turns the selected rows of the requests grid into availability entries, merges them into the
' shared _comodFiles.Avail list, and sends the changes through modSportal. UpdateSportalSelected
' reads each checked row into a fourteen-day clAvailability.Entry. A fortnightly entry spans two
' grid rows. It then matches the entry against the stored list by staff code and date range and
' routes it to an add batch, a hold batch or a new row. Once both batches are sent, the
' availability data is written back and the lists are reloaded. The two grid handlers keep editing
' inside the boolean selection column and copy a row's check state to its related rows.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmAvailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

#Region "Old API 2.0"

    ''' <summary>
    ''' UpdateFlag chooses the action: the message text 23478 value replaces or adds entries, and
    ''' the 23586 value removes them. A row whose status is the 688254 text is removed whatever the
    ''' flag.
    ''' </summary>
    Public Sub UpdateSportalSelected(ByVal UpdateFlag As String)

        ' tmpAvail collects entries sent with the 23478 flag, and tmpHold_Avail collects entries
        ' sent with the 23586 flag. A non-empty batch also forces the data to be saved.
        Dim tmpAvail As New clAvailability
        Dim tmpHold_Avail As New clAvailability

        Dim tmpEntry_ As clAvailability.Entry
        Dim tmpStaffCode As String
        Dim tmpFortnightlyCycle As Boolean
        Dim AvailGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim AvailString As String
        Dim tmpRow As Integer
        Dim tmpPeriod As String
        Dim tmpRecCount As Integer
        Dim tmpFound As Boolean
        Dim fnSubFoundIndex As Integer
        Dim tmpWeek As Integer
        Dim tmpCurCol As Integer
        Dim tmpCellRow As Integer
        Dim tmp_StartDate As String
        Dim tmp_EndDate As String
        Dim DayIndex As Integer
        Dim split_tmp As String()
        Dim tmpDayGridCounter As Integer
        Dim foreachCount As Integer

        Dim tmpStatus As String = ""
        Dim bXMLUpdated As Boolean = False

        AvailGrid = Me.grdRequests
        ' Redraw stays off during the scan so the grid does not repaint per cell. It is turned
        ' back on once the loop ends.
        AvailGrid.Redraw = False

        For tmpRow = 1 To AvailGrid.Rows.Count - 1

            If Not AvailGrid.Rows(tmpRow).IsNode Then

                If CBool(AvailGrid(tmpRow, StringTable.StringTable.GetMessageText(750984))) Then

                    tmpEntry_ = New clAvailability.Entry
                    tmpPeriod = CStr(AvailGrid(tmpRow, StringTable.StringTable.GetMessageText(272256)))
                    tmpFortnightlyCycle = AvailGrid(tmpRow, StringTable.StringTable.GetMessageText(299088)) = StringTable.StringTable.GetMessageText(12138)
                    tmpRecCount = CInt(AvailGrid(tmpRow, StringTable.StringTable.GetMessageText(587614)))
                    tmpStaffCode = CStr(AvailGrid(tmpRow, StringTable.StringTable.GetMessageText(685184)))
                    tmpStatus = CStr(AvailGrid(tmpRow, StringTable.StringTable.GetMessageText(178582)))

                    tmpEntry_.StaffCode = tmpStaffCode
                    ' Only the date parts of these values are used when matching stored entries
                    ' below.
                    tmpEntry_.StartDate = CDate(grdRequests(tmpRow, StringTable.StringTable.GetMessageText(751238)))
                    tmpEntry_.EndDate = CDate(grdRequests(tmpRow, StringTable.StringTable.GetMessageText(67484)))
                    tmpEntry_.FortnightlyCycle = tmpFortnightlyCycle

                    ' Worked Days
                    For tmpWeek = 1 To If(tmpFortnightlyCycle, 2, 1)

                        ' Walks the day columns from the 683382 column to the 683494 column
                        ' inclusive, once for each week row.
                        For tmpCurCol = AvailGrid.Cols(StringTable.StringTable.GetMessageText(683382)).Index To AvailGrid.Cols(StringTable.StringTable.GetMessageText(683494)).Index

                            tmpCellRow = tmpRow
                            tmpCellRow += tmpWeek - 1

                            AvailString = AvailGrid(tmpCellRow, tmpCurCol).ToString().ToUpper()
                            tmp_StartDate = ""
                            tmp_EndDate = ""

                            ' DayIndex turns a column position into a day slot starting from
                            ' StartingWeekDayIndex. Example: column offset 1 with
                            ' StartingWeekDayIndex 3 gives -2, which wraps to 5. In week 2 that
                            ' becomes 12.
                            DayIndex = tmpCurCol - AvailGrid.Cols(StringTable.StringTable.GetMessageText(683382)).Index
                            DayIndex -= _comodFiles.GarviDex.StartingWeekDayIndex
                            If DayIndex < 0 Then
                                DayIndex += 7
                            End If
                            DayIndex += (tmpWeek - 1) * 7

                            ' Only the text before the first line feed is compared, so any extra
                            ' lines in the cell are ignored.
                            AvailString = AvailString.Split(New Char() {ControlChars.Lf})(0)

                            If AvailString = StringTable.StringTable.GetMessageText(345198) Then
                                tmpEntry_(DayIndex).AvailabilityType = modEnums.enmAvailTypes.ANY_TIME
                                tmpEntry_(DayIndex).Span = Nothing

                            ElseIf AvailString = StringTable.StringTable.GetMessageText(685214) OrElse AvailString = "" Then
                                ' An empty cell counts the same as the 685214 text, and both leave
                                ' the day with no span.
                                tmpEntry_(DayIndex).AvailabilityType = modEnums.enmAvailTypes.NOT_AT_ALL
                                tmpEntry_(DayIndex).Span = Nothing

                            Else
                                If AvailString <> "" Then

                                    ' Start date end date
                                    split_tmp = CType(AvailGrid.GetUserData(tmpCellRow, tmpCurCol), String())
                                    ' The cell's user data is a string array. Item 1 is the start
                                    ' time, and item 3 is the end time when the array has more
                                    ' than two items. Otherwise the end equals the start.
                                    tmp_StartDate = split_tmp(1)
                                    If split_tmp.Length > 2 Then
                                        tmp_EndDate = split_tmp(3)
                                    Else
                                        tmp_EndDate = tmp_StartDate
                                    End If

                                    If AvailString.StartsWith(StringTable.StringTable.GetMessageText(681838).ToUpper()) Then
                                        tmpEntry_(DayIndex).AvailabilityType = modEnums.enmAvailTypes.BEFORE
                                    ElseIf AvailString.StartsWith(StringTable.StringTable.GetMessageText(681824).ToUpper()) Then
                                        tmpEntry_(DayIndex).AvailabilityType = modEnums.enmAvailTypes.AFTER
                                    ElseIf AvailString.StartsWith(StringTable.StringTable.GetMessageText(685222).ToUpper()) Then
                                        tmpEntry_(DayIndex).AvailabilityType = modEnums.enmAvailTypes.OUTSIDE
                                        ' OUTSIDE reads its times from items 2 and 4 instead, so
                                        ' its array needs at least five items.
                                        tmp_StartDate = split_tmp(2)
                                        tmp_EndDate = split_tmp(4)
                                    ElseIf AvailString.StartsWith(StringTable.StringTable.GetMessageText(676970).ToUpper()) Then
                                        tmpEntry_(DayIndex).AvailabilityType = modEnums.enmAvailTypes.BETWEEN
                                    End If

                                End If

                                ' Only the hours and minutes of the parsed times are kept in the
                                ' clPeriod.
                                tmpEntry_(DayIndex).Span = New clPeriod(CDate(tmp_StartDate).Hour, CDate(tmp_StartDate).Minute, CDate(tmp_EndDate).Hour, CDate(tmp_EndDate).Minute)
                            End If

                        Next

                    Next

                    ' A fortnightly entry used this row and the next one, so skipping one row
                    ' stops the second week row from being read as a new entry.
                    If tmpFortnightlyCycle Then
                        tmpRow += 1
                    Else
                        ' For a weekly cycle, slots 7 to 13 get copies of slots 0 to 6, so both
                        ' weeks hold the same days.
                        For tmpDayGridCounter = 0 To 6
                            tmpEntry_(tmpDayGridCounter + 7) = _comodMain.Clone(Of clAvailability.clDay)(tmpEntry_(tmpDayGridCounter))
                        Next
                    End If

                    ' Process existing availability
                    tmpFound = False
                    fnSubFoundIndex = -1

                    ' Looks for the first stored entry with the same staff code, start date and
                    ' end date. Exit For stops at the first match.
                    For foreachCount = 0 To _comodFiles.Avail.Count - 1

                        If _comodFiles.Avail(foreachCount).StaffCode = tmpEntry_.StaffCode Then

                            If _comodFiles.Avail(foreachCount).StartDate.Date = tmpEntry_.StartDate.Date And _comodFiles.Avail(foreachCount).EndDate.Date = tmpEntry_.EndDate.Date Then

                                tmpFound = True

                                ' On the 23478 flag, a matched entry is replaced in the stored
                                ' list by a clone and queued for sending.
                                If UpdateFlag = StringTable.StringTable.GetMessageText(23478) And tmpStatus <> StringTable.StringTable.GetMessageText(688254) Then
                                    _comodFiles.Avail(foreachCount) = _comodMain.Clone(Of clAvailability.Entry)(tmpEntry_)
                                    ' Add stores a copy; tmpEntry_ is set to it so the check below finds this row's entry.
                                    tmpEntry_ = tmpAvail.Add(tmpEntry_)
                                ElseIf UpdateFlag = StringTable.StringTable.GetMessageText(23586) Or tmpStatus = StringTable.StringTable.GetMessageText(688254) Then
                                    ' On the 23586 flag or the 688254 status, the stored entry is
                                    ' removed and queued in the hold batch.
                                    _comodFiles.Avail.RemoveAt(foreachCount)
                                    tmpHold_Avail.Add(tmpEntry_)
                                End If

                                fnSubFoundIndex = foreachCount
                                Exit For
                            End If

                        End If

                    Next

                    If tmpFound Then

                        If UpdateFlag = StringTable.StringTable.GetMessageText(23586) Then
                            bXMLUpdated = True
                        Else
                            ' An entry that was just queued is taken back out of the add batch
                            ' unless its status is the 282216 text. The removal applies only when
                            ' the last queued item is this row's entry.
                            If tmpStatus <> StringTable.StringTable.GetMessageText(282216) AndAlso tmpAvail.Count > 0 AndAlso tmpAvail(tmpAvail.Count - 1) Is tmpEntry_ Then
                                tmpAvail.RemoveAt(tmpAvail.Count - 1)
                            End If
                            bXMLUpdated = True
                        End If

                    ElseIf tmpStatus = StringTable.StringTable.GetMessageText(688254) Or UpdateFlag = StringTable.StringTable.GetMessageText(23586) Then

                        ' Process held back changes
                        If fnSubFoundIndex = -1 And UpdateFlag = StringTable.StringTable.GetMessageText(23586) Then
                            ' An unmatched entry under the 23586 flag still goes to the hold
                            ' batch.
                            tmpHold_Avail.Add(tmpEntry_)
                            bXMLUpdated = True
                        End If

                    Else

                        ' Process added availability
                        If fnSubFoundIndex = -1 And UpdateFlag = StringTable.StringTable.GetMessageText(23478) Then
                            ' An unmatched entry under the 23478 flag is handed to AddEntryRow and
                            ' ExtUpdateAvailability. It is not put into tmpAvail, so it is not
                            ' part of the batch sent below.
                            AddEntryRow(tmpEntry_, _comodFiles.Avail.Count - 1)
                            ExtUpdateAvailability(tmpEntry_, -1)
                            bXMLUpdated = True
                        End If

                    End If

                End If

            End If

        Next

        AvailGrid.Redraw = True
        AvailGrid = Nothing

        ' Any queued entry also marks the data as changed, even if no branch above set the flag.
        bXMLUpdated = tmpAvail.Count > 0 Or tmpHold_Avail.Count > 0 Or bXMLUpdated

        If tmpAvail.Count > 0 Then
            ' Each batch is sent in its own call, with the flag text that matches how it was
            ' collected.
            modSportal.Send_AvailabilityToSportal(GetSportalSiteCode(), tmpAvail, StringTable.StringTable.GetMessageText(23478), Cloud.Session.modSession.DisableChangesToDataOnServer, App.RosterHelpers.CurrentStaff, False)
        End If

        If tmpHold_Avail.Count > 0 Then
            modSportal.Send_AvailabilityToSportal(GetSportalSiteCode(), tmpHold_Avail, StringTable.StringTable.GetMessageText(23586), Cloud.Session.modSession.DisableChangesToDataOnServer, App.RosterHelpers.CurrentStaff, False)
        End If

        If bXMLUpdated Then
            ' Saving comes before the list refresh, so PopulateAvailabilityList and
            ' LoadSportalList read the updated data.
            _comodSerialise.WriteAvailabilityAPI2_0(Me, True, _availabilities, _availabilityData, True)
            PopulateAvailabilityList()
            LoadSportalList()
        End If

    End Sub

#End Region

#Region " Move grid information to the api 2.0 refresh "

    Private Sub ToggleRowCheckbox(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)

        Dim tmpValue As String
        Dim tmpChecked As Boolean
        Dim tmpRowIndex As Integer
        Dim tmpGrid As C1.Win.C1FlexGrid.C1FlexGrid

        ' Only edits in the boolean selection column are handled here, and edits anywhere else are
        ' cancelled.
        If e.Col = grdRequests.Cols(StringTable.StringTable.GetMessageText(750984)).Index Then

            tmpGrid = Me.grdRequests

            If e.Col = tmpGrid.Cols(StringTable.StringTable.GetMessageText(750984)).Index Then

                ' The row's 683714 value is the key used to find related rows in the 751258
                ' column.
                tmpValue = CStr(tmpGrid(e.Row, StringTable.StringTable.GetMessageText(683714)))
                tmpChecked = CBool(tmpGrid(e.Row, StringTable.StringTable.GetMessageText(750984)))

                tmpRowIndex = e.Row
                ' FindRow searches downward from the row after the last match, without wrapping.
                ' Each match gets this row's check state. The loop ends when FindRow returns -1.
                Do While tmpRowIndex > 0
                    tmpRowIndex = tmpGrid.FindRow(tmpValue, tmpRowIndex + 1, tmpGrid.Cols(StringTable.StringTable.GetMessageText(751258)).Index, False, True, False)
                    If tmpRowIndex >= 0 Then
                        tmpGrid(tmpRowIndex, StringTable.StringTable.GetMessageText(750984)) = tmpChecked
                    End If
                Loop

            End If

            tmpGrid = Nothing

        Else
            e.Cancel = True
        End If

    End Sub


    ''' <summary>
    ''' Makes every column except the selection column read-only by cancelling the edit.
    ''' </summary>
    Private Sub CancelEditOutsideCheckColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        If e.Col <> grdRequests.Cols(StringTable.StringTable.GetMessageText(750984)).Index Then e.Cancel = True
    End Sub

#End Region

End Class
End Namespace
