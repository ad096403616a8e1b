' Builds a payroll import text file for Ascender from submitted timesheets and implements the
' exporter interface; most interface members are fixed answers or stubs that report success.
' Initialise picks the folder and file name and keeps the owner window. Finish_Current_Store is
' called once per store and appends that store's lines to Output. Finalise writes the whole of
' Output to Path in one go. For each staff row, Process groups split minutes under the site they
' were reallocated from, merges lines that share a pay code, adds adjustments, and then formats
' each line from string-table fragments.
Imports System.Text
Imports ObsaTo

Namespace WelroDex
Partial Public Class clDB_Ascender
  Implements PayrollExporter.IAppInfo

  ''' <summary>
  ''' Owner window for the error dialog in Finalise; Initialise sets it, so Initialise has to run
  ''' before Finalise.
  ''' </summary>
  Private formUse As Form
  ''' <summary>
  ''' Text gathered across every Finish_Current_Store call; nothing reaches disk until Finalise
  ''' writes it.
  ''' </summary>
  Private Output As String
  ''' <summary>
  ''' Full file name that Initialise builds from the chosen folder and the period end date; Finalise
  ''' replaces any existing file at this path.
  ''' </summary>
  Public Path As String

  Private Partial Class PayCodeTotal
    Public PayCode As String
    ''' <summary>
    ''' Lines in the order they were added. A non-leave code always merges into its latest line,
    ''' while leave can hold several lines with the same code, one for each separate run of days.
    ''' </summary>
    Public Lines As List(Of PayLine)

    Public Sub New()
      ' Creates the list up front so that AddOrMergeLine can search it straight away.
      Lines = New List(Of PayLine)
    End Sub

    ''' <summary>A total under the key PayCode (the site the hours are reallocated from) holding its first line.</summary>
    Public Sub New(ByVal PayCode As String, ByVal codeText As String, ByVal lineHours As Double, ByVal lineAmount As Double, ByVal leave As Boolean, ByVal startAt As Date, ByVal endAt As Date, ByVal TimeSheetStartDate As Date, ByVal NumDays As Integer)
      ' Chains to the parameterless constructor so that Lines exists before the first merge.
      Me.New()
      Me.PayCode = PayCode
      AddOrMergeLine(codeText, lineHours, lineAmount, leave, startAt, endAt, TimeSheetStartDate, NumDays)
    End Sub

    ''' <summary>
    ''' Adds an amount to an existing line with the same code, or opens a new line. Non-leave
    ''' entries always merge into the latest matching line. A leave entry merges only when some line
    ''' with that code already ends on or after the day being added, so a new run of leave gets its
    ''' own line with its own dates. The NumDays argument is the day offset from the timesheet
    ''' start, not a count of days.
    ''' </summary>
    Public Sub AddOrMergeLine(ByVal codeText As String, ByVal lineHours As Double, ByVal lineAmount As Double, ByVal leave As Boolean, ByVal startAt As Date, ByVal endAt As Date, ByVal TimeSheetStartDate As Date, ByVal NumDays As Integer)
      Dim Index As Integer = -1
      Dim found As Boolean
      ' Searches from the end so that the most recently added line with this code is the one that
      ' gets merged into.
      For i As Integer = Lines.Count - 1 To 0 Step -1
        If Lines(i).PayCodeText = codeText Then
          Index = i
          Exit For
        End If
      Next
      found = False
      ' Example: an earlier leave line ends at start plus 2 because Process extended it over days
      ' 1 and 2, and day 1 now arrives with NumDays 1. Start plus 2 is on or after start plus 1,
      ' so the day merges. A day 5 after a gap finds no line reaching start plus 5 and opens a new
      ' line.
      If leave Then
        For i As Integer = 0 To Lines.Count - 1
          If Lines(i).PayCodeText = codeText Then
            If Date.Compare(Lines(i).EndTime, TimeSheetStartDate.AddDays(NumDays)) >= 0 Then
              found = True
            End If
          End If
        Next
      End If
      If Index <> -1 Then
        ' Merges unless this is leave whose run has not reached the current day; in that case
        ' control falls through and a separate line is added.
        If Not leave OrElse found Then
          Lines(Index).Hours += lineHours
          ' Rounds each added amount to cents, so the running sum is built from two-place values.
          Lines(Index).Amount += Math.Round(lineAmount, 2)
          ' Drops a line whose hours cancel out exactly. Example: 120 minutes of work followed by
          ' a minus-2-hour adjustment (minus 120 minutes) under the same key and code leaves 0,
          ' and the line is removed before writing.
          If Lines(Index).Hours = 0 Then
            Lines.RemoveAt(Index)
          End If
          Return
        End If
      End If
      ' Also reached for leave that does not join an existing run, which gives the new run its own
      ' start and end dates.
      Lines.Add(New PayLine(codeText, lineHours, Math.Round(lineAmount, 2), leave, startAt, endAt))
    End Sub

    ''' <summary>
    ''' One output line for a pay code, holding its summed quantity and amount and, for leave, the
    ''' date range that is written on the line.
    ''' </summary>
    Public Class PayLine
      Public PayCodeText As String
      ''' <summary>
      ''' Process fills this with minutes, not hours; the line writer divides by 60 when it formats
      ''' the line.
      ''' </summary>
      Public Hours As Double
      Public Amount As Double
      Public IsLeave As Boolean
      ''' <summary>
      ''' For leave lines, these hold the first day of the run and the last consecutive day with
      ''' minutes; adjustments pass the current time for both.
      ''' </summary>
      Public StartTime As Date = Nothing
      Public EndTime As Date = Nothing

      Public Sub New()
      End Sub

      Public Sub New(ByVal codeText As String, ByVal lineHours As Double, ByVal lineAmount As Double, ByVal leave As Boolean, ByVal startAt As Date, ByVal endAt As Date)
        PayCodeText = codeText
        Hours = lineHours
        Amount = lineAmount
        IsLeave = leave
        StartTime = startAt
        EndTime = endAt
      End Sub
    End Class
  End Class

  ''' <summary>
  ''' Only writes to the in-memory Output happen, so there is no transaction to open, and this
  ''' reports success at once.
  ''' </summary>
  Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
    Begin_Transaction = True
  End Function

  ''' <summary>
  ''' Reports success with nothing to commit; the file is produced only by Finalise.
  ''' </summary>
  Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
    Commit_Transaction = True
  End Function

  ''' <summary>
  ''' Returns False on every call.
  ''' </summary>
  Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
    Return False
  End Function

  ''' <summary>
  ''' Writes the gathered Output as ASCII and replaces any existing file; any failure is shown in a
  ''' message box over formUse instead of being thrown.
  ''' </summary>
  Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
    Try
      ' In .NET, ASCII encoding writes characters outside the ASCII range as question marks.
      My.Computer.FileSystem.WriteAllText(Path, Output, False, Encoding.ASCII)
    Catch ex As Exception
      MessageDialogs.MessageBoxCompat.ShowMessage(formUse, "Error finalising Ascender file: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Appends one store's export to Output and always returns True without setting outError. The
  ''' first store that contributes text gets a header from the string table; later stores are joined
  ''' with a line break.
  ''' </summary>
  Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, _
                                       ByVal RunningParallel As Boolean, _
                                       ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                       ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, _
                                       ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, _
                                       ByVal Departments As clDepartments, _
                                       ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), _
                                       ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
    Dim AppendedToExisting As Boolean = False
    ' In Visual Basic, a Nothing string compares equal to an empty one, so Output that is unset,
    ' empty or only whitespace counts as nothing written yet.
    If Output <> Nothing AndAlso Output.Trim <> "" Then
      Output &= vbCrLf
      AppendedToExisting = True
    End If
    Dim datUse As Date = useSubmit.TimeSheetStartDate
    Dim comment As String = ""
    ' The header is added only when nothing has been written so far, so a file that covers several
    ' stores carries it once.
    If Not AppendedToExisting Then comment = StringTable.StringTable.GetMessageText(133428)
    If comment <> "" Then comment &= vbCrLf
    ' SiteName is used as the site code for the batch and company-file lookups inside Process.
    Dim processed As String = Process(SiteName, RunningParallel, Mappings, useSubmit)
    If processed <> "" Then comment &= processed
    Output &= comment
    Return True
  End Function

  ''' <summary>
  ''' Builds the export lines for one store's submitted timesheet and returns them joined by line
  ''' breaks, or an empty string when no line qualifies. The function's own name serves as the
  ''' accumulator, and each new line is preceded by a line break unless it is the first.
  ''' </summary>
  Private Function Process(ByVal SiteCode As String, _
                ByVal RunningParallel As Boolean, ByVal Mappings As clGlobalSettings.MyobSettings, _
                ByVal useSubmit As clSubmitted) As String
    Process = ""
    Dim batch As String = Nothing
    Dim SiteIndex As Integer, SeparatePayroll As String, MainSiteIndex As Integer
    Dim customisedAward As ObsaTo.Core.CustomisedAward

    Dim staffIndex As Integer, staffGroup As clGroups.clGroup, thisColInfo As clSubmitted.clColumn
    Dim Minutes As Single, Wage As Single, isSpecialCategory As Boolean, mapIndex As Integer
    Dim payCategory As String, ExternalPayrollCode As String, leaveText As String

    Dim payGroup As clGroups.clPayGroup, staffIdx As Integer, currentPayGroup As clGroups.clGroup
    Dim totals As List(Of PayCodeTotal)
    Dim col As clSubmitted.clColumn, splitMinutes As Single, tcMinutes As Single
    Dim reallocatedFrom As String, splitWage As Single, payCode As String
    Dim payGroupColumnIndex As Integer, mapIdx As Integer, totalIndex As Integer
    Dim timesheetDate As Date, payDate As Date
    Dim nextDay As Integer, dayHasHours As Boolean
    Dim newTotal As PayCodeTotal, adjTotal As PayCodeTotal
    Dim adjustment As Single, adjColumn As clSubmitted.clColumn, adjPayCode As String, adjWage As Single
    Dim isSpecialLine As Boolean, companyFile As String, companyFileIdx As Integer, siteCompanyFileIdx As Integer
    Dim employeeCode As String, lineHours As Double
    Dim codeText As String, codePrefix As String, mode As SplitMode
    Dim leaveCode As String, showAmount As Boolean

    ' Falls back to the first site when the site code is not found, so the later site lookups
    ' still have a valid index.
    SiteIndex = _comodFiles.GarviDex.Sites.IndexOf(SiteCode)
    If SiteIndex = -1 Then SiteIndex = 0
    SeparatePayroll = _comodFiles.GarviDex.Sites(SiteIndex).SeparatePayrollForMainSite
    ' A batch is chosen only when pay group batches and batch mapping are both on. A site that
    ' names a separate main site takes that site's batch; if the main site is not found, batch
    ' stays Nothing.
    If _comodFiles.GarviDex.UsePayGroupBatches Then
      If _comodFiles.GarviDex.MYOBByBatch Then
        If SeparatePayroll <> "" Then
          MainSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(SeparatePayroll)
          If MainSiteIndex <> -1 Then
            batch = _comodFiles.GarviDex.Sites(MainSiteIndex).PayGroupBatch
          End If
        Else
          batch = _comodFiles.GarviDex.Sites(SiteIndex).PayGroupBatch
        End If
      End If
    End If

    Dim exportVersion As Integer = 1
    ' The award selected here feeds every wage and multiplier calculation below.
    customisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(useSubmit, _comodFiles.CustomisedAwardBatches.Items(batch).CustomisedAward)

    If exportVersion = 0 Then
      For subRow As Integer = 0 To useSubmit.Rows.Count - 1
        staffIndex = useSubmit.Staff.IndexOf(useSubmit.Rows(subRow).StaffCode, True)
        If staffIndex <> -1 Then
          If Not useSubmit.Staff(staffIndex).DoNotShowOnTimesheet Then
            staffGroup = _comodMain.GetPayGroup(useSubmit.Staff, useSubmit.Rows(subRow).StaffCode, useSubmit.PayGroups)
            If staffGroup IsNot Nothing Then
              For subCol As Integer = 0 To useSubmit.Columns.Count - 1
                thisColInfo = useSubmit.Columns(subCol)
                If thisColInfo.ShowOnTimesheet Then
                  If Not thisColInfo.DoNotFeedToPayroll Then
                    ' Minutes for the whole period in this column, plus the row's adjustment for
                    ' the column, which is kept in hours and converted here by multiplying by 60.
                    Minutes = useSubmit.Rows(subRow).GetSplitColumnMinutes(subCol) + useSubmit.Rows(subRow).Adjustments(subCol) * 60
                    If Minutes <> 0 Then
                      Wage = useSubmit.Rows(subRow).GetColumnWage(subCol, False, useSubmit.Columns, customisedAward, -1, "")
                      isSpecialCategory = False
                      mapIndex = FindMappingIndex(batch, Mappings.Mappings, staffGroup.Name, thisColInfo.Name, _comodFiles.GarviDex)
                      If mapIndex <> -1 Then
                        payCategory = Mappings.Mappings(mapIndex).MYOBPayCategory
                        If payCategory <> "" Then
                          If payCategory.Contains(StringTable.StringTable.GetMessageText(133054)) Then
                            isSpecialCategory = True
                          End If
                          ExternalPayrollCode = useSubmit.Staff(staffIndex).ExternalPayrollCode
                          ' For the session user whose name matches this string-table entry, the
                          ' second custom staff field, when it is not empty, replaces the external
                          ' payroll code.
                          If Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(134248) Then
                            If useSubmit.Staff(staffIndex).Custom.Count > 1 Then
                              If useSubmit.Staff(staffIndex).Custom(1) <> "" Then
                                ExternalPayrollCode = useSubmit.Staff(staffIndex).Custom(1)
                              End If
                            End If
                          End If
                          ' Trims the code, left-pads it with zeros and keeps the first six
                          ' characters. Example: "123" becomes "000123", and "12345678" becomes
                          ' "123456".
                          ExternalPayrollCode = Left(ExternalPayrollCode.Trim.ToString.PadLeft(6, "0"c), 6)
                          If isSpecialCategory Then
                            If Process <> "" Then Process &= vbCrLf
                            ' The rate is derived as wage divided by hours. Example: a wage of 60
                            ' over 180 minutes gives 60 / 3, written as "20.00". The code part is
                            ' the characters from the third onward, padded and cut to two
                            ' characters.
                            Process = Process & payCategory.Substring(0, 1) & StringTable.StringTable.GetMessageText(21468) & _
                                      ExternalPayrollCode & StringTable.StringTable.GetMessageText(134268) & _
                                      Format(Wage / (Minutes / 60), "0.00") & StringTable.StringTable.GetMessageText(134294) & _
                                      Left(payCategory.Substring(2, payCategory.Length - 2).ToString.PadLeft(2, "0"c), 2).ToUpper & _
                                      StringTable.StringTable.GetMessageText(21468) & Format(Minutes / 60, "0.00") & _
                                      StringTable.StringTable.GetMessageText(21468) & Format(Wage / (Minutes / 60), "0.00") & _
                                      StringTable.StringTable.GetMessageText(134328)
                          ElseIf thisColInfo.isLeave Then
                            ' Leave columns go through BuildLeaveLines, which writes one line for
                            ' each run of consecutive days instead of one line for the period.
                            leaveText = BuildLeaveLines(useSubmit.TimeSheetStartDate, useSubmit.Rows(subRow), subCol, ExternalPayrollCode, payCategory, Wage)
                            If leaveText <> "" Then
                              If Process <> "" Then Process &= vbCrLf
                              Process &= leaveText
                            End If
                          Else
                            If Process <> "" Then Process &= vbCrLf
                            Process = Process & StringTable.StringTable.GetMessageText(134352) & ExternalPayrollCode & _
                                      StringTable.StringTable.GetMessageText(134360) & _
                                      Left(payCategory.ToString.PadLeft(2, "0"c), 2).ToUpper & _
                                      StringTable.StringTable.GetMessageText(21468) & Format(Minutes / 60, "0.00") & _
                                      StringTable.StringTable.GetMessageText(21468) & Format(Wage / (Minutes / 60), "0.00") & _
                                      StringTable.StringTable.GetMessageText(134370)
                          End If
                        End If
                      End If
                    End If
                  End If
                End If
                thisColInfo = Nothing
              Next
            End If
          End If
        End If
      Next
    Else
      ' Pay group settings are looked up with the current time rather than a timesheet date.
      payGroup = _comodFiles.Groups.At(Now)
      For iRow As Integer = 0 To useSubmit.Rows.Count - 1
        staffIdx = useSubmit.Staff.IndexOf(useSubmit.Rows(iRow).StaffCode, True)
        If staffIdx <> -1 Then
          If Not useSubmit.Staff(staffIdx).DoNotShowOnTimesheet Then
            currentPayGroup = _comodMain.GetPayGroup(useSubmit.Staff, useSubmit.Rows(iRow).StaffCode, useSubmit.PayGroups)
            If currentPayGroup IsNot Nothing Then
              ' A fresh list for each staff row, so merging never crosses from one staff member to
              ' another.
              totals = New List(Of PayCodeTotal)
              For dayIndex As Integer = 0 To useSubmit.Rows(iRow).Days.Count - 1
                For splitIndex As Integer = 0 To useSubmit.Rows(iRow).Days(dayIndex).PaidSplits.Count - 1
                  For colIndex As Integer = 0 To useSubmit.Columns.Count - 1
                    col = useSubmit.Columns(colIndex)
                    useSubmit.PayGroups.IndexOfColumn(col.Name)
                    If col.ShowOnTimesheet Then
                      If Not col.DoNotFeedToPayroll Then
                        tcMinutes = 0
                        ' Minutes for this column within one paid split of one day; a split with
                        ' zero minutes for the column produces nothing.
                        splitMinutes = useSubmit.Rows(iRow).Days(dayIndex).PaidSplits(splitIndex).SplitColumnMinutes(colIndex).rawGetMinutes(tcMinutes)
                        If splitMinutes <> 0 Then
                          reallocatedFrom = ""
                          ' An empty ReallocatedFrom means home-site work, and all such splits
                          ' share the empty key.
                          If useSubmit.Rows(iRow).Days(dayIndex).PaidSplits(splitIndex).ReallocatedFrom <> "" Then
                            reallocatedFrom = useSubmit.Rows(iRow).Days(dayIndex).PaidSplits(splitIndex).ReallocatedFrom
                          End If
                          splitWage = useSubmit.Rows(iRow).Days(dayIndex).PaidSplits(splitIndex).GetColumnWage(colIndex, False, useSubmit.Columns, customisedAward, False)
                          payCode = GetPayCategory(payGroup, RunningParallel, col.Name, useSubmit, staffIdx, col.NameOrAltBaseRate(), batch, currentPayGroup)
                          payGroupColumnIndex = payGroup.IndexOfColumn(col.Name)
                          ' Decides the code that is actually used. A pay group column that maps
                          ' through the staff member takes the staff member's alternate-rate code.
                          ' Otherwise, a mapping from the Mappings argument for this row's pay
                          ' group replaces the code. If neither applies, the GetPayCategory result
                          ' above stands.
                          If payGroupColumnIndex <> -1 AndAlso payGroup.Columns(payGroupColumnIndex).MapToMYOB Then
                            payCode = useSubmit.Staff(staffIdx).GetMYOBCodeForAltHourlyRate(col.NameOrAltBaseRate(), RunningParallel)
                          Else
                            mapIdx = FindMappingIndex(batch, Mappings.Mappings, currentPayGroup.Name, col.Name, _comodFiles.GarviDex)
                            If mapIdx <> -1 Then
                              payCode = Mappings.Mappings(mapIdx).MYOBPayCategory
                            End If
                          End If
                          ' A column that resolves to no pay code is left out of the export.
                          If payCode <> "" Then
                            totalIndex = -1
                            ' Finds the total for this split's reallocation key; the first total
                            ' with the key wins.
                            For t As Integer = 0 To totals.Count - 1
                              If totals(t).PayCode = reallocatedFrom Then
                                totalIndex = t
                                Exit For
                              End If
                            Next
                            ' The leave run's start is this day; payDate may be moved later by the
                            ' scan below.
                            timesheetDate = useSubmit.TimeSheetStartDate.AddDays(dayIndex)
                            payDate = useSubmit.TimeSheetStartDate.AddDays(dayIndex)
                            If col.isLeave Then
                              ' Extend the leave to the following days that also have hours
                              nextDay = dayIndex + 1
                              ' The scan runs when at least one day follows this one.
                              ' Example: with 14 days, a leave that starts at index 12 gets
                              ' nextDay 13, which is below 14, so day 13 is checked.
                              If nextDay < useSubmit.Rows(iRow).Days.Count Then
                                For leaveDay As Integer = nextDay To useSubmit.Rows(iRow).Days.Count - 1
                                  dayHasHours = False
                                  For leaveSplit As Integer = 0 To useSubmit.Rows(iRow).Days(leaveDay).PaidSplits.Count - 1
                                    tcMinutes = 0
                                    If useSubmit.Rows(iRow).Days(leaveDay).PaidSplits(leaveSplit).SplitColumnMinutes(colIndex).rawGetMinutes(tcMinutes) <> 0 Then
                                      ' Moves the end date forward for each following day with
                                      ' minutes. Example: leave on days 3, 4 and 5 with day 6
                                      ' empty, seen from day 3, gives an end of start plus 5.
                                      payDate = useSubmit.TimeSheetStartDate.AddDays(leaveDay)
                                      dayHasHours = True
                                      Exit For
                                    End If
                                  Next
                                  ' The run stops at the first following day that has no minutes
                                  ' in any split for this column.
                                  If Not dayHasHours Then Exit For
                                Next
                              End If
                            End If
                            If totalIndex = -1 Then
                              ' The first split under a key creates its total. dayIndex is passed
                              ' as the day offset that AddOrMergeLine compares leave end dates
                              ' against.
                              newTotal = New PayCodeTotal(reallocatedFrom, payCode, CDbl(splitMinutes), Math.Round(CDbl(splitWage), 2), col.isLeave, timesheetDate, payDate, useSubmit.TimeSheetStartDate, dayIndex)
                              totals.Add(newTotal)
                            Else
                              totals(totalIndex).AddOrMergeLine(payCode, splitMinutes, splitWage, col.isLeave, timesheetDate, payDate, useSubmit.TimeSheetStartDate, dayIndex)
                            End If
                          End If
                        End If
                      End If
                    End If
                    col = Nothing
                  Next
                Next
              Next

              ' Payroll adjustments
              For adjCol As Integer = 0 To useSubmit.Columns.Count - 1
                ' Adjustments are stored per column for the whole period, in hours, and are
                ' exported after all the day splits.
                adjustment = useSubmit.Rows(iRow).Adjustments(adjCol)
                adjColumn = useSubmit.Columns(adjCol)
                If adjustment <> 0 AndAlso adjColumn.ShowOnTimesheet AndAlso Not adjColumn.DoNotFeedToPayroll Then
                  adjPayCode = GetPayCategory(payGroup, RunningParallel, adjColumn.Name, useSubmit, staffIdx, adjColumn.NameOrAltBaseRate(), batch, currentPayGroup)
                  If adjPayCode <> "" Then
                    ' The wage is the column multiplier times the adjusted hours times the base
                    ' hourly rate. Example: 1.5 × 2 hours × 20 gives 60.
                    adjWage = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(useSubmit.Columns(adjCol), customisedAward) * adjustment * useSubmit.Staff(staffIdx).BaseHourlyRate
                    ' Adjustments always go under the empty key, so they merge with home-site
                    ' lines of the same code rather than with reallocated ones.
                    totalIndex = totals.FindIndex(Function(t) t.PayCode = "")
                    If totalIndex = -1 Then
                      ' With no total under the empty key, the adjustment opens one there,
                      ' so it gets the site's company file.
                      adjTotal = New PayCodeTotal("", adjPayCode, CDbl(adjustment * 60.0F), Math.Round(adjWage, 2), False, Now, Now, useSubmit.TimeSheetStartDate, 0)
                      totals.Add(adjTotal)
                    Else
                      ' Passing adjustment × 60 keeps the Hours field in minutes, matching the
                      ' split lines. A negative adjustment can cancel a line out completely.
                      totals(totalIndex).AddOrMergeLine(adjPayCode, adjustment * 60.0F, Math.Round(adjWage, 2), False, Now, Now, useSubmit.TimeSheetStartDate, 0)
                    End If
                  End If
                End If
                adjColumn = Nothing
              Next

              ' Write the lines
              For totalIdx As Integer = 0 To totals.Count - 1
                ' Every line of every total becomes one output line, with the company file taken
                ' from the total's key.
                For lineIdx As Integer = 0 To totals(totalIdx).Lines.Count - 1
                  isSpecialLine = False
                  ' Codes that contain this string-table token are written in the rate layout,
                  ' which carries the first character of the code as its own field.
                  If totals(totalIdx).Lines(lineIdx).PayCodeText.Contains(StringTable.StringTable.GetMessageText(133054)) Then
                    isSpecialLine = True
                  End If
                  companyFile = ""
                  ' The empty key uses the current store's company file; a reallocated total uses
                  ' the company file of the site it came from. With no match, the field is written
                  ' empty.
                  If totals(totalIdx).PayCode = "" Then
                    siteCompanyFileIdx = Mappings.IndexOfCompanyFile(SiteCode)
                    If siteCompanyFileIdx <> -1 Then
                      companyFile = Mappings.CompanyFiles(siteCompanyFileIdx).CompanyFile
                    End If
                  Else
                    companyFileIdx = Mappings.IndexOfCompanyFile(totals(totalIdx).PayCode)
                    If companyFileIdx <> -1 Then
                      companyFile = Mappings.CompanyFiles(companyFileIdx).CompanyFile
                    End If
                  End If
                  employeeCode = useSubmit.Staff(staffIdx).ExternalPayrollCode
                  If Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(134248) Then
                    If useSubmit.Staff(staffIdx).Custom.Count > 1 Then
                      If useSubmit.Staff(staffIdx).Custom(1) <> "" Then
                        employeeCode = useSubmit.Staff(staffIdx).Custom(1)
                      End If
                    End If
                  End If
                  ' Same rule as for the other employee codes: trim, pad with zeros to six, keep
                  ' the first six.
                  employeeCode = Left(employeeCode.Trim.ToString.PadLeft(6, "0"c), 6)
                  ' Converts minutes to hours rounded to two places. Example: 95 minutes is
                  ' 1.5833, formatted as "1.58", so 1.58 is written and used as the divisor for
                  ' rates.
                  lineHours = CDbl(Format(totals(totalIdx).Lines(lineIdx).Hours / 60, "0.00"))
                  If isSpecialLine Then
                    If Process <> "" Then Process &= vbCrLf
                    ' The rate is the line amount divided by the rounded hours. The code field is
                    ' the characters from the third onward, padded and cut to two characters, in
                    ' upper case.
                    Process = Process & totals(totalIdx).Lines(lineIdx).PayCodeText.Substring(0, 1) & StringTable.StringTable.GetMessageText(21468) & _
                              employeeCode & StringTable.StringTable.GetMessageText(134268) & _
                              Format(totals(totalIdx).Lines(lineIdx).Amount / lineHours, "0.00") & StringTable.StringTable.GetMessageText(134294) & _
                              Left(totals(totalIdx).Lines(lineIdx).PayCodeText.Substring(2, totals(totalIdx).Lines(lineIdx).PayCodeText.Length - 2).ToString.PadLeft(2, "0"c), 2).ToUpper & _
                              StringTable.StringTable.GetMessageText(21468) & lineHours & _
                              StringTable.StringTable.GetMessageText(21468) & Format(totals(totalIdx).Lines(lineIdx).Amount / lineHours, "0.00") & _
                              StringTable.StringTable.GetMessageText(134428) & companyFile & StringTable.StringTable.GetMessageText(134440)
                  ElseIf totals(totalIdx).Lines(lineIdx).IsLeave Then
                    If Process <> "" Then Process &= vbCrLf
                    codeText = totals(totalIdx).Lines(lineIdx).PayCodeText
                    codePrefix = ""
                    mode = SplitMode.Standard
                    ' A leave code that contains either token is split: the fourth character
                    ' becomes the prefix, and the code continues from the fifth. The second token
                    ' selects the Prefixed layout.
                    If codeText.Contains(StringTable.StringTable.GetMessageText(134456)) OrElse codeText.Contains(StringTable.StringTable.GetMessageText(134466)) Then
                      If codeText.Contains(StringTable.StringTable.GetMessageText(134466)) Then
                        mode = SplitMode.Prefixed
                      End If
                      ' Example: if what remains after the fourth character is "12X", it is not
                      ' numeric, so "1" joins the prefix and "2X" becomes the code.
                      codePrefix = codeText.Substring(3, 1).ToUpper
                      codeText = codeText.Substring(4, codeText.Length - 4)
                      If Not IsNumeric(codeText) Then
                        codePrefix = codePrefix & codeText.Substring(0, 1)
                        codeText = codeText.Substring(1, codeText.Length - 1)
                      End If
                    End If
                    ' Both layouts write the code's first two characters, the hours and the run's
                    ' start and end dates. Standard writes the prefix and the code's last two
                    ' characters as separate fields; Prefixed joins them into one. The last two
                    ' characters are written only when the code is longer than two characters.
                    If mode = SplitMode.Standard Then
                      Process = Process & StringTable.StringTable.GetMessageText(134352) & employeeCode & _
                                StringTable.StringTable.GetMessageText(134360) & _
                                Left(codeText.ToString.PadLeft(2, "0"c), 2).ToUpper & _
                                StringTable.StringTable.GetMessageText(21468) & lineHours & _
                                StringTable.StringTable.GetMessageText(134428) & _
                                totals(totalIdx).Lines(lineIdx).StartTime.ToString(StringTable.StringTable.GetMessageText(131112)) & _
                                StringTable.StringTable.GetMessageText(21468) & _
                                totals(totalIdx).Lines(lineIdx).EndTime.ToString(StringTable.StringTable.GetMessageText(131112)) & _
                                StringTable.StringTable.GetMessageText(134476) & codePrefix & _
                                StringTable.StringTable.GetMessageText(21468) & _
                                If(codeText.Length > 2, codeText.Substring(codeText.Length - 2, 2).ToUpper, "") & _
                                StringTable.StringTable.GetMessageText(134484) & companyFile & StringTable.StringTable.GetMessageText(134440)
                    ElseIf mode = SplitMode.Prefixed Then
                      Process = Process & StringTable.StringTable.GetMessageText(134352) & employeeCode & _
                                StringTable.StringTable.GetMessageText(134360) & _
                                Left(codeText.ToString.PadLeft(2, "0"c), 2).ToUpper & _
                                StringTable.StringTable.GetMessageText(21468) & lineHours & _
                                StringTable.StringTable.GetMessageText(134428) & _
                                totals(totalIdx).Lines(lineIdx).StartTime.ToString(StringTable.StringTable.GetMessageText(131112)) & _
                                StringTable.StringTable.GetMessageText(21468) & _
                                totals(totalIdx).Lines(lineIdx).EndTime.ToString(StringTable.StringTable.GetMessageText(131112)) & _
                                StringTable.StringTable.GetMessageText(134360) & codePrefix & _
                                If(codeText.Length > 2, codeText.Substring(codeText.Length - 2, 2).ToUpper, "") & _
                                StringTable.StringTable.GetMessageText(134484) & companyFile & StringTable.StringTable.GetMessageText(134440)
                    End If
                  Else
                    If Process <> "" Then Process &= vbCrLf
                    ' Non-leave, non-rate lines: the code is padded and cut to two characters, and
                    ' a rate is added only for codes that carry the marker token.
                    leaveCode = totals(totalIdx).Lines(lineIdx).PayCodeText.ToString
                    showAmount = False
                    ' A marker code drops its first two characters before writing, so the code
                    ' field comes from what follows them.
                    If leaveCode.Contains(StringTable.StringTable.GetMessageText(134516)) Then
                      leaveCode = leaveCode.Substring(2, leaveCode.Length - 2)
                      showAmount = True
                    End If
                    ' Without the marker, the rate field is left empty, and only code, hours and
                    ' company file carry values.
                    Process = Process & StringTable.StringTable.GetMessageText(134352) & employeeCode & _
                              StringTable.StringTable.GetMessageText(134360) & _
                              Left(leaveCode.PadLeft(2, "0"c), 2).ToUpper & _
                              StringTable.StringTable.GetMessageText(21468) & lineHours & _
                              StringTable.StringTable.GetMessageText(21468) & _
                              If(showAmount, Format(totals(totalIdx).Lines(lineIdx).Amount / lineHours, "0.00"), "") & _
                              StringTable.StringTable.GetMessageText(134524) & companyFile & StringTable.StringTable.GetMessageText(134440)
                  End If
                Next
              Next
            End If
          End If
        End If
      Next
    End If

    ' Returns an empty string when no staff row produced a line.
    Return Process
  End Function

  ''' <summary>
  ''' Resolves a column's pay code. If the pay group marks the column for per-staff mapping, the
  ''' staff member's alternate-rate code is used. Otherwise the global MYOB mapping for the batch,
  ''' group and column is used. If neither applies, the result is empty. This reads the global
  ''' settings' mappings, not the Mappings argument passed to Process.
  ''' </summary>
  Private Function GetPayCategory(ByVal payGroup As clGroups.clPayGroup, ByVal RunningParallel As Boolean, _
                             ByVal Code As String, _
                             ByVal useSubmit As clSubmitted, _
                             ByVal StaffIndex As Integer, ByVal AltBaseRateCode As String, _
                             ByVal BatchFromSite As String, ByVal currentPayGroup As clGroups.clGroup) As String

    GetPayCategory = ""

    Dim columnIndex As Integer, p As Integer
    columnIndex = payGroup.IndexOfColumn(Code)
    If columnIndex <> -1 AndAlso payGroup.Columns(columnIndex).MapToMYOB Then
      GetPayCategory = useSubmit.Staff(StaffIndex).GetMYOBCodeForAltHourlyRate(AltBaseRateCode, RunningParallel)
    Else
      p = FindMappingIndex(BatchFromSite, _comodFiles.GlobalSettings.MYOB.Mappings, currentPayGroup.Name, Code, _comodFiles.GarviDex)
      If p <> -1 Then
        GetPayCategory = _comodFiles.GlobalSettings.MYOB.Mappings(p).MYOBPayCategory
      End If
    End If
  End Function

  ''' <summary>
  ''' Returns the index of the first mapping whose batch, pay group name and column name all match,
  ''' or -1 if none does.
  ''' </summary>
  Private Function FindMappingIndex(ByVal BatchFromSite As String, ByVal Mappings As List(Of clGlobalSettings.MyobSettings.clMapping), _
                              ByVal CurrentPayGroup As String, ByVal Column As String, _
                              ByVal GarviDex As clGarviDexSettings) As Integer
    Dim batch As String = ""
    For i As Integer = 0 To Mappings.Count - 1
      ' The batch takes part in the match only when both batch options are on; otherwise only
      ' mappings with an empty batch can match. In Visual Basic, a Nothing batch compares equal to
      ' an empty one.
      If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then batch = BatchFromSite
      If Mappings(i).Batch = batch AndAlso Mappings(i).PayGroup = CurrentPayGroup _
            AndAlso Mappings(i).ColumnName = Column Then
        Return i
      End If
    Next
    Return -1
  End Function

  ''' <summary>
  ''' Writes one leave line for each run of consecutive days with minutes in the column across a
  ''' 14-day period. Each line carries the run's total hours, first date and last date.
  ''' </summary>
  Private Function BuildLeaveLines(ByVal TimesheetStartDate As Date, ByVal uRow As clSubmitted.clRow, ByVal columnIndexX As Integer, ByVal ExternalPayrollCode As String, ByVal PayCategory As String, ByVal Rate As Single) As String
    BuildLeaveLines = ""

    Dim firstDay As Integer, extraDays As Integer, total As Double, dayIdx As Integer
    Dim weekEndText As String, payDateText As String, prefix As String
    Dim useDate As Date
    ' Scans exactly fourteen day indexes, so the row has to have at least fourteen days.
    For D As Integer = 0 To 13
      firstDay = -1
      extraDays = 0
      total = 0
      For dayIdx = D To 13
        ' Each day's minutes include the column's period adjustment converted to minutes, so the
        ' adjustment is counted once for every day of the run.
        total += uRow.Days(dayIdx).GetSplitColumnMinutes(columnIndexX, "") + uRow.Adjustments(columnIndexX) * 60
        If uRow.Days(dayIdx).GetSplitColumnMinutes(columnIndexX, "") + uRow.Adjustments(columnIndexX) * 60 = 0 Then
          ' Moves the outer counter to the empty day, so after the outer loop adds one the next
          ' scan begins just past it. Example: with days 2 to 4 filled and day 5 empty, the run
          ' gives one line, and scanning resumes at day 6.
          D = dayIdx
          Exit For
        End If
        ' extraDays counts the days after the first, so the last date is firstDay + extraDays.
        If firstDay <> -1 Then extraDays += 1
        If firstDay = -1 Then firstDay = D
      Next
      ' A zero total means the starting day was empty, and no line is written.
      If total > 0 Then
        useDate = TimesheetStartDate.AddDays(firstDay)
        weekEndText = useDate.ToString(StringTable.StringTable.GetMessageText(131112))
        useDate = TimesheetStartDate.AddDays(firstDay + extraDays)
        payDateText = useDate.ToString(StringTable.StringTable.GetMessageText(131112))
        If BuildLeaveLines <> "" Then BuildLeaveLines &= vbCrLf
        prefix = ""
        ' Same split as in the main writer: the fourth character becomes the prefix, and the
        ' category continues from the fifth.
        If PayCategory.Contains(StringTable.StringTable.GetMessageText(134466)) OrElse PayCategory.Contains(StringTable.StringTable.GetMessageText(134456)) Then
          prefix = PayCategory.Substring(3, 1).ToUpper
          PayCategory = PayCategory.Substring(4, PayCategory.Length - 4)
        End If
        BuildLeaveLines = BuildLeaveLines & StringTable.StringTable.GetMessageText(134352) & _
                  Left(ExternalPayrollCode.ToString.PadLeft(6, "0"c), 6) & _
                  StringTable.StringTable.GetMessageText(134360) & _
                  Left(PayCategory.ToString.PadLeft(2, "0"c), 2).ToUpper & _
                  StringTable.StringTable.GetMessageText(21468) & _
                  Format(total / 60, "0.00") & _
                  StringTable.StringTable.GetMessageText(134428) & _
                  weekEndText & _
                  StringTable.StringTable.GetMessageText(21468) & _
                  payDateText & _
                  StringTable.StringTable.GetMessageText(134476) & _
                  prefix & _
                  StringTable.StringTable.GetMessageText(21468) & _
                  If(PayCategory.Length > 2, PayCategory.Substring(PayCategory.Length - 2, 2).ToUpper, "") & _
                  StringTable.StringTable.GetMessageText(134570)
      End If
    Next
  End Function

  ''' <summary>
  ''' Keeps the owner window and sets Path. It reuses the previous folder when that folder still
  ''' exists and otherwise asks the user for one. It returns False only if the dialog is not
  ''' confirmed, and then Path is left unchanged.
  ''' </summary>
  Public Function Initialise(ByRef Form As System.Windows.Forms.Form, _
                             ByVal Mappings As clGlobalSettings.MyobSettings, _
                             ByRef inoutPreviousPath As String, _
                             ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
    formUse = Form

    ' Use the previous folder if it exists, otherwise ask for a folder
    If inoutPreviousPath <> "" AndAlso My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
      ' The file name is "AAS" followed by the period end date as four-digit year, two-digit month
      ' and two-digit day, with a ".txt" extension.
      Path = inoutPreviousPath & "\" & "AAS" & PeriodEndDate.ToString("yyyyMMdd") & ".txt"
      Return True
    End If

    Dim foldDlg As New FolderBrowserDialog

    foldDlg.Description = "Select folder for Ascender file"
    Try
      ' Any exception from presetting the folder is ignored, so the dialog still opens.
      foldDlg.SelectedPath = inoutPreviousPath
    Catch
    End Try

    If foldDlg.ShowDialog = DialogResult.OK Then

      ' Save selected folder to previous folder
      inoutPreviousPath = foldDlg.SelectedPath

      Path = inoutPreviousPath & "\" & "AAS" & PeriodEndDate.ToString("yyyyMMdd") & ".txt"

      Return True
    End If

    Return False
  End Function

  ''' <summary>
  ''' Reports success without setting outResult.
  ''' </summary>
  Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
    Return True
  End Function

  ''' <summary>
  ''' Reports success without setting outResult; timesheet data reaches this exporter only through
  ''' Finish_Current_Store.
  ''' </summary>
  Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, _
                  ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                  ByVal StartDate As Date, _
                  ByRef outResult As clDBTSInfo, _
                  ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets

    Return True

  End Function

  Public Function Read_Jobs(ByRef outResult As List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
    Return True
  End Function

  Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As System.Collections.Generic.List(Of String), ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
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
  ''' Does nothing, so anything earlier stores appended to Output stays and is still written by
  ''' Finalise.
  ''' </summary>
  Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

  End Sub

  ''' <summary>
  ''' No per-store setup is needed because Finish_Current_Store reads everything from its arguments.
  ''' </summary>
  Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store

    Return True

  End Function

  ''' <summary>
  ''' Reports success and writes nothing; per-record writes are not used, and all lines come from
  ''' Process.
  ''' </summary>
  Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
    Return True
  End Function

  ''' <summary>
  ''' Reports success and writes nothing; timesheet lines are produced in bulk by Process instead.
  ''' </summary>
  Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, _
                                  ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, _
                                  ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, _
                                  ByVal EmpRecID As String, _
                                  ByVal PayrollCategory As String, ByVal timesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, _
                                  ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
    Return True
  End Function

  Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
    ' Sets the ByRef flag to True, so departments can be mapped to codes.
    outAllowMappingDepartmentsToCodes = True
    Return "Department"
  End Function

  Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
    Return False
  End Function

  Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, _
                                       ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
    ' Sets both ByRef flags to True, so column mappings can be set per staff member and entered as
    ' free text.
    AllowTimesheetColumnMapByStaffMember = True
    FreeText = True
    Pluralised = "Pay Categories"
    Return "Pay Category"
  End Function

  ''' <summary>
  ''' Returns the button caption for part-period and full runs.
  ''' </summary>
  Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
    If ForPartPeriod Then
      Return "Create Accumulation Files Only"
    Else
      Return "Create Full Payroll Files"
    End If
  End Function

  Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
    Return "Ascender"
  End Function

  Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
    Return True
  End Function

  Public Function RefreshTimesheetColumnCodeList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, _
                                                 ByVal UserID As String, ByVal Password As String, _
                                                 ByVal SiteName As String, _
                                                 ByRef outPayCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat), _
                                                 ByRef outTrackCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
    Return True
  End Function

  Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
    ' Accruals are free text with an empty title.
    FreeText = True
    Return ""
  End Function

  Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
    Return False
  End Function

  Public Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form, _
                                      ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                      ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, _
                                      ByRef outAccruals As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
    Return True
  End Function

  ''' <summary>
  ''' Returns False, so progress is left to the caller.
  ''' </summary>
  Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
    Return False
  End Function

  Public Sub New()
  End Sub

  Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
    Get
      Return "Ascender Output"
    End Get
  End Property
    ''' <summary>How a pay code line is written: as it is, or with the code's prefix.</summary>
    Private Enum SplitMode
        ''' <summary>
        ''' Writes the prefix and the code's last two characters as separate fields.
        ''' </summary>
        Standard
        ''' <summary>
        ''' Joins the prefix and the code's last two characters into one field.
        ''' </summary>
        Prefixed
    End Enum

End Class
End Namespace
