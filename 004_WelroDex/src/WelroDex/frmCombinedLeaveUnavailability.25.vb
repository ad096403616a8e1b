Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

#Region "Class Level Variables"
    Private sql As ebutils

#End Region

#Region "Grid Tooltips"
    Private Sub OnGridRefresh(ByVal sender As Object, ByVal e As System.EventArgs)
        'Show the contents of the cell under the mouse as a tooltip
        Dim iRow As Integer

        ' Without the tooltip column there is nothing to look up, and indexing Cols by a missing
        ' name is avoided.
        If Not Me.grdRequests.Cols.Contains(StringTable.StringTable.GetMessageText(495742)) Then Exit Sub

        iRow = Me.grdRequests.MouseRow
        If Me.grdRequests.MouseCol = Me.grdRequests.Cols(StringTable.StringTable.GetMessageText(495742)).Index Then
            ' Row 0 is skipped. While the mouse is there, the current tooltip is neither shown nor
            ' hidden.
            If iRow > 0 Then
                If Me.grdRequests.Item(iRow, StringTable.StringTable.GetMessageText(681664)) IsNot Nothing AndAlso _utils.DBValue(Me.grdRequests.Item(iRow, StringTable.StringTable.GetMessageText(681664))) <> "" Then
                    GetSuperTooltip().Show(CStr(Me.grdRequests.Item(iRow, StringTable.StringTable.GetMessageText(681664))), Me.grdRequests)
                Else
                    GetSuperTooltip().Hide()
                End If
            End If
        Else
            ' Any other column hides the tooltip, so it never stays visible after the mouse leaves
            ' the column.
            GetSuperTooltip().Hide()
        End If
    End Sub
#End Region

#Region "Remove duplicate unavailability days"
    Public Function LeaveSplitsMatch(ListOfSplits1 As List(Of clRoster.clSplit), ListOfSplits2 As List(Of clRoster.clSplit)) As Boolean
        'Return True if both lists of splits match
        LeaveSplitsMatch = True

        'Clone and make a copy of both lists
        Dim oSplits1 As New List(Of clRoster.clSplit)
        Dim oSplits2 As New List(Of clRoster.clSplit)
        Dim oSplit2 As clRoster.clSplit

        ' Copies are made so the removals below never change the callers' lists.
        For Each oSplit As clRoster.clSplit In ListOfSplits1
            oSplit2 = Clone(oSplit)
            oSplits1.Add(oSplit2)
        Next

        For Each oSplit As clRoster.clSplit In ListOfSplits2
            Dim oSplit3 As clRoster.clSplit = Clone(oSplit)
            oSplits2.Add(oSplit3)
        Next

        'Check the number of splits match
        LeaveSplitsMatch = (oSplits1.Count = oSplits2.Count)

        'If both lists of splits have the same number of items
        If LeaveSplitsMatch Then
            ' Walk backwards so RemoveAt only shifts entries that were already visited, leaving
            ' the unvisited lower indices in place.
            For iSplitNum1 As Integer = oSplits1.Count - 1 To 0 Step -1
                Dim os1 As clRoster.clSplit
                os1 = oSplits1(iSplitNum1)
                'Find each matching split in the other list, and remove them from both
                'lists
                For iSplitNum2 As Integer = oSplits2.Count - 1 To 0 Step -1
                    ' Splits are compared by their ToString text, so each split can match only one
                    ' split in the other list, and repeated splits must appear equally often in
                    ' both.
                    If oSplits2(iSplitNum2).ToString = os1.ToString Then
                        oSplits1.RemoveAt(iSplitNum1)
                        oSplits2.RemoveAt(iSplitNum2)
                        Exit For
                    End If
                Next
            Next

            'If both lists are now empty, then we have a match
            LeaveSplitsMatch = ((oSplits1.Count = 0) And (oSplits2.Count = 0))
        End If
    End Function

#End Region

