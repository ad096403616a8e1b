Namespace WelroDex
Partial Public Class clDB_Ascender_FTP
    Implements PayrollExporter.IAppInfo

    ''' <summary>EXPORT DATA WINDOW</summary>
    Dim mForm As Form
    Dim CompanyFile As String
    Dim FileName As String
    Dim AnyFail As Boolean = True
    Dim Overwrite As Boolean = False
    Public Path As String



#Region "Exports that must be different between iDB classes"

    ''' <summary>
    ''' One batch per reallocation source for a single staff row. BatchKey is the ReallocatedFrom
    ''' text, and "" means hours that were not reallocated.
    ''' </summary>
    Private Class PayrollBatch
        Public BatchKey As String
        Public Lines As New List(Of PayrollLine)

        Public Class PayrollLine
            Public PayCode As String
            ''' <summary>
            ''' This holds minutes, not hours, because Process passes Minutes here. It is divided by
            ''' 60 only when the line is written.
            ''' </summary>
            Public Hours As Double
            Public Amount As Double
            Public IsLeave As Boolean
            Public StartDate As Date = Nothing
            Public EndDate As Date = Nothing

            Public Sub New()
            End Sub

            Public Sub New(ByVal PayCode As String, ByVal Hours As Double, ByVal Amount As Double, ByVal IsLeave As Boolean, ByVal StartDate As Date, ByVal EndDate As Date)
                Me.PayCode = PayCode
                Me.Hours = Hours
                Me.Amount = Amount
                Me.IsLeave = IsLeave
                Me.StartDate = StartDate
                Me.EndDate = EndDate
            End Sub
        End Class

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Lines is empty here, so Accumulate always adds the first line.
        ''' </summary>
        Public Sub New(ByVal BatchKey As String, ByVal PayCode As String, ByVal Hours As Double, ByVal Amount As Double, ByVal IsLeave As Boolean, ByVal StartDate As Date, ByVal EndDate As Date, ByVal PeriodStartDate As Date, ByVal DayIndex As Integer)
            Me.BatchKey = BatchKey
            Accumulate(PayCode, Hours, Amount, IsLeave, StartDate, EndDate, PeriodStartDate, DayIndex)
        End Sub

        ''' <summary>
        ''' Non-leave time with the same pay code always merges into the most recent line for that
        ''' code. Leave merges only when a line for that code already reaches this day, so separate
        ''' leave runs stay as separate lines with their own dates.
        ''' </summary>
        Public Sub Accumulate(ByVal PayCode As String, ByVal Hours As Double, ByVal Amount As Double, ByVal IsLeave As Boolean, ByVal StartDate As Date, ByVal EndDate As Date, ByVal PeriodStartDate As Date, ByVal DayIndex As Integer)
            Dim iLine As Integer = -1

            ' The search runs from the end, so a merge goes into the latest line for the pay code,
            ' not the first.
            For i = Lines.Count - 1 To 0 Step -1
                If Lines(i).PayCode = PayCode Then
                    iLine = i
                    Exit For
                End If
            Next

            'Leave only continues an existing line if that line reaches this day
            Dim Continues As Boolean = False
            If IsLeave Then
                For i = 0 To Lines.Count - 1
                    ' Any line with this code counts, but the merge below still goes to the latest
                    ' one. Example: leave Mon to Wed is added on Mon with EndDate Wed. On Tue and
                    ' Wed, EndDate is on or after the day, so the hours merge into one Mon to Wed
                    ' line.
                    If Lines(i).PayCode = PayCode AndAlso Lines(i).EndDate >= PeriodStartDate.AddDays(DayIndex) Then
                        Continues = True
                    End If
                Next
            End If

            If iLine = -1 OrElse (IsLeave AndAlso Not Continues) Then
                ' Each amount is rounded before it is stored or added, so the total is a sum of
                ' rounded values. Example: three amounts of 0.004 give 0.00, not 0.01.
                Lines.Add(New PayrollLine(PayCode, Hours, Math.Round(Amount, 2), IsLeave, StartDate, EndDate))
            Else
                Lines(iLine).Hours += Hours
                Lines(iLine).Amount += Math.Round(Amount, 2)
            End If
        End Sub
    End Class


#End Region

    ''' <summary>Returns the title of the database that this class connects to.</summary>
    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Ascender"
        End Get
    End Property

    ''' <summary>Begin the 'transaction' - only important for APIs</summary>
    ''' <param name="outError">Set to the error string, if there is an error</param>
    ''' <returns>True if successful, False otherwise</returns>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    ''' <summary>Commit the 'transaction' - only important for APIs</summary>
    ''' <param name="outError">Set to the error string, if there is an error</param>
    ''' <returns>True if successful, False otherwise</returns>
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    ''' <summary>Returns True if this DB class connects directly to the database</summary>
    ''' <returns>Returns True if this DB class connects directly to the database</returns>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>Sets the MYOB Mappings</summary>
    ''' <param name="Mappings">MYOB Mappings</param>
    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    ''' <summary>Writes the export file for the current store and offers to upload it</summary>
    ''' <param name="SiteName">Name of the site</param>
    ''' <param name="FullSiteName">Full Name of the site (may include Licensee in front of store name)</param>
    ''' <param name="RunningParallel">True if running payroll in parallel</param>
    ''' <param name="PayrollFormat">Payroll Format</param>
    ''' <param name="Mappings">Mappings</param>
    ''' <param name="useSubmit">clSubmitted object to process</param>
    ''' <param name="outError">Set to the error string, if there is an error</param>
    ''' <returns>True if successful, False otherwise</returns>
    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        Dim PeriodStartDate As Date = useSubmit.TimeSheetStartDate

        Dim ToWrite As String = ""
        If ToWrite <> "" Then ToWrite &= vbCrLf

        Dim st As String
        st = Process(SiteName, RunningParallel, Mappings, useSubmit)
        If st <> "" Then ToWrite &= st

        Try
            ' Encoding.ASCII turns any non-ASCII character in names or codes into "?". The False
            ' argument replaces an existing file of the same name instead of appending. The file
            ' is written even when Process returned nothing, leaving it empty.
            My.Computer.FileSystem.WriteAllText(Path & "\" & FileName, ToWrite, False, System.Text.Encoding.ASCII)
            ' AnyFail starts True, so the first store asks the question. Answering No sets it
            ' False, and no later store in this object's life is asked or uploaded. Answering Yes
            ' sets Overwrite, so every later store uploads without asking.
            If AnyFail Then
                If Overwrite OrElse MessageDialogs.MessageBoxCompat.ShowMessage(mForm, "Do you want to upload timesheets to the FTP server now?", MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                    ' Connection or upload failures raise exceptions that the Catch below reports
                    ' as "Problem writing to file" and turn into a False result, even though the
                    ' local file was already written.
                    UploadFile()
                    Overwrite = True
                Else
                    AnyFail = False
                End If
            End If
        Catch ex As Exception
            outError = "Problem writing to file: " & ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>Uploads the export file to the server</summary>
    Private Sub UploadFile()
        Dim host As String = "sftp.payroll-upload.example"
        Dim username As String = "<SFTP_USERNAME>"
        Dim password As String = "<SFTP_PASSWORD>"
        Dim serverdestination As String = GetString(135248)

        ' Connect raises an exception if the server cannot be reached or refuses the login, so the
        ' IsConnected test only guards the case where Connect returns without connecting.
        Using sftp As New Renci.SshNet.SftpClient(host, username, password)
            sftp.Connect()
            If sftp.IsConnected Then
                Using stream As System.IO.Stream = System.IO.File.OpenRead(Path & "\" & FileName)
                    ' SFTP paths use forward slashes, so the remote folder from the string table is
                    ' joined with "/" rather than "\".
                    sftp.UploadFile(stream, serverdestination & "/" & FileName)
                End Using
                sftp.Disconnect()
            End If
        End Using

    End Sub


    ''' <summary>Builds the export lines for the submitted timesheets of a store</summary>
    ''' <param name="SiteCode">Site code</param>
    ''' <param name="RunningParallel">True = running parallel</param>
    ''' <param name="Mappings">Mappings</param>
    ''' <param name="useSubmit">clSubmitted object to process</param>
    ''' <returns>Whatever should be appended to ToWrite</returns>
    Private Function Process(ByVal SiteCode As String, ByVal RunningParallel As Boolean, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted) As String
        'EXPORT CALLED WHEN A STORE IS FINISHED

        Dim ToWrite As String = ""
        Dim Batch As String = Nothing

        ' A site code that is not in the list falls back to the first site instead of failing.
        Dim i As Integer = _comodFiles.GarviDex.Sites.IndexOf(SiteCode)
        If i = -1 Then i = 0

        Dim MainSite As String = _comodFiles.GarviDex.Sites(i).SeparatePayrollForMainSite

        ' A batch is used only when both settings are on. Otherwise Batch stays Nothing, and
        ' FindMappingIndex matches mappings whose Batch is "".
        If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then
            ' A store with a separate payroll main site takes the main site's batch. If the main
            ' site is not found, Batch stays Nothing.
            If MainSite <> "" Then
                Dim k As Integer = _comodFiles.GarviDex.Sites.IndexOf(MainSite)
                If k <> -1 Then Batch = _comodFiles.GarviDex.Sites(k).PayGroupBatch
            Else
                Batch = _comodFiles.GarviDex.Sites(i).PayGroupBatch
            End If
        End If

        Dim Award As ObsaTo.Core.CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(useSubmit, _comodFiles.CustomisedAwardBatches.Items(Batch).CustomisedAward)

        ' The pay group in effect at the current clock time, not at the timesheet dates, decides
        ' which columns take their code from the staff member.
        Dim PayGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(Now)

        Dim iStaff As Integer
        Dim StaffGroup As clGroups.clGroup
        Dim Batches As List(Of PayrollBatch)
        Dim Minutes As Single
        Dim Wage As Single
        Dim ReallocatedFrom As String
        Dim PayCode As String
        Dim iGroupColumn As Integer
        Dim iMapping As Integer
        Dim iAdd As Integer
        Dim StartDate As Date
        Dim EndDate As Date
        Dim NextDay As Integer
        Dim Found As Boolean
        Dim IsSpecial As Boolean
        Dim CompanyFileName As String
        Dim iCompanyFile As Integer
        Dim iSiteCompanyFile As Integer
        Dim EmployeeCode As String
        Dim LineHours As Double
        Dim LineCode As String
        Dim LeaveType As String
        Dim State As ProcessState

        For iRow = 0 To useSubmit.Rows.Count - 1

            ' Rows are skipped with no output when the staff member cannot be found, is hidden
            ' from the timesheet, or has no pay group.
            iStaff = useSubmit.Staff.IndexOf(useSubmit.Rows(iRow).StaffCode, True)
            If iStaff = -1 Then Continue For
            If useSubmit.Staff(iStaff).DoNotShowOnTimesheet Then Continue For

            StaffGroup = _comodMain.GetPayGroup(useSubmit.Staff, useSubmit.Rows(iRow).StaffCode, useSubmit.PayGroups)
            If StaffGroup Is Nothing Then Continue For

            ' Batches start fresh for each row, so lines never merge across staff members.
            Batches = New List(Of PayrollBatch)

            'In this section, we go through each day, then each split, then each column, and gather the paid
            '  minutes and wages into batches by reallocation source and pay code
            For iDay = 0 To useSubmit.Rows(iRow).Days.Count - 1

                For iSplit = 0 To useSubmit.Rows(iRow).Days(iDay).PaidSplits.Count - 1

                    For iCol = 0 To useSubmit.Columns.Count - 1

                        With useSubmit.Columns(iCol)
                            useSubmit.PayGroups.IndexOfColumn(.Name)

                            ' Columns that are hidden or marked not to feed payroll contribute
                            ' nothing, even if they hold minutes.
                            If .ShowOnTimesheet AndAlso Not .DoNotFeedToPayroll Then

                                ' Only the raw minutes are read, and a split with zero minutes in
                                ' this column is ignored.
                                Minutes = useSubmit.Rows(iRow).Days(iDay).PaidSplits(iSplit).SplitColumnMinutes(iCol).rawGetMinutes(0)

                                If Minutes <> 0 Then

                                    ReallocatedFrom = ""
                                    If useSubmit.Rows(iRow).Days(iDay).PaidSplits(iSplit).ReallocatedFrom <> "" Then
                                        ReallocatedFrom = useSubmit.Rows(iRow).Days(iDay).PaidSplits(iSplit).ReallocatedFrom
                                    End If

                                    Wage = useSubmit.Rows(iRow).Days(iDay).PaidSplits(iSplit).GetColumnWage(iCol, False, useSubmit.Columns, Award, False)

                                    'The payroll code comes from the staff member if the column is mapped, otherwise from the mapping table
                                    PayCode = ""
                                    iGroupColumn = PayGroup.IndexOfColumn(.Name)
                                    If iGroupColumn <> -1 AndAlso PayGroup.Columns(iGroupColumn).MapToMYOB Then
                                        PayCode = useSubmit.Staff(iStaff).GetMYOBCodeForAltHourlyRate(.NameOrAltBaseRate(), RunningParallel)
                                    Else
                                        iMapping = FindMappingIndex(Batch, Mappings.Mappings, StaffGroup.Name, .Name, _comodFiles.GarviDex)
                                        If iMapping <> -1 Then PayCode = Mappings.Mappings(iMapping).MYOBPayCategory
                                    End If

                                    ' A column with no pay code from either source is dropped
                                    ' without any message.
                                    If PayCode <> "" Then

                                        iAdd = -1
                                        For iBatch = 0 To Batches.Count - 1
                                            If Batches(iBatch).BatchKey = ReallocatedFrom Then
                                                iAdd = iBatch
                                                Exit For
                                            End If
                                        Next

                                        StartDate = useSubmit.TimeSheetStartDate.AddDays(iDay)
                                        EndDate = useSubmit.TimeSheetStartDate.AddDays(iDay)

                                        'Leave runs on while the following days have minutes in the same column
                                        If .isLeave Then
                                            NextDay = iDay + 1
                                            ' The run is looked for only when at least one day
                                            ' follows this one. On the last day of the period,
                                            ' EndDate stays on the current day.
                                            If NextDay <= useSubmit.Rows(iRow).Days.Count - 1 Then
                                                ' The run stops at the first following day with no
                                                ' minutes in this column in any split. Example:
                                                ' leave Mon, Tue and Thu gives Mon to Tue, and Thu
                                                ' later starts its own line.
                                                For iNextDay = NextDay To useSubmit.Rows(iRow).Days.Count - 1
                                                    Found = False
                                                    For iNextSplit = 0 To useSubmit.Rows(iRow).Days(iNextDay).PaidSplits.Count - 1
                                                        If useSubmit.Rows(iRow).Days(iNextDay).PaidSplits(iNextSplit).SplitColumnMinutes(iCol).rawGetMinutes(0) <> 0 Then
                                                            EndDate = useSubmit.TimeSheetStartDate.AddDays(iNextDay)
                                                            Found = True
                                                            Exit For
                                                        End If
                                                    Next
                                                    If Not Found Then Exit For
                                                Next
                                            End If
                                        End If

                                        If iAdd = -1 Then
                                            ' The wage is rounded here and rounded again inside
                                            ' Accumulate, which is harmless because it is already
                                            ' at two places.
                                            Batches.Add(New PayrollBatch(ReallocatedFrom, PayCode, Minutes, Math.Round(Wage, 2), .isLeave, StartDate, EndDate, useSubmit.TimeSheetStartDate, iDay))
                                        Else
                                            Batches(iAdd).Accumulate(PayCode, Minutes, Wage, .isLeave, StartDate, EndDate, useSubmit.TimeSheetStartDate, iDay)
                                        End If

                                    End If

                                End If

                            End If
                        End With

                    Next iCol

                Next iSplit

            Next iDay

            'One line per pay code
            For iBatch = 0 To Batches.Count - 1

                For iLine = 0 To Batches(iBatch).Lines.Count - 1

                    IsSpecial = False
                    ' Special pay codes are written from their first character and the characters
                    ' from position 2 on. They need at least two characters, or Substring raises
                    ' an exception.
                    If Batches(iBatch).Lines(iLine).PayCode.Contains(GetString(133054)) Then IsSpecial = True

                    CompanyFileName = ""
                    ' Reallocated hours take the company file mapped to their source. Hours that
                    ' were not reallocated take the file of the current site. With no mapping, the
                    ' field is empty.
                    If Batches(iBatch).BatchKey <> "" Then
                        iCompanyFile = Mappings.IndexOfCompanyFile(Batches(iBatch).BatchKey)
                        If iCompanyFile <> -1 Then CompanyFileName = Mappings.CompanyFiles(iCompanyFile).CompanyFile
                    Else
                        iSiteCompanyFile = Mappings.IndexOfCompanyFile(SiteCode)
                        If iSiteCompanyFile <> -1 Then CompanyFileName = Mappings.CompanyFiles(iSiteCompanyFile).CompanyFile
                    End If

                    EmployeeCode = useSubmit.Staff(iStaff).ExternalPayrollCode
                    ' Minutes become hours through the format string in the string table, then
                    ' back to a Double. When concatenated, the text follows the current culture's
                    ' decimal separator. Example: 450 minutes gives 7.5.
                    LineHours = CDbl(Format(Batches(iBatch).Lines(iLine).Hours / 60, GetString(134282)))

                    If IsSpecial Then
                        ' Lines are separated by CR LF, with no break after the last line, so the
                        ' caller can append the whole block directly.
                        If ToWrite <> "" Then ToWrite &= vbCrLf
                        ' Codes are padded to two characters on the left with zeros and cut to
                        ' two. Example: "5" becomes "05" and "abc" becomes "AB".
                        ToWrite = ToWrite & Batches(iBatch).Lines(iLine).PayCode.Substring(0, 1) & GetString(21468) & EmployeeCode & GetString(134570) & Left(Batches(iBatch).Lines(iLine).PayCode.Substring(2, Batches(iBatch).Lines(iLine).PayCode.Length - 2).ToString.PadLeft(2, "0"c), 2).ToUpper & GetString(21468) & LineHours & GetString(135284)

                    ElseIf Batches(iBatch).Lines(iLine).IsLeave Then
                        If ToWrite <> "" Then ToWrite &= vbCrLf

                        LineCode = Batches(iBatch).Lines(iLine).PayCode
                        LeaveType = ""
                        State = ProcessState.Standard

                        ' Matched leave codes need at least four characters. The fourth character
                        ' becomes the leave type and the rest becomes the code. Example: a code
                        ' ending "A12" after its first three characters gives type "A" and code
                        ' "12".
                        If LineCode.Contains(GetString(134456)) OrElse LineCode.Contains(GetString(134466)) Then
                            If LineCode.Contains(GetString(134466)) Then State = ProcessState.Alternate
                            LeaveType = LineCode.Substring(3, 1).ToUpper
                            LineCode = LineCode.Substring(4, LineCode.Length - 4)
                            ' A code that is still not numeric moves one more character into the
                            ' leave type. Example: "AB12" after the first three characters gives
                            ' type "AB" and code "12". The rest must not be empty at this point,
                            ' or Substring raises an exception.
                            If Not IsNumeric(LineCode) Then
                                LeaveType = LeaveType & LineCode.Substring(0, 1)
                                LineCode = LineCode.Substring(1, LineCode.Length - 1)
                            End If
                        End If

                        Select Case State
                            Case ProcessState.Standard
                                ' The two forms differ only in the separator written before the
                                ' leave type and between the leave type and the suffix. The suffix
                                ' is the last two characters of the code, and only when the code
                                ' is longer than two characters.
                                ToWrite = ToWrite & GetString(134352) & EmployeeCode & GetString(134360) & Left(LineCode.ToString.PadLeft(2, "0"c), 2).ToUpper & GetString(21468) & LineHours & GetString(134428) & Batches(iBatch).Lines(iLine).StartDate.ToString(GetString(131112)) & GetString(21468) & Batches(iBatch).Lines(iLine).EndDate.ToString(GetString(131112)) & GetString(134476) & LeaveType & GetString(21468) & If(LineCode.Length > 2, LineCode.Substring(LineCode.Length - 2, 2).ToUpper, "") & GetString(134570)
                            Case ProcessState.Alternate
                                ToWrite = ToWrite & GetString(134352) & EmployeeCode & GetString(134360) & Left(LineCode.ToString.PadLeft(2, "0"c), 2).ToUpper & GetString(21468) & LineHours & GetString(134428) & Batches(iBatch).Lines(iLine).StartDate.ToString(GetString(131112)) & GetString(21468) & Batches(iBatch).Lines(iLine).EndDate.ToString(GetString(131112)) & GetString(134360) & LeaveType & If(LineCode.Length > 2, LineCode.Substring(LineCode.Length - 2, 2).ToUpper, "") & GetString(134570)
                        End Select

                    Else
                        If ToWrite <> "" Then ToWrite &= vbCrLf
                        ' Only ordinary hour lines carry the company file. Leave and special lines
                        ' leave it out.
                        ToWrite = ToWrite & GetString(134352) & EmployeeCode & GetString(134360) & Left(Batches(iBatch).Lines(iLine).PayCode.ToString.PadLeft(2, "0"c), 2).ToUpper & GetString(21468) & LineHours & GetString(135310) & CompanyFileName & GetString(134440)
                    End If

                Next iLine

            Next iBatch

        Next iRow

        Return ToWrite
    End Function

    ''' <summary>Returns the index in the mapping table of the entry for the batch, pay group and column</summary>
    ''' <param name="Batch">Output Batch name</param>
    ''' <param name="Mappings">List of all of the mappings</param>
    ''' <param name="PayGroup">Pay group name</param>
    ''' <param name="ColumnName">Column name</param>
    ''' <returns>The index of the item in the mappings table, or -1 if it is not mapped</returns>
    Private Function FindMappingIndex(ByVal Batch As String, ByVal Mappings As List(Of clGlobalSettings.MyobSettings.clMapping), ByVal PayGroup As String, ByVal ColumnName As String, ByVal GarviDex As clGarviDexSettings) As Integer

        Dim BatchUse As String = ""

        For i = 0 To Mappings.Count - 1
            ' With both settings off, BatchUse stays "", so only mappings without a batch can
            ' match.
            If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then BatchUse = Batch
            If Mappings(i).Batch = BatchUse AndAlso
                Mappings(i).PayGroup = PayGroup AndAlso
                Mappings(i).ColumnName = ColumnName Then

                ' The first matching entry wins, and later duplicates for the same batch, pay
                ' group and column are ignored.
                Return i
            End If
        Next

        Return -1

    End Function


    ''' <summary>Stores the form to show dialogs over and the previous path</summary>
    ''' <param name="PeriodEndDate">This is now the END DATE.</param>
    ''' <param name="inoutPreviousPath">The previous path (stored in the local WageLochPrefs.xml file)</param>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise

        mForm = Form
        ' Path keeps the previous folder, so the folder dialog in Start_Next_Store appears only
        ' when none was saved.
        Path = inoutPreviousPath
        Return True

    End Function

    ''' <summary>Read the StaffMember info for the Base Hourly Name</summary>
    ''' <param name="outResult">The Base Hourly Name</param>
    ''' <param name="outError">An error string, if any errors occur</param>
    ''' <returns>True if successful, False otherwise</returns>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    ''' <summary>Returns Current Timesheets</summary>
    ''' <param name="CurrentStaff">List of only the staff of interest</param>
    ''' <param name="StartDate">Only needed if using parallel payroll</param>
    ''' <param name="outResult">List of top level TimeSheet info</param>
    ''' <param name="outError">Set to the error string, if there is an error</param>
    ''' <returns>True if successful, False otherwise</returns>
    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets

        Return True

    End Function

    ''' <summary>Returns the Jobs</summary>
    ''' <param name="outResult">Returned list of Jobs</param>
    ''' <param name="outError">Set to the error string, if there is an error</param>
    ''' <returns>True if successful, False otherwise</returns>
    Public Function Read_Jobs(ByRef outResult As List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    ''' <summary>Reads the list of Salary Wage items</summary>
    ''' <param name="outSalaryItems">list of Salary Wage items</param>
    ''' <param name="PayrollFormat">Used pay format</param>
    ''' <param name="outError">Set to the error string, if there is an error</param>
    ''' <returns>True if successful, False otherwise</returns>
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    ''' <summary>Returns the details from StaffMembers i.e. the StaffMember code, name, Active status &amp; Pay Details</summary>
    ''' <param name="BaseHourlyName">The Base Hourly Name</param>
    ''' <param name="outResult">Returns the employee information</param>
    ''' <param name="outError">An error string, if any errors occur</param>
    ''' <returns>True if successful, False otherwise</returns>
    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>Rolls back the 'transaction' and finishes processing the current store (only important for APIs)</summary>
    ''' <param name="SiteName">Name of the site</param>
    ''' <param name="FullSiteName">Full Site Name</param>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    ''' <summary>Gets ready to write the export file for the next store: sets the company file and file name,
    ''' and asks for the output folder if none is set yet</summary>
    ''' <param name="SiteName">Name of the site</param>
    ''' <param name="PayrollFormat">Payroll Format</param>
    ''' <param name="Mappings">Mappings</param>
    ''' <param name="UserID">Optional parameter with UserID if required to access DB</param>
    ''' <param name="Password">Optional parameter with Password if required to access DB</param>
    ''' <param name="outError">Set to the error string, if there is an error</param>
    ''' <returns>True if successful, False if the user cancelled the folder dialog</returns>
    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store

        Dim i As Integer = Mappings.IndexOfCompanyFile(SiteName)

        ' If the site has no company file entry, CompanyFile keeps the value from the previous
        ' store, or Nothing for the first store.
        If i <> -1 Then CompanyFile = Mappings.CompanyFiles(i).CompanyFile

        If Cloud.Session.modSession.Username = "demo.account" Then
            ' The time stamp is only to the minute. Two stores with the same company file finished
            ' in the same minute get the same name, and the second file replaces the first.
            Me.FileName = "WageLoch" & CompanyFile & GetString(25222) & Now.ToString(" yyyy_MM_dd HHmm") & ".csv"
        Else
            Me.FileName = CompanyFile & GetString(25222) & Now.ToString(" yyyy_MM_dd HHmm") & ".csv"
        End If

        'SHOW PATH DIALOG IF NOT SHOWN YET
        If Path = "" Then
            Dim fd As New System.Windows.Forms.FolderBrowserDialog
            fd.Description = "Please provide a file path for your employee timesheet file. This can be any folder on your hard drive." & vbCr
            ' Cancelling returns False without an error message, and Path stays empty so the next
            ' store asks again.
            If fd.ShowDialog(mForm) = DialogResult.Cancel Then
                Return False
            End If
            Path = fd.SelectedPath
        End If

        Return True

    End Function

    ''' <summary>Write 1 Staff member's name</summary>
    ''' <param name="EmpInf">Employee Information</param>
    ''' <param name="PayrollFormat">Payroll Format</param>
    ''' <param name="Mappings">MYOB Mappings</param>
    ''' <param name="HoursInPayPeriod">Standard number of hours in the pay period</param>
    ''' <param name="Rate">Hourly Rate</param>
    ''' <param name="SalaryItems">Salary Items to be included in the StaffMember record</param>
    ''' <param name="outError">Set to the error string, if there is an error</param>
    ''' <returns>True if successful, False otherwise</returns>
    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    ''' <summary>Writes a Staff Member's timesheet - nothing is written here, the export is done when the store is finished</summary>
    ''' <param name="PayrollFormat">Payroll Format</param>
    ''' <param name="StaffEnt">StaffMember's Timesheet information to be used</param>
    ''' <param name="Rate">Rate used for writing out payroll file</param>
    ''' <param name="Multiplier">Overall ratio between hours and dollars that are being paid out</param>
    ''' <param name="FixedRate">In fixed rate salary, the Fixed Rate Daily Amount would go here</param>
    ''' <param name="EmpRecID">Payroll code</param>
    ''' <param name="PayrollCategory">Code of the Pay Category</param>
    ''' <param name="timesheetDate">Date of the timesheet row and day</param>
    ''' <param name="Hours">Total hours for this column for this pay category</param>
    ''' <param name="ColumnNameOrAlias">Column Name (or Alias)</param>
    ''' <param name="ColumnName">Column Name</param>
    ''' <param name="PayrollCodeFromBackEnd">Type of Pay</param>
    ''' <param name="Department">Department</param>
    ''' <param name="Allowance">Allowance</param>
    ''' <param name="Job1">Job Number 1</param>
    ''' <param name="Job2">Job Number 2</param>
    ''' <param name="ReallocatedFrom">Notes if Hours were reallocated from another pay cat</param>
    ''' <param name="outError">Set to the error string, if there is an error</param>
    ''' <returns>True if successful, False otherwise.</returns>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal timesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

        Return True

    End Function

#Region "Department Codes"
    ''' <summary>Returns the name of the department code for this DB</summary>
    ''' <param name="outAllowMappingDepartmentsToCodes">Returns true if it allows mapping of Departments to codes</param>
    ''' <returns>The name of the department code for this DB</returns>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Location Code"
    End Function

#End Region

#Region "TimesheetColumn Mapping"

    ''' <summary>Returns whether there is a Force option on RefreshTimesheetColumnCodeList</summary>
    ''' <returns>True if the user has an option to force a refresh of the Timesheet column code list from the database</returns>
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>Returns the name of the Timesheet column code for this DB</summary>
    ''' <param name="AllowTimesheetColumnMapByStaffMember">Set to true if the code can vary by StaffMember</param>
    ''' <param name="FreeText">Set to True if it has a limited set of choices, but can have free text</param>
    ''' <param name="Pluralised">How it is pluralised</param>
    ''' <returns>The name of the Timesheet column code for this DB</returns>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = "Pay Codes"
        Return "Earning Code"
    End Function

#End Region

    ''' <summary>Returns the title to use for the "Using Central Payroll" button</summary>
    ''' <param name="ForPartPeriod">True if it is being used for part period payroll</param>
    ''' <returns>The title to use for the "Using Central Payroll" button</returns>
    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            Return "Export on Dept"
        Else
            Return "Export on Pay CD"
        End If
    End Function

    ''' <summary>Returns the type of output it writes to</summary>
    ''' <returns>The type of output it writes to</returns>
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "CSV"
    End Function

    ''' <summary>Returns True if the form should display the Settings button</summary>
    ''' <returns>True if the form should display the Settings button</returns>
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    ''' <summary>Refreshes the list of TimesheetColumn codes, if a force is requested, used, and possible</summary>
    ''' <param name="Form">Form to display any dialog boxes over</param>
    ''' <param name="PayrollFormat">Payroll Format</param>
    ''' <param name="Mappings">The combined Mappings</param>
    ''' <param name="UserID">UserID to use for accessing the API</param>
    ''' <param name="Password">Password to use for accessing the API</param>
    ''' <param name="SiteName">Store name</param>
    ''' <param name="outPayCats">Returned list of paycategories</param>
    ''' <param name="outTrackCats">Returned list of trackingcategories</param>
    ''' <returns>True</returns>
    Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of WelroDex.Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of WelroDex.Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function


#Region "Overtime Accrual"

    ''' <summary>Returns the title to use for the Overtime Accruals dropdown and for writing to the timesheet</summary>
    ''' <param name="FreeText">Returns True if can take free text</param>
    ''' <returns>Title to use for the Overtime Accruals dropdown, if any (normally nothing)</returns>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    ''' <summary>Returns whether there is a Force option on RefreshAccrualsList</summary>
    ''' <returns>True if the user has an option to force a refresh of the Accruals list from the database</returns>
    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    ''' <summary>Refreshes the list of Accruals, if a force is requested, used, and possible</summary>
    ''' <param name="Form">Form to display any dialog boxes over</param>
    ''' <param name="PayrollFormat">Payroll Format</param>
    ''' <param name="Mappings">The combined Mappings</param>
    ''' <param name="SiteName">Store name</param>
    ''' <param name="outAccruals">Returned list of Accruals</param>
    ''' <returns>True</returns>
    Public Function RefreshAccrualsList(ByVal Form As Form, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As System.Collections.Generic.List(Of WelroDex.Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return True
    End Function

#End Region

    ''' <summary>Returns whether this class updates the transfer progress itself</summary>
    ''' <param name="ChangeProgress">Reference to the function to change the progress</param>
    ''' <param name="FullSiteName">Full Site Name of the store being processed, if any</param>
    ''' <returns>True if the DB class needs to update the transfer progress itself, False if it is updated from outside</returns>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function

    ''' <summary>Returns a text from the program's string table</summary>
    Private Shared Function GetString(ByVal Id As Integer) As String
        ' All the literal fragments of the export lines come from this table, so changing a table
        ' entry changes the file layout.
        Return StringTable.StringTable.GetMessageText(Id)
    End Function

    ''' <summary>How a line is written: the standard way, or the alternate one some codes need.</summary>
    Private Enum ProcessState
        Standard
        Alternate
    End Enum

End Class
End Namespace
