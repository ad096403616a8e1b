' Writes a pay period's worked shifts for one site to a comma-separated ASCII text file. Of the
' interface members, only Finish_Current_Store produces output; the rest return fixed values or do
' nothing. Initialise keeps the dialog owner and the output folder, and Start_Next_Store records
' whether the period is weekly, so both must run before Finish_Current_Store. Finish_Current_Store
' walks each submitted staff row, each day of the 7- or 14-day period and each paid split on that
' day. It joins close splits of the same role, cuts shifts that cross midnight with
' CheckSecondShift, formats each line with SetShift, and writes the whole text in one step at the
' end.
Imports System.Globalization
Imports ObsaTo.Core

Namespace WelroDex
Public Class clDB_Clock_On
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Owner for every message box this class shows; it is Nothing until Initialise runs.
    ''' </summary>
    Private mForm As System.Windows.Forms.Form
    ''' <summary>
    ''' Set only by Start_Next_Store. True limits the day loop to days 0 to 6 and puts the file-name
    ''' date at start + 6; False uses days 0 to 13 and start + 13.
    ''' </summary>
    Private EnsureWeeklyPeriod As Boolean
    ''' <summary>
    ''' Folder part of the output path, taken from the inoutPreviousPath argument of Initialise;
    ''' Finish_Current_Store adds a backslash and the file name to it.
    ''' </summary>
    Private mTimesheetFilePrefix As String

    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Clock On"
        End Get
    End Property

    ''' <summary>
    ''' Always False; this class opens no connection and only produces a text file.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' Only the form and the path are kept; Mappings and PeriodEndDate are ignored. The ByRef path
    ''' is read but never changed, and the result is always True.
    ''' </summary>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        mForm = Form
        mTimesheetFilePrefix = inoutPreviousPath
        Return True
    End Function

    ''' <summary>
    ''' Nothing is opened here, so this always succeeds; the matching commit and rollback members do
    ''' no work either.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Begin_Transaction = True
    End Function

    ''' <summary>
    ''' Ignores every argument and reports success; the output lines are built only from the
    ''' submitted data in Finish_Current_Store.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal TimesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Return True
    End Function

    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return True
    End Function

    ''' <summary>
    ''' Returns False when the site has no company file, when the user declines to overwrite an
    ''' existing file, or when writing fails, and True otherwise. Success, ComparisonOnly,
    ''' PayrollFormat and Allowances are not read.
    ''' </summary>
    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        ' Day 0 of the period. Every shift date below is this date plus the day index, and the
        ' file name uses its last day.
        Dim datStart As Date = useSubmit.TimeSheetStartDate

        ' IndexOfCompanyFile returns -1 when the site has no mapping, which leaves the name empty
        ' and ends the export below. A found value becomes the first field of every output line.
        Dim intComap As Integer = Mappings.IndexOfCompanyFile(SiteName)
        Dim strCompFile As String = ""
        If intComap <> -1 Then strCompFile = Mappings.CompanyFiles(intComap).CompanyFile

        'if CompFile is empty then should exit with an error message
        If strCompFile = "" Then
            ' Stops before any staff are read or any file is touched.
            MessageDialogs.MessageBoxCompat.ShowMessage(mForm, "Clock On Company File not defined for this site: " & FullSiteName, MsgBoxStyle.OkOnly, Nothing)
            Finish_Current_Store = False
            Exit Function
        End If

        ' Pay group in force on the start date; its roles and their rules decide how many lines
        ' each split produces.
        Dim paySel As clGroups.clPayGroup = _
             _comodFiles.Groups.GetPayGroupAt(datStart)

        Dim strBatch As String = Nothing
        ' A site name that isn't found falls back to index 0. If that site names a separate main
        ' site for payroll, the lookup moves to it, and a miss there also falls back to 0. The
        ' index is only used to read PayGroupBatch.
        Dim intSite As Integer = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
        If intSite = -1 Then
            intSite = 0
        End If
        Dim strUseMainSite = _comodFiles.GarviDex.Sites(intSite).SeparatePayrollForMainSite
        If strUseMainSite <> "" Then
            intSite = _comodFiles.GarviDex.Sites.IndexOf(strUseMainSite)
        End If
        If intSite = -1 Then
            intSite = 0
        End If
        ' A batch is chosen only when both flags are on; otherwise strBatch stays Nothing when it
        ' is passed to GetDBMapping.
        If _comodFiles.GarviDex.UsePayGroupBatches Then
            If _comodFiles.GarviDex.MYOBByBatch Then
                strBatch = _comodFiles.GarviDex.Sites(intSite).PayGroupBatch
            End If
        End If

        'LOOP THROUGH STAFF MEMBERS ON CURRENT SUBMITTED DS USING FOR-NEXT
        'IF THE STAFF MEMBER HAS BEEN DELETED OR CHANGED TO DO NOT SHOW ON TS
        '(THROUGH FRONTEND PROGRAM WHILST WE WERE RUNNING) THEN DO NOT LIST THIS
        'STAFF MEMBER ON THE FILE.

        Dim strOutTS As String = ""
        ' Stays empty until the loops finish, then receives all of strOutTS at once, so a failure
        ' partway through leaves no partial file.
        Dim strFileTS As String = ""
        ' A row is exported only when its staff code is still in the staff list, that entry isn't
        ' hidden from timesheets, a pay group is found for it, and that group isn't flagged
        ' NotToPayroll.
        For RowCount As Integer = 0 To useSubmit.Rows.Count - 1
            'CELL TEXT CAN BE AMENDED ON THE ROSTER GRID SO CELL TAG IS USED TO FIND THE
            'INDEX OF THE STAFF MEMBER. ALSO TAG IS USED TO FIND INDEX AT CPayGrp.StaffSetProperty FUNCTION
            Dim intStaffCount_CanBeChanged As Integer = useSubmit.Staff.IndexOf(useSubmit.Rows(RowCount).StaffCode, True)
            'ONLY WRITE TIMESHEETS FOR STAFF MEMBERS REMAINING ON CURRENT SUBMITTED LIST AS SHOW ON TS
            If intStaffCount_CanBeChanged <> -1 AndAlso Not useSubmit.Staff(intStaffCount_CanBeChanged).DoNotShowOnTimesheet Then
                'FIND PAYROLL CODE SET ON "PAY_ROLES" TABLE FOR THE STAFF MEMBER'S PAY GROUP
                'IF NO PAY GROUP ON NEW TABLE - THEN NO PAY GROUPS SET YET SO USE ORIGINAL PAY_ROLES
                Dim ent As clGroups.clGroup = _comodMain.GetPayGroup(useSubmit.Staff, useSubmit.Rows(RowCount).StaffCode, paySel)
                'IF ENT = NOTHING THEN STAFF HAS BEEN DELETED NOT CHANGED TO "DO NO SHOW ON TS"
                If ent IsNot Nothing AndAlso Not ent.NotToPayroll Then
                    'TIMESHEET_DAY OBJECT USED BY THE BonusPayGroup & DailyShiftList FUNCTIONS
                    Dim Day_TS As New clSubmitted.clDay
                    'THE CLOCK_ON/OFF DATA MUST BE CONVERTED TO A STANDARD "TIMESHEET_DAY" OBJECT
                    'SAME PROCESS USED IN THE ROSTERING SYSTEM - THE FUNCTION IS IN THE "ModSubmitted.vb"
                    'NOTE THAT EVEN DURING A WEEKLY PERIOD - DRP DAYS ONLY RELEVANT FOR FORTNIGHTLY PERIOD
                    Dim dailyShifts As New modSubmitted.DailyShiftList(useSubmit, RowCount, paySel, Day_TS, (_comodFiles.Depts.Use = False), EnsureWeeklyPeriod, _comodMain.GetRolesToExcludeFromExceptions(ent, paySel))
                    ' Day index runs 0 to 13 for a fortnight and 0 to 6 when EnsureWeeklyPeriod is
                    ' set. It also indexes the row's Days, so the row must hold at least that many
                    ' days.
                    For intTotalDayCount = 0 To If(EnsureWeeklyPeriod = False, 13, 6)
                        ' Calendar date of this day; the split times are joined to it before the
                        ' midnight check.
                        Dim dtModDate As Date = datStart.AddDays(intTotalDayCount)
                        'NOW LOOP THROUGH THE "WORKED_SPLITS" OF STAFF MEMBER - TS CAN CONTAIN MULTIPLE SPLITS PER DAY RATHER THAN JUST
                        'ONE LINE OF INFO PER DAY - THAT IS THE WHY THE "Submitted" FOR-EACH LOOP ABOVE IS NOT A SIMPLE FOR-NEXT LOOP
                        Dim SplitCount As Integer = useSubmit.Rows(RowCount).Days(intTotalDayCount).PaidSplits.Count
                        ' Advanced by 1 or by 2 at the bottom of the loop, so a split joined to
                        ' the one before it is never written twice.
                        Dim intSplitCount As Integer = 0
                        Do While intSplitCount < SplitCount
                            ' Set when the next split has been folded into this shift, so the loop
                            ' skips it.
                            Dim blUsedNextSplit As Boolean = False
                            With useSubmit.Rows(RowCount).Days(intTotalDayCount)
                                ' A split whose start equals its end produces no line at all.
                                If .PaidSplits(intSplitCount).Span.StartTime = .PaidSplits(intSplitCount).Span.EndTime Then
                                    'DO NOTHING
                                Else
                                    'CALL FUNCTION TO WRITE EACH DETAIL LINE

                                    Dim intDept As Integer = -1
                                    ' With departments off, or when the split's department isn't
                                    ' in the list, the index stays -1 and the Job field is written
                                    ' empty.
                                    If _comodFiles.Depts.Use Then
                                        intDept = Departments.IndexOf(.PaidSplits(intSplitCount).Department)
                                    End If

                                    ' Line separator goes before each new entry, so the file has
                                    ' no leading or trailing blank line.
                                    If strOutTS <> "" Then strOutTS = strOutTS & vbCrLf

                                    ' Looks up the split's role within the staff member's pay
                                    ' group; -1 leaves arrMapping empty, which leads to one line
                                    ' with an empty mapping field.
                                    Dim intPayRole As Integer = paySel.IndexOfRole(.PaidSplits(intSplitCount).RoleType, useSubmit.Staff(intStaffCount_CanBeChanged).PayGroup)

                                    Dim BlPayRole As Boolean = False
                                    ' Holds one trimmed mapping per rule of the role, and each
                                    ' mapping becomes its own output line. For example, a role
                                    ' with three rules writes the same shift three times, each
                                    ' with a different last field.
                                    Dim arrMapping As New List(Of String)
                                    If intPayRole <> -1 Then
                                        For intRuleCount As Integer = 0 To paySel.Roles(intPayRole).Rules.Count - 1
                                            arrMapping.Add(_comodDBMappings.GetDBMapping(paySel _
                                                                                         , RunningParallel _
                                                                                         , strBatch _
                                                                                         , SiteName _
                                                                                         , strUseMainSite _
                                                                                         , useSubmit.Staff(intStaffCount_CanBeChanged) _
                                                                                         , Mappings _
                                                                                         , ent.Name _
                                                                                         , paySel.Roles(intPayRole).Rules(intRuleCount).Col _
                                                                                         , BlPayRole).Trim)
                                        Next

                                    End If

                                    Dim dtStartTime1 As New Date
                                    Dim dtEndTime1 As New Date
                                    Dim dtStartTime2 As New Date
                                    Dim dtEndTime2 As New Date
                                    ' Both breaks start at 0. Only intBreak1 is set, when two
                                    ' splits are joined, so a line for the next day always carries
                                    ' a break of 0.
                                    Dim intBreak1 As Integer = 0
                                    Dim intBreak2 As Integer = 0
                                    Dim blCreate2ndShift As Boolean = False
                                    'CHECK TO SEE IF THE NEXT SPLIT IS THE SAME AS THIS ONE
                                    '(FOR THE SAME ROLE) AND HAS A START TIME WITHIN THE
                                    'SET NUMBER OF MINUTES AFTER THE END OF THE CURRENT SPLIT
                                    '- IF SO THEN TREAT AS ONE SHIFT IN THE TS (WITH THE
                                    'PERIOD OF PAUSE IN-BETWEEN COUNTED AS ONE BREAK)
                                    If (intSplitCount + 1) < SplitCount Then
                                        ' Gap in minutes from the end of this split to the start
                                        ' of the next, using the text form of each time converted
                                        ' back to a date.
                                        Dim intBreak As Integer = DateDiff(DateInterval.Minute _
                                                                           , Convert.ToDateTime(.PaidSplits(intSplitCount).Span.EndTime.ToString(False, False)) _
                                                                           , Convert.ToDateTime(.PaidSplits(intSplitCount + 1).Span.StartTime.ToString(False, False)))

                                        ' Joins the two splits into one shift when they share a
                                        ' role and the gap is no more than SplitBreakDifferential.
                                        ' Example: 09:00–12:00 and 12:30–17:00 of the same role
                                        ' with a limit of 30 give one shift, 09:00–17:00, with a
                                        ' 30-minute break.
                                        If .PaidSplits(intSplitCount).RoleType = .PaidSplits(intSplitCount + 1).RoleType AndAlso intBreak <= _comodFiles.GarviDex.SplitBreakDifferential Then
                                            blUsedNextSplit = True
                                            ' Each time is rebuilt as the day's date plus its
                                            ' HH:mm through an invariant-culture round trip, so
                                            ' seconds and any date the span held are dropped.
                                            dtStartTime1 = Date.ParseExact(dtModDate.Date.ToString("dd MMM yyyy", CultureInfo.InvariantCulture) & " " & Convert.ToDateTime(.PaidSplits(intSplitCount).Span.StartTime.ToString(False, False)).ToString("HH:mm", CultureInfo.InvariantCulture), "dd MMM yyyy HH:mm", CultureInfo.InvariantCulture)
                                            ' A joined shift ends where the second split ends.
                                            dtEndTime1 = Date.ParseExact(dtModDate.Date.ToString("dd MMM yyyy", CultureInfo.InvariantCulture) & " " & Convert.ToDateTime(.PaidSplits(intSplitCount + 1).Span.EndTime.ToString(False, False)).ToString("HH:mm", CultureInfo.InvariantCulture), "dd MMM yyyy HH:mm", CultureInfo.InvariantCulture)
                                            ' Same gap as intBreak above, stored as the break
                                            ' written for the joined shift.
                                            intBreak1 = DateDiff(DateInterval.Minute _
                                                                               , Convert.ToDateTime(.PaidSplits(intSplitCount).Span.EndTime.ToString(False, False)) _
                                                                               , Convert.ToDateTime(.PaidSplits(intSplitCount + 1).Span.StartTime.ToString(False, False)))
                                            ' CheckSecondShift may cut dtEndTime1 back to midnight
                                            ' and fill in the second shift's times.
                                            blCreate2ndShift = CheckSecondShift(dtStartTime1, dtEndTime1, dtStartTime2, dtEndTime2)
                                        Else
                                            ' Not joined, because the role differs or the gap is
                                            ' too long: the split is written alone with a zero
                                            ' break.
                                            dtStartTime1 = Date.ParseExact(dtModDate.Date.ToString("dd MMM yyyy", CultureInfo.InvariantCulture) & " " & Convert.ToDateTime(.PaidSplits(intSplitCount).Span.StartTime.ToString(False, False)).ToString("HH:mm", CultureInfo.InvariantCulture), "dd MMM yyyy HH:mm", CultureInfo.InvariantCulture)
                                            dtEndTime1 = Date.ParseExact(dtModDate.Date.ToString("dd MMM yyyy", CultureInfo.InvariantCulture) & " " & Convert.ToDateTime(.PaidSplits(intSplitCount).Span.EndTime.ToString(False, False)).ToString("HH:mm", CultureInfo.InvariantCulture), "dd MMM yyyy HH:mm", CultureInfo.InvariantCulture)
                                            blCreate2ndShift = CheckSecondShift(dtStartTime1, dtEndTime1, dtStartTime2, dtEndTime2)
                                        End If
                                    Else
                                        ' Last split of the day has no next split to join, so it
                                        ' is always written alone.
                                        dtStartTime1 = Date.ParseExact(dtModDate.Date.ToString("dd MMM yyyy", CultureInfo.InvariantCulture) & " " & Convert.ToDateTime(.PaidSplits(intSplitCount).Span.StartTime.ToString(False, False)).ToString("HH:mm", CultureInfo.InvariantCulture), "dd MMM yyyy HH:mm", CultureInfo.InvariantCulture)
                                        dtEndTime1 = Date.ParseExact(dtModDate.Date.ToString("dd MMM yyyy", CultureInfo.InvariantCulture) & " " & Convert.ToDateTime(.PaidSplits(intSplitCount).Span.EndTime.ToString(False, False)).ToString("HH:mm", CultureInfo.InvariantCulture), "dd MMM yyyy HH:mm", CultureInfo.InvariantCulture)
                                        blCreate2ndShift = CheckSecondShift(dtStartTime1, dtEndTime1, dtStartTime2, dtEndTime2)
                                    End If

                                    ' No rule mappings: one line, plus a next-day line if the
                                    ' shift crossed midnight, with an empty mapping field.
                                    If arrMapping.Count = 0 Then
                                        strOutTS = strOutTS _
                                                   & SetShift(strCompFile _
                                                              , dtModDate.Date.ToString("dd MMM yyyy") _
                                                              , useSubmit.Staff(intStaffCount_CanBeChanged).ExternalPayrollCode _
                                                              , dtStartTime1.ToString(_comodIni.DBTimeFormat) _
                                                              , dtEndTime1.ToString(_comodIni.DBTimeFormat) _
                                                              , intBreak1 _
                                                              , If(intDept = -1, "", If(RunningParallel = False, Departments.Items(intDept).MYOBJob, Departments.Items(intDept).ParallelMYOBJob) & "") _
                                                              , "")
                                        ' The part after midnight is written as its own line dated
                                        ' the following day.
                                        If blCreate2ndShift Then
                                            strOutTS = strOutTS & vbCrLf
                                            strOutTS = strOutTS _
                                                       & SetShift(strCompFile _
                                                                  , dtModDate.AddDays(1).Date.ToString("dd MMM yyyy") _
                                                                  , useSubmit.Staff(intStaffCount_CanBeChanged).ExternalPayrollCode _
                                                                  , dtStartTime2.ToString(_comodIni.DBTimeFormat) _
                                                                  , dtEndTime2.ToString(_comodIni.DBTimeFormat) _
                                                                  , intBreak2 _
                                                                  , If(intDept = -1, "", If(RunningParallel = False, Departments.Items(intDept).MYOBJob, Departments.Items(intDept).ParallelMYOBJob) & "") _
                                                                  , "")
                                        End If
                                    Else
                                        ' Collects every mapping's lines for this shift before
                                        ' they are added to strOutTS, which already ends with the
                                        ' separator added above.
                                        Dim Amendedstr As String = ""
                                        For j = 0 To arrMapping.Count - 1
                                            If Amendedstr <> "" Then Amendedstr = Amendedstr & vbCrLf

                                            Amendedstr = Amendedstr _
                                                         & SetShift(strCompFile _
                                                                    , dtModDate.Date.ToString("dd MMM yyyy") _
                                                                    , useSubmit.Staff(intStaffCount_CanBeChanged).ExternalPayrollCode _
                                                                    , dtStartTime1.ToString(_comodIni.DBTimeFormat) _
                                                                    , dtEndTime1.ToString(_comodIni.DBTimeFormat) _
                                                                    , intBreak1 _
                                                                    , If(intDept = -1, "", If(RunningParallel = False, Departments.Items(intDept).MYOBJob, Departments.Items(intDept).ParallelMYOBJob) & "") _
                                                                    , arrMapping(j))
                                            ' For each mapping, the next-day part follows straight
                                            ' after its first-day line.
                                            If blCreate2ndShift Then
                                                Amendedstr = Amendedstr & vbCrLf
                                                Amendedstr = Amendedstr _
                                                             & SetShift(strCompFile _
                                                                        , dtModDate.AddDays(1).Date.ToString("dd MMM yyyy") _
                                                                        , useSubmit.Staff(intStaffCount_CanBeChanged).ExternalPayrollCode _
                                                                        , dtStartTime2.ToString(_comodIni.DBTimeFormat) _
                                                                        , dtEndTime2.ToString(_comodIni.DBTimeFormat) _
                                                                        , intBreak2 _
                                                                        , If(intDept = -1, "", If(RunningParallel = False, Departments.Items(intDept).MYOBJob, Departments.Items(intDept).ParallelMYOBJob) & "") _
                                                                        , arrMapping(j))
                                            End If
                                        Next
                                        strOutTS = strOutTS & Amendedstr
                                    End If
                                End If
                            End With
                            'NEED TO USE MORE COMPLEX LOOP IN CASE NEXT STEP IS SKIPPED IF PREVIOUS SPLIT
                            'IS THE SAME AS CURRENT SPLIT
                            If blUsedNextSplit Then
                                ' Skips the split already folded into this shift.
                                intSplitCount = intSplitCount + 2
                            Else
                                intSplitCount = intSplitCount + 1
                            End If
                        Loop
                    Next
                End If
            End If
        Next

        'NOW WRITE TIMESHEETS TO FILE

        strFileTS = strFileTS & strOutTS
        ' Path is the folder, then CLOCK_ON_MYOB_, the full site name, the last day of the period
        ' as ddMMMyyyy and .txt. For example, a fortnight starting on day D is named with D + 13.
        ' Format uses the current culture for the month.
        Dim strClockFile As String = mTimesheetFilePrefix & _
                 "\CLOCK_ON_MYOB_" & FullSiteName & "_" & _
                 Format(datStart.AddDays(IIf(EnsureWeeklyPeriod, 6, 13)) _
                 , "ddMMMyyyy") & ".txt"

        ' Cancel is the default button; choosing it returns False and keeps the old file
        ' untouched.
        If My.Computer.FileSystem.FileExists(strClockFile) Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(mForm, "The file: " & strClockFile & " already exists from the last time you ran this site. If you click the default of CANCEL the program will not overwite the exisiting file, if you click OK the previous file will be overwitten.", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, Nothing) = DialogResult.Cancel Then
                Finish_Current_Store = False
                Exit Function
            End If
        End If
        Try
            ' Replaces any existing content because append is False. ASCII encoding writes any
            ' non-ASCII character, such as in a site or job name, as '?'.
            My.Computer.FileSystem.WriteAllText(strClockFile, strFileTS, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' Any write exception is shown to the user and turned into a False result.
            MessageDialogs.MessageBoxCompat.ShowMessage(mForm, "Error at time of writing CLOCK_ON file" & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Finish_Current_Store = False
            Exit Function
        End Try

        Finish_Current_Store = True


    End Function

    ''' <summary>
    ''' Builds one output line of eleven comma-separated fields with a trailing comma; the start,
    ''' end and break are each written twice. Example: ("F","D","E","S","X","5","J","M") gives
    ''' "F,D,E,S,X,5,S,X,5,J,M,". The break is passed as an Integer and converted to text.
    ''' </summary>
    Public Function SetShift(ByVal StoreNumber As String _
                            , ByVal ShiftDate As String _
                            , ByVal ExternalPayrollCode As String _
                            , ByVal StartTime As String _
                            , ByVal EndTime As String _
                            , ByVal Break As String _
                            , ByVal Job As String _
                            , ByVal Mapping As String) _
                            As String

        Dim strSetShift As String = ""

        strSetShift = strSetShift _
                      & StoreNumber & "," _
                      & ShiftDate & "," _
                      & ExternalPayrollCode & "," _
                      & StartTime & "," _
                      & EndTime & "," _
                      & Break & "," _
                      & StartTime & "," _
                      & EndTime & "," _
                      & Break & "," _
                      & Job & "," _
                      & Mapping & ","

        Return strSetShift
    End Function

    ''' <summary>
    ''' Returns True only when the first shift ends on a later calendar date than it starts. Only
    ''' then are the end time and the second shift's times rewritten. Otherwise
    ''' the ByRef values are left as passed and False is returned.
    ''' </summary>
    Private Function CheckSecondShift(ByVal datStartTime1 As DateTime, ByRef dtEndTime1 As DateTime, ByRef dtStartTime2 As DateTime, ByRef dtEndTime2 As DateTime) As Boolean
        'AUTOMATICALLY CREATE A SECOND SHIFT IF THE SHIFT ENDS ON A LATER DAY THAN IT STARTED
        Dim blCreate2ndShift As Boolean = False

        ' An end before the start falls after midnight; an end at midnight itself stays on the
        ' start day, so it makes no empty second shift.
        If dtEndTime1 < datStartTime1 AndAlso dtEndTime1.TimeOfDay <> TimeSpan.Zero Then dtEndTime1 = dtEndTime1.AddDays(1)
        ' The shift starts and ends on the same date, so the ByRef times keep the values just set.
        If Date.Compare(datStartTime1.Date, dtEndTime1.Date) >= 0 Then
            blCreate2ndShift = False
        Else
            ' Keeps the end time for the second shift before dtEndTime1 is cut back to midnight.
            ' Example: 22:00 to 02:00 becomes a first shift from 22:00 to midnight and a second
            ' from 00:00 to 02:00; the caller writes only the times, dating the second line the
            ' next day.
            Dim dtAdd1 As Date = dtEndTime1.AddDays(1)
            dtEndTime1 = dtEndTime1.Date

            Dim dtNextDay As Date = dtEndTime1.AddDays(1)
            dtStartTime2 = dtNextDay
            dtEndTime2 = dtAdd1

            blCreate2ndShift = True
        End If
        Return blCreate2ndShift
    End Function

    ''' <summary>
    ''' Nothing is held open between Begin_Transaction and this call, so it always succeeds.
    ''' </summary>
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Commit_Transaction = True
    End Function

    ''' <summary>
    ''' Only IsWeekly is kept; it must be set before Finish_Current_Store, which uses it for both
    ''' the day count and the file name. The other arguments, including the credentials, are
    ''' ignored.
    ''' </summary>
    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        EnsureWeeklyPeriod = IsWeekly
        Start_Next_Store = True
    End Function

    ''' <summary>
    ''' Reading from the payroll side isn't done here: this and the read members below leave their
    ''' out values unchanged and report success.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>
    ''' Does nothing; Finish_Current_Store writes its file only as its last step, and no other state
    ''' is kept to undo.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    ''' <summary>
    ''' Staff records are not exported; the call ignores its arguments and reports success.
    ''' </summary>
    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    ''' <summary>
    ''' No end-of-run work is needed, because each store's file is already written in
    ''' Finish_Current_Store.
    ''' </summary>
    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    ''' <summary>
    ''' Departments are labelled "Job" and may be mapped to codes, and those codes feed the Job
    ''' field of each output line through MYOBJob or ParallelMYOBJob.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Job"
    End Function

    ''' <summary>
    ''' False here, so refreshing the column code list isn't offered; RefreshTimesheetColumnCodeList
    ''' below also returns False without filling its lists.
    ''' </summary>
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    Public Function RefreshTimesheetColumnCodeList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Not part of the interface; it returns False and leaves outCoFile unchanged, while the
    ''' company file is instead read from Mappings in Finish_Current_Store.
    ''' </summary>
    Public Function GetCompanyFileForMapping(ByVal Form As System.Windows.Forms.Form, ByVal SiteName As String, ByRef outCoFile As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Columns are free text under the title "Job1" and can't be mapped per staff member.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = False
        FreeText = True
        Pluralised = "Columns"
        Return "Job1"
    End Function

    ''' <summary>
    ''' For a part period strReturn is never assigned, so Nothing is returned; otherwise the result
    ''' is an empty string.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim strReturn As String
        If ForPartPeriod Then
            'Not Supported
        Else
            strReturn = ""
        End If
        Return strReturn
    End Function

    ''' <summary>
    ''' Text shown to describe what the export produces.
    ''' </summary>
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "text file"
    End Function

    ''' <summary>
    ''' True, so the database settings button is shown for this export.
    ''' </summary>
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    ''' <summary>
    ''' Accruals have an empty title and free text, and RefreshAccrualsList below returns False
    ''' without filling its list.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        FreeText = True
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    Public Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function
End Class
End Namespace