#Region "Staff Selected, Bind data to Grid"
    Private Sub GenerateLeaveRoster()
        'Set up lists of leave and unavailability to show in the roster
        Dim oDates As SortedList
        Dim oDates2 As SortedList
        Dim oFilenames As List(Of String)
        Dim dtNow As Date
        Dim oDatesFromFile As List(Of String)
        Dim specific_folders_to_use_when_building_dates As List(Of String)
        Dim dtSelectedDate As Date
        Dim iMaxNumDays As Integer
        Dim iIndex As Integer
        Dim iFile As Integer
        Dim dtStartDate As Date
        Dim sMsg As String

        oDates = New SortedList
        oDates2 = New SortedList
        oFilenames = New List(Of String)
        dtNow = Now

        ' - Get all future dates in the leave list which have no matching entry, and add them to a sorted list
        For Each oLeave As clsLeaveDates.clsLeaveDate In _leaveDates
            Dim oUnAv As clsLeaveDates.clsLeaveDate = Nothing
            Dim bMatch As Boolean = False
            Dim sStaffName As String = DirectCast(oLeave.getStaffCode, String)
            Dim dtDateOfLeave As Date = oLeave.getDateOfLeave

            ' Only entries strictly after the moment captured in dtNow are used, and both loops
            ' share that one cutoff.
            If dtDateOfLeave > dtNow Then
                Dim oList As List(Of clsLeaveDates.clsLeaveDate) = LeaveDates.getLeaveFromStaffAndDate(sStaffName, dtDateOfLeave, dtDateOfLeave)
                If oList.Count > 0 Then
                    ' Only the first entry found for this staff member and date is compared.
                    oUnAv = oList(0)
                    bMatch = LeaveSplitsMatch(oLeave.getLeaveShiftStruct.ContainedSplits, oUnAv.getLeaveShiftStruct.ContainedSplits)
                Else
                    oUnAv = Nothing
                    bMatch = False
                End If

                ' Leave is also rostered when its matching unavailability is marked for deletion.
                If Not bMatch Or (oUnAv IsNot Nothing AndAlso oUnAv.DeleteThisDate) Then
                    'Add using file key as sort key, preventing duplicates
                    If Not oDates.ContainsKey(oLeave.FileKey) Then
                        oDates.Add(oLeave.FileKey, oLeave)
                    End If
                End If
            End If
        Next

        ' - Get all future dates in the other list which have no matching entry, and add them to a sorted list
        For Each oUnAv As clsLeaveDates.clsLeaveDate In LeaveDates
            Dim bMatch As Boolean = False
            Dim sStaffName As String = DirectCast(oUnAv.getStaffCode, String)
            Dim dtDateOfLeave As Date = oUnAv.getDateOfLeave

            ' Unavailability marked for deletion is never rostered from this side.
            If dtDateOfLeave > dtNow And Not oUnAv.DeleteThisDate Then
                Dim oList As List(Of clsLeaveDates.clsLeaveDate) = _leaveDates.getLeaveFromStaffAndDate(sStaffName, dtDateOfLeave, dtDateOfLeave)
                If oList.Count > 0 Then
                    Dim oLeave As clsLeaveDates.clsLeaveDate = oList(0)
                    bMatch = LeaveSplitsMatch(oUnAv.getLeaveShiftStruct.ContainedSplits, oLeave.getLeaveShiftStruct.ContainedSplits)
                Else
                    bMatch = False
                End If

                If Not bMatch Then
                    'Add using file key as sort key, preventing duplicates
                    If Not oDates2.ContainsKey(oUnAv.FileKey) Then
                        oDates2.Add(oUnAv.FileKey, oUnAv)
                    End If
                End If
            End If
        Next

        'Get the roster file dates for the selected date
        dtSelectedDate = SelectedDate
        specific_folders_to_use_when_building_dates = Nothing
        oDatesFromFile = GetRosterFileDates(Me, dtSelectedDate, True, False, False, True, 0, True, False, specific_folders_to_use_when_building_dates)

        ' This is the offset from a period's first day to its last day, giving 14 days for a
        ' fortnightly roster or 7 days otherwise. For example, a weekly period starting on day 1
        ' ends on day 7.
        iMaxNumDays = CInt(IIf(GarviDex.FortnightlyRoster, 13, 6))

        'Turn each roster date which has not yet ended into a date range
        For iIndex = 0 To oDatesFromFile.Count - 1
            dtStartDate = CDate(oDatesFromFile(iIndex))
            ' Periods whose last day is not after now keep their plain start date and are not
            ' turned into a range.
            If dtStartDate.AddDays(iMaxNumDays) > dtNow Then
                oDatesFromFile(iIndex) = Format(dtStartDate, StringTable.StringTable.GetMessageText(688938)) & StringTable.StringTable.GetMessageText(33444) & Format(dtStartDate.AddDays(iMaxNumDays), StringTable.StringTable.GetMessageText(688938))
            End If
        Next

        iFile = 0

        'Input split and shift data into the rosters
        For Each oLeave As clsLeaveDates.clsLeaveDate In oDates.Values
            For Each oSplitDate As clRoster.clSplit In oLeave.getLeaveShiftStruct.ContainedSplits
                AmendRosterForLeave(DirectCast(oLeave.getStaffCode, String), oLeave.getDateOfLeave, oSplitDate, oDatesFromFile, StringTable.StringTable.GetMessageText(688960), oFilenames)
            Next
        Next

        For Each oUnAv As clsLeaveDates.clsLeaveDate In oDates2.Values
            For Each oSplitDate As clRoster.clSplit In oUnAv.getLeaveShiftStruct.ContainedSplits
                AmendRosterForLeave(DirectCast(oUnAv.getStaffCode, String), oUnAv.getDateOfLeave, oSplitDate, oDatesFromFile, StringTable.StringTable.GetMessageText(688986), oFilenames)
            Next
        Next

        ' - Warn the user of the rosters which were changed
        If oFilenames.Count <> 0 Then
            sMsg = ""
            For iFile = 0 To oFilenames.Count - 1
                sMsg = sMsg & oFilenames(iFile) & StringTable.StringTable.GetMessageText(12150)
            Next
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(689006) & sMsg & StringTable.StringTable.GetMessageText(689112), MsgBoxStyle.Exclamation, Nothing)
        End If

    End Sub
#End Region

End Class
End Namespace
