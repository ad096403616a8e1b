' Fills a WinForms ListView with a wage budget for one roster week or fortnight, with one row per
' staff member, an optional bonus row and a totals footer. The columns are built first: the staff
' name, the pay group, one column per day, and, for a fortnightly roster, a "Total 1" and "Total
' 2" column after each week, then a grand total. For each submitted row in the searched
' departments, the day wages are computed, loaded by the budget percentage, and accumulated into
' per-day, per-week and overall running totals. Those totals are then shown in the spread row and
' the footer. The sub-items of each row must be added in the same order as the columns, so the day
' loops, the week totals and the grand total are always appended in that sequence.
Option Explicit On
Option Compare Binary

Imports System.Windows.Forms
Imports System.ServiceModel
Imports WelroDex
Imports RosterRules2

Namespace RosterPrinting2
Partial Module RosterPrintHelper

    ''' <summary>
    ''' lvw is cleared and rebuilt on every call. When xSubmitted is Nothing, only the column
    ''' headers are produced and no rows are added.
    ''' </summary>
    Public Sub PopulateRosterListView(ByVal Department As String, ByVal dateDate As Date, ByRef xSubmitted As clSubmitted, _
                                          ByVal searchIn As List(Of String), ByRef lvw As ListView)

        Dim rosterType As enumRosterType
        Dim nTotalCost As Single = 0
        Dim nStaffTotalWage As Single

        ' ListView.Clear removes columns as well as items, so the headers added below never pile
        ' up across repeated calls.
        lvw.Clear()
        lvw.Columns.Add("Staff Name", 128, HorizontalAlignment.Left)
        lvw.Columns.Add("Pay Group", 128, HorizontalAlignment.Left)

        ' The width left after the two fixed columns is divided among the day and total columns:
        ' 17 for a fortnight (14 days plus 3 totals) or 8 for a week (7 days plus 1 total). For
        ' example, a width of 900 gives 616 / 8 = 77 in weekly mode, but 616 / 17, about 36, in
        ' fortnightly mode, which the next line raises to the 51 floor.
        Dim nColumnWidth As Integer = (lvw.Width - 156 - 128) / IIf(GarviDex.FortnightlyRoster, 17, 8)
        If nColumnWidth < 51 Then nColumnWidth = 51

        ' The day headers are either real dates counted from dateDate or weekday names from
        ' GetWeekdayNameFromIndex, depending on rosterType. The same choice decides below whether
        ' the pay group is taken as at dateDate or from Groups.Current.
        For i As Integer = 0 To 6
            Select Case rosterType
                Case enumRosterType.NORMAL_ROSTER
                    lvw.Columns.Add(Format(dateDate.AddDays(i), "dd-MMM-yyyy"), nColumnWidth, HorizontalAlignment.Right)
                Case Else
                    lvw.Columns.Add(GetWeekdayNameFromIndex(i, GarviDex.StartingWeekDayIndex, True) & " ($)", nColumnWidth, HorizontalAlignment.Right)
            End Select
        Next
        If GarviDex.FortnightlyRoster Then
            lvw.Columns.Add("Total 1 ($)", nColumnWidth, HorizontalAlignment.Right)
            ' The second-week day headers are added only after "Total 1", which matches the order
            ' in which each staff row appends its week-one total sub-item.
            For i As Integer = 7 To 13
                Select Case rosterType
                    Case enumRosterType.NORMAL_ROSTER
                        lvw.Columns.Add(Format(dateDate.AddDays(i), "dd-MMM-yyyy"), nColumnWidth, HorizontalAlignment.Right)
                    Case Else
                        lvw.Columns.Add(GetWeekdayNameFromIndex(i, GarviDex.StartingWeekDayIndex, True) & " ($)", nColumnWidth, HorizontalAlignment.Right)
                End Select
            Next
            lvw.Columns.Add("Total 2 ($)", nColumnWidth, HorizontalAlignment.Right)
        End If
        lvw.Columns.Add("Total ($)", nColumnWidth, HorizontalAlignment.Right)

        If Not xSubmitted Is Nothing Then

            Dim iColumnsIncluded As Integer = 0
            Dim dblPeriodTotal As Single = 0
            ' Holds 14 per-day footer sums (indexes 0 to 13) in both modes. In weekly mode, only
            ' indexes 0 to 6 are ever filled or shown.
            Dim dblTotals() As Single = New Single(13) {}
            Dim dblDaysWage() As Single
            Dim dblTotal1 As Single = 0
            Dim dblTotal2 As Single = 0
            Dim nBudgetDepartmentIndex As Integer
            Dim objStaffStart As clGroups.clPayGroup
            Dim dblDaysTotalWage As Single
            Dim objCustomisedAward As ObsaTo.Core.CustomisedAward

            If rosterType = enumRosterType.NORMAL_ROSTER Then
                objStaffStart = Groups.GetPayGroupAt(dateDate)
            Else
                objStaffStart = Groups.Current
            End If

            Call GetRolesCountedInWorkedHours(objStaffStart, False, True)
            ' The award is resolved once before the loop and then passed to every TotalWage call,
            ' so all staff rows are priced against the same award.
            objCustomisedAward = UseCustomisedAwardFromTimesheetOrServer(xSubmitted, CustomisedAwardBatches.Items("").CustomisedAward)

            For s As Integer = 0 To xSubmitted.Rows.Count - 1

                If InDepartment(xSubmitted.Rows(s).StaffCode, searchIn) Then

                    nBudgetDepartmentIndex = ClonedStaff.IndexOf(xSubmitted.Rows(s).StaffCode, True)
                    If nBudgetDepartmentIndex = -1 OrElse _
                        Not StaffRosterHelpers.CanViewStaffEntry(Department, ClonedStaff(nBudgetDepartmentIndex), False, False) Then

                        nStaffTotalWage = 0
                        ' ReDim gives each staff member a fresh zeroed 14-slot array, so in weekly
                        ' mode slots 7 to 13 stay 0 and nothing from the previous staff member
                        ' carries over.
                        ReDim dblDaysWage(13)
                        dblDaysTotalWage = 0
                        For d As Integer = 0 To IIf(GarviDex.FortnightlyRoster, 13, 6)
                            dblDaysWage(d) = xSubmitted.Rows(s).Days(d).TotalWage(searchIn, xSubmitted.Columns, objCustomisedAward, True)
                            ' Adds the global budget loading percentage on top of the raw day
                            ' wage. For example, 200.00 with a 10 percent loading becomes 200 +
                            ' 200 × 0.10 = 220.00.
                            dblDaysWage(d) += dblDaysWage(d) * (GlobalSettings.Roster.PercentageBudgetLoading / 100)
                            For c As Integer = 0 To objStaffStart.Columns.Count - 1
                                If objStaffStart.Columns(c).InBudget AndAlso objStaffStart.Columns(c).InclInHrsTot AndAlso Not objStaffStart.Columns(c).ExclFromHrsPaid Then
                                    dblPeriodTotal += xSubmitted.Rows(s).Days(d).GetSplitColumnMinutes(c, searchIn)
                                End If
                            Next
                            nStaffTotalWage += dblDaysWage(d)
                            dblTotals(d) += dblDaysWage(d)
                            ' dblDaysTotalWage collects only days 0 to 6, which is the first-week
                            ' subtotal. The second week is derived later by subtraction.
                            If d < 7 Then dblDaysTotalWage += dblDaysWage(d)
                        Next

                        ' Staff whose loaded total is zero get no row. Their zero is still added
                        ' to nTotalCost below, which leaves the grand total unchanged.
                        If nStaffTotalWage <> 0 Then

                            Dim lviStaff As ListViewItem = lvw.Items.Add(StaffName(ClonedStaff, True, LocOpts.ShowSurnameLast, xSubmitted.Rows(s).StaffCode, False, False, "", False))

                            ' iColumnsIncluded counts the staff rows actually shown, so the
                            ' even-numbered ones (the first, third, and so on) get the alternate
                            ' background and shading stays regular even when zero-wage staff are
                            ' skipped.
                            If iColumnsIncluded Mod 2 = 0 Then
                                lviStaff.BackColor = Drawing.Color.FromArgb(Colours.Standard.AlternateRowBackColour)
                            End If
                            ' Without this, WinForms would draw every sub-item with the item's own
                            ' style and ignore the per-cell colours set below.
                            lviStaff.UseItemStyleForSubItems = False
                            Dim xSubsubItem As ListViewItem.ListViewSubItem = Nothing
                            xSubsubItem = lviStaff.SubItems.Add(xSubmitted.Rows(s).PayGroup)
                            If iColumnsIncluded Mod 2 = 0 Then xSubsubItem.BackColor = Drawing.Color.FromArgb(Colours.Standard.AlternateRowBackColour)
                            For i As Integer = 0 To 6
                                ' Days with no wage are shown as blank cells instead of "0.00".
                                ' The week totals use "0" instead.
                                If dblDaysWage(i) = 0 Then
                                    xSubsubItem = lviStaff.SubItems.Add("")
                                Else
                                    xSubsubItem = lviStaff.SubItems.Add(Format(dblDaysWage(i), "0.00"))
                                End If
                                If iColumnsIncluded Mod 2 = 0 Then
                                    xSubsubItem.BackColor = Drawing.Color.FromArgb(Colours.Standard.AlternateRowBackColour)
                                End If
                            Next
                            If GarviDex.FortnightlyRoster Then
                                ' The first-week total is rounded to cents before it is shown and
                                ' added to dblTotal1. This keeps the figure shown and the footer
                                ' sum consistent.
                                dblDaysTotalWage = CSng(Format(dblDaysTotalWage, "0.00"))
                                If dblDaysTotalWage = 0 Then
                                    xSubsubItem = lviStaff.SubItems.Add("0")
                                Else
                                    xSubsubItem = lviStaff.SubItems.Add(Format(dblDaysTotalWage, "0.00"))
                                End If
                                xSubsubItem.BackColor = Drawing.Color.DarkSeaGreen
                                xSubsubItem.ForeColor = Drawing.Color.White
                                dblTotal1 += dblDaysTotalWage
                                For i As Integer = 7 To 13
                                    If dblDaysWage(i) = 0 Then
                                        xSubsubItem = lviStaff.SubItems.Add("")
                                    Else
                                        xSubsubItem = lviStaff.SubItems.Add(Format(dblDaysWage(i), "0.00"))
                                    End If
                                    If iColumnsIncluded Mod 2 = 0 Then xSubsubItem.BackColor = Drawing.Color.FromArgb(Colours.Standard.AlternateRowBackColour)
                                Next
                                Dim dblDaysTotalWage2 As Single = 0
                                ' Week two is the staff total minus the rounded week-one figure,
                                ' so the two week totals always add up to the grand total shown.
                                ' For example, 512.344 overall with a week one of 250.006 rounded
                                ' to 250.01 gives 262.334 for week two.
                                dblDaysTotalWage2 = nStaffTotalWage - dblDaysTotalWage
                                If dblDaysTotalWage2 = 0 Then
                                    xSubsubItem = lviStaff.SubItems.Add("0")
                                Else
                                    xSubsubItem = lviStaff.SubItems.Add(Format(dblDaysTotalWage2, "0.00"))
                                End If
                                xSubsubItem.BackColor = Drawing.Color.DarkSeaGreen
                                xSubsubItem.ForeColor = Drawing.Color.White
                                dblTotal2 += dblDaysTotalWage2
                            End If
                            xSubsubItem = lviStaff.SubItems.Add(Format(nStaffTotalWage, "0.00"))
                            xSubsubItem.BackColor = Drawing.Color.DarkSeaGreen
                            xSubsubItem.ForeColor = Drawing.Color.White

                            iColumnsIncluded += 1

                        End If

                        nTotalCost += nStaffTotalWage

                    End If
                End If
            Next

            ' Add extra spread (bonus) amount if required
            If GlobalSettings.Roster.SpreadAmountAcrossBudgets Then
                ' Add amount to each day
                Dim nSpreadAmount As Single
                ' The bonus is split into equal daily parts rounded to cents, and the rounding
                ' remainder goes to the last day. For example, 100 over 7 days gives 14.29 per
                ' day, and 100 − 14.29 × 6 = 14.26 for the last day, so the seven cells still add
                ' up to 100.
                nSpreadAmount = Math.Round(GlobalSettings.Roster.SpreadAmountAcrossBudgets / IIf(GarviDex.FortnightlyRoster, 14, 7), 2)
                Dim nSpreadAmountFirstDay As Single = GlobalSettings.Roster.SpreadAmountAcrossBudgets - (nSpreadAmount * IIf(GarviDex.FortnightlyRoster, 13, 6))

                Dim lviLastChild As ListViewItem = lvw.Items.Add("Spread Amount Across Budget (Bonus)")

                ' The bonus row is placed after all staff rows and takes its shading from the row
                ' count that follows them, so it continues the alternating pattern.
                If iColumnsIncluded Mod 2 = 0 Then
                    lviLastChild.BackColor = Drawing.Color.FromArgb(Colours.Standard.AlternateRowBackColour)
                End If
                lviLastChild.UseItemStyleForSubItems = False
                Dim xSubsubItem As ListViewItem.ListViewSubItem = Nothing
                ' The empty sub-item fills the pay group column so that the day amounts line up
                ' under the day headers.
                xSubsubItem = lviLastChild.SubItems.Add("")
                If iColumnsIncluded Mod 2 = 0 Then xSubsubItem.BackColor = Drawing.Color.FromArgb(Colours.Standard.AlternateRowBackColour)
                Dim sngTotalSpread As Single = 0

                For d As Integer = 0 To 6
                    Dim sngSpreadAmount As Single = nSpreadAmount
                    ' In weekly mode, index 6 receives the remainder. In fortnightly mode, index
                    ' 13 is reached only in the second-week loop, so every day in this loop gets
                    ' the even share.
                    If d = IIf(GarviDex.FortnightlyRoster, 13, 6) Then sngSpreadAmount = nSpreadAmountFirstDay
                    sngTotalSpread += sngSpreadAmount
                    ' The bonus is also added into the per-day footer sums, so the footer day
                    ' totals include it.
                    dblTotals(d) += sngSpreadAmount
                    If sngSpreadAmount = 0 Then
                        xSubsubItem = lviLastChild.SubItems.Add("")
                    Else
                        xSubsubItem = lviLastChild.SubItems.Add(Format(sngSpreadAmount, "0.00"))
                    End If
                    If iColumnsIncluded Mod 2 = 0 Then
                        xSubsubItem.BackColor = Drawing.Color.FromArgb(Colours.Standard.AlternateRowBackColour)
                    End If
                Next

                If GarviDex.FortnightlyRoster Then

                    ' Each week total cell shows half of the configured bonus. dblTotal1 and
                    ' dblTotal2 are each increased by that half instead of by the sum of the
                    ' week's daily cells.
                    xSubsubItem = lviLastChild.SubItems.Add(Format(GlobalSettings.Roster.SpreadAmountAcrossBudgets / 2, "0.00"))
                    dblTotal1 += GlobalSettings.Roster.SpreadAmountAcrossBudgets / 2
                    xSubsubItem.BackColor = Drawing.Color.DarkSeaGreen
                    xSubsubItem.ForeColor = Drawing.Color.White

                    For d As Integer = 7 To 13
                        Dim sngSpreadAmount As Single = nSpreadAmount
                        If d = IIf(GarviDex.FortnightlyRoster, 13, 6) Then sngSpreadAmount = nSpreadAmountFirstDay
                        sngTotalSpread += sngSpreadAmount
                        dblTotals(d) += sngSpreadAmount
                        If sngSpreadAmount = 0 Then
                            xSubsubItem = lviLastChild.SubItems.Add("")
                        Else
                            xSubsubItem = lviLastChild.SubItems.Add(Format(sngSpreadAmount, "0.00"))
                        End If
                        If iColumnsIncluded Mod 2 = 0 Then
                            xSubsubItem.BackColor = Drawing.Color.FromArgb(Colours.Standard.AlternateRowBackColour)
                        End If
                    Next
                    xSubsubItem = lviLastChild.SubItems.Add(Format(GlobalSettings.Roster.SpreadAmountAcrossBudgets / 2, "0.00"))
                    dblTotal2 += GlobalSettings.Roster.SpreadAmountAcrossBudgets / 2
                    xSubsubItem.BackColor = Drawing.Color.DarkSeaGreen
                    xSubsubItem.ForeColor = Drawing.Color.White

                End If
                ' The grand total cell shows the sum of the daily cells that were actually
                ' produced, and that same figure is added to nTotalCost.
                xSubsubItem = lviLastChild.SubItems.Add(Format(sngTotalSpread, "0.00"))
                xSubsubItem.BackColor = Drawing.Color.DarkSeaGreen
                xSubsubItem.ForeColor = Drawing.Color.White
                nTotalCost += sngTotalSpread

            End If

            ' Add footer
            Dim lviFooter As ListViewItem = lvw.Items.Add("Total Wages & Ob.")
            ' UseItemStyleForSubItems is left at its default here, so this colour scheme applies
            ' across the whole footer row.
            lviFooter.BackColor = Drawing.Color.DarkSeaGreen
            lviFooter.ForeColor = Drawing.Color.White
            lviFooter.SubItems.Add("")
            ' Each footer day cell shows the staff wages plus any bonus for that day. A zero sum
            ' is shown as a blank cell, like the staff rows.
            For d As Integer = 0 To 6
                If dblTotals(d) = 0 Then
                    lviFooter.SubItems.Add("")
                Else
                    lviFooter.SubItems.Add(Format(dblTotals(d), "0.00"))
                End If
            Next
            If GarviDex.FortnightlyRoster Then
                If dblTotal1 = 0 Then
                    lviFooter.SubItems.Add("")
                Else
                    lviFooter.SubItems.Add(Format(dblTotal1, "0.00"))
                End If
                For i As Integer = 7 To 13
                    If dblTotals(i) = 0 Then
                        lviFooter.SubItems.Add("")
                    Else
                        lviFooter.SubItems.Add(Format(dblTotals(i), "0.00"))
                    End If
                Next
                If dblTotal2 = 0 Then
                    lviFooter.SubItems.Add("")
                Else
                    lviFooter.SubItems.Add(Format(dblTotal2, "0.00"))
                End If
            End If
            ' nTotalCost covers every counted staff total and the bonus total, so it equals the
            ' sum of the grand total column above it.
            If nTotalCost = 0 Then
                lviFooter.SubItems.Add("")
            Else
                lviFooter.SubItems.Add(Format(nTotalCost, "0.00"))
            End If

        End If

    End Sub

End Module
End Namespace
