' Prints, for each staff member and pay column, how the minutes in a timesheet differ from the
' same timesheet after its paid shifts are reallocated to pay minutes. PreparePrintData reads the
' timesheet for the start date through either the central or the standalone path and converts it
' for printing. It then clones the result, sets up the clone's columns for the current pay group
' and reallocates the clone. FillComparisonSections pairs the two versions row by row, using
' CompareDayColumns for each day. It appends one section to the report and adds column names and
' the staff group to the caller's lists. The list selection handler only records which item index
' last changed.
Imports WelroDex.Cloud
Imports ObsaTo.clsJSON
Imports System.IO.Compression
Imports ObsaTo.Core
Imports WelroDex.TimesheetUtilsv2_0
Namespace WelroDex
Partial Public Class frmViewTimesheet
    Inherits System.Windows.Forms.Form

    Private Sub PreparePrintData(
        ByRef colsLeft As List(Of String),
        ByRef colsRight As List(Of String),
        ByRef ltsRightHandSide As List(Of StaffRowGroup),
        ByRef report As clPrintData,
        ByVal sd As Date,
        ByVal customisedAward As ObsaTo.Core.CustomisedAward
    )

        Dim submitted As clSubmitted = Nothing
        Dim submittedSaved As clSubmitted
        Dim payGroup As clGroups.clPayGroup

        If mbViewingAtCentral Then
            Dim oTS1 As ObsaTo.Core.Timesheet = Nothing
            Dim rdd As New clSubmitted.clRows
            Dim thcrint As New ObsaTo.Core.Timesheet.DayList
            CentralisedReadTimesheet(Me,
                    False,
                    False,
                msSiteName,
                sd,
                        rdd,
                    thcrint,
                    submitted,
                    Nothing,
                      oTS1,
                    False,
                    False,
                    True,
                    False
                )

            ' The printable clSubmitted is built from the Timesheet object returned by the read,
            ' and it replaces whatever the read left in submitted.
            submitted = ConvertToclSubmittedForPrinting(sd, oTS1, False, Nothing)
        Else
            Dim oTS2 As ObsaTo.Core.Timesheet = Nothing
            StandAloneReadTimesheet(Me, Session.modSession.Username, sd, Nothing, oTS2, submitted, False, True, True)
            submitted = ConvertToclSubmittedForPrinting(sd, oTS2, False, Nothing)
        End If

        ' Allocation below runs on the clone, and submitted is passed on unchanged as the other
        ' side of the comparison.
        submittedSaved = _comodMain.Clone(Of clSubmitted)(submitted)
        ' The pay group is the one in force at the current date and time, not at sd.
        payGroup = CType(GetGroupAt(_comodFiles.Groups, GetCurrentDateTime()), clGroups.clPayGroup)
        ' The clone's columns are set from that pay group before any minutes are allocated into
        ' it.
        InitialiseSubmittedColumns(submittedSaved, payGroup)

        ' The staff list comes from the original submitted. The same Not FortnightlyTimesheet flag
        ' chooses the base-timesheet length and is passed to the allocation.
        submittedSaved.AllocateAllPaidShiftsToPayMinutes(Me, msSiteName, submitted.Staff,
                                                          sd, True, Nothing, Nothing,
                                                          CType(_comodMain.GetEightWeekOrFourWeekOr2WeekBaseTS(Me,
                                                                                                     False,
                                                                                                     msSiteName,
                                                                                                     Not _comodFiles.GarviDex.FortnightlyTimesheet,
                                                                                                     sd,
                                                                                                     payGroup,
                                                                                                     False,
                                                                                                     False), modSubmitted.EightFourTwoWeekBaseTS),
                                                          False,
                                                          Not _comodFiles.GarviDex.FortnightlyTimesheet,
                                                          customisedAward,
                                                          False)

        FillComparisonSections(colsLeft, colsRight, ltsRightHandSide, report, sd, submitted, submittedSaved)

    End Sub

    Private Sub FillComparisonSections(
        ByRef colsLeft As List(Of String),
        ByRef colsRight As List(Of String),
        ByRef ltsRightHandSide As List(Of StaffRowGroup),
        ByRef report As clPrintData,
        ByVal sd As Date,
        ByVal dtData As clSubmitted,
        ByVal dtDataSaved As clSubmitted
    )

        Dim staffGroup As StaffRowGroup
        Dim newstaffrow As StaffDayGrid
        Dim c1, r, d, ndx, pd As Integer
        Dim v1, v2 As List(Of String)
        Dim hdg As clPrintData.SectionDetail
        Dim clmhd As clPrintData.HeadingRowDetail
        Dim rowdetail As clPrintData.RowDetail
        Dim rowdetailsaved As ColumnTotals
        Dim rowminutes As Long

        ' Rows of the two versions are paired by index below, so differing counts stop the
        ' comparison. The message shows the date and both counts, and no section is added.
        If dtData.Rows.Count <> dtDataSaved.Rows.Count Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me,
                StringTable.StringTable.GetMessageText(239356) &
                Format(sd, StringTable.StringTable.GetMessageText(22826)) &
                StringTable.StringTable.GetMessageText(239434) &
                CStr(dtData.Rows.Count) &
                StringTable.StringTable.GetMessageText(239490) &
                CStr(dtDataSaved.Rows.Count) &
                StringTable.StringTable.GetMessageText(239550),
                MsgBoxStyle.OkOnly, Nothing)
            Return
        End If

        staffGroup = New StaffRowGroup(dtData.Staff)

        For r = 0 To dtData.Rows.Count - 1
            newstaffrow = New StaffDayGrid(dtData.Staff, dtData.Rows(r).StaffCode)
            ' Fortnightly timesheets compare days 0 to 13, and weekly ones compare days 0 to 6.
            For d = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                ' Row r of the saved copy is treated as the same staff member as row r of dtData.
                ' Only dtData's staff code is used.
                newstaffrow.Ords(d) = CompareDayColumns(dtData.Columns, dtData.Rows(r).Days(d), dtDataSaved.Columns, dtDataSaved.Rows(r).Days(d))
            Next
            staffGroup.Rows.Add(newstaffrow)
        Next

        ' If no rows remain after this, nothing is added to ltsRightHandSide, colsLeft, colsRight
        ' or the report.
        staffGroup.RemoveEmptyRows()

        If staffGroup.Rows.Count > 0 Then

            staffGroup.Rows.Sort(New RowSorter(dtData.Staff))
            ltsRightHandSide.Add(staffGroup)

            ' v1 gathers every column name from both versions without duplicates, with dtData's
            ' names first. colsLeft and colsRight keep growing across calls, again without
            ' duplicates.
            v1 = New List(Of String)

            For c1 = 0 To dtData.Columns.Count - 1
                v1.Add(dtData.Columns(c1).NameOrAlias)
                If Not colsLeft.Contains(dtData.Columns(c1).NameOrAlias) Then
                    colsLeft.Add(dtData.Columns(c1).NameOrAlias)
                End If
            Next

            For c1 = 0 To dtDataSaved.Columns.Count - 1
                If Not v1.Contains(dtDataSaved.Columns(c1).NameOrAlias) Then
                    v1.Add(dtDataSaved.Columns(c1).NameOrAlias)
                End If
                If Not colsRight.Contains(dtDataSaved.Columns(c1).NameOrAlias) Then
                    colsRight.Add(dtDataSaved.Columns(c1).NameOrAlias)
                End If
            Next

            v2 = staffGroup.GetDistinctNames()

            ' v1 is trimmed to the names that occur in the differences. It is walked backwards so
            ' that RemoveAt never shifts an index still to be visited. For example, with v1 =
            ' A,B,C and only B in v2, C is removed first, then B is kept and A is removed.
            For c1 = v1.Count - 1 To 0 Step -1
                If Not v2.Contains(v1(c1)) Then
                    v1.RemoveAt(c1)
                End If
            Next

            ' The last size argument is 50 when fewer than five value columns remain and 100
            ' otherwise.
            hdg = New clPrintData.SectionDetail(
                CStr(StringTable.StringTable.GetMessageText(239564) &
                     IIf(_comodFiles.GarviDex.FortnightlyTimesheet, StringTable.StringTable.GetMessageText(125882), StringTable.StringTable.GetMessageText(125904)) &
                     StringTable.StringTable.GetMessageText(125916) &
                     Format(sd, StringTable.StringTable.GetMessageText(22826))),
                40, 28, If(v1.Count < 5, 50, 100), False
            )

            clmhd = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Bold, False)
            ' The first heading cell labels the staff-name column, and each following cell matches
            ' one entry of v1 in order.
            clmhd.Cells.AddText(StringTable.StringTable.GetMessageText(29224), CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)

            For c1 = 0 To v1.Count - 1
                clmhd.Cells.AddText(v1(c1), CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
            Next

            hdg.HeadingRows.Add(clmhd)

            For ndx = 0 To staffGroup.Rows.Count - 1
                rowdetail = New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 10, FontStyle.Regular)
                rowdetail.Cells.AddText(_comodMain.StaffName(dtData.Staff, True, _comodFiles.LocOpts.ShowSurnameLast, staffGroup.Rows(ndx).StaffId, False, False, "", False), CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)

                ' The row's differences are totalled per column name.
                rowdetailsaved = staffGroup.Rows(ndx).BuildEntryTotals()

                For c1 = 0 To v1.Count - 1
                    ' A name with no entry, or a zero difference, still gets an empty cell, so
                    ' each row keeps one cell per heading.
                    pd = rowdetailsaved.IndexOf(v1(c1))
                    If pd <> -1 Then
                        rowminutes = CLng(rowdetailsaved.Entries(pd).GetDifference())
                        If rowminutes <> 0 Then
                            ' Differences are held as minutes times 1000, so dividing by 1000 and
                            ' then by 60 gives hours. A difference of 90 minutes is held as 90000
                            ' and printed as 1.5.
                            rowdetail.Cells.AddText(Format(rowminutes / 1000 / 60, StringTable.StringTable.GetMessageText(134282)), CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        Else
                            rowdetail.Cells.AddText("", CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        End If
                    Else
                        rowdetail.Cells.AddText("", CType(-1, modPrint.enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                    End If
                Next

                hdg.Rows.Add(rowdetail)
            Next

            ' Column 0 holds staff names and is left-aligned. The value columns are 1 to v1.Count
            ' inclusive, which is why the next loop starts at 1.
            hdg.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, CType(-1, clPrintData.enumBorders))

            For c1 = 1 To v1.Count
                hdg.ApplyColumnStyle(c1, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, CType(-1, clPrintData.enumBorders))
            Next

            report.Sections.Add(hdg)

        End If

    End Sub

    ''' <summary>
    ''' Matches columns between the two versions by Name, while the results are labelled with
    ''' NameOrAlias. A column found only in the new version is always listed, even with zero
    ''' minutes. A column present in both is listed only when its minutes differ. A column found
    ''' only in the saved version is listed only when its minutes are non-zero. An empty list means
    ''' the day is the same in both versions.
    ''' </summary>
    Private Function CompareDayColumns(
        ByVal newColumns As clSubmitted.clColumns,
        ByVal newDay As clSubmitted.clDay,
        ByVal savedColumns As clSubmitted.clColumns,
        ByVal savedDay As clSubmitted.clDay) As List(Of ColumnDifference)

        Dim ltr As New List(Of ColumnDifference)
        Dim m, o, q As Integer
        Dim i As Long

        For m = 0 To newColumns.Count - 1
            ' Minutes are scaled by 1000, so 450 minutes becomes 450000. FillComparisonSections
            ' relies on this scale when it converts back to hours.
            i = newDay.GetSplitColumnMinutes(m, "") * 1000
            Dim j As Integer = -1
            ' The first saved column with the same Name wins, and j stays -1 when there is none.
            For o = 0 To savedColumns.Count - 1
                If savedColumns.Item(o).Name = newColumns.Item(m).Name Then
                    j = o
                    Exit For
                End If
            Next
            If j = -1 Then
                ' The saved side is left blank with zero minutes.
                ltr.Add(New ColumnDifference(newColumns(m).NameOrAlias, "", i, 0))
            Else
                Dim k As Long = savedDay.GetSplitColumnMinutes(j, "") * 1000
                If k <> i Then
                    ltr.Add(New ColumnDifference(newColumns(m).NameOrAlias, savedColumns(j).NameOrAlias, i, k))
                End If
            End If
        Next

        ' This second pass only picks up saved columns with no Name match in the new version,
        ' because matched ones were already handled above.
        For q = 0 To savedColumns.Count - 1
            Dim j As Integer = -1
            For m = 0 To newColumns.Count - 1
                If newColumns.Item(m).Name = savedColumns.Item(q).Name Then
                    j = m
                    Exit For
                End If
            Next
            If j = -1 Then
                Dim k As Long = savedDay.GetSplitColumnMinutes(q, "") * 1000
                If k <> 0 Then
                    ltr.Add(New ColumnDifference("", savedColumns(q).NameOrAlias, 0, k))
                End If
            End If
        Next

        Return ltr

    End Function

    Private Sub OnListItemSelectionChanged(
        ByVal sender As Object,
      ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs
    )

        ' The selection-changed event fires for deselection as well as selection, so this holds
        ' the index of the item whose state changed last.
        _checkedWeekIndex = e.ItemIndex

    End Sub

End Class

End Namespace
