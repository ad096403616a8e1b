' Loads the clock times for one timesheet period and splits them into a first week and, when
' timesheets are fortnightly, a second week. It can also read clock times from an external
' location and merge them into each week. It then fills blank department names from the global
' location list. GetClockTime reads through modAPIClockTimev2_0.Read, splits each week with
' ConvertToclClockTimesForPrinting and merges with MergeClockTimes. Results come back through the
' ByRef week parameters.
Imports WelroDex.ClockTimeUtilsv2_0

Namespace WelroDex
Partial Public Class frmViewTimesheet
    Inherits Form

    ''' <summary>
    ''' mclkWeek2 is assigned only for fortnightly timesheets. Otherwise it keeps the value the
    ''' caller passed in.
    ''' </summary>
    Protected Sub GetClockTime(ByVal SiteCode As String, ByVal TimesheetStartDate As Date, ByRef mclkWeek1 As clClockTimes, ByRef mclkWeek2 As clClockTimes)
        Dim qclk As ObsaTo.Core.ClockTimes
        Dim qclkExternal As ObsaTo.Core.ClockTimes
        Dim mclkExternalWeek1 As clClockTimes
        Dim mclkExternalWeek2 As clClockTimes
        Dim blnPromptDeptAtClockon As Boolean
        Dim blnShowDept As Boolean

        Dim mlstWeeks As List(Of clClockTimes)

        'load Clock  Times
        qclk = Nothing
        ' The read range ends at the start date plus 14 days for fortnightly timesheets, or plus 7
        ' otherwise. If the read fails, the method exits and leaves both weeks as they were passed
        ' in.
        If Not modAPIClockTimev2_0.Read(Me, SiteCode, TimesheetStartDate, TimesheetStartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 14, 7)), Nothing, qclk, True, False) Then
            Exit Sub
        End If

        ' Week 1 spans offsets 0 to 6. For example, a Monday start runs through the following
        ' Sunday, and week 2 spans offsets 7 to 13.
        mclkWeek1 = ConvertToclClockTimesForPrinting(qclk, TimesheetStartDate, TimesheetStartDate.AddDays(6))

        If GarviDex.FortnightlyTimesheet Then
            mclkWeek2 = ConvertToclClockTimesForPrinting(qclk, TimesheetStartDate.AddDays(7), TimesheetStartDate.AddDays(13))
        End If

        'load Clock Times from the external location and merge them in
        If GarviDex.ReadClockTimesFromExternalLocation Then

            qclkExternal = Nothing
            ' Unlike the primary read, the return value of this read is not checked before its
            ' times are converted.
            modAPIClockTimev2_0.Read(Me, GarviDex.ExternalClockFileUsername, TimesheetStartDate, TimesheetStartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 14, 7)), Nothing, qclkExternal, True, False)

            mclkExternalWeek1 = ConvertToclClockTimesForPrinting(qclkExternal, TimesheetStartDate, TimesheetStartDate.AddDays(6))

            ' The merged result replaces week 1, so later steps see local and external times
            ' together.
            mclkWeek1 = MergeClockTimes(App.RosterHelpers.CurrentStaff, mclkWeek1, mclkExternalWeek1)

            If GarviDex.FortnightlyTimesheet Then

                mclkExternalWeek2 = ConvertToclClockTimesForPrinting(qclkExternal, TimesheetStartDate.AddDays(7), TimesheetStartDate.AddDays(13))

                mclkWeek2 = MergeClockTimes(App.RosterHelpers.CurrentStaff, mclkWeek2, mclkExternalWeek2)

            End If

        End If

        'check prompt values

        'check clockon Prompt Dept
        blnPromptDeptAtClockon = UserSettings IsNot Nothing AndAlso UserSettings.PromptDeptAtClockon

        'check using Location
        blnShowDept = UserSettings IsNot Nothing AndAlso UserSettings.Clock.UseLocations AndAlso UserSettings.Clock.ShowLocAbbrev AndAlso Not blnPromptDeptAtClockon

        ' Gathering the one or two weeks into a list lets the department loop below treat both
        ' periods the same way.
        mlstWeeks = {mclkWeek1}.ToList()

        If GarviDex.FortnightlyTimesheet Then
            mlstWeeks.Add(mclkWeek2)
        End If

        ' Department names are filled only when locations and location abbreviations are enabled
        ' and department prompting at clock-on is off.
        If Not blnShowDept Then
            Exit Sub
        End If

        'get SortedList of locations

        Dim mlcd As clClockTimes.clClock
        Dim mlstLocations As SortedList(Of Integer, LocationDetail)
        mlstLocations = New SortedList(Of Integer, LocationDetail)

        'get the rota locations

        Dim lngLoc As Integer

        ' The list is keyed by location ID. SortedList.Add throws if two locations share an ID.
        For lngLoc = 0 To gLocations.Count - 1

            mlstLocations.Add(gLocations(lngLoc).ID, gLocations(lngLoc))

        Next lngLoc


        'MOVE CLOCK IN TIMES INTO DEPARTMENTS AS SHOWN

        Dim clkTemp As clClockTimes
        Dim lngW As Integer

        For lngW = 0 To mlstWeeks.Count - 1

            clkTemp = mlstWeeks(lngW)


            Dim lngD As Integer
            With clkTemp

                For lngD = 0 To .Days.Count - 1

                    Dim lngP As Integer

                    For lngP = 0 To .Days(lngD).Entries.Count - 1

                        Dim lngC As Integer

                        For lngC = 0 To .Days(lngD).Entries(lngP).ClockTimes.Count - 1

                            mlcd = .Days(lngD).Entries(lngP).ClockTimes(lngC)

                            'ver, 1.433, check dept exists
                            If Not mlstLocations.ContainsKey(mlcd.LocID) Then
                                ' Clock entries whose location ID is not in the list are skipped,
                                ' so the lookup below cannot fail on a missing key.
                                GoTo GetNextClockTime_1
                            End If

                            'show Dept

                            If mlcd.Department = "" Then
                                ' Only empty departments are set, so a department already recorded
                                ' on the entry is kept.
                                mlcd.Department = mlstLocations.Item(mlcd.LocID).Name
                            End If

GetNextClockTime_1:

                            mlcd = Nothing

                        Next lngC


                    Next lngP


                Next lngD

            End With

        Next lngW

    End Sub

End Class
End Namespace
