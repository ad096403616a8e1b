' Loads the roster that starts on the date chosen in cmbroster into a staff grid and two week
' grids, keeping only entries for the department chosen in cmbDepts. The roster is read through
' _comodSerialise.ReadRoster and turned into a clRoster by BuildPrintableRoster. Each day of that
' roster is passed row by row to AddGridRow. The method clears and rebuilds the header layout of
' every grid first, then fills the grids with redraw switched off, and finally writes column
' totals and resizes the columns.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
    Partial Public Class RetroRoster
        Inherits Form

        Public Sub LoadRoster()
            ' Both a roster date and a department must be selected, otherwise the grids are left
            ' untouched.
            If cmbroster.SelectedIndex < 0 Then Exit Sub
            If cmbDepts.SelectedIndex < 0 Then Exit Sub

            ' Stays True for the whole load and is set back to False only at the end of the
            ' method.
            _isInitialized = True

            Dim R3 As New clRoster
            ' SD is advanced one day per caption triple across both week grids, so StartDate keeps
            ' the unchanged start date for working out cell dates later.
            Dim SD As Date = CDate(cmbroster.Text)
            Dim StartDate As Date = CDate(cmbroster.Text)

            If _cycleLength = 7 Then SplitContWeeks.Panel2Collapsed = True

            Dim splits As String = cmbDepts.Text
            ' Index 0 is treated as "All" whatever its text, and then matches every department.
            If cmbDepts.SelectedIndex = 0 Then splits = "All"

            With grdStaff
                ' Setting the count to 1 and then 2 removes any old rows, leaving only the two
                ' fixed header rows.
                .Rows.Count = 1
                .Rows.Count = 2
                .Rows.Fixed = 2
                .Cols.Count = 5
                .Cols(0).Caption = "<StaffColumn>"
                .Cols(1).Caption = "<SummaryColumn1>"
                .Cols(2).Caption = "<SummaryColumn2>"
                .Cols(3).Caption = "<SummaryColumn3>"
                .Cols(4).Caption = "<KeyColumn>"
                .Cols(4).Visible = False
                .Cols(0).Name = "<StaffColumn>"
                .Cols(1).Name = "<SummaryColumn1>"
                .Cols(2).Name = "<SummaryColumn2>"
                .Cols(3).Name = "<SummaryColumn3>"
                .Cols(4).Name = "<SummaryKeyColumn>"
                .Item(0, 0) = "<HeaderLabel>"
            End With

            '4. Read Roster
            Dim Rst As New SolriNia.Core.Roster
            Dim Rst2 As New ObsaTo.Core.Roster
            _comodSerialise.ReadRoster(Nothing, SD, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Nothing, Rst, Nothing, Rst2, R3, False, True, True, True, True, False)
            ' The roster filled by ReadRoster is replaced here by the one built from Rst2.
            R3 = BuildPrintableRoster(SD, Rst2)

            grdWeek1.Redraw = False
            grdWeek2.Redraw = False

            Dim nGrid As C1.Win.C1FlexGrid.C1FlexGrid

            For gridNo As Integer = 1 To 2
                If gridNo = 1 Then nGrid = grdWeek1 Else nGrid = grdWeek2

                '1. Update the Grid
                With nGrid
                    .Styles.Alternate.BackColor = Color.AliceBlue
                    .Styles.Fixed.Font = New Font(.Styles("<BaseStyle>").Font, FontStyle.Bold)
                    .Rows.Count = 1
                    .Rows.Count = 3
                    .Rows.Fixed = 3
                    .Rows.Frozen = 0
                    .Cols.Fixed = 2
                    ' With 24 columns, 2 are fixed and columns 2 to 22 form 7 day triples (start,
                    ' finish, total), and column 23 is the last one.
                    .Cols.Count = 24

                    '2. Set captions
                    .Cols(0).Name = "<StaffColumn>"
                    .Cols(0).Caption = "<StaffColumn>"
                    .Cols(1).Name = "<TotalColumn>"
                    .Cols(1).Format = "<NumberFormat>"
                    .Cols(1).Caption = "<TotalCaption>"
                    .Item(1, 0) = "<WeekPrefix>" & gridNo.ToString()
                    .Item(2, 0) = "<HeaderLabel>"

                    ' lCols is 20, so sOffset takes the values 0, 3, … 18, giving seven days. SD
                    ' continues from grdWeek1 into grdWeek2, so the second grid's captions start
                    ' seven days later.
                    Dim lCols As Integer = .Cols.Count - 4
                    For sOffset As Integer = 0 To lCols Step 3
                        .Cols(sOffset + .Cols.Fixed).Caption = SD.ToString("ddd dd MMM")
                        .Cols(sOffset + .Cols.Fixed + 1).Caption = SD.ToString("ddd dd MMM")
                        .Cols(sOffset + .Cols.Fixed + 2).Caption = SD.ToString("ddd dd MMM")
                        SD = SD.AddDays(1)
                    Next

                    Dim cOffset As Integer = .Cols.Fixed
                    ' This walks the same triples, cOffset taking the values 2, 5, … 20, and sets
                    ' the sub-captions in header row 1.
                    Dim cLast As Integer = .Cols.Count - 4
                    While cOffset <= cLast
                        .Item(1, cOffset) = "<StartCaption>"
                        .Item(1, cOffset + 1) = "<FinishCaption>"
                        .Item(1, cOffset + 2) = "<TotalColumn>"
                        cOffset += 3
                    End While

                    '3. Set styles
                    .Cols(.Cols.Count - 1).Name = "<KeyColumn>"
                    .Cols("<HiddenColumn>").Visible = False
                    .AllowMergingFixed = AllowMergingEnum.Custom
                    .AllowMerging = AllowMergingEnum.Free
                    .Cols(0).AllowMerging = True
                    .Rows(0).AllowMerging = True
                    .Rows(0).TextAlign = TextAlignEnum.CenterTop
                    .Rows(1).TextAlign = TextAlignEnum.CenterTop
                    .Rows(2).TextAlign = TextAlignEnum.CenterTop
                End With
            Next

            nGrid = grdWeek1

            Dim dLoop As Integer
            Dim [cDate] As Date
            Dim sCode As String
            For d As Integer = 0 To R3.rawDays.Count - 1
                Dim rDay As clRoster.clDay = R3.rawDays(d)
                ' Days 0 to 6 go to grdWeek1, and every later day goes to grdWeek2.
                If d > 6 Then nGrid = grdWeek2
                dLoop = 1
                For Each w As clRoster.clRow In rDay.Rows
                    sCode = w.StaffCode
                    If sCode = "" Then
                        ' A row without a staff code gets a key made of the day and a running
                        ' count for that day, for example "3,2" for the second such row on day 3.
                        sCode = d.ToString() & "," & dLoop.ToString()
                        dLoop += 1
                    End If
                    If sCode <> "" Then
                        ' The date is taken from StartDate because SD has already been moved past
                        ' both weeks.
                        [cDate] = StartDate.AddDays(d)
                        For Each s As clRoster.clSplit In w.Splits
                            If splits = s.Department Or splits = "All" Then
                                AddGridRow(nGrid, sCode, s, [cDate])
                            End If
                        Next
                    End If
                Next
            Next

            With grdWeek1
                .Redraw = True
                If .Rows.Count > .Rows.Fixed Then
                    ' Sums the total column over all data rows and writes the result into the last
                    ' fixed header row. This is done only when the grid has data rows.
                    .Item(.Rows.Fixed - 1, "<TotalColumn>") = .Aggregate(AggregateEnum.Sum, .Rows.Fixed, .Cols("<TotalColumn>").Index, .Rows.Count - 1, .Cols("<TotalColumn>").Index).ToString("<NumberFormat>")
                End If
                .AutoSizeCols()
            End With

            With grdWeek2
                .Redraw = True
                If .Rows.Count > .Rows.Fixed Then
                    .Item(.Rows.Fixed - 1, "<TotalColumn>") = .Aggregate(AggregateEnum.Sum, .Rows.Fixed, .Cols("<TotalColumn>").Index, .Rows.Count - 1, .Cols("<TotalColumn>").Index).ToString("<NumberFormat>")
                End If
                .AutoSizeCols()
            End With

            _isInitialized = False
        End Sub
    End Class
End Namespace
