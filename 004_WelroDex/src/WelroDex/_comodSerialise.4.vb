Imports System.Collections.ObjectModel

Namespace WelroDex
Partial Public Module _comodSerialise
    ''' <summary>
    ''' Reads one clock file, named from ForClockDate, either from the user's own folder or from
    ''' every per-location folder and the mobile folder merged together.
    ''' </summary>
    Public Function ReadLocalClockFile(ByVal SiteName As String, ByVal ForClockDate As Date, ByVal OnlyReadClockTimesFromThisLocation As Boolean, ByVal ClockPointIDForLocalTimes As Integer, ByVal ReadExternalClockTimes As Boolean, Optional ByVal DoNotIgnoreMobileClocktimes As Boolean = False) As clClockTimes
        'Declare variables
        Dim useLocNames As Boolean, sFile As String, inClockTimes As clClockTimes, LocClockTimes As clClockTimes, MobClockTimes As clClockTimes, cDay As clClockTimes.clDay
        Dim i As Integer, j As Integer, k As Integer, l As Integer
        Dim aFileDirectories As ReadOnlyCollection(Of String)
        Dim iFile As Integer, iFileStop As Integer, iLocID As Integer

        'Get the filename of the clock times (abbreviated)
        sFile = GetClockFileName(ForClockDate, True)

        'Create the variable that will store the result
        inClockTimes = New clClockTimes()

        'Set the start date of the times
        inClockTimes.WeekStartDate = ForClockDate

        ' The object read here replaces the blank one created above, so this branch keeps none of
        ' the earlier setup and every time is assigned to the given clock point.
        If OnlyReadClockTimesFromThisLocation Then
            'Read the user's own clock file only
            inClockTimes = Cloud.Session.modSession.ReadTheObject(Of clClockTimes)(False, Paths.Clock(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username), sFile, New clClockTimes, False, False, False, False)

            'Assign all the times to the clock point of this location
            inClockTimes.AssignAllTimesToLocID(ClockPointIDForLocalTimes)
        Else
            '*****CLOUD EXTERNAL STUFF*****
            'Login to the external clock file folder if we've chosen to read it
            If ReadExternalClockTimes Then
                If Not StartupHelpers.StartupTasks.ConnectToSite(Nothing, Cloud.Session.modSession.Host, Paths(Cloud.Session.modSession.Host, GarviDex.ExternalClockFileUsername), GarviDex.ExternalClockFileUsername, GarviDex.ExternalClockFileInstallCode, True) Then
                    ' If the external folder login fails, the session is forced back to this site
                    ' before continuing.
                    Cloud.Session.modSession.ForceLoginDetails("", SiteName, "", True)
                End If
            End If
            '*****END CLOUD EXTERNAL STUFF*****

            'Only name the times by location if locations are used and shown
            useLocNames = UserSettings.Clock.UseLocations AndAlso UserSettings.Clock.ShowLocAbbrev

            'Get the clock files in the folder (each folder per site)
            aFileDirectories = Nothing
            Try
                ' A missing or unreadable clock root is ignored, leaving nothing to merge and
                ' returning the blank clock times with only the week start set.
                aFileDirectories = My.Computer.FileSystem.GetDirectories(Paths.ClockRoot(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username), FileIO.SearchOption.SearchTopLevelOnly)
            Catch ex As Exception
            End Try

            If aFileDirectories IsNot Nothing Then
                iFileStop = aFileDirectories.Count - 1

                'Loop for each subfolder in the clocktimes folder
                For iFile = 0 To iFileStop

                    If My.Computer.FileSystem.GetName(aFileDirectories(iFile)).ToLower() = "" Then
                        'This is the mobile clock times folder
                        If Not GarviDex.Custom.ExcludeMobileClockTimes OrElse DoNotIgnoreMobileClocktimes Then
                            MobClockTimes = Cloud.Session.modSession.ReadTheObject(Of clClockTimes)(False, aFileDirectories(iFile), sFile, New clClockTimes, False, False, False, False)

                            If useLocNames Then
                                MobClockTimes.AssignAllTimesToDepartment("")
                            End If

                            'Mobile clock times have no clock point
                            MobClockTimes.AssignAllTimesToLocID(-1)

                            'Merge the times with the local clock time variable
                            inClockTimes.MergeClockTimes(GarviDex, MobClockTimes)
                        End If
                    Else
                        'The folder name is the location ID
                        iLocID = -1
                        Try
                            ' Folder names that are not numbers fail the conversion and stay at
                            ' -1, so those folders are skipped.
                            iLocID = CInt(My.Computer.FileSystem.GetName(aFileDirectories(iFile)))
                        Catch ex As Exception
                        End Try

                        If iLocID <> -1 Then
                            'Read in the file to the local variable
                            LocClockTimes = Cloud.Session.modSession.ReadTheObject(Of clClockTimes)(False, aFileDirectories(iFile), sFile, New clClockTimes, False, False, False, False)

                            If useLocNames Then
                                'Find the location defined with this ID and name the times after it
                                For i = 0 To gLocations.Count - 1
                                    ' The first location with a matching ID names the times; if
                                    ' none matches, the department is left as read.
                                    If gLocations(i).ID = iLocID Then
                                        LocClockTimes.AssignAllTimesToDepartment(gLocations(i).Name)
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Every time read from this folder is tagged with its clock point so
                            ' merged times can be told apart by location.
                            LocClockTimes.AssignAllTimesToLocID(iLocID)

                            'Merge the times with the local clock time variable
                            inClockTimes.MergeClockTimes(GarviDex, LocClockTimes)
                        End If
                    End If
                Next
            End If

            'Restore the session login after reading the external clock folder
            If ReadExternalClockTimes Then
                ' The session is forced back to the site after the external read, whether or not
                ' the login succeeded.
                Cloud.Session.modSession.ForceLoginDetails("", SiteName, "", True)
            End If
        End If

        'Remove the mobile clocktimes if they are excluded and we don't want to keep them
        If GarviDex.Custom.ExcludeMobileClockTimes Then
            If Not DoNotIgnoreMobileClocktimes Then
                ' This filter runs after either branch, so mobile times are removed even from the
                ' user's own clock file unless the caller asks to keep them.
                For k = 0 To inClockTimes.Days.Count - 1
                    'Define a clock time day
                    cDay = inClockTimes.Days(k)

                    For j = 0 To cDay.Entries.Count - 1

                        'Loop backwards
                        For l = cDay.Entries(j).ClockTimes.Count - 1 To 0 Step -1

                            'Remove any mobile clock time
                            If cDay.Entries(j).ClockTimes(l).IsMobile OrElse cDay.Entries(j).ClockTimes(l).IsMobileManual Then
                                ' Removing from the end backwards keeps the indexes of entries not
                                ' yet checked valid.
                                cDay.Entries(j).ClockTimes.RemoveAt(l)
                            End If
                        Next
                    Next
                Next
            End If
        End If

        'End the function
        Return inClockTimes
    End Function

    ''' <summary>
    ''' Returns False only when the site name is not found, leaving outClockTimes blank and the
    ''' controls not re-enabled.
    ''' </summary>
    Public Function CentralisedReadClockFile(ByVal Form As Form, ByVal SwitchBack As Boolean, ByVal SiteName As String, ByVal StartDate As Date, ByRef outClockTimes As clClockTimes, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal RefreshFromServer As Boolean = True) As Boolean
        'Declare variables
        Dim LoadOfficeIndex As Integer, SwitchStartDayIndex As Integer, NewLoadOfficeIndex As Integer, MainSiteLoadOfficeIndex As Integer

        'Initialise a blank set of clock times
        outClockTimes = New clClockTimes()

        'Get the current load office index
        LoadOfficeIndex = fIndexOf(GarviDex.Sites, SiteName)

        'If we couldn't find the site
        If LoadOfficeIndex = -1 Then
            'Failed
            CentralisedReadClockFile = False
            Exit Function
        End If

        ' Clock times come from the main site when this site's payroll is separated into it and
        ' that main site exists, but the week start override is still taken from the requested
        ' site.
        NewLoadOfficeIndex = LoadOfficeIndex

        'If we are separating pay for this site into another main site,
        'then read the clock times from the main site
        If GarviDex.Sites(LoadOfficeIndex).SeparatePayrollForMainSite <> "" Then
            MainSiteLoadOfficeIndex = fIndexOf(GarviDex.Sites, GarviDex.Sites(LoadOfficeIndex).SeparatePayrollForMainSite)
            If MainSiteLoadOfficeIndex <> -1 Then
                NewLoadOfficeIndex = MainSiteLoadOfficeIndex
            End If
        End If

        'Save the current starting day
        SwitchStartDayIndex = GarviDex.StartingWeekDayIndex

        'If the site's starting day is overridden, use it to read in the clock times
        If GarviDex.Sites(LoadOfficeIndex).OverrideStartingWeekDayIndexPlusOne <> 0 Then
            ' The override is stored as index plus one so that zero means no override; a stored 3
            ' sets the week start index to 2 for this read only.
            GarviDex.StartingWeekDayIndex = GarviDex.Sites(LoadOfficeIndex).OverrideStartingWeekDayIndexPlusOne - 1
        End If

        'Read the clock times
        outClockTimes = ReadLocalClockFile(GarviDex.Sites(NewLoadOfficeIndex).SiteName, StartDate, False, -1, False, False)

        'Reset the starting day back
        GarviDex.StartingWeekDayIndex = SwitchStartDayIndex

        'Reenable the controls
        If ReEnableControlsOnSuccess Then StartupHelpers.StartupTasks.RunStartupTask()

        'Success for reading the clock times
        CentralisedReadClockFile = True
    End Function

    Public Sub WriteClockFile(ByVal Form As Form, ByVal ForClockDate As Date, ByVal useClockTimes As clClockTimes, ByVal CopyBackToServer As Boolean, Optional ByVal SuppressErrorMessages As Boolean = False, Optional ByVal ReenableControlsOnSuccess As Boolean = True)
        Dim sFile As String, sFile2 As String

        'Get the clock file with the backup flag on and off
        sFile = GetClockFileName(ForClockDate, True)

        'Write the file
        useClockTimes.SoftwareVersion = My.Application.Info.Version.ToString()

        sFile2 = GetClockFileName(ForClockDate, False)

        'Set the start date from the clock file name
        useClockTimes.WeekStartDate = sFile2
    End Sub

    'This function will always return a valid timesheet for a particular date
    'If no timesheet exists for the date, a blank one is returned
    Public Function ReadSubmittedOrTimesheet(ByVal Form As Form, ByVal SiteName As String, ByVal StartDate As Date, ByRef outSubmittedv2_0 As ObsaTo.Core.Timesheet, ByRef outSubmitted As clSubmitted, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal RefreshFromServer As Boolean = True, Optional ByRef outTSHExists As Boolean = False, Optional ByRef outSUBExists As Boolean = False) As Boolean
        Dim tscv2_0 As ObsaTo.Core.TimesheetList, i As Integer, HighBnd As Integer
        Dim bRet As Boolean

        'Initialise success to false for the submitted object
        outSUBExists = False

        'Initialise success to false for the timesheet object
        outTSHExists = False

        'Use the user's own timesheets
        If SiteName = "" Then
            ' An empty site name means the logged-in user's own timesheets.
            SiteName = Cloud.Session.modSession.Username
        End If

        'Pull in all the staff member's timesheets
        tscv2_0 = Nothing
        ' If the list cannot be fetched, a blank timesheet is returned and the function still
        ' reports success.
        If Not TimesheetUtilsv2_0.modAPITimesheetv2_0.List(Form, SiteName, ObsaTo.Core.TimesheetType.ORIGINAL, tscv2_0, False) Then
            GoTo Finish
        End If

        HighBnd = tscv2_0.Count - 1

        'Loop for each timesheet returned and find the one for the passed-in start date
        For i = 0 To HighBnd
            ' Only the date parts are compared; the end date is 13 days after the start for
            ' fortnightly timesheets and 6 for weekly, e.g. a start on the 1st ends on the 14th or
            ' the 7th.
            If tscv2_0(i).StartDate.Date = StartDate.Date Then
                'Read in the timesheet that corresponds to the passed-in start date
                bRet = TimesheetUtilsv2_0.modAPITimesheetv2_0.Read(Form, SiteName, CType(0, ObsaTo.Core.TimesheetType), StartDate, StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6)), outSubmittedv2_0, Nothing, ReEnableControlsOnSuccess)
                ' The timesheet counts as found once matched, but outTSHExists is true only when
                ' it has been submitted.
                outSUBExists = True
                outTSHExists = outSubmittedv2_0.IsSubmitted
                ' This path returns the read result directly, so the controls are re-enabled only
                ' through the flag passed to Read.
                Return bRet
            End If
        Next i

