' Loads leave bookings and weekly clock-time records for one site into the class's LeaveCache and
' ClockTimeEntries fields, calling UnlockForm on ParentForm with ProgressCaption at the start and
' end of each load. The leave routine points the shared BridaToAPIv2_0 at this instance's
' BridaToAPIObj for one read and then puts it back. It can also trim requests to a date window.
' The clock-time routine builds one ClockTimes per seven-day block. It reads through the API when
' CheckSiteCode accepts SiteCode and from local dated clock files otherwise. In both cases it
' merges external clock data when the settings ask for it and drops entries whose staff are not in
' the site staff list.
#If CLOUDROSTER = 1 Or BRIDATO = 1 Then

Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clsSiteFiles

    ' Repeats ProgressCaption, GarviDexSettings, LeaveCache, ClockTimeEntries, SiteCode,
    ' ParentForm and BridaToAPIObj of clsSiteFiles.vb, the copies that are built.
#If False Then
    Dim ProgressCaption As String


    Dim GarviDexSettings As clGarviDexSettings
    Dim LeaveCache As clLeave
    Dim ClockTimeEntries As List(Of ClockTimes)

    Public SiteCode As String

    Dim ParentForm As System.Windows.Forms.Form
    Public Property BridaToAPIObj As ObsaTo.Core
