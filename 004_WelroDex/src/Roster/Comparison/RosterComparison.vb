' Compares two rosters and reshapes roster data for display and lookup. The SolriNia and ObsaTo
' roster variants are first converted to clRoster with ConvertToclRosterForPrinting. They then go
' through GetRosterDifferences, which writes each staff member's splits per day as text for both
' rosters, compares the texts, and returns report text keyed by staff code. The HasDifferences
' wrappers only count that result. The day loops cover 7 or 14 days, set by
' _comodFiles.GarviDex.FortnightlyRoster. Other helpers group rows or splits by staff, index staff
' by department and week, format names, and look up dates in a cached Sportal table.
Option Strict On
Option Explicit On

Imports WelroDex

Namespace RosterComparisons
    Module RosterComparison

        'True if the roster's start date is among the finalised rosters
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Public Function Finalised(ByVal Item As clRoster) As Boolean
            ' A Nothing or empty FinalisedRosters list gives False. The start date is reduced with
            ' .Date, so its time of day never affects the lookup.
            Finalised = False
            If (_comodFiles.FinalisedRosters IsNot Nothing) Then
                If (_comodFiles.FinalisedRosters.Count = 0) Then
                    Finalised = False
                ElseIf (_comodFiles.FinalisedRosters.ContainsDate(Item.RosterStartDate.Date)) Then
                    Finalised = True
                End If
            End If
        End Function

        'True if the roster's start date is among the finalised rosters
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Public Function Finalised(ByVal Item As SolriNia.Core.Roster) As Boolean
            ' Same rule as the clRoster overload, but reads StartDate instead of RosterStartDate.
            Finalised = False
            If (_comodFiles.FinalisedRosters IsNot Nothing) Then
                If (_comodFiles.FinalisedRosters.Count = 0) Then
                    Finalised = False
                ElseIf (_comodFiles.FinalisedRosters.ContainsDate(Item.StartDate.Date)) Then
                    Finalised = True
                End If
            End If
        End Function

        '
        ' Rosters may show different paid hours.
        '
        Public Function HasDifferences(ByVal a As clRoster, ByVal b As clRoster, ByVal tDeps As List(Of String)) As Boolean
            ' Builds the full per-staff report only to count it, so it costs as much as
            ' GetRosterDifferences. The count is the number of staff with at least one changed
            ' day.
            Return (GetRosterDifferences(a, b, tDeps).Count > 0)
        End Function
        Public Function HasDifferencesV1_0(ByVal a As SolriNia.Core.Roster, ByVal b As SolriNia.Core.Roster, ByVal tDeps As List(Of String)) As Boolean
            Return (GetRosterDifferencesV1_0(a, b, tDeps).Count > 0)
        End Function
        Public Function HasDifferencesV2_1(ByVal a As ObsaTo.Core.Roster, ByVal b As ObsaTo.Core.Roster, ByVal tDeps As List(Of String)) As Boolean
            Return (GetRosterDifferencesV2_1(a, b, tDeps).Count > 0)
        End Function

        ''' <summary>
        ''' True when the roster differs from the copy published for its start date, within the
        ''' departments the user can reach.
        ''' </summary>
        Public Function HasRosterChanges(ByVal r As ObsaTo.Core.Roster) As Boolean
            ' The published snapshot is the first roster and r is the second, so the report's
            ' first text shows the published state.
            Dim published As ObsaTo.Core.Roster = WelroDex.modRosterPublishing.GetPublishedRosterSnapShot(WelroDex.Cloud.Session.modSession.Username, r.StartDate, True)
            ' An empty AccessibleDepartments list compares every department, because
            ' GetRosterDifferences only filters when tDeps has items.
            Return HasDifferencesV2_1(published, r, WelroDex._comodFiles.Access.AccessibleDepartments())
        End Function


        Public Function GetRosterDifferences(ByVal a As clRoster, ByVal b As clRoster, ByVal tDeps As List(Of String)) As Generic.SortedList(Of String, String)
            Dim tChange As New Generic.SortedList(Of String, DifferenceCell)
            ' Index 0 fills FirstRosterText and index 1 fills SecondRosterText, which keeps the
            ' two sides apart in each DifferenceCell.
            Dim tStaff(1) As clRoster
            tStaff(0) = a
            tStaff(1) = b
            ' A missing second roster becomes an empty one with a's start date, so every rostered
            ' day in a shows against "No Hours". Parameter a itself must not be Nothing.
            If (b Is Nothing) Then
                b = New clRoster()
                b.RosterStartDate = a.RosterStartDate ' Sets the empty roster to same dates as the first roster
                tStaff(1) = b
            Else
                _comodMain.Clone(b)
            End If
            For sStaffCar As Integer = 0 To tStaff.Length - 1
                Dim tUse As clRoster = tStaff(sStaffCar)
                ' The upper bound is day index 13 for fortnightly rosters and 6 otherwise, so
                ' rawDays must hold at least that many days.
                For iDay As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                    Dim tDay As clRoster.clDay = tUse.rawDays(iDay)
                    For iStaffIndex As Integer = 0 To tDay.Rows.Count - 1
                        Dim tRow As clRoster.clRow = tDay.Rows(iStaffIndex)
                        Dim tStaffCode As String = tRow.StaffCode
                        Dim tSplits As clRoster.clSplits = tRow.Splits
                        Dim tSummary As String = ""
                        Dim tKey As String               ' This is the key for our changes array
                        For z As Integer = 0 To tSplits.Count - 1
                            If (tSplits(z).Span.Minutes > 0) Then
                                ' An empty tDeps keeps all departments. Otherwise only splits in a
                                ' listed department enter the summary.
                                If (tDeps.Count = 0) OrElse (tDeps.Contains(tSplits(z).Department)) Then
                                    ' Each kept split becomes the span text, then "~Dept|Role~",
                                    ' then a line feed. With department "D1" and role "R" the tag
                                    ' is "~D1|R~". With an empty role it is "~D1~".
                                    Dim tPart As String = "~" & tSplits(z).Department & _
                                    If(tSplits(z).RoleType <> "", "|" & tSplits(z).RoleType, "") & "~"
                                    Dim tTimes As String = tSplits(z).Span.ToString()
                                    tSummary &= tTimes & tPart & vbLf
                                End If
                            End If
                        Next
                        ' The key is staff code, "~", then day index: staff "S7" on day 3 gives
                        ' "S7~3". A cell is created even when the staff member appears in only one
                        ' roster. The other side then stays Nothing and later reads as "No Hours".
                        tKey = tStaffCode & "~" & iDay.ToString()
                        If (tChange.ContainsKey(tKey) = False) Then
                            Dim r As New DifferenceCell
                            tChange.Add(tKey, r)
                        End If

                        ' If the same staff code has two rows on one day, the later row's summary
                        ' replaces the earlier one for that side.
                        If (sStaffCar = 0) Then
                            tChange(tKey).FirstRosterText = tSummary
                        Else
                            tChange(tKey).SecondRosterText = tSummary
                        End If

                    Next
                    tDay = Nothing
                Next
                tUse = Nothing
            Next
            '
            '    Now me run a few checks. The user will want a summary text of changes. 
            '
            Dim tTextChanges As New SortedList(Of String, String)          ' This is our return variable
            ' The report template is three message texts with a "~~ROWS~~" marker between the
            ' second and third. Each staff member's changed-day rows are put in at that marker.
            Dim tReportFormat As String = StringTable.StringTable.GetMessageText(244468)
            tReportFormat &= StringTable.StringTable.GetMessageText(244548)
            tReportFormat &= "~~ROWS~~"
            tReportFormat &= StringTable.StringTable.GetMessageText(244708)
            ' Keys are sorted as strings, so in a fortnight "S7~10" comes before "S7~2". Rows are
            ' appended in that order, not in day order.
            For bx As Integer = 0 To tChange.Count - 1         ' tChange = list of rosters written out in text form
                Dim tName As String = tChange.Keys.Item(bx)    ' Key = staff code & "~" & day index
                Dim tStaffCode As String = tName.Split("~"c)(0)
                Dim tDayFrag As String = tName.Split("~"c)(1)
                ' The date comes from b's start date plus the day index. When b was Nothing, b
                ' took a's start date.
                Dim tD As Date = b.RosterStartDate.AddDays(Val(tDayFrag))

                Dim tText1 As String = tChange(tName).FirstRosterText
                If tText1 Is Nothing Then tText1 = ""
                ' Trailing line feeds are trimmed so the last split adds no separator. An empty
                ' summary then becomes "No Hours", and a day with no hours on both sides compares
                ' equal and is dropped.
                tText1 = tText1.TrimEnd(ControlChars.Lf)
                Dim tText2 As String = tChange(tName).SecondRosterText
                If tText2 Is Nothing Then tText2 = ""

                tText2 = tText2.TrimEnd(ControlChars.Lf)
                tText1 = If(tText1 = "", "No Hours", tText1)
                tText2 = If(tText2 = "", "No Hours", tText2)
                ' The comparison is exact text. The same splits listed in a different order still
                ' count as a change.
                If (tText2 <> tText1) Then                     ' Perform the check we need.
                    Dim tRow As String = StringTable.StringTable.GetMessageText(244760)
                    ' Three placeholders in the row template are filled: the day's date in a
                    ' message-text format, and each side's split lines joined with a message-text
                    ' separator in place of line feeds.
                    tRow = tRow.Replace(StringTable.StringTable.GetMessageText(244874), tD.ToString(StringTable.StringTable.GetMessageText(72574)))
                    tRow = tRow.Replace(StringTable.StringTable.GetMessageText(244892), tText1.Replace(vbLf, StringTable.StringTable.GetMessageText(12504)))
                    tRow = tRow.Replace(StringTable.StringTable.GetMessageText(244908), tText2.Replace(vbLf, StringTable.StringTable.GetMessageText(12504)))
                    '
                    ' Aggregate the changed days per staff member
                    If (tTextChanges.ContainsKey(tStaffCode) = False) Then
                        tTextChanges.Add(tStaffCode, tRow)
                    Else
                        tTextChanges(tStaffCode) &= tRow
                    End If
                End If
            Next
            '
            '   We have to now build a report
            '
            For bx As Integer = 0 To tTextChanges.Count - 1
                Dim tStaffKey As String = tTextChanges.Keys.Item(bx)
                Dim tRowData As String = tTextChanges(tStaffKey)
                Dim tRoster As String = tReportFormat
                tRoster = tRoster.Replace("~~ROWS~~", tRowData)
                tTextChanges(tStaffKey) = tRoster
            Next
            GetRosterDifferences = tTextChanges
        End Function

        ''' <summary>
        ''' Both rosters are converted with their own start dates before the shared comparison. When
        ''' b is missing, the second side is a new roster built from a's start date.
        ''' </summary>
        Public Function GetRosterDifferencesV1_0(ByVal a As SolriNia.Core.Roster, ByVal b As SolriNia.Core.Roster, ByVal tDeps As List(Of String)) As Generic.SortedList(Of String, String)

            Dim newB As SolriNia.Core.Roster
            If b Is Nothing Then
                newB = New SolriNia.Core.Roster(a.StartDate)
            Else
                ' The conversion below reads the result of _comodMain.Clone, not b as passed in.
                newB = _comodMain.Clone(Of SolriNia.Core.Roster)(b)
            End If

            Dim aa As clRoster = WelroDex.RosterUtilsv1_0.modAPIRosterv1_0.ConvertToclRosterForPrinting(a.StartDate, a)
            Dim bb As clRoster = WelroDex.RosterUtilsv1_0.modAPIRosterv1_0.ConvertToclRosterForPrinting(newB.StartDate, newB)

            Return GetRosterDifferences(aa, bb, tDeps)
        End Function

        Public Function GetRosterDifferencesV2_1(ByVal a As ObsaTo.Core.Roster, ByVal b As ObsaTo.Core.Roster, ByVal tDeps As List(Of String)) As Generic.SortedList(Of String, String)

            Dim newB As ObsaTo.Core.Roster
            If b Is Nothing Then
                ' When b is missing, the empty second roster spans a's start and end dates.
                newB = New ObsaTo.Core.Roster(a.StartDate, a.EndDate)
            Else
                newB = _comodMain.Clone(Of ObsaTo.Core.Roster)(b)
            End If

            Dim aa As clRoster = WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(a.StartDate, a)
            Dim bb As clRoster = WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(newB.StartDate, newB)

            Return GetRosterDifferences(aa, bb, tDeps)

        End Function

        ''' <summary>
        ''' Each staff code maps to a list of 7 or 14 rows indexed by day. Days where that staff
        ''' member has no row hold a new empty clRow. If the staff member has two rows on one day,
        ''' the later row wins. Reads Days, whereas GetRosterDifferences reads rawDays.
        ''' </summary>
        Public Function GroupRowsByStaff(ByVal RawRoster As clRoster) As SortedList(Of String, List(Of clRoster.clRow))
            Dim compressedSorted As New SortedList(Of String, List(Of clRoster.clRow))

            Dim tRSort As clRoster = RawRoster

            For iDay As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                For iStaffIndex As Integer = 0 To tRSort.Days(iDay).Rows.Count - 1
                    Dim tStaffCode As String = tRSort.Days(iDay).Rows(iStaffIndex).StaffCode
                    If (compressedSorted.ContainsKey(tStaffCode) = False) Then
                        compressedSorted.Add(tStaffCode, New List(Of clRoster.clRow))
                        ' Pre-filling every day slot means the Item(iDay) assignment below is
                        ' always in range, whichever day the staff member first appears on.
                        For iNew As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                            compressedSorted(tStaffCode).Add(New clRoster.clRow)
                        Next
                    End If
                    compressedSorted(tStaffCode).Item(iDay) = tRSort.Days(iDay).Rows(iStaffIndex)
                Next
            Next
            tRSort = Nothing
            Return compressedSorted
        End Function

        'Collapses a roster into an ordered list
        Public Function GroupRowsByStaffV1_0(ByVal Roster As SolriNia.Core.Roster) As SortedList(Of String, List(Of clRoster.clRow))
            Return GroupRowsByStaff(WelroDex.RosterUtilsv1_0.modAPIRosterv1_0.ConvertToclRosterForPrinting(Roster.StartDate, Roster))
        End Function

        'Collapses a roster into an ordered list
        Public Function GroupRowsByStaffV2_1(ByVal Roster As ObsaTo.Core.Roster) As SortedList(Of String, List(Of clRoster.clRow))
            Return GroupRowsByStaff(WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(Roster.StartDate, Roster))
        End Function

        ''' <summary>
        ''' Always spans 14 days from StartDate, whatever the fortnightly setting. Dates missing
        ''' from Days are skipped. Each staff code gets an entry for all 14 dates, and dates without
        ''' a shift keep an empty split list.
        ''' </summary>
        Public Function GroupSplitsByStaffAndDate(ByVal Roster As ObsaTo.Core.Roster) As SortedList(Of String, SortedList(Of Date, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split)))

            Dim tCompressedSortedWithSplits As New SortedList(Of String, SortedList(Of Date, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split)))

            For i As Integer = 0 To 13
                Dim thisDate As Date = Roster.StartDate.Date.AddDays(i)
                If Roster.Days.Items.ContainsKey(thisDate) Then
                    Dim rDay As ObsaTo.Core.Roster.Day = Roster.Days(thisDate)
                    For s As Integer = 0 To rDay.Shifts.Count - 1
                        Dim tStaffCode As String = rDay.Shifts(s).StaffCode
                        Dim tSplits As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split) = rDay.Shifts(s).Splits
                        If (tCompressedSortedWithSplits.ContainsKey(tStaffCode) = False) Then
                            tCompressedSortedWithSplits.Add(tStaffCode, New SortedList(Of Date, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split)))
                            'setup the splits for each staff member
                            For iNewDate As Integer = 0 To 13
                                tCompressedSortedWithSplits(tStaffCode).Add(Roster.StartDate.Date.AddDays(iNewDate).Date, New ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split))
                            Next
                        End If
                        ' The cloned split list replaces the day's entry, and the sort on the next
                        ' line is applied to that clone. With several shifts for one staff member
                        ' on one date, only the last one's splits remain.
                        tCompressedSortedWithSplits(tStaffCode).Item(thisDate) = _comodMain.Clone(rDay.Shifts(s).Splits)
                        tCompressedSortedWithSplits(tStaffCode).Item(thisDate).Sort(Function(x, y) x.StartTime.CompareTo(y.StartTime))
                    Next
                End If
            Next
            Return tCompressedSortedWithSplits
        End Function

        'Returns whether the first day of the roster is published; False if
        'that day can't be read.
        Public Function IsPublished(ByVal r As ObsaTo.Core.Roster) As Boolean
            Try
                ' Only the first day is checked. Any exception, such as a missing day or a Nothing
                ' roster, gives False.
                Return r.Days(r.StartDate.Date).Published
            Catch ex As Exception
                Return False
            End Try
        End Function

        'Returns whether any group of the PayGroup has accruals
        Public Function HasGroupAccruals(ByVal g As ObsaTo.Core.PayGroup) As Boolean
            ' A PayGroup with no groups returns False.
            For INDEX As Integer = 0 To g.Groups.Count - 1
                If g.Groups(INDEX).Accruals.Count > 0 Then
                    Return True
                End If
            Next
            Return False
        End Function

        'Returns false if all roles are disabled for booking for the PayGroup
        'variable passed in.
        Public Function HasBookableRole(ByVal g As ObsaTo.Core.PayGroup) As Boolean
            ' A PayGroup with no roles returns False.
            For INDEX As Integer = 0 To g.Roles.Count - 1
                If (g.Roles(INDEX).AllowBook = True) Then
                    Return True
                End If
            Next
            Return False
        End Function

        'Returns the staff members rostered in each department
        Public Function BuildDepartmentStaffIndex(ByVal Roster As ObsaTo.Core.Roster, ByVal cX As ObsaTo.Core.GarviDexSettings) As SortedList(Of String, SortedList(Of String, List(Of String)))
            'This function collapses all roles into a big list of staff under their appropriate department
            Dim ReturnVal As New SortedList(Of String, SortedList(Of String, List(Of String)))
            ' Each department maps to two staff lists added under message-text keys but read by
            ' "1" or "2". The Item lookup throws unless those are the keys added.
            Dim lastStartingDay As Integer = 6
            If cX.FortnightlyRoster Then lastStartingDay = 13
            Dim iWeek As Integer = 1
            For IDay As Integer = 0 To lastStartingDay
                ' Day indexes 0 to 6 go to week 1 and 7 to 13 go to week 2. The switch is only
                ' reached when the roster is fortnightly.
                If IDay = 7 Then iWeek = 2
                ' Every day in range must exist in Roster.Days for this lookup.
                Dim rDay As ObsaTo.Core.Roster.Day = Roster.Days(Roster.StartDate.AddDays(IDay))
                For iStaffIndex As Integer = 0 To rDay.Shifts.Count - 1
                    Dim shift = rDay.Shifts(iStaffIndex)
                    If (shift.Splits.Count > 0) Then
                        For iSplit As Integer = 0 To shift.Splits.Count - 1
                            Dim tDepartment As String = shift.Splits(iSplit).Department
                            If (ReturnVal.ContainsKey(tDepartment) = False) Then
                                ReturnVal.Add(tDepartment, New SortedList(Of String, List(Of String)))
                                ReturnVal(tDepartment).Add(StringTable.StringTable.GetMessageText(50742), New List(Of String))
                                ReturnVal(tDepartment).Add(StringTable.StringTable.GetMessageText(80294), New List(Of String))
                            End If
                            ' A staff member with several splits or shifts in one department and
                            ' week is listed once.
                            If (ReturnVal(tDepartment).Item(iWeek.ToString()).Contains(shift.StaffCode) = False) Then
                                ReturnVal(tDepartment).Item(iWeek.ToString()).Add(shift.StaffCode)
                            End If
                        Next
                    End If
                Next
                rDay = Nothing
            Next
            Return ReturnVal
        End Function


        'Builds the display name of a staff member
        Public Function FormatStaffName(ByVal se As ObsaTo.Core.StaffListItem, Optional ByVal bConvertToABA As Boolean = False, Optional ByVal bMatchPDF As Boolean = False) As String
            Dim retval As String = ""
            ' A set termination date puts a message-text prefix in front of the name.
            If se.TerminationDate.Set Then
                retval = StringTable.StringTable.GetMessageText(16318)
            End If
            Dim tEmpty As String = ""
            ' With both names empty a message-text placeholder is used. tEmpty adds nothing to it.
            If se.Surname = "" AndAlso se.FirstName = "" Then
                retval = retval & tEmpty & StringTable.StringTable.GetMessageText(16810)
            ElseIf se.Surname = "" Then
                retval &= se.FirstName.Trim
            ElseIf se.FirstName = "" Then
                retval &= se.Surname.Trim
            ElseIf bConvertToABA Then
                retval = retval & se.Surname.Trim & StringTable.StringTable.GetMessageText(16830) & se.FirstName.Trim
            Else
                retval = retval & se.FirstName.Trim & " " & se.Surname.Trim
            End If
            ' Non-payroll staff are wrapped in message-text markers, except when bMatchPDF is set.
            If se.IsNonPayroll Then
                If Not bMatchPDF Then
                    retval = StringTable.StringTable.GetMessageText(16838) & retval & StringTable.StringTable.GetMessageText(16844)
                End If
            End If

            Return retval
        End Function

        'Returns the first matching date from the cached Sportal table for the
        'entry's staff member and dates
        Public Function GetLastSportalDate(ByVal Item As clAvailability.Entry, ByVal sStaff As String) As Date
            Dim rps() As DataRow
            Dim sql As String = ""
            Dim u As New Utils

            ' Entries that ended more than 100 days ago return Nothing, which for Date is its
            ' default value.
            If Item.EndDate < Now.AddDays(-100) Then
                Return Nothing
            End If

            ' Single quotes in the staff code are doubled for the SQL literal, and a Nothing staff
            ' code is treated as empty.
            sql = StringTable.StringTable.GetMessageText(244924) & If(sStaff, "").Replace("'", "''") & StringTable.StringTable.GetMessageText(32296)
            ' Static keeps the table loaded for the last sStaff. It is reloaded when sStaff changes
            ' or while it is still Nothing.
            Static rp As DataTable = Get_SportalTable(sql)
            Static rpSql As String = sql
            If rp Is Nothing OrElse rpSql <> sql Then
                rp = Get_SportalTable(sql)
                rpSql = sql
            End If

            ' The row filter matches the entry's staff code and compares against its start and end
            ' dates. The dates use a message-text format, and each value is quoted through Utils.
            Dim tFilter As String = StringTable.StringTable.GetMessageText(245064) & u.Squote(u.EscapeSql(Item.StaffCode))
            tFilter = tFilter & StringTable.StringTable.GetMessageText(245106) & u.Squote(Item.StartDate.ToString(StringTable.StringTable.GetMessageText(12760)))
            tFilter = tFilter & StringTable.StringTable.GetMessageText(245142) & u.Squote(Item.EndDate.ToString(StringTable.StringTable.GetMessageText(12760)))

            ' Select sorts by a message-text sort expression, and the first row's date column is
            ' returned. No matching row returns Nothing.
            rps = rp.Select(tFilter, StringTable.StringTable.GetMessageText(245174))

            If rps IsNot Nothing AndAlso rps.Length > 0 Then GetLastSportalDate = CDate(rps(0)(StringTable.StringTable.GetMessageText(245228))) Else GetLastSportalDate = Nothing
        End Function

        'True if the two lists share at least one item
        Public Function HasCommonItems(ByVal Start As List(Of String), ByVal Other As List(Of String)) As Boolean
            Dim A As List(Of String) = Nothing
            Dim B As List(Of String) = Nothing
            ' Looping over the shorter list and calling Contains on the longer one gives the same
            ' answer either way. An empty list gives False.
            If (Start.Count <= Other.Count) Then
                A = Start
                B = Other
            Else
                A = Other
                B = Start
            End If

            For i As Integer = 0 To A.Count - 1 Step 1
                If (B.Contains(A.Item(i))) Then Return True
            Next
            Return False

        End Function

        ''' <summary>
        ''' Holds one staff member's summary for one day from each roster. A side stays Nothing when
        ''' that roster had no row, and GetRosterDifferences treats that as "No Hours".
        ''' </summary>
        Private Class DifferenceCell
            Public FirstRosterText As String
            Public SecondRosterText As String
        End Class

    End Module
End Namespace