Finish:
        'Reenable the controls
        If ReEnableControlsOnSuccess Then StartupHelpers.StartupTasks.RunStartupTask()

        'Return a blank timesheet
        outSubmittedv2_0 = New ObsaTo.Core.Timesheet(StartDate, StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6)))

        bRet = True
        Return bRet
    End Function

    'Gets the day before and the day after the current roster or timesheet
    Sub GetLastDayOfPrevRosterOrTSAndFirstDayOfNextRosterOrTS_API(ByVal Form As Form, ByVal stfAPI2_0 As ObsaTo.Core.StaffList, ByVal CurrentStartDate As Date, ByVal CurrentEndDate As Date, ByRef outLastDayOfPrevRosterOrTSAPIv2_0 As ObsaTo.Core.Roster.Day, ByRef outFirstDayOfNextRosterOrTSAPIv2_0 As ObsaTo.Core.Roster.Day, Optional ByVal ReEnableControlsOnSuccess As Boolean = True)
        Dim A As ObsaTo.Core.Timesheet, B As ObsaTo.Core.Roster

        'Read in the timesheets around the current start date
        A = Nothing
        ' Whatever this call writes to the two out days is replaced by the conversions below.
        ReadSubmitted_APIWithPrevAndNextDay(Form, Cloud.Session.modSession.Username, CurrentStartDate, CurrentEndDate, stfAPI2_0, Nothing, A, outLastDayOfPrevRosterOrTSAPIv2_0, outFirstDayOfNextRosterOrTSAPIv2_0, False)

        outLastDayOfPrevRosterOrTSAPIv2_0 = ConvertTimesheetDay(A, CurrentStartDate.AddDays(-1))
        ' The next period starts 14 days after the start for fortnightly timesheets and 7 for
        ' weekly, e.g. a weekly start on the 1st gives the 8th.
        outFirstDayOfNextRosterOrTSAPIv2_0 = ConvertTimesheetDay(A, CurrentStartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 14, 7)))

        'If either day is missing, read in the roster instead
        If outLastDayOfPrevRosterOrTSAPIv2_0 Is Nothing OrElse outFirstDayOfNextRosterOrTSAPIv2_0 Is Nothing Then
            ' The roster only fills days the timesheet left empty, so timesheet days take
            ' precedence.
            B = Nothing
            ReadRoster_APIWithPrevAndNextDay(Form, CurrentStartDate, stfAPI2_0, B, outLastDayOfPrevRosterOrTSAPIv2_0, outFirstDayOfNextRosterOrTSAPIv2_0, False)

            If outLastDayOfPrevRosterOrTSAPIv2_0 Is Nothing Then
                outLastDayOfPrevRosterOrTSAPIv2_0 = CopyDayShifts(B, CurrentStartDate.AddDays(-1))
            End If

            If outFirstDayOfNextRosterOrTSAPIv2_0 Is Nothing Then
                outFirstDayOfNextRosterOrTSAPIv2_0 = CopyDayShifts(B, CurrentStartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 14, 7)))
            End If
        End If

        'Reenable the controls
        If ReEnableControlsOnSuccess Then StartupHelpers.StartupTasks.RunStartupTask()
    End Sub

End Module
End Namespace