#End If
    ''' <summary>
    ''' An argument equal to #1/1/1900# means "no date". LeaveCache is cleared before anything else,
    ''' so it stays Nothing when CheckSiteCode rejects SiteCode.
    ''' </summary>
    Sub _GetLeaveBookings_ForSite(Optional FromDate As DateTime = #1/1/1900#, Optional ToDate As DateTime = #1/1/1900#)

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        ' When settings are not loaded yet, EnsureSiteSettings fills them, and the form is
        ' unlocked again after that call.
        If GarviDexSettings Is Nothing Then
            EnsureSiteSettings()
            CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        End If

        Dim LeaveEvents1 As clLeave = Nothing
        Dim LeaveEvents0 As clLeave = Nothing

        LeaveCache = Nothing

        If CheckSiteCode(SiteCode) Then

            ' The shared BridaToAPIv2_0 holds this instance's BridaToAPIObj only while ReadLeave
            ' runs. The Finally restores the previous value even if the read throws.
            Dim PreviousAPI As ObsaTo.Core = _comodMain.BridaToAPIv2_0
            _comodMain.BridaToAPIv2_0 = BridaToAPIObj
            Try
                _comodSerialise.ReadLeave(ParentForm, LeaveEvents0, LeaveEvents1, False, "", True, True)
            Finally
                _comodMain.BridaToAPIv2_0 = PreviousAPI
            End Try

            ' Only the second leave output, LeaveEvents1, is kept; LeaveEvents0 is dropped.
            LeaveCache = LeaveEvents1

            ' Filtering needs both bounds set. With only one given, nothing is trimmed and staff
            ' codes are not remapped, because the remapping happens only inside this branch.
            If FromDate <> #1/1/1900# And ToDate <> #1/1/1900# Then
                Dim idxID As Integer
                Dim idxLvRq As Integer

                ' Both loops run backwards so that RemoveAt never shifts an item that has not been
                ' visited yet. Bounds are inclusive: a request dated exactly FromDate or ToDate
                ' stays.
                idxID = LeaveCache.Items.Count - 1
                While idxID >= 0

                    LeaveCache.Items(idxID).StaffCode = GetStaffIDFromOldCode(LeaveCache.Items(idxID).StaffCode)

                    idxLvRq = LeaveCache.Items(idxID).LeaveReqs.Count - 1
                    While idxLvRq >= 0

                        If LeaveCache.Items(idxID).LeaveReqs(idxLvRq).Date < FromDate Or LeaveCache.Items(idxID).LeaveReqs(idxLvRq).Date > ToDate Then
                            LeaveCache.Items(idxID).LeaveReqs.RemoveAt(idxLvRq)
                        End If

                        idxLvRq -= 1
                    End While

                    ' A staff item whose requests were all trimmed away is removed as a whole.
                    If LeaveCache.Items(idxID).LeaveReqs.Count = 0 Then
                        LeaveCache.Items.RemoveAt(idxID)
                    End If

                    idxID -= 1
                End While

            End If

        End If

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

    End Sub

    ''' <summary>
    ''' If ToDate is not given, it becomes one year past the current time. The result replaces
    ''' ClockTimeEntries, with one ClockTimes added per block.
    ''' </summary>
    Sub _GetClockTimes_ForSite(Optional DoNotIgnoreMobileClocktimes As Boolean = False, Optional FromDate As DateTime = #1/1/1900#, Optional ToDate As DateTime = #1/1/1900#)


        Dim Stafflist As StaffList = Site_Stafflist()
        Dim ArchivingYearAgoPeriods As List(Of String)

        ClockTimeEntries = New List(Of ClockTimes)

        If ToDate = #1/1/1900# Then
            ToDate = GetCurrentTime().AddYears(1)
        End If

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        If CheckSiteCode(SiteCode) Then

            Dim WeekDate As DateTime = FromDate
            Dim ClockTimesRequested As ClockTimes
            Dim ExternalClockTimes As ClockTimes
            Dim NewClockTimes_V0 As clClockTimes
            Dim ExternalClockTimes_V0 As clClockTimes
            Dim DayDate As DateTime
            Dim ExtDayDate As DateTime
            Dim x2 As String
            Dim strStaffID As String

            ' Each pass covers WeekDate through WeekDate+6 and then advances seven days. Example:
            ' with ToDate 17 days after FromDate, blocks start at days 0, 7 and 14. Since 14 <=
            ' 17, the last block runs to day 20, past ToDate.
            While WeekDate <= ToDate

                ClockTimesRequested = New ClockTimes

                ' If the read fails, the empty ClockTimes made above is still added at the end of
                ' the pass.
                If ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Nothing, SiteCode, WeekDate, WeekDate.AddDays(6), Nothing, ClockTimesRequested, True, False) Then

                    For iDay As Integer = 0 To ClockTimesRequested.Days.Count - 1
                        DayDate = ClockTimesRequested.StartDate.AddDays(iDay)
                        ' Each StaffId is mapped through GetStaffIDFromOldCode. An entry whose
                        ' mapped ID is not in Stafflist is removed; otherwise its StaffId becomes
                        ' the mapped value. An exception on one entry leaves that entry unchanged
                        ' and moves on to the next.
                        For idxE As Integer = ClockTimesRequested.Days(DayDate).Entries.Count - 1 To 0 Step -1
                            Try
                                x2 = GetStaffIDFromOldCode(CStr(ClockTimesRequested.Days(DayDate).Entries(idxE).StaffId))
                                If IndexOfStaff(Stafflist, x2, True) < 0 Then
                                    ClockTimesRequested.Days(DayDate).Entries.RemoveAt(idxE)
                                Else
                                    ClockTimesRequested.Days(DayDate).Entries(idxE).StaffId = CLng(x2)
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    Next

                End If

                ' The API week and the external week are both converted to clClockTimes, merged
                ' for the current staff, and converted back. The merged result then gets the same
                ' staff filter, since it may hold external entries. If the external read fails,
                ' the API week is kept as it was.
                If _comodFiles.GarviDex.ReadClockTimesFromExternalLocation Then

                    ExternalClockTimes = Nothing

                    If ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Nothing, _comodFiles.GarviDex.ExternalClockFileUsername, WeekDate, WeekDate.AddDays(6), Nothing, ExternalClockTimes, False, False) Then

                        ExternalClockTimes_V0 = CType(ConvertClockTimesForPrintingRange(ExternalClockTimes, WeekDate, WeekDate.AddDays(6)), clClockTimes)
                        NewClockTimes_V0 = CType(ConvertClockTimesForPrintingRange(ClockTimesRequested, WeekDate, WeekDate.AddDays(6)), clClockTimes)
                        NewClockTimes_V0 = _comodMain.MergeClockTimes(App.RosterHelpers.CurrentStaff, NewClockTimes_V0, ExternalClockTimes_V0)
                        ClockTimesRequested = _ConvertV0ClockTimesToV2(NewClockTimes_V0)

                        For idxD As Integer = 0 To ClockTimesRequested.Days.Count - 1
                            ExtDayDate = ClockTimesRequested.StartDate.AddDays(idxD)
                            For idxEnt As Integer = ClockTimesRequested.Days(ExtDayDate).Entries.Count - 1 To 0 Step -1
                                Try
                                    strStaffID = GetStaffIDFromOldCode(CStr(ClockTimesRequested.Days(ExtDayDate).Entries(idxEnt).StaffId))
                                    If IndexOfStaff(Stafflist, strStaffID, True) < 0 Then
                                        ClockTimesRequested.Days(ExtDayDate).Entries.RemoveAt(idxEnt)
                                    Else
                                        ClockTimesRequested.Days(ExtDayDate).Entries(idxEnt).StaffId = CLng(strStaffID)
                                    End If
                                Catch ex As Exception
                                End Try
                            Next
                        Next

                    End If

                End If

                ClockTimeEntries.Add(ClockTimesRequested)

                WeekDate = WeekDate.AddDays(7)
            End While

            CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        Else

            ' This branch runs when CheckSiteCode rejects SiteCode; clock data then comes from the
            ' local clock file list.
            ArchivingYearAgoPeriods = New List(Of String)
            ArchivingYearAgoPeriods = _comodSerialise.GetLocalClockFileList()

            Dim FileNameParts As String()

            ' A name is kept only if splitting on dots gives exactly two parts and the first part
            ' is a date. For example, "<date>.ext" is kept, while "notes.txt" and "a.b.c" are
            ' dropped.
            For idx As Integer = ArchivingYearAgoPeriods.Count - 1 To 0 Step -1
                FileNameParts = ArchivingYearAgoPeriods(idx).Split("."c)
                If FileNameParts.Length <> 2 Then
                    ArchivingYearAgoPeriods.RemoveAt(idx)
                ElseIf Not IsDate(FileNameParts(0)) Then
                    ArchivingYearAgoPeriods.RemoveAt(idx)
                End If
            Next

            ' Sorting oldest first means ClockTimeEntries is filled in date order, one entry per
            ' file.
            ArchivingYearAgoPeriods.Sort(AddressOf CompareDottedPrefix)

            For idxISO As Integer = 0 To ArchivingYearAgoPeriods.Count - 1

                Dim StartWeekDate As DateTime = ArchivingYearAgoPeriods(idxISO).Split(".")(0)
                Dim FileStartDate As DateTime = StartWeekDate

                Dim bRestoreStartingWD As Boolean = False
                Dim GarvidexStartingWDOriginal As Integer = _comodFiles.GarviDex.StartingWeekDayIndex

                ' When the file's start date is not at day index 0, the shared
                ' StartingWeekDayIndex is shifted for this read and restored after the week is
                ' added. Example: with the index at 2 and both day-index functions giving 3, 3+2=5
                ' <= 7, so the index becomes 5.
                If GetDayIndexFor(StartWeekDate) <> 0 Then
                    bRestoreStartingWD = True
                    If _comodMain.GetDayIndex(StartWeekDate) + _comodFiles.GarviDex.StartingWeekDayIndex <= 7 Then
                        _comodFiles.GarviDex.StartingWeekDayIndex += GetDayIndexFor(StartWeekDate)
                    Else
                        _comodFiles.GarviDex.StartingWeekDayIndex -= GetDayIndexFor(StartWeekDate)
                    End If
                End If

                Dim ClocktimesCustom As clClockTimes = New clClockTimes
                Dim ConvertedClockTimes As ClockTimes = Nothing
                Dim iClockTimes As Integer = -1

                ' The file read replaces the new clClockTimes, and its WeekStartDate is then set
                ' to the date taken from the file name.
                ClocktimesCustom = _comodSerialise.ReadLocalClockFile(SiteCode, FileStartDate, False, iClockTimes, False, True)

                ClocktimesCustom.WeekStartDate = StartWeekDate

                If _comodFiles.GarviDex.ReadClockTimesFromExternalLocation Then

                    Dim ExternalWeek As ClockTimes = Nothing
                    ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Nothing, _comodFiles.GarviDex.ExternalClockFileUsername, FileStartDate, FileStartDate.AddDays(6), Nothing, ExternalWeek, False, False)

                    ' The external week is converted and merged into the file's week using the
                    ' file's start date.
                    Dim ExternalWeek_V0 As clClockTimes = CType(ConvertWeekClockTimesForPrinting(ExternalWeek, FileStartDate), clClockTimes)
                    ClocktimesCustom = _comodMain.MergeClockTimes(App.RosterHelpers.CurrentStaff, ClocktimesCustom, ExternalWeek_V0)

                    ' Days are indexed by position here, not by date. Entries outside Stafflist
                    ' are removed, but unlike the API path the kept StaffCode values are not
                    ' rewritten.
                    For idxClockTm As Integer = 0 To ClocktimesCustom.Days.Count - 1
                        For idxEnt As Integer = ClocktimesCustom.Days(idxClockTm).Entries.Count - 1 To 0 Step -1
                            Dim strLocalStaffID As String = GetStaffIDFromOldCode(ClocktimesCustom.Days(idxClockTm).Entries(idxEnt).StaffCode)
                            If StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(Stafflist, strLocalStaffID, True) < 0 Then
                                ClocktimesCustom.Days(idxClockTm).Entries.RemoveAt(idxEnt)
                            End If
                        Next
                    Next

                End If

                ConvertedClockTimes = _ConvertV0ClockTimesToV2(ClocktimesCustom)
                ClockTimeEntries.Add(ConvertedClockTimes)

                If bRestoreStartingWD Then
                    _comodFiles.GarviDex.StartingWeekDayIndex = GarvidexStartingWDOriginal
                End If

            Next

            CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        End If

    End Sub


    ''' <summary>Orders "date.ext" file names by the date before the dot, oldest first.</summary>
    Private Shared Function CompareDottedPrefix(ByVal first As String, ByVal second As String) As Integer
        ' CDate on each prefix relies on the IsDate filter above, which lets through only names
        ' whose prefix is a date.
        Return Date.Compare(CDate(first.Split("."c)(0)), CDate(second.Split("."c)(0)))
    End Function

End Class
End Namespace
#End If
