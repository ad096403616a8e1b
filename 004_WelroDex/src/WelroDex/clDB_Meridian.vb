' Collects per-staff timesheet hours from the payroll exporter's call sequence and writes them out
' as one text upload file. Initialise picks the output path and period end date. Write_Timesheet
' is called once per pay item and grows an in-memory tree of staff records, job lines and pending
' submitted entries. Finish_Current_Store turns each pending entry into dated output lines using
' the per-day minutes in the submitted timesheet, and Finalise serialises the whole tree to disk.
' Commit_Transaction checks that every staff record has a payroll code, and Rollback deletes the
' output file, while the tree in InputXML is shared by all of these calls.
Imports StrTable = StringTable.StringTable

Namespace WelroDex
Public Class clDB_Meridian
  Implements PayrollExporter.IAppInfo

  ''' <summary>
  ''' In-memory model of the upload. Staff records are kept in first-seen order, and each holds job
  ''' lines that gather hours, rate lines, note lines and output lines until BuildExportText
  ''' flattens them.
  ''' </summary>
  Private Class ExportState
    Public FilePath As String
    Public StaffRecords As New List(Of StaffRecord2)
    Public PeriodEndDate As Date

    ''' <summary>
    ''' Linear search on the pair of staff code and payroll code, so the same staff code with a
    ''' different payroll code becomes a separate record. It returns the index of the match or of
    ''' the newly appended record, which lets callers index StaffRecords directly.
    ''' </summary>
    Public Function FindOrAddStaff(ByVal StaffCode As String, ByVal PayrollCode As String, ByVal StaffName As String) As Integer
      For i As Integer = 0 To StaffRecords.Count - 1
        If StaffRecords(i).StaffCode = StaffCode Then
          If StaffRecords(i).PayrollCode = PayrollCode Then
            Return i
          End If
        End If
      Next

      Dim newRecord As New StaffRecord2
      newRecord.StaffCode = StaffCode
      newRecord.PayrollCode = PayrollCode
      newRecord.StaffName = StaffName
      StaffRecords.Add(newRecord)

      Return StaffRecords.Count - 1
    End Function

    Public Function BuildExportText() As String
      ' The clock is read once so that the date and time written in the header agree with each
      ' other.
      Dim CurrentTime As Date = Now
      Dim retVal As String = ""

      retVal = StrTable.GetMessageText(1025786) & Format(CurrentTime, "yyyy-MM-dd")
      retVal = retVal & StrTable.GetMessageText(17466) & Format(PeriodEndDate, "yyyy-MM-dd") & StrTable.GetMessageText(17466) & Format(CurrentTime, "yyyy-MM-dd")
      retVal = retVal & StrTable.GetMessageText(17466) & Format(CurrentTime, StrTable.GetMessageText(22994)) & StrTable.GetMessageText(1025828)

      ' One line per job line, with staff in insertion order and then jobs in insertion order; a
      ' staff record with no job lines adds nothing.
      For i = 0 To StaffRecords.Count - 1
        For j = 0 To StaffRecords(i).JobLines.Count - 1
          retVal = retVal & StrTable.GetMessageText(4824) & StaffRecords(i).JobLines(j).BuildLineText(StaffRecords(i).PayrollCode)
        Next
      Next

      ' A trailing table text closes the output after the last job line, and it is added even when
      ' there are no staff records.
      retVal = retVal & StrTable.GetMessageText(4824)

      Return retVal
    End Function

    Public Class StaffRecord2
      Public StaffCode As String
      Public StaffName As String
      Public PayrollCode As String
      Public JobLines As New List(Of JobLine)

      ''' <summary>
      ''' Uses the same find-or-append pattern as FindOrAddStaff but is keyed by job name only, so
      ''' every pay item for one staff member and job shares one JobLine.
      ''' </summary>
      Public Function FindJobIndex(ByVal JobName As String) As Integer
        For i As Integer = 0 To JobLines.Count - 1
          If JobLines(i).JobName = JobName Then Return i
        Next

        Dim newLine As New JobLine
        newLine.JobName = JobName
        JobLines.Add(newLine)

        Return JobLines.Count - 1
      End Function

      Public Class JobLine
        Public JobName As String
        ''' <summary>
        ''' Hour totals for the three fixed categories in Write_Timesheet. They grow only when rates
        ''' are not overridden, and BuildLineText writes them in minutes.
        ''' </summary>
        Public AltHours As Single
        Public StandardHours As Single
        Public OtherHours As Single
        Public RateLines As New List(Of String)
        Public NoteLines As New List(Of String)
        Public OutputLines As New List(Of String)
        ''' <summary>
        ''' Pending entries that Write_Timesheet fills and Finish_Current_Store consumes and then
        ''' clears.
        ''' </summary>
        Public SubmittedEntries As New List(Of SubmittedEntry)

        ''' <summary>
        ''' Keeps only the first entry per EntryDate, which callers fill with the timesheet column
        ''' name. A second pay item for the same column on this job line is dropped without notice.
        ''' </summary>
        Public Sub AddSubmittedEntry(ByVal EntryDate As String, ByVal PayCode As String, ByVal Job As String, ByVal Hours As Single)
          For i As Integer = 0 To SubmittedEntries.Count - 1
            If SubmittedEntries(i).EntryDate = EntryDate Then Return
          Next

          Dim newEntry As New SubmittedEntry
          newEntry.EntryDate = EntryDate
          newEntry.PayCode = PayCode
          newEntry.Job = Job
          newEntry.Hours = Hours
          SubmittedEntries.Add(newEntry)
        End Sub

        ''' <summary>
        ''' Starts with the staff member's payroll code, then an optional fixed-hours line, then the
        ''' rate, note and output lines in that order, each prefixed by the same table text.
        ''' </summary>
        Public Function BuildLineText(ByVal PayrollCode As String) As String
          Dim retVal As String = PayrollCode & StrTable.GetMessageText(148042)

          ' This line is skipped when rates are overridden, because Write_Timesheet then sends
          ' those categories straight to RateLines. It is also skipped when none of the three
          ' totals is above zero.
          If Not GarviDex.OverrideMeridianRates AndAlso (AltHours > 0 OrElse StandardHours > 0 OrElse OtherHours > 0) Then
            ' Each total is hours times 60, and a zero total leaves its field empty. For example,
            ' AltHours 2.5 gives 150, and StandardHours 0 gives an empty field.
            retVal = retVal & StrTable.GetMessageText(1057280) & JobName & StrTable.GetMessageText(17466) & If(AltHours = 0, "", CStr(AltHours * 60))
            retVal = retVal & StrTable.GetMessageText(17466) & If(StandardHours = 0, "", CStr(StandardHours * 60)) & StrTable.GetMessageText(17466)
            retVal = retVal & If(OtherHours = 0, "", CStr(OtherHours * 60)) & StrTable.GetMessageText(24710)
          End If

          For i = 0 To RateLines.Count - 1
            retVal = retVal & StrTable.GetMessageText(4824) & RateLines(i)
          Next

          For i = 0 To NoteLines.Count - 1
            retVal = retVal & StrTable.GetMessageText(4824) & NoteLines(i)
          Next

          For i = 0 To OutputLines.Count - 1
            retVal = retVal & StrTable.GetMessageText(4824) & OutputLines(i)
          Next

          Return retVal
        End Function
      End Class
    End Class

    Public Class SubmittedEntry
      Public EntryDate As String
      Public PayCode As String
      Public Job As String
      Public Hours As Single
    End Class
  End Class

