' Turns one store's submitted timesheet into tab-separated payroll lines and writes them to a
' single text file, implementing the exporter interface mostly with stubs that just return.
' Initialise stores the owner form and starting folder, and Start_Next_Store records whether the
' period is weekly. Both must run before Finish_Current_Store, which does all the real work.
' Finish_Current_Store first rejects the store on duplicate card IDs, then walks every row and
' column and builds one string of output. It delegates leave columns to WriteP1Data so that they
' carry date ranges, and writes the file only when no mapping or payroll-code errors were
' gathered.
Imports MessageDialogs
Imports ObsaTo.Core
Imports WelroDex.AwardUtilsv2_0

Namespace WelroDex
    ''' <summary>
    ''' Holds per-run state in three fields that Initialise and Start_Next_Store fill and
    ''' Finish_Current_Store reads. Most interface members have no effect here.
    ''' </summary>
    Public Class clDB_Attache
        Implements PayrollExporter.IAppInfo

#Region " Interface "

        Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
            Get
                Return "BridaTo Cloud Roster"
            End Get
        End Property

        ''' <summary>
        ''' Returning False tells the caller this exporter does not connect to a payroll database,
        ''' so output is file-based.
        ''' </summary>
        Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
            Return False
        End Function

        ''' <summary>
        ''' Owner window for every dialog and message box this class shows; set only by Initialise.
        ''' </summary>
        Private mfrm As Form
        ''' <summary>
        ''' True for a fortnightly period, so WriteP1Data scans 14 days instead of 7; set by
        ''' Start_Next_Store.
        ''' </summary>
        Private mblnUsingWeek2 As Boolean
        ''' <summary>
        ''' Folder captured in Initialise. A folder picked in Finish_Current_Store is kept only in a
        ''' local, so every store call with no initial path prompts again.
        ''' </summary>
        Private mstrInitialTargetPath As String
        ''' <summary>
        ''' Only copies the form and the incoming path into fields; Mappings and PeriodEndDate are
        ''' ignored and inoutPreviousPath is never assigned back.
        ''' </summary>
        Public Function Initialise(ByRef Form As System.Windows.Forms.Form, _
                                   ByVal Mappings As clGlobalSettings.MyobSettings, _
                                   ByRef inoutPreviousPath As String, _
                                   ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise

            mfrm = Form
            mstrInitialTargetPath = inoutPreviousPath

            Return True

        End Function

        ''' <summary>
        ''' No transaction exists for a file export, so this only reports success.
        ''' </summary>
        Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction

            Return True

        End Function

        ''' <summary>
        ''' Writes nothing and ignores every argument; all output lines are built later in
        ''' Finish_Current_Store from the clSubmitted object.
        ''' </summary>
        Public Function Write_Timesheet(ByVal RegisteredLicensee As String, _
                                        ByVal RegisteredStore As String, _
                                        ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                        ByVal Mappings As clGlobalSettings.MyobSettings, _
                                        ByVal StaffEnt As StaffListItem, _
                                        ByVal payDetUse As PayDetails, _
                                        ByVal Rate As Single, _
                                        ByVal Multiplier As Single, _
                                        ByVal FixedRate As Single, _
                                        ByVal EmpRecID As String, _
                                        ByVal PayrollCategory As String, _
                                        ByVal TimesheetDate As Date, _
                                        ByVal Hours As Single, _
                                        ByVal ColumnNameOrAlias As String, _
                                        ByVal ColumnName As String, _
                                        ByVal PayrollCodeFromBackEnd As String, _
                                        ByVal Department As String, _
                                        ByVal Allowance As String, _
                                        ByVal Job1 As String, _
                                        ByVal Job2 As String, _
                                        ByVal ReallocatedFrom As String, _
                                        ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

            Return True

        End Function

        Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, _
                                                 ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally

            Return True

        End Function

        ''' <summary>
        ''' Returns False without writing when the user cancels the folder picker, when duplicate
        ''' card IDs exist, when any mapping or payroll code is missing, or when the write throws.
        ''' Each failure shows its own message box first.
        ''' </summary>
        Public Function Finish_Current_Store(ByVal SiteName As String, _
                                             ByVal FullSiteName As String, _
                                             ByVal RunningParallel As Boolean, _
                                             ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                             ByVal Mappings As clGlobalSettings.MyobSettings, _
                                             ByVal useSubmit As clSubmitted, _
                                             ByVal Success As Boolean, _
                                             ByVal ComparisonOnly As Boolean, _
                                             ByVal Departments As clDepartments, _
                                             ByVal Allowances As APIDictionaryList(Of String, [Allowance]), _
                                             ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

            Dim dtStartDate As Date = useSubmit.TimeSheetStartDate
            ' The pay group in force at the timesheet start date supplies the column multipliers,
            ' rate rules and leave flags used for every row below.
            Dim payUse As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(dtStartDate)
            Dim strTargetPath As String = mstrInitialTargetPath

            ' In VB, comparing a String with = Nothing is also true for an empty string, so an
            ' empty starting path opens the folder picker as well.
            If strTargetPath = Nothing Then
                Dim fbd As New FolderBrowserDialog
                fbd.Description = "Select path for output text files"
                If fbd.ShowDialog(mfrm) = Windows.Forms.DialogResult.Cancel Then
                    Return False
                End If
                strTargetPath = fbd.SelectedPath
            End If

            Dim blnIntegrate As Boolean = True

            Dim strBatchOut As String = Nothing
            ' A site name not found in the site list falls back to index 0, so the first site's
            ' separate-payroll and batch settings are used.
            Dim intMainIdx As Integer = _comodFiles.GarviDex.Sites.IndexOf(SiteName)

            If intMainIdx = -1 Then intMainIdx = 0

            Dim strMainSiteSeparatePayroll As String = _comodFiles.GarviDex.Sites(intMainIdx).SeparatePayrollForMainSite

            ' The batch key is set only when both batch flags are on; otherwise strBatchOut stays
            ' Nothing when it reaches GetDBMapping and the award lookup.
            If _comodFiles.GarviDex.UsePayGroupBatches = True AndAlso _comodFiles.GarviDex.MYOBByBatch = True Then
                strBatchOut = _comodFiles.GarviDex.Sites(intMainIdx).PayGroupBatch
            End If

            Dim intCoIdx As Integer = Mappings.IndexOfCompanyFile(SiteName)
            Dim strJobNum As String = Nothing
            ' A site with no company-file entry gets an empty job number, which still occupies its
            ' tab-separated field in every line.
            If intCoIdx = -1 Then
                strJobNum = ""
            Else
                strJobNum = Mappings.CompanyFiles(intCoIdx).JobNumber
            End If

            Dim strErrorsDuplicatedPayrollCode As String = ""
            ' Compares each staff member's trimmed card ID with every other active member's. A
            ' pair clashes when either has no sites or both share the same first site. Example:
            ' active A and B both with "100" at the same first site lists both names, each from
            ' its own outer pass. Exit For keeps each name to one entry per outer pass.
            For colNam As Integer = 0 To useSubmit.Staff.Count - 1
                Dim strCardID1 As String = useSubmit.Staff(colNam).ExternalPayrollCode.Trim

                If strCardID1 <> "" Then
                    For colNam2 As Integer = 0 To useSubmit.Staff.Count - 1
                        If colNam2 <> colNam Then
                            ' Only the compared member must be active, so an outer member can
                            ' still be listed when an active colleague shares its ID.
                            If useSubmit.Staff(colNam2).IsTerminated = False Then
                                Dim strCardID2 As String = useSubmit.Staff(colNam2).ExternalPayrollCode.Trim
                                If strCardID2 = strCardID1 Then
                                    If useSubmit.Staff(colNam).Sites.Count = 0 OrElse useSubmit.Staff(colNam2).Sites.Count = 0 Then
                                        If strErrorsDuplicatedPayrollCode <> "" Then
                                            strErrorsDuplicatedPayrollCode &= vbNewLine
                                        End If
                                        strErrorsDuplicatedPayrollCode &= useSubmit.Staff(colNam).FullName(False, False, False, False)
                                        Exit For
                                    Else
                                        If useSubmit.Staff(colNam).Sites(0) = useSubmit.Staff(colNam2).Sites(0) Then
                                            If strErrorsDuplicatedPayrollCode <> "" Then
                                                strErrorsDuplicatedPayrollCode &= vbNewLine
                                            End If
                                            strErrorsDuplicatedPayrollCode &= useSubmit.Staff(colNam).FullName(False, False, False, False)
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next

            ' One clash blocks the whole store before any line is built, so nothing is written for
            ' it.
            If strErrorsDuplicatedPayrollCode <> "" Then
                MessageBoxCompat.ShowMessage(mfrm, "Duplicate MYOB card ID detected in staff list for " & FullSiteName & ".  Skipping export for this site.  Check and correct the duplicate ID and rerun the report." & vbNewLine & vbNewLine & strErrorsDuplicatedPayrollCode, MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If

            Dim strErrors As String = ""
            Dim strData As String = ""
            Dim strErrorsMappings As String = ""

            ' The award chosen here feeds both GetMultiplier and GetFixedRate for every column, so
            ' the multiplier and fixed rate come from one award for the whole store.
            Dim ErAward As CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(useSubmit, _comodFiles.CustomisedAwardBatches.Items(strBatchOut).CustomisedAward)

            For rowCur As Integer = 0 To useSubmit.Rows.Count - 1
                ' Rows whose staff code is not in the staff list, or whose staff member is hidden
                ' from the timesheet, are dropped silently.
                Dim intStaffIdx As Integer = useSubmit.Staff.IndexOf(useSubmit.Rows(rowCur).StaffCode, True)
                If intStaffIdx <> -1 Then
                    If useSubmit.Staff(intStaffIdx).DoNotShowOnTimesheet = False Then
                        ' Staff for whom no group resolves in this pay group are also dropped
                        ' without an error.
                        Dim grp As clGroups.clGroup = GetPayGroup(useSubmit.Staff, useSubmit.Rows(rowCur).StaffCode, payUse)
                        If grp IsNot Nothing Then
                            For colNum As Integer = 0 To useSubmit.Columns.Count - 1
                                Dim colCur As clSubmitted.clColumn = useSubmit.Columns(colNum)
                                ' A column missing from the pay group leaves the multiplier at 0,
                                ' and a zero multiplier skips the column. So idxCOL is always
                                ' valid wherever it is indexed below.
                                Dim idxCOL As Integer = payUse.IndexOfColumn(colCur.Name)
                                Dim munVar As Single = 0

                                If idxCOL <> -1 Then
                                    munVar = modAPIAwardv2_0.GetMultiplier(payUse.Columns(idxCOL), ErAward)
                                End If

                                If munVar <> 0 AndAlso colCur.ShowOnTimesheet Then
                                    If colCur.DoNotFeedToPayroll = False Then
                                        Dim mnsUse As Integer = useSubmit.Rows(rowCur).GetSplitColumnMinutes(colNum)
                                        ' Adjustments are in hours and are added as minutes.
                                        ' Example: 450 split minutes plus a 0.5 adjustment gives
                                        ' CInt(480) = 480. A column whose total nets to zero
                                        ' produces no line.
                                        mnsUse = CInt(mnsUse + useSubmit.Rows(rowCur).Adjustments(colNum) * 60)

                                        If mnsUse <> 0 Then
                                            Dim strMappingCode As String
                                            Dim blnMapMissing As Boolean = False
                                            ' A missing payroll code adds the name once for each
                                            ' column with minutes, so one person can appear
                                            ' several times in the error list.
                                            If useSubmit.Staff(intStaffIdx).ExternalPayrollCode.Trim = "" Then
                                                If strErrors <> "" Then strErrors &= vbNewLine
                                                strErrors &= useSubmit.Staff(intStaffIdx).FullName(False, False, False, False)
                                            Else

                                                strMappingCode = GetDBMapping(payUse, _
                                                                              RunningParallel, strBatchOut, SiteName, strMainSiteSeparatePayroll, _
                                                                              useSubmit.Staff(intStaffIdx), _
                                                                              Mappings, _
                                                                              grp.Name, colCur.NameOrAlias, _
                                                                              blnMapMissing).Trim

                                                ' Every missing mapping adds its own line. The staff
                                                ' name is appended only when GetDBMapping set
                                                ' blnMapMissing.
                                                If strMappingCode = "" Then
                                                    strErrorsMappings &= String.Concat(grp.Name, " - ", colCur.NameOrAlias, " Missing from - Edit -> Customize -> Pay Condition Mapping List") & IIf(blnMapMissing, " " & useSubmit.Staff(intStaffIdx).FullName(False, False, False, False), "") & StringTable.StringTable.GetMessageText(16844) & vbNewLine
                                                Else

                                                    Dim rateUse As Single = 0
                                                    ' A fixed rate of -1 means none. Otherwise the fixed
                                                    ' rate wins over the alternative and ordinary wage
                                                    ' rates.
                                                    Dim fxRate As Single = modAPIAwardv2_0.GetFixedRate(payUse.Columns(idxCOL), ErAward)

                                                    If fxRate <> -1 Then
                                                        rateUse = fxRate
                                                    Else
                                                        If payUse.Columns(idxCOL).UseAltRate Then
                                                            rateUse = useSubmit.GetAltWageRate(useSubmit.Rows(rowCur).StaffCode, payUse.Columns(idxCOL).NameOrAltBaseRate)

                                                            ' A zero looked-up rate falls back to the staff
                                                            ' member's base hourly rate at the current time, not
                                                            ' at the timesheet date.
                                                            If rateUse = 0 Then
                                                                rateUse = useSubmit.Staff(intStaffIdx).GetBaseHourlyRate(Now, False, "", "")
                                                            End If
                                                        Else
                                                            rateUse = useSubmit.GetWageRate(useSubmit.Rows(rowCur).StaffCode)

                                                            If rateUse = 0 Then
                                                                rateUse = useSubmit.Staff(intStaffIdx).GetBaseHourlyRate(Now, False, "", "")
                                                            End If
                                                        End If
                                                    End If

                                                    ' The multiplied and loaded rate is kept to 4
                                                    ' decimals, away from zero. Example: 25.123456
                                                    ' becomes 25.1235.
                                                    rateUse = CSng(Math.Round(GetHourlyRateLoadedAndMultiplied(rateUse, munVar, grp.CasLoad, colCur.NoCasLoad), 4, MidpointRounding.AwayFromZero))

                                                    Dim strRateOut As String = ""

                                                    ' The rate field is filled only for alternative or
                                                    ' fixed rates, or when UpdateRatesInXero is set.
                                                    ' Otherwise it is written as an empty field.
                                                    If payUse.Columns(idxCOL).UseAltRate OrElse fxRate <> -1 Then
                                                        strRateOut = CStr(rateUse)
                                                    Else
                                                        If Mappings.UpdateRatesInXero = True Then
                                                            strRateOut = CStr(rateUse)
                                                        End If
                                                    End If

                                                    ' Leave columns go through WriteP1Data so that their
                                                    ' lines carry from and to dates; an empty result
                                                    ' adds nothing to strData.
                                                    If payUse.Columns(idxCOL).IsLeave = True Then
                                                        Dim strLeaveLines As String = WriteP1Data(useSubmit.Rows(rowCur), dtStartDate, colNum, mblnUsingWeek2, useSubmit.Staff(intStaffIdx).ExternalPayrollCode.Trim, payUse.Columns(idxCOL).UseAltRate OrElse fxRate <> -1, strRateOut, strMappingCode, mnsUse, strJobNum)
                                                        If strLeaveLines <> "" Then strData &= strLeaveLines & vbNewLine
                                                    Else
                                                        Dim streaType As String = IIf(payUse.Columns(idxCOL).UseAltRate OrElse fxRate <> -1, StringTable.StringTable.GetMessageText(135802), StringTable.StringTable.GetMessageText(12132))

                                                        ' When the code starts with either prefix, the line
                                                        ' type is replaced and the first two characters are
                                                        ' removed. The second test runs on what remains
                                                        ' after the first.
                                                        If strMappingCode.StartsWith(StringTable.StringTable.GetMessageText(133054)) Then
                                                            streaType = StringTable.StringTable.GetMessageText(67422)
                                                            strMappingCode = strMappingCode.Substring(2)
                                                        End If

                                                        If strMappingCode.StartsWith(StringTable.StringTable.GetMessageText(133062)) Then
                                                            streaType = StringTable.StringTable.GetMessageText(23586)
                                                            strMappingCode = strMappingCode.Substring(2)
                                                        End If

                                                        ' Hours are rounded to 2 decimals, away from zero.
                                                        ' Example: 125 minutes gives 2.0833, written as
                                                        ' 2.08, and 480 minutes gives 8.
                                                        strData &= "JOB" & vbTab & strJobNum & vbTab & useSubmit.Staff(intStaffIdx).ExternalPayrollCode.Trim & StringTable.StringTable.GetMessageText(134476) & _
                                                                streaType & vbTab & _
                                                                strMappingCode & vbTab & _
                                                                CStr(Math.Round(mnsUse / 60, 2, MidpointRounding.AwayFromZero)) & StringTable.StringTable.GetMessageText(134360) & _
                                                                strRateOut & StringTable.StringTable.GetMessageText(135818)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            ' Mapping errors take precedence. When both kinds exist, only the mapping message is
            ' shown and no file is written.
            If strErrorsMappings <> "" Then
                MessageBoxCompat.ShowMessage(mfrm, "Code mappings are not specified for the following in Edit -> Customize -> Pay Condition Mapping List." & vbNewLine & vbNewLine & strErrorsMappings, MsgBoxStyle.OkOnly, Nothing)
                Return False
            ElseIf strErrors <> "" Then
                MessageBoxCompat.ShowMessage(mfrm, "No payroll code specified for some staff members for " & FullSiteName & ".  Skipping export for this site.  Specify the payroll code and rerun the report." & vbNewLine & vbNewLine & strErrors, MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If

            ' Makes sure the folder ends in a backslash before the fixed file name is joined on.
            If strTargetPath.Substring(strTargetPath.Length - 1) <> "\" Then strTargetPath &= "\"

            ' Every store writes this same name in the chosen folder, so a later store's call
            ' replaces an earlier store's file.
            Dim strFullFileName As String = String.Concat(strTargetPath, "empire.csv")

            If blnIntegrate = False AndAlso _
               My.Computer.FileSystem.FileExists(strFullFileName) = True AndAlso _
               MessageBoxCompat.ShowMessage(mfrm, String.Concat("The destination file '", strFullFileName, "' already exists.  Are you sure you want to overwrite it?"), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                Return False
            End If

            Try
                ' Overwrites rather than appends. ASCII encoding turns any non-ASCII character in
                ' names or codes into '?'.
                My.Computer.FileSystem.WriteAllText(strFullFileName, strData, False, System.Text.Encoding.ASCII)
            Catch ex As Exception
                MessageBoxCompat.ShowMessage(mfrm, "Error writing site file '" & FullSiteName & "'." & vbNewLine & vbNewLine & "Error is: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                Return False
            End Try

            If blnIntegrate = False Then
                MessageBoxCompat.ShowMessage(mfrm, String.Concat(StringTable.StringTable.GetMessageText(136312), strFullFileName, StringTable.StringTable.GetMessageText(34868)), MsgBoxStyle.OkOnly, Nothing)
            End If

            Return True

        End Function

        ''' <summary>
        ''' Builds the payroll lines for one leave column of one row. Returns an empty string when
        ''' no day of the period (0 to 6 weekly, 0 to 13 fortnightly) has minutes.
        ''' </summary>
        Private Function WriteP1Data(ByVal T1Row As clSubmitted.clRow, _
                                     ByVal StartDt As Date, _
                                     ByVal CrncColIdx As Integer, _
                                     ByVal UseWeek2 As Boolean, _
                                     ByVal CardID As String, _
                                     ByVal UseBaseRate As Boolean, _
                                     ByVal Rate As String, _
                                     ByVal PayItem As String, _
                                     ByVal Minutes As Integer, _
                                     ByVal MyobJobNumber As String) As String

            Dim strResult As String = ""
            Dim strDateFrom As String = ""
            Dim strDateTo As String = ""
            Dim intFirstDay As Integer = -1
            Dim intLastDay As Integer = -1
            Dim intDayCount As Integer = -1
            ' The scan covers 14 days when mblnUsingWeek2 is set, and only the first 7 otherwise.
            ' mblnUsingWeek2 is the inverse of IsWeekly in Start_Next_Store, so that call has to come
            ' before Finish_Current_Store.
            Dim intLmit As Integer = CInt(IIf(UseWeek2, 13, 6))

            For dayNum As Integer = 0 To intLmit
                ' Requires the row to have at least intLmit + 1 days. Only positive minutes count,
                ' so days with negative totals are neither scanned nor written.
                If T1Row.Days(dayNum).GetSplitColumnMinutes(CrncColIdx, "") > 0 Then
                    If intFirstDay = -1 Then
                        intFirstDay = dayNum
                    ElseIf intLastDay <> dayNum - 1 Then
                        intFirstDay = -1
                        Exit For
                    End If
                    intDayCount += 1
                    intLastDay = dayNum
                End If
            Next

            If intFirstDay <> -1 Then
                ' Example: minutes on days 2, 3 and 4 set first to 2 and count goes -1, 0, 1, 2.
                ' The to date is then start plus 2 plus 2, which is day 4, the last day with
                ' minutes.
                strDateFrom = Format(StartDt.AddDays(intFirstDay), StringTable.StringTable.GetMessageText(131112))
                strDateTo = Format(StartDt.AddDays(intFirstDay + intDayCount), StringTable.StringTable.GetMessageText(131112))

                ' The single range line uses the Minutes total, which at the call site already
                ' includes the row's Adjustments. Example: three 480-minute days plus a 1-hour
                ' adjustment give 1500 minutes, written as 25.
                strResult = "JOB" & vbTab & MyobJobNumber & vbTab & CardID & StringTable.StringTable.GetMessageText(134476) & _
                        IIf(UseBaseRate, StringTable.StringTable.GetMessageText(135802), StringTable.StringTable.GetMessageText(12132)) & vbTab & _
                        PayItem & vbTab & _
                        Math.Round(Minutes / 60, 2, MidpointRounding.AwayFromZero) & StringTable.StringTable.GetMessageText(134360) & _
                        Rate & vbTab & _
                        strDateFrom & vbTab & _
                        strDateTo & StringTable.StringTable.GetMessageText(136392)
            Else
                ' This writes one line for each day with minutes, using the same date as both from
                ' and to. It reads the same days as the scan above, so a weekly period ends at day 6.
                ' Hours here come from each day's own minutes, not from the Minutes argument.
                For DayNumber As Integer = 0 To intLmit
                    Dim intDayMinutes As Integer = CInt(T1Row.Days(DayNumber).GetSplitColumnMinutes(CrncColIdx, ""))
                    If intDayMinutes > 0 Then
                        Dim strDate As String = Format(StartDt.AddDays(DayNumber), StringTable.StringTable.GetMessageText(131112))

                        strResult &= IIf(strResult = "", "", vbNewLine) & "JOB" & vbTab & MyobJobNumber & vbTab & CardID & StringTable.StringTable.GetMessageText(134476) & _
                                IIf(UseBaseRate, StringTable.StringTable.GetMessageText(135802), StringTable.StringTable.GetMessageText(12132)) & vbTab & _
                                PayItem & vbTab & _
                                Math.Round(intDayMinutes / 60, 2, MidpointRounding.AwayFromZero) & StringTable.StringTable.GetMessageText(134360) & _
                                Rate & vbTab & _
                                strDate & vbTab & _
                                strDate & StringTable.StringTable.GetMessageText(136392)
                    End If
                Next
            End If

            Return strResult

        End Function

        ''' <summary>
        ''' Nothing is buffered between calls, so committing has nothing to do; the file was already
        ''' written per store.
        ''' </summary>
        Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction

            Return True

        End Function

        ''' <summary>
        ''' Must run before Finish_Current_Store for the same store, because WriteP1Data reads the
        ''' week flag set here. The other arguments are ignored.
        ''' </summary>
        Public Function Start_Next_Store(ByVal SiteName As String, _
                                         ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                         ByVal Mappings As clGlobalSettings.MyobSettings, _
                                         ByVal payUse As clGroups.clPayGroup, _
                                         ByVal FileName As String, _
                                         ByVal UserID As String, _
                                         ByVal Password As String, _
                                         ByVal IsWeekly As Boolean, _
                                         ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store

            mblnUsingWeek2 = Not IsWeekly

            Return True

        End Function

        ''' <summary>
        ''' Reports success without assigning outResult, so the caller keeps whatever value it
        ''' passed in.
        ''' </summary>
        Public Function Read_Base_Hourly_Name(ByRef outResult As String, _
                                              ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name

            Return True

        End Function

        Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, _
                                                ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                                ByVal StartDate As Date, _
                                                ByRef outResult As clDBTSInfo, _
                                                ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets

            Return True

        End Function

        Public Function Read_Jobs(ByRef outResult As List(Of String), _
                                  ByVal RunningParallel As Boolean, _
                                  ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs

            Return True

        End Function

        Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), _
                                               ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                               ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items

            Return True

        End Function


        Public Function Read_Staff_Details(ByVal BaseHourlyName As String, _
                                           ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                           ByVal Mappings As clGlobalSettings.MyobSettings, _
                                           ByRef outResult As clDBEmpInfo, _
                                           ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details

            Return True

        End Function

        ''' <summary>
        ''' Has no effect, because nothing is held open between Start_Next_Store and
        ''' Finish_Current_Store.
        ''' </summary>
        Public Sub Rollback_Transaction_And_Finish_Current_Store( _
                ByVal SiteName As String, _
                ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

        End Sub

        Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, _
                                           ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                           ByVal Mappings As clGlobalSettings.MyobSettings, _
                                           ByVal HoursInPayPeriod As Single, _
                                           ByVal Rate As Single, _
                                           ByVal SalaryItems As List(Of String), _
                                           ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record

            Return True

        End Function

        Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

        End Sub

        ''' <summary>
        ''' Enables mapping departments to codes and supplies the label used for that mapping.
        ''' </summary>
        Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle

            outAllowMappingDepartmentsToCodes = True

            Return "Cost Centre"

        End Function

        Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList

            Return False

        End Function

        ''' <summary>
        ''' Returns False and leaves both out lists unassigned, in line with
        ''' AllowRefreshTimesheetColumnCodeList returning False.
        ''' </summary>
        Public Function RefreshTimesheetColumnCodeList(ByVal Form As System.Windows.Forms.Form, _
                                                       ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                                       ByVal Mappings As clGlobalSettings.MyobSettings, _
                                                       ByVal UserID As String, _
                                                       ByVal Password As String, _
                                                       ByVal SiteName As String, _
                                                       ByRef outPayCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat), _
                                                       ByRef outTrackCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList

            Return False

        End Function

        ''' <summary>
        ''' Not part of the interface; returns False without assigning outCoFile.
        ''' </summary>
        Public Function GetCompanyFileForMapping(ByVal Form As System.Windows.Forms.Form, _
                                                 ByVal SiteName As String, _
                                                 ByRef outCoFile As String) As Boolean

            Return False

        End Function

        ''' <summary>
        ''' Sets the three ByRef flags so that column codes may be mapped per staff member and typed
        ''' as free text.
        ''' </summary>
        Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, _
                                             ByRef FreeText As Boolean, _
                                             ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle

            AllowTimesheetColumnMapByStaffMember = True
            FreeText = True
            Pluralised = "Codes"

            Return "Sub Type"

        End Function

        ''' <summary>
        ''' The label text comes from the message table, with a separate entry for part-period runs.
        ''' </summary>
        Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
            If ForPartPeriod = True Then
                Return StringTable.StringTable.GetMessageText(136540)
            End If
            Return StringTable.StringTable.GetMessageText(136602)
        End Function

        Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
            Return StringTable.StringTable.GetMessageText(136640)
        End Function

        Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
            Return False
        End Function

        ''' <summary>
        ''' Returns an empty title and leaves FreeText as the caller passed it.
        ''' </summary>
        Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle

            Return ""

        End Function

        Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList

            Return False

        End Function

        ''' <summary>
        ''' Always returns False and never fills outAccruals, matching AllowRefreshAccrualsList.
        ''' </summary>
        Public Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form, _
                                            ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                            ByVal Mappings As clGlobalSettings.MyobSettings, _
                                            ByVal SiteName As String, _
                                            ByRef outAccruals As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList

            Return False

        End Function

#End Region

    End Class

End Namespace
