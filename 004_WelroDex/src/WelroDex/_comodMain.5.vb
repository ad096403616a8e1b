' Starts the external AwardTester program, decides whether a roster split's details are printed,
' rounds accrual values, and gathers roster dates, timesheet dates and one day's clock times.
' LoadAwardTester fills the blank credential fields of its parameter object and passes them to the
' new process as a string of quoted arguments. The three PrintSplitDetails overloads apply the
' same rule to three kinds of split list; two of them build their spans through GetSpan. The
' roster and timesheet routines all read from a single ListUtilsv2_0.Get call.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Module _comodMain

    ''' <summary>
    ''' Any exception while building the arguments or starting the process is shown in a message box
    ''' on awardTesterParams.form and is not thrown to the caller.
    ''' </summary>
    Public Sub LoadAwardTester(ByVal awardTesterParams As AwardTesterParams, Optional ByVal OverrideFullPathToAwardTester As String = "", Optional ByVal PathToGarviDexFiles As String = "")

        'Copy a file to the app data
        Try
            ' A failed copy is ignored, so the launch still goes ahead when the source file is
            ' missing. The True argument overwrites an earlier copy.
            My.Computer.FileSystem.CopyFile(GetGlobalPath(Paths, AppCredentials.Server & "\", AppCredentials.Username) & CStr(LookupString(256028)), Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Bridato Cloud Roster\" & System.IO.Path.GetFileName(CStr(LookupString(256028))), True)
        Catch
        End Try

        ' The tester is looked for in the folder one level above the running application's folder.
        Dim strAwardTesterPath As String = My.Computer.FileSystem.GetParentPath(My.Application.Info.DirectoryPath)

        With awardTesterParams

            ' A system engineer's original login always goes into bridaToUsername/bridaToPassword.
            ' The username and password are filled only when the caller left username blank.
            If IsLoggedInAsSystemEngineer(Access) Then

                .bridaToUsername = WelroDex.Cloud.Session.modSession.OrigUsername
                .bridaToPassword = GetOriginalPassword()

                If .username = "" Then
                    .username = GetOriginalUsername()
                    .password = GetOriginalPassword()
                End If

                ' Only the system engineer path sets locationName; otherwise the caller's value is
                ' kept.
                .locationName = WelroDex.Cloud.Session.modSession.OrigLocation

            Else

                If .username = "" Then
                    ' A non-engineer whose username is blank gets the session username with the
                    ' install code as the password.
                    .username = AppCredentials.Username
                    .password = AppCredentials.InstallCode
                End If

            End If

            ' With at least five arguments present, argument 0 replaces the server and arguments 3 and 4
            ' replace the username and password, overriding every value set above. Index 4 is
            ' read, so at least five arguments must be present, and this block runs outside the
            ' Try below.
            If My.Application.CommandLineArgs.Count > 4 Then
                ' Arguments 1 and 2 are not read here.
                .server = My.Application.CommandLineArgs(0)
                .username = My.Application.CommandLineArgs(3)
                .password = My.Application.CommandLineArgs(4)
            End If

        End With

        Dim strUsername As String = awardTesterParams.username
        Dim strServer As String = awardTesterParams.server
        ' The server slot in the argument string is therefore an empty quoted value, whatever
        ' .server holds.
        strServer = ""
        ' The username, API key and secret travel as one argument, joined by apisep, so the tester
        ' has to split them apart again.
        strUsername = strUsername & apisep & awardTesterParams.APIKey & apisep & awardTesterParams.APISecret

        Try

            ' Nine quoted values go out in a fixed order that the tester reads by position. The
            ' start date is added as a tenth quoted argument in the form "--startdate dd-MMM-yyyy"
            ' only when includeStartDate is set.
            Dim strParams As String =
                """" & awardTesterParams.fullSiteName & """ """ &
                awardTesterParams.usingTestingServer & """ """ &
                strServer & """ """ &
                strUsername & """ """ &
                awardTesterParams.password & """ """ &
                awardTesterParams.locationName & """ """ &
                awardTesterParams.title & """ """ &
                awardTesterParams.bridaToUsername & """ """ &
                awardTesterParams.bridaToPassword & """" &
                If(awardTesterParams.includeStartDate = True, " ""--startdate " & Format(awardTesterParams.startDate, "dd-MMM-yyyy") & """", "")

            If OverrideFullPathToAwardTester = "" Then

                ' When a debugger is attached, the path goes up a second folder level and the
                ' executable's relative path is looked up instead of using AwardTester.exe.
                If Debugger.IsAttached Then
                    strAwardTesterPath = My.Computer.FileSystem.GetParentPath(strAwardTesterPath)
                    System.Diagnostics.Process.Start(strAwardTesterPath & CStr(LookupString(256132)), strParams)
                Else
                    System.Diagnostics.Process.Start(strAwardTesterPath & "\AwardTester.exe", strParams)
                End If

            Else

                ' An override path is used exactly as given, with no fallback to the default
                ' locations.
                System.Diagnostics.Process.Start(OverrideFullPathToAwardTester, strParams)

            End If

        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(awardTesterParams.form, "Something went wrong trying to run the rule Artifact Generator." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the roster setting is on and the split type is FIRST_PATIENT or
    ''' FROM_OPEN, or when the split is the last one, or when the gap to the next split is at least
    ''' the differential. For example, if the next span starts an hour after this one ends and the
    ''' differential is half an hour, the result is True.
    ''' </summary>
    Public Function PrintSplitDetails(ByVal Splits As List(Of RosterStrip.SplitInfo), ByVal SplitIndex As Integer, ByVal SplitType As enmSplitEnds) As Boolean


        If GlobalSettings.Roster.AllowRosterUntilCloseOrRequired = True Then

            Select Case SplitType

                Case enmSplitEnds.UNTIL_CLOSE, enmSplitEnds.UNTIL_REQUIRED

                    ' For these end types, the last split always prints its details.
                    If SplitIndex = Splits.Count - 1 Then Return True
                    ' When there is a next split but it has no span, the details print.
                    If Splits.Count > 1 AndAlso (Splits(SplitIndex + 1).Span Is Nothing) Then Return True
                    If Splits(SplitIndex + 1) Is Nothing OrElse (Splits(SplitIndex + 1).Span Is Nothing) Then Return False

                    ' The time from this split's end to the next split's start is compared with
                    ' the differential.
                    Return (Splits(SplitIndex + 1).Span.StartTime - Splits(SplitIndex).Span.EndTime >= GarviDex.SplitBreakDifferential)

                Case enmSplitEnds.FIRST_PATIENT, enmSplitEnds.FROM_OPEN

                    Return True

            End Select

        End If

        ' Reached when the setting is off or the split type matches neither case.
        Return False

    End Function

    ''' <summary>
    ''' Follows the same rule for SolriNia groups, but each span is built by GetSpan from mInit
    ''' instead of being read from the split. The gap is compared against SplitBrkDifferential,
    ''' which is a different field from the one used by the List overload.
    ''' </summary>
    Public Function PrintSplitDetails(ByVal Splits As SolriNia.Core.APIIDGroupList(Of SolriNia.Core.Split), ByVal SplitIndex As Integer, ByVal mInit As Date, ByVal SplitType As enmSplitEnds) As Boolean

        If GlobalSettings.Roster.AllowRosterUntilCloseOrRequired = True Then

            Select Case SplitType

                Case enmSplitEnds.UNTIL_CLOSE, enmSplitEnds.UNTIL_REQUIRED

                    If SplitIndex = Splits.Count - 1 Then Return True
                    ' This is reached only when SplitIndex is not the last index, so a list with
                    ' one split or none returns False before any span is built.
                    If Splits.Count <= 1 Then Return False

                    Return (GetSpan(Splits, SplitIndex + 1, mInit).StartTime - GetSpan(Splits, SplitIndex, mInit).EndTime >= GarviDex.SplitBrkDifferential)

                Case enmSplitEnds.FIRST_PATIENT, enmSplitEnds.FROM_OPEN

                    Return True

            End Select


        End If

        Return False

    End Function

    ''' <summary>
    ''' Same rule as the SolriNia overload, applied to ObsaTo roster splits with ShiftEndType
    ''' values.
    ''' </summary>
    Public Function PrintSplitDetails(ByVal Splits As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split), ByVal SplitIndex As Integer, ByVal mInit As Date, ByVal SplitType As ShiftEndType) As Boolean
        If GlobalSettings.Roster.AllowRosterUntilCloseOrRequired = True Then

            Select Case SplitType
                Case ShiftEndType.UNTIL_CLOSE, ShiftEndType.UNTIL_REQUIRED
                    If SplitIndex = Splits.Count - 1 Then Return True
                    If Splits.Count <= 1 Then Return False

                    Return (GetSpan(Splits, SplitIndex + 1, mInit).StartTime - GetSpan(Splits, SplitIndex, mInit).EndTime >= GarviDex.SplitBrkDifferential)
                Case ShiftEndType.FIRST_PATIENT, ShiftEndType.FROM_OPEN
                    Return True
            End Select

        End If
        Return False
    End Function


    Public Function GetSpan(ByVal Splits As SolriNia.Core.APIIDGroupList(Of SolriNia.Core.Split), ByVal SplitIndex As Integer, ByVal InitDateTime As Date) As clPeriod

        ' The split's start and end are passed to clPeriod together with InitDateTime, and
        ' PrintSplitDetails compares the StartTime and EndTime of the resulting period.
        Return New clPeriod(InitDateTime, Splits(SplitIndex).StartTime, Splits(SplitIndex).EndTime)

    End Function

    Public Function GetSpan(ByVal Splits As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split), ByVal SplitIndex As Integer, ByVal InitDateTime As Date) As clPeriod

        Return New clPeriod(InitDateTime, Splits(SplitIndex).StartTime, Splits(SplitIndex).EndTime)

    End Function

    ''' <summary>
    ''' Rounds by formatting the value to text and parsing it back. With DecimalPlaces 2 the pattern
    ''' is "0.00", so 3.456 becomes "3.46" and then 3.46. Both steps use the current culture. A
    ''' negative DecimalPlaces makes New String throw.
    ''' </summary>
    Public Function RoundAccrual(ByVal DecimalPlaces As Integer, ByVal RoundValue As Single) As Single

        If DecimalPlaces = 0 Then Return CSng(Format(RoundValue, Global.StringTable.StringTable.GetMessageText(5324)))

        Return CSng(Format(RoundValue, "0." & New String("0", DecimalPlaces)))

    End Function

    ''' <summary>
    ''' Returns roster start dates converted to strings, newest first. On success, template names
    ''' are returned through outTemplateNames.
    ''' </summary>
    Public Function GetRosterFileDates(ByVal Form As Form, ByVal RosterStartDate As Date, ByVal RosterOrTemplateOrRotatingOpen As Boolean, Optional ExcludeCurrentRoster As Boolean = False, Optional ShowEveryWeekForFortnightlyRosters As Boolean = False, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal ErrorsToSuppress As Cloud.Session.modSession.enumStatus = Cloud.Session.modSession.enumStatus.OK, Optional ByVal RefreshFromServer As Boolean = True, Optional ByVal AlsoGetTemplateNames As Boolean = False, Optional ByRef outTemplateNames As List(Of String) = Nothing) As List(Of String)

        Dim CombinedDates As New List(Of Date)

        Dim oLists As Lists = Nothing

        ' If the fetch fails, an empty list is returned and outTemplateNames is left as the caller
        ' passed it.
        If ListUtilsv2_0.Get(Form, Cloud.Session.modSession.Username, True, False, AlsoGetTemplateNames, False, False, oLists, True) Then

            For i = 0 To oLists.Rosters.Count - 1

                ' The roster starting on RosterStartDate is left out only when both
                ' RosterOrTemplateOrRotatingOpen and ExcludeCurrentRoster are set.
                If RosterOrTemplateOrRotatingOpen AndAlso ExcludeCurrentRoster = True Then

                    If RosterStartDate.Date = oLists.Rosters(i).StartDate.Date Then

                        'Do Nothing.Prevents adding roster date to drop down if the date selected already has a roster on file (for save as function)

                        'Dont add current.

                    Else

                        ''add all others
                        CombinedDates.Add(oLists.Rosters(i).StartDate)

                    End If


                Else

                    ''add all
                    CombinedDates.Add(oLists.Rosters(i).StartDate)

                End If

            Next

            If AlsoGetTemplateNames = True Then

                ' The caller's list is replaced with a new one, not appended to.
                outTemplateNames = New List(Of String)
                For i = 0 To oLists.Templates.Count - 1
                    outTemplateNames.Add(oLists.Templates(i).TemplateName)
                Next

            End If

        End If

        Dim RosterDates As New List(Of String)
        ' The dates are sorted ascending and then walked backwards so that the output comes out
        ' newest first.
        CombinedDates.Sort()

        For i = (CombinedDates.Count - 1) To 0 Step -1

            ' A date that fails to convert or add is skipped silently.
            Try

                If GarviDex.FortnightlyRoster = True Then

                    ' For fortnightly rosters, the second-week date is added before the start date
                    ' itself. Start dates A < B therefore give B+7, B, A+7, A.
                    If ShowEveryWeekForFortnightlyRosters Then

                        RosterDates.Add(CombinedDates(i).AddDays(7))
                    End If

                End If

                RosterDates.Add(CombinedDates(i))

            Catch

            End Try

        Next

        Return RosterDates

    End Function

    Public Function GetTimesheetFileDates(ByVal Form As Form, ByVal SubmittedTimesheetsOnly As Boolean, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal ErrorsToSuppress As Cloud.Session.modSession.enumStatus = Cloud.Session.modSession.enumStatus.OK, Optional ByVal RefreshFromServer As Boolean = True) As SortedList(Of Date, Date)

        ' Keys are timesheet start dates and values are end dates, ordered by the
        ' ReverseSortedList comparer.
        Dim TimesheetDates As New SortedList(Of Date, Date)(New ReverseSortedList)
        Dim oLists As Lists = Nothing

        If ListUtilsv2_0.Get(Form, Cloud.Session.modSession.Username, False, False, False, True, False, oLists, True) Then

            For i = 0 To oLists.Timesheets.Count - 1

                If SubmittedTimesheetsOnly = False OrElse oLists.Timesheets(i).Submitted = True Then

                    ' When two timesheets share a start date, the first one's end date is kept.
                    If TimesheetDates.ContainsKey(oLists.Timesheets(i).StartDate) = False Then TimesheetDates.Add(oLists.Timesheets(i).StartDate, oLists.Timesheets(i).EndDate)

                End If

            Next

        End If

        Return TimesheetDates

    End Function

    ''' <summary>
    ''' The start dates of the site's timesheets, newest first, in the text form that the reports'
    ''' timesheet passes read as file names (the date before the first dot).
    ''' </summary>
    Public Function GetTimesheetFileList(ByVal SubmittedTimesheetsOnly As Boolean) As List(Of String)

        Dim FileList As New List(Of String)

        For Each TimesheetStart As Date In GetTimesheetFileDates(Nothing, SubmittedTimesheetsOnly).Keys
            ' No form is passed to the fetch, and each start date is formatted with a pattern
            ' taken from the string table.
            FileList.Add(Format(TimesheetStart, StringTable.StringTable.GetMessageText(12760)))
        Next

        Return FileList

    End Function

    ''' <summary>
    ''' Reads clock times, converts them into a week-based structure anchored on the week start,
    ''' optionally merges an external summary, and returns the entry for DateOfDay. If GetDayIndex
    ''' returns 3, the week start is three days earlier and Days(3) is returned.
    ''' </summary>
    Public Function GetClockInfoForDay(ByVal SiteName As String, ByVal Staff As clStaff, ByVal DateOfDay As Date, ByVal OnlyReadClockTimesFromThisLocation As Boolean) As clClockTimes.clDay

        Dim ClockTimes As New ObsaTo.Core.ClockTimes

        If OnlyReadClockTimesFromThisLocation = False Then

            ClockTimeUtilsv2_0.Read(Nothing, SiteName, DateOfDay, DateOfDay, Nothing, ClockTimes, True, False)

        Else

            ' In this branch the times come from a file under the application data folder, and
            ' neither SiteName nor DateOfDay is used for the read.
            ClockTimes = ReadAPIObject(Of ObsaTo.Core.ClockTimes)(False, Nothing, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & CStr(LookupString(5458)), CStr(LookupString(256498)), New ObsaTo.Core.ClockTimes(), True, False, False, False, False)

        End If

        Dim oOperatorsClockTimes As clClockTimes = CType(ConvertClockTimesForPrinting(ClockTimes, DateOfDay.AddDays(-GetDayIndex(DateOfDay))), clClockTimes)

        If GarviDex.ReadClockTimesFromExternalLocation = True Then
            'Get summary clock times for operator.
            Dim summaryClockTimes As ObsaTo.Core.ClockTimes = Nothing
            ' The summary read covers seven days starting at DateOfDay itself, not at the week
            ' start used in the conversion.
            ClockTimeUtilsv2_0.Read(Nothing, GarviDex.ExternalClockFileUsername, DateOfDay, DateOfDay.AddDays(6), Nothing, summaryClockTimes, True, False)

            ' The external summary is merged into the operator's times for Staff.
            oOperatorsClockTimes = MergeClockTimes(Staff, oOperatorsClockTimes, ClockTimeUtilsv2_0.ConvertToclClockTimesForPrinting(summaryClockTimes, DateOfDay.AddDays(-GetDayIndex(DateOfDay))))

        End If

        Return oOperatorsClockTimes.Days(GetDayIndex(DateOfDay))

    End Function


End Module
End Namespace