#Region "Interface Specific Code"
  ''' <summary>
  ''' Kept from Initialise so that Finalise can parent its error message.
  ''' </summary>
  Private ParentForm As Form
  ''' <summary>
  ''' Single export model shared by every interface call on this object. Nothing resets it apart
  ''' from the SubmittedEntries lists.
  ''' </summary>
  Private InputXML As New ExportState

  Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
    Get
      Return "Meridian Employee Data Uploader"
    End Get
  End Property

  Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
    Return False
  End Function

  Public Function Initialise(ByRef Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
    ParentForm = Form

    Using dlgSave As New SaveFileDialog
      dlgSave.Title = "Save " & App_Title & " Upload File"

      Try
        ' The suggested name is the previous folder, an optional table text, a backslash and the
        ' period end date in yyyy-MM-dd form.
        dlgSave.FileName = inoutPreviousPath & If(inoutPreviousPath = "", "", StrTable.GetMessageText(17466)) & "\" & Format(PeriodEndDate, "yyyy-MM-dd")
      Catch
        dlgSave.FileName = "\" & Format(PeriodEndDate, "yyyy-MM-dd")
      End Try

      ' Cancelling returns False before FilePath or PeriodEndDate is stored.
      If dlgSave.ShowDialog <> Windows.Forms.DialogResult.OK Then Return False

      ' Hands the chosen folder back through the ByRef argument so that the caller can offer it
      ' again next time.
      inoutPreviousPath = My.Computer.FileSystem.GetParentPath(dlgSave.FileName)

      InputXML.FilePath = dlgSave.FileName
      InputXML.PeriodEndDate = PeriodEndDate
    End Using

    Return True
  End Function

  ''' <summary>
  ''' Nothing is opened here, because output is built in memory and written only in Finalise.
  ''' </summary>
  Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
    Return True
  End Function

  Public Function Write_Timesheet(ByVal RegisteredLicensee As String, _
                                  ByVal RegisteredStore As String, _
                                  ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                  ByVal Mappings As clGlobalSettings.MyobSettings, _
                                  ByVal StaffEnt As ObsaTo.Core.StaffListItem, _
                                  ByVal payDetUse As ObsaTo.Core.PayDetails, _
                                  ByVal Rate As Single, _
                                  ByVal Multiplier As Single, _
                                  ByVal FixedRate As Single, _
                                  ByVal EmpRecID As String, _
                                  ByVal PayrollCategory As String, _
                                  ByVal timesheetDate As Date, _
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
    ' A Static local, so the counter keeps growing across every call on this object. It numbers
    ' the paired rate and note lines across all staff and stores.
    Static LineCount As Long = 0

    Dim iXmlStaff As Integer
    Dim iXmlLine As Integer

    Dim Licensee As String
    Dim Code As String
    Dim RateText As String
    Dim bIncludeRate As Boolean
    Dim sOverrideRate As String

    ' Find the index of the staff member and the payroll item (column) (in order to apply hours)
    '     If they don't exist, add them
    iXmlStaff = InputXML.FindOrAddStaff(StaffEnt.Code, StaffEnt.ExternalPayrollCode, StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False))

    Licensee = ""
    ' Licensee is non-empty only when pay-level mapping is on and a licensee was supplied. That
    ' choice later decides between numbered rate lines and plain note lines.
    If GarviDex.MapPayLevelsToMeridianPayClasses Then
      If RegisteredLicensee <> "" Then
        Licensee = StrTable.GetMessageText(21468) & RegisteredLicensee
      End If
    End If

    ' Job lines are keyed by Job1 only; Job2 is not used anywhere in this method.
    iXmlLine = InputXML.StaffRecords.Item(iXmlStaff).FindJobIndex(Job1)

    ' Uppercased and trimmed copy used by the first three cases. The Else branch still works on
    ' the original PayrollCategory.
    RateText = PayrollCategory.ToUpper.Trim

    Select Case RateText
      Case StrTable.GetMessageText(147980)
        ' With override on, the hours go straight out as a rate line carrying Rate and the
        ' minutes. With it off, they accumulate and BuildLineText writes them once per job line;
        ' for example, calls of 3 and 4.5 hours give 7.5 hours and 450 minutes.
        If GarviDex.OverrideMeridianRates Then
          InputXML.StaffRecords.Item(iXmlStaff).JobLines.Item(iXmlLine).RateLines.Add(StrTable.GetMessageText(148014) & Licensee & StrTable.GetMessageText(17466) & Rate.ToString & StrTable.GetMessageText(17466) & Job1 & StrTable.GetMessageText(17466) & CStr(Hours * 60) & StrTable.GetMessageText(148024))
        Else
          InputXML.StaffRecords.Item(iXmlStaff).JobLines.Item(iXmlLine).AltHours += Hours
        End If

      Case StrTable.GetMessageText(147990)
        If GarviDex.OverrideMeridianRates Then
          InputXML.StaffRecords.Item(iXmlStaff).JobLines.Item(iXmlLine).RateLines.Add(StrTable.GetMessageText(148014) & Licensee & StrTable.GetMessageText(17466) & Rate.ToString & StrTable.GetMessageText(17466) & Job1 & StrTable.GetMessageText(34154) & CStr(Hours * 60) & StrTable.GetMessageText(148042))
        Else
          InputXML.StaffRecords.Item(iXmlStaff).JobLines.Item(iXmlLine).StandardHours += Hours
        End If

      Case StrTable.GetMessageText(148002)
        If GarviDex.OverrideMeridianRates Then
          InputXML.StaffRecords.Item(iXmlStaff).JobLines.Item(iXmlLine).RateLines.Add(StrTable.GetMessageText(148014) & Licensee & StrTable.GetMessageText(17466) & Rate.ToString & StrTable.GetMessageText(17466) & Job1 & StrTable.GetMessageText(24602) & CStr(Hours * 60) & StrTable.GetMessageText(24710))
        Else
          InputXML.StaffRecords.Item(iXmlStaff).JobLines.Item(iXmlLine).OtherHours += Hours
        End If

      Case Else
        bIncludeRate = True
        ' A marker text in the category suppresses the rate and is removed before the category is
        ' used any further.
        If PayrollCategory.Contains(StrTable.GetMessageText(148058)) Then
          bIncludeRate = False
          PayrollCategory = PayrollCategory.Replace(StrTable.GetMessageText(148058), "")
        End If

        ' Requires more than four characters so that Substring(4) below returns at least one
        ' character.
        If PayrollCategory.Trim.Length > 4 Then
          Code = PayrollCategory.Trim.Substring(0, 4).ToUpper

          Select Case Code
            Case StrTable.GetMessageText(148066), _
                 StrTable.GetMessageText(148078), _
                 StrTable.GetMessageText(148090), _
                 StrTable.GetMessageText(148102), _
                 StrTable.GetMessageText(148114)
              ' Deferred to Finish_Current_Store. ColumnName becomes the entry key, the fourth
              ' character of the category becomes the pay code and everything after it becomes the
              ' job, while Rate is stored in Hours. For a category WXYZ12, the code is WXYZ, the
              ' pay code is Z and the job is 12, and returning here skips the rate and note lines
              ' below.
              InputXML.StaffRecords.Item(iXmlStaff).JobLines.Item(iXmlLine).AddSubmittedEntry(ColumnName, PayrollCategory.Trim.Substring(3, 1).ToUpper, PayrollCategory.Trim.Substring(4), Rate)
              Return True
          End Select
        End If

        If Licensee <> "" Then
          ' Adds a numbered pair: a header rate line, then a rate or note line carrying the same
          ' LineCount.
          LineCount += 1
          InputXML.StaffRecords.Item(iXmlStaff).JobLines.Item(iXmlLine).RateLines.Add(StrTable.GetMessageText(148014) & Licensee & StrTable.GetMessageText(21468) & CStr(LineCount) & StrTable.GetMessageText(17466) & Rate.ToString & StrTable.GetMessageText(17466) & Job1 & StrTable.GetMessageText(148126))

          If bIncludeRate Then
            ' Hours are converted to minutes here; for example, 1.25 hours gives 75.
            InputXML.StaffRecords.Item(iXmlStaff).JobLines.Item(iXmlLine).RateLines.Add(StrTable.GetMessageText(148146) & CStr(LineCount) & StrTable.GetMessageText(148158) & PayrollCategory & StrTable.GetMessageText(17466) & Rate.ToString & StrTable.GetMessageText(148168) & CStr(Hours * 60) & StrTable.GetMessageText(24602) & Job1 & StrTable.GetMessageText(34154))
          Else
            ' Without the rate, the raw hours are written instead of minutes.
            InputXML.StaffRecords.Item(iXmlStaff).JobLines.Item(iXmlLine).NoteLines.Add(StrTable.GetMessageText(148146) & CStr(LineCount) & StrTable.GetMessageText(148158) & PayrollCategory & StrTable.GetMessageText(148168) & CStr(Hours) & StrTable.GetMessageText(148168) & Job1 & StrTable.GetMessageText(34154))
          End If
        ElseIf bIncludeRate Then
          ' The rate text is present only when override is on; otherwise the field is left empty.
          sOverrideRate = ""
          If GarviDex.OverrideMeridianRates Then
            sOverrideRate = Rate.ToString
          End If

          InputXML.StaffRecords.Item(iXmlStaff).JobLines.Item(iXmlLine).NoteLines.Add(StrTable.GetMessageText(24820) & PayrollCategory & StrTable.GetMessageText(17466) & sOverrideRate & StrTable.GetMessageText(148168) & CStr(Hours * 60) & StrTable.GetMessageText(24602) & Job1 & StrTable.GetMessageText(34154))
        Else
          InputXML.StaffRecords.Item(iXmlStaff).JobLines.Item(iXmlLine).NoteLines.Add(StrTable.GetMessageText(24820) & PayrollCategory & StrTable.GetMessageText(148168) & CStr(Hours) & StrTable.GetMessageText(148168) & Job1 & StrTable.GetMessageText(34154))
        End If
    End Select

    Return True
  End Function

  Public Function Finish_Current_Store(ByVal SiteName As String, _
                                       ByVal FullSiteName As String, _
                                       ByVal RunningParallel As Boolean, _
                                       ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                       ByVal Mappings As clGlobalSettings.MyobSettings, _
                                       ByVal useSubmit As clSubmitted, _
                                       ByVal Success As Boolean, _
                                       ByVal ComparisonOnly As Boolean, _
                                       ByVal Departments As clDepartments, _
                                       ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), _
                                       ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
    Dim i, j As Integer

    For i = 0 To InputXML.StaffRecords.Count - 1
      For j = 0 To InputXML.StaffRecords.Item(i).JobLines.Count - 1
        ' Looks up the timesheet row by staff code. The lookup does not depend on j but is
        ' repeated for each job line.
        Dim useSubmitRow As Integer = useSubmit.Rows.IndexOf(InputXML.StaffRecords.Item(i).StaffCode)
        If useSubmitRow <> -1 Then

          For k = 0 To InputXML.StaffRecords.Item(i).JobLines.Item(j).SubmittedEntries.Count - 1
            With InputXML.StaffRecords.Item(i).JobLines.Item(j).SubmittedEntries.Item(k)
              ' The pay code picks which builder and pay name to use. A pay code that matches none
              ' of the five cases produces no output.
              Select Case .PayCode
                Case StrTable.GetMessageText(32030)
                  InputXML.StaffRecords.Item(i).JobLines.Item(j).OutputLines.AddRange( _
                    TempXMLList(StrTable.GetMessageText(23484), _
                                InputXML.StaffRecords.Item(i).JobLines.Item(j).JobName, _
                                .EntryDate, True, .Job, .Hours, InputXML.PeriodEndDate, useSubmit, useSubmitRow))

                Case StrTable.GetMessageText(23376)
                  InputXML.StaffRecords.Item(i).JobLines.Item(j).OutputLines.AddRange( _
                    TempXMLList(StrTable.GetMessageText(23334), _
                                InputXML.StaffRecords.Item(i).JobLines.Item(j).JobName, _
                                .EntryDate, False, .Job, .Hours, InputXML.PeriodEndDate, useSubmit, useSubmitRow))

                Case StrTable.GetMessageText(148180)
                  InputXML.StaffRecords.Item(i).JobLines.Item(j).OutputLines.AddRange( _
                    TempXMLList(StrTable.GetMessageText(23532), _
                                InputXML.StaffRecords.Item(i).JobLines.Item(j).JobName, _
                                .EntryDate, True, .Job, .Hours, InputXML.PeriodEndDate, useSubmit, useSubmitRow))

                Case StrTable.GetMessageText(135802)
                  ' OverrideXMLList receives the entry's column name as the column to read, and
                  ' the stored Rate as the override rate.
                  InputXML.StaffRecords.Item(i).JobLines.Item(j).OutputLines.AddRange( _
                    OverrideXMLList(StrTable.GetMessageText(148186), .EntryDate, InputXML.PeriodEndDate, useSubmit, useSubmitRow, .Job, .Hours))

                Case StrTable.GetMessageText(23702)
                  InputXML.StaffRecords.Item(i).JobLines.Item(j).OutputLines.AddRange( _
                    OverrideXMLList("OTHER PAID", .EntryDate, InputXML.PeriodEndDate, useSubmit, useSubmitRow, .Job, .Hours))
              End Select
            End With
          Next

        End If

        ' Pending entries are cleared for every job line, including staff with no timesheet row.
        ' This stops a later store from turning the same entry into output a second time.
        InputXML.StaffRecords.Item(i).JobLines.Item(j).SubmittedEntries = New List(Of ExportState.SubmittedEntry)
      Next
    Next

    Return True
  End Function

  ''' <summary>
  ''' Builds the output lines for one column of one timesheet row. It returns nothing when the
  ''' column's total minutes are zero or less. It returns one range line when the nonzero days form
  ''' a single unbroken run, and otherwise one line for each day with positive minutes.
  ''' </summary>
  Private Function TempXMLList(ByVal PayName As String, _
                               ByVal Job1 As String, _
                               ByVal ColumnName As String, _
                               ByVal Reallocated As Boolean, _
                               ByVal Job2 As String, _
                               ByVal OverrideRateFor As Single, _
                               ByVal periodEnd As Date, _
                               ByVal useSubmit As clSubmitted, _
                               ByVal RowIndex As Integer) As List(Of String)
    ' Day index 0 is the first day of the period, six days before period end for a weekly
    ' timesheet and thirteen for a fortnightly one. Index 6 or 13 is therefore the period end
    ' itself.
    Dim fromDate As Date = periodEnd.AddDays(If(GarviDex.FortnightlyTimesheet, -13, -6))
    Dim retVal As New List(Of String)

    Dim iLineCount As Integer = MinutesInSplitColumn(RowIndex, useSubmit, ColumnName)

    If iLineCount > 0 Then

      Dim OverRide As String = ""

      If GarviDex.OverrideMeridianRates Then
        OverRide = OverrideRateFor.ToString
      End If

      ' Determine the range of dates for the weeks that have double time
      Dim startDate As String = ""
      Dim endDate As String = ""
      Dim startIndex As Integer = -1
      Dim currentIndex As Integer = -1
      Dim length As Integer = -1

      ' Scans for a single run of consecutive days with nonzero minutes. Days 2, 3 and 4 set
      ' startIndex to 2 and raise length from -1 to 2, giving a range from day 2 to day 4. Days 1
      ' and 3 reset startIndex at day 3, which forces per-day output.
      For i = 0 To If(GarviDex.FortnightlyTimesheet, 13, 6)
        ' Here any nonzero day, negative ones included, joins the run, whereas OverrideXMLList
        ' counts only positive days.
        If MinutesInDay(RowIndex, useSubmit, i, ColumnName, i = 0) <> 0 Then
          If startIndex = -1 Then
            startIndex = i
          ElseIf currentIndex <> i - 1 Then
            startIndex = -1
            Exit For
          End If
          length += 1
          currentIndex = i
        End If
      Next

      ' Also reached when no day has nonzero minutes, in which case the loop below adds nothing.
      If startIndex = -1 Then
        ' Enter at a day level

        For i = 0 To If(GarviDex.FortnightlyTimesheet, 13, 6)
          Dim Total As Integer = MinutesInDay(RowIndex, useSubmit, i, ColumnName, i = 0)
          ' Each day gets its own line with both dates equal, and days with zero or negative
          ' minutes are left out.
          If Total > 0 Then
            Dim Date1 As String = Format(fromDate.AddDays(i), "yyyy-MM-dd")
            retVal.Add(StrTable.GetMessageText(17466) & PayName & StrTable.GetMessageText(17466) & OverRide & StrTable.GetMessageText(17466) & Job1 & _
                       StrTable.GetMessageText(17466) & Total.ToString & StrTable.GetMessageText(17466) & Date1 & StrTable.GetMessageText(17466) & Date1 & _
                       StrTable.GetMessageText(17466) & Job2 & IIf(Reallocated, StrTable.GetMessageText(17466), "") & StrTable.GetMessageText(17466))
          End If
        Next
      Else
        ' The range line carries the column total rather than a sum of the run's days, and it
        ' spans from day startIndex to day startIndex plus length.
        startDate = Format(fromDate.AddDays(startIndex), "yyyy-MM-dd")
        endDate = Format(fromDate.AddDays(startIndex + length), "yyyy-MM-dd")
        retVal.Add(StrTable.GetMessageText(17466) & PayName & StrTable.GetMessageText(17466) & OverRide & StrTable.GetMessageText(17466) & Job1 & _
                   StrTable.GetMessageText(17466) & iLineCount.ToString & StrTable.GetMessageText(17466) & startDate & StrTable.GetMessageText(17466) & endDate & _
                   StrTable.GetMessageText(17466) & Job2 & IIf(Reallocated, StrTable.GetMessageText(17466), "") & StrTable.GetMessageText(17466))
      End If

    End If

    Return retVal
  End Function

  ''' <summary>
  ''' Same run-or-per-day logic as TempXMLList, but the first argument is the pay name and the
  ''' minutes come from the column named by the second. For OTHER PAID, a table text and the job are
  ''' also appended to the pay name.
  ''' </summary>
  Private Function OverrideXMLList(ByVal ColumnName As String, ByVal ColumnNameDouble As String, _
                                   ByVal periodEnd As Date, _
                                   ByVal useSubmit As clSubmitted, _
                                   ByVal RowIndex As Integer, _
                                   ByVal Job1 As String, _
                                   ByVal OverrideRateFor As Single) As List(Of String)
    Dim retVal As New List(Of String)

    Dim iLineCount As Integer = MinutesInSplitColumn(RowIndex, useSubmit, ColumnNameDouble)

    If iLineCount > 0 Then

      Dim OverRide As String = ""

      If GarviDex.OverrideMeridianRates Then
        OverRide = OverrideRateFor.ToString
      End If
      Dim fromDate As Date = periodEnd.AddDays(If(GarviDex.FortnightlyTimesheet, -13, -6))

      ' Determine the range of dates for the weeks that have double time
      Dim startDate As String = ""
      Dim endDate As String = ""
      Dim startIndex As Integer = -1
      Dim currentIndex As Integer = -1
      Dim length As Integer = -1

      For i = 0 To If(GarviDex.FortnightlyTimesheet, 13, 6)
        If MinutesInDay(RowIndex, useSubmit, i, ColumnNameDouble, i = 0) > 0 Then
          If startIndex = -1 Then
            startIndex = i
          ElseIf currentIndex <> i - 1 Then
            startIndex = -1
            Exit For
          End If
          length += 1
          currentIndex = i
        End If
      Next

      If startIndex = -1 Then
        ' Enter at a day level

        For i = 0 To If(GarviDex.FortnightlyTimesheet, 13, 6)
          Dim Total As Integer = MinutesInDay(RowIndex, useSubmit, i, ColumnNameDouble, i = 0)
          If Total > 0 Then
            Dim Date1 As String = Format(fromDate.AddDays(i), "yyyy-MM-dd")
            retVal.Add(StrTable.GetMessageText(17466) & ColumnName & If(ColumnName = "OTHER PAID", StrTable.GetMessageText(21468) & Job1, "") & _
                       StrTable.GetMessageText(17466) & OverRide & StrTable.GetMessageText(34154) & Total.ToString & StrTable.GetMessageText(17466) & Date1 & _
                       StrTable.GetMessageText(17466) & Date1 & StrTable.GetMessageText(17466) & Job1 & StrTable.GetMessageText(34154))
          End If
        Next
      Else
        startDate = Format(fromDate.AddDays(startIndex), "yyyy-MM-dd")
        endDate = Format(fromDate.AddDays(startIndex + length), "yyyy-MM-dd")
        retVal.Add(StrTable.GetMessageText(17466) & ColumnName & If(ColumnName = "OTHER PAID", StrTable.GetMessageText(21468) & Job1, "") & _
                   StrTable.GetMessageText(17466) & OverRide & StrTable.GetMessageText(34154) & iLineCount.ToString & StrTable.GetMessageText(17466) & startDate & _
                   StrTable.GetMessageText(17466) & endDate & StrTable.GetMessageText(17466) & Job1 & StrTable.GetMessageText(34154))
      End If

    End If

    Return retVal
  End Function

  ''' <summary>
  ''' Total minutes for one column in one row, found as split-column minutes plus adjustment hours
  ''' times 60. For example, 450 minutes and an adjustment of 1.5 give 540. A column name not found
  ''' in the timesheet gives 0, which makes both builders return an empty list.
  ''' </summary>
  Private Function MinutesInSplitColumn(ByVal RowIndex As Integer, ByVal useSubmit As clSubmitted, ByVal ColumnName As String) As Integer
    Dim iColumn As Integer
    Dim iLineCount As Integer

    iColumn = useSubmit.Columns.IndexOf(ColumnName)
    If iColumn <> -1 Then
      iLineCount = CInt(useSubmit.Rows(RowIndex).GetSplitColumnMinutes(iColumn) + (useSubmit.Rows(RowIndex).Adjustments(iColumn) * 60))
    Else
      iLineCount = 0
    End If
    Return iLineCount
  End Function

  ''' <summary>
  ''' Minutes for one day. Adjustments are added only on day 0, so they are counted once rather than
  ''' on every day of the period.
  ''' </summary>
  Private Function MinutesInDay(ByVal RowIndex As Integer, ByVal useSubmit As clSubmitted, ByVal DayNumber As Integer, ByVal ColumnName As String, isFirstDay As Boolean) As Integer
    Dim retVal As Integer
    Dim iColumn As Integer = useSubmit.Columns.IndexOf(ColumnName)

    If iColumn <> -1 Then

      If isFirstDay Then
        retVal = CInt(useSubmit.Rows(RowIndex).Days(DayNumber).SplitColumnMinutes(iColumn) + (useSubmit.Rows(RowIndex).Adjustments(iColumn) * 60))
      Else
        retVal = CInt(useSubmit.Rows(RowIndex).Days(DayNumber).SplitColumnMinutes(iColumn))
      End If

    Else
      retVal = 0
    End If

    Return retVal
  End Function

  ''' <summary>
  ''' Stops at the first staff record whose payroll code is blank after trimming and reports that
  ''' staff member's name. Otherwise it succeeds without writing anything.
  ''' </summary>
  Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
    Dim i As Integer

    For i = 0 To InputXML.StaffRecords.Count - 1
      If InputXML.StaffRecords.Item(i).PayrollCode.Trim = "" Then
        outError = "Payroll Category is not valid - " & InputXML.StaffRecords.Item(i).StaffName
        Return False
      End If
    Next

    Return True
  End Function

  Public Function Start_Next_Store(ByVal SiteName As String, _
                                   ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                   ByVal Mappings As clGlobalSettings.MyobSettings, _
                                   ByVal payUse As clGroups.clPayGroup, _
                                   ByVal FileName As String, _
                                   ByVal UserID As String, _
                                   ByVal Password As String, _
                                   ByVal IsWeekly As Boolean, _
                                   ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
    Return True
  End Function

  ''' <summary>
  ''' Returns success without setting outResult.
  ''' </summary>
  Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
    Return True
  End Function

  Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, _
                                          ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                          ByVal StartDate As Date, _
                                          ByRef outResult As clDBTSInfo, _
                                          ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
    Return True
  End Function

  ''' <summary>
  ''' Returns success and leaves outResult as the caller passed it.
  ''' </summary>
  Public Function Read_Jobs(ByRef outResult As List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
    Return True
  End Function

  Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
    Return True
  End Function

  Public Function Read_Staff_Details(ByVal BaseHourlyName As String, _
                                     ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                     ByVal Mappings As clGlobalSettings.MyobSettings, _
                                     ByRef outResult As clDBEmpInfo, _
                                     ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
    Return True
  End Function

  Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, _
                                                           ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
    ' Removes whatever file exists at the path chosen in Initialise. A failed delete is ignored.
    If Not My.Computer.FileSystem.FileExists(InputXML.FilePath) Then Exit Sub

    Try
      My.Computer.FileSystem.DeleteFile(InputXML.FilePath)
    Catch
    End Try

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
    Try
      ' Writes the whole model in one step as ASCII and replaces any existing file; characters
      ' outside ASCII come out as substitutes. This is the only place the file is written.
      My.Computer.FileSystem.WriteAllText(InputXML.FilePath, InputXML.BuildExportText, False, System.Text.ASCIIEncoding.ASCII)

    Catch ex As Exception
      ' The failure is shown to the user, and the Sub still returns normally, so the caller gets
      ' no error value.
      MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, StrTable.GetMessageText(136840) & App_Title & " File Failed To Write" & vbCrLf & vbCrLf & "The Error As Reported Was:" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, Nothing)

    End Try

  End Sub

  Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
    ' Sets the ByRef flag to True before returning the title.
    outAllowMappingDepartmentsToCodes = True
    Return "Cost Centre"
  End Function

  Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
    Return False
  End Function

  Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
    ' Both ByRef flags are set to True before the title is returned.
    AllowTimesheetColumnMapByStaffMember = True
    FreeText = True
    Return "Pay Category"
  End Function

  Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
    ' The label depends only on whether the part-period variant is requested.
    Return If(ForPartPeriod, "Set Payroll Category Grouping By Payrollee", "Output File Directly")
  End Function

  Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
    Return "Excel Spreadsheet"
  End Function
#End Region

#Region "Hidden Implementations"
  Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
    Return True
  End Function

  ''' <summary>
  ''' Returns True without filling either list, so outPayCats and outTrackCats keep whatever the
  ''' caller passed in.
  ''' </summary>
  Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
    Return True
  End Function

  Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
    Return ""
  End Function

  Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
    Return True
  End Function

  ''' <summary>
  ''' Returns True without touching outAccruals.
  ''' </summary>
  Public Function RefreshAccrualsList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
    Return True
  End Function

#End Region

#Region "Hooks Into Front End"
  ''' <summary>
  ''' Returns False and leaves the delegate untouched.
  ''' </summary>
  Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
    Return False
  End Function
#End Region
End Class

End Namespace
