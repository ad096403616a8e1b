' Holds one store's timesheet data as a tree: a batch of employees, each employee with pay groups,
' each group with timesheet records. This data is then rendered as comma-separated text.
' FindOrAddEmployee returns an index that callers use to add groups. BuildOutput walks the
' employees in insertion order and asks each for its lines, passing the batch's company file and
' leave names. Every line is put together from fixed-width or date-formatted pieces produced by
' FormatField, which chooses a format by comparing its key against string table entries.
Namespace WelroDex
Partial Public Class clDB_ADP_PAYFORCE
    Partial Private Class PayrollBatch
        Public CompanyFile As String
        Public LeaveNames As New List(Of String) 'these are the roles that represent time off.
        Partial Public Class EmployeeEntry  'mapped to a staff member
            Public StaffCode, ExternalPayrollCode As String  'payroll Code, mapped pay code
            Partial Public Class PayGroup2
                ''' <summary>
                ''' Holds the timesheet column name, which BuildLeaveSummary matches against the
                ''' batch's leave names.
                ''' </summary>
                Public LeaveName As String
                ''' <summary>
                ''' AddGroup always creates a group with exactly one record, but the rendering loops
                ''' allow any number.
                ''' </summary>
                Public Records As List(Of TimesheetRecord)

                ''' <summary>A group of one record: the pay category's hours for the job on the date.</summary>
                Public Sub New(ColumnName As String, Job As String, PayCategory As String, GroupHours As Single, TimesheetDate As Date, Kind As String)
                    LeaveName = ColumnName
                    Records = New List(Of TimesheetRecord) From {New TimesheetRecord(PayCategory, Job, GroupHours, TimesheetDate, Kind)}
                End Sub
            End Class
            Public Class TimesheetRecord
                ''' <summary>
                ''' Value carries the pay category and Reference carries the job, as passed in from
                ''' AddGroup.
                ''' </summary>
                Public Value, Reference As String
                Public Hours As Single
                Public [Date] As Date
                ''' <summary>
                ''' Written into the line as it stands between the code field and the date field;
                ''' the value "Units" also changes how Value and Hours are formatted.
                ''' </summary>
                Public EntryKind As String
                Public Sub New(ValueText As String, ReferenceText As String, HoursValue As Single, RecordDate As Date, Kind As String)
                    Value = ValueText
                    Reference = ReferenceText
                    Hours = HoursValue
                    [Date] = RecordDate
                    EntryKind = Kind
                End Sub
            End Class
            ''' <summary>
            ''' All three lists start empty; AddGroup and BuildLeaveSummary work only on Groups.
            ''' </summary>
            Public Groups, PendingGroups, ArchivedGroups As New List(Of PayGroup2)
            Public Sub AddGroup(PayCategory As String, Job As String, ColumnName As String, GroupHours As Single, TimesheetDate As Date, Kind As String)
                Groups.Add(New PayGroup2(ColumnName, Job, PayCategory, GroupHours, TimesheetDate, Kind))
            End Sub
            ''' <summary>
            ''' Emits one line per record, with CRLF between lines and none at the end. Each line
            ''' holds the supervisor field (5 characters), the code (zero-padded to 6), the kind,
            ''' then the date of the group's first record. For "Units" records, the value padded to
            ''' 3 digits and the hours to three decimals follow, wrapped in ",C:," markers, so value
            ''' "7" and 7.5 hours give "007" and "7.500". Other kinds write the raw value and two
            ''' decimals, such as "7.50". The reference comes next, and leave groups add two more
            ''' date fields.
            ''' </summary>
            Public Function BuildLeaveSummary(Supervisor As String, arpLeaveTS As List(Of String)) As String
                Dim strOut As String
                strOut = ""
                If Groups.Count > 0 Then
                    For lnt1 As Integer = 0 To Groups.Count - 1
                        For lnt2 As Integer = 0 To Groups.Item(lnt1).Records.Count - 1
                            If arpLeaveTS.Contains(Groups.Item(lnt1).LeaveName) Then
                                strOut = strOut + FormatField(StringTable.StringTable.GetMessageText(651786), Supervisor) +
                                    FormatField(StringTable.StringTable.GetMessageText(26678), ExternalPayrollCode) +
                                    Groups.Item(lnt1).Records.Item(lnt2).EntryKind +
                                    FormatField(StringTable.StringTable.GetMessageText(1054000), CStr(Groups.Item(lnt1).Records.Item(0).Date.Date)) +
                                    If(Groups.Item(lnt1).Records.Item(lnt2).EntryKind = "Units", ",C:,", "") +
                                    If(Groups.Item(lnt1).Records.Item(lnt2).EntryKind = "Units", FormatField(StringTable.StringTable.GetMessageText(1054022), Groups.Item(lnt1).Records.Item(lnt2).Value), Groups.Item(lnt1).Records.Item(lnt2).Value) +
                                    FormatField(StringTable.StringTable.GetMessageText(1054042), Format(Groups.Item(lnt1).Records.Item(lnt2).Hours, If(Groups.Item(lnt1).Records.Item(lnt2).EntryKind = "Units", "0.000", "0.00"))) +
                                    If(Groups.Item(lnt1).Records.Item(lnt2).EntryKind = "Units", ",C:,", "") +
                                    FormatField(StringTable.StringTable.GetMessageText(208754), Groups.Item(lnt1).Records.Item(lnt2).Reference) +
                                    FormatField(StringTable.StringTable.GetMessageText(1054104), CStr(Groups.Item(lnt1).Records.Item(0).Date.Date)) +
                                    FormatField(StringTable.StringTable.GetMessageText(1054126), CStr(Groups.Item(lnt1).Records.Item(0).Date.Date)) + ""
                            Else
                                strOut = strOut + FormatField(StringTable.StringTable.GetMessageText(651786), Supervisor) +
                                    FormatField(StringTable.StringTable.GetMessageText(26678), ExternalPayrollCode) +
                                    Groups.Item(lnt1).Records.Item(lnt2).EntryKind +
                                    FormatField(StringTable.StringTable.GetMessageText(1054000), CStr(Groups.Item(lnt1).Records.Item(0).Date.Date)) +
                                    If(Groups.Item(lnt1).Records.Item(lnt2).EntryKind = "Units", ",C:,", "") +
                                    If(Groups.Item(lnt1).Records.Item(lnt2).EntryKind = "Units", FormatField(StringTable.StringTable.GetMessageText(1054022), Groups.Item(lnt1).Records.Item(lnt2).Value), Groups.Item(lnt1).Records.Item(lnt2).Value) +
                                    FormatField(StringTable.StringTable.GetMessageText(1054042), Format(Groups.Item(lnt1).Records.Item(lnt2).Hours, If(Groups.Item(lnt1).Records.Item(lnt2).EntryKind = "Units", "0.000", "0.00"))) +
                                    If(Groups.Item(lnt1).Records.Item(lnt2).EntryKind = "Units", ",C:,", "") +
                                    FormatField(StringTable.StringTable.GetMessageText(208754), Groups.Item(lnt1).Records.Item(lnt2).Reference)
                            End If
                            ' The line break goes between records only, so the group's text has no
                            ' trailing CRLF.
                            If lnt2 <> Groups.Item(lnt1).Records.Count - 1 Then strOut = strOut + vbCrLf
                        Next
                        ' Groups are joined the same way, so the employee's text ends without a
                        ' line break.
                        If lnt1 <> Groups.Count - 1 Then strOut = strOut + vbCrLf
                    Next
                End If
                Return strOut
            End Function
            ''' <summary>
            ''' Pads on the left, then keeps the leftmost characters, so every field has an exact
            ''' width. For example, code "42" becomes "000042", while "1234567" is cut to "123456".
            ''' Dates are parsed back with CDate and written as yyyy-MM-dd. For the hours key,
            ''' slashes are removed and parentheses are handled specially. An unrecognised key gives
            ''' an empty string.
            ''' </summary>
            Private Function FormatField(ByVal FieldKey As String, ByVal FieldValue As String) As String
                Dim strResult As String

                Select Case FieldKey
                    Case StringTable.StringTable.GetMessageText(651786)
                        strResult = Left(FieldValue.ToString.PadLeft(5, " "c), 5)
                    Case StringTable.StringTable.GetMessageText(26678)
                        strResult = Left(FieldValue.ToString.PadLeft(6, "0"c), 6)
                    Case StringTable.StringTable.GetMessageText(1054000)
                        ' CDate parses text that CStr produced under the current culture, so both
                        ' ends use the same date format.
                        strResult = Format(CDate(FieldValue), "yyyy-MM-dd")
                    Case StringTable.StringTable.GetMessageText(1054022)
                        strResult = Left(FieldValue.ToString.PadLeft(3, "0"c), 3)
                    Case StringTable.StringTable.GetMessageText(1054042)
                        FieldValue = FieldValue.Replace("/", "")
                        If FieldValue.Contains("(") Then
                            FieldValue = FieldValue.Replace("(", "")
                            strResult = "(" + FieldValue.ToString.Substring(1, FieldValue.Length - 1)
                        Else
                            strResult = FieldValue.ToString
                        End If
                    Case StringTable.StringTable.GetMessageText(208754)
                        strResult = Left(FieldValue.ToString.PadLeft(25, " "c), 25)
                    Case StringTable.StringTable.GetMessageText(1054104)
                        strResult = Format(CDate(FieldValue), "yyyy-MM-dd")
                    Case StringTable.StringTable.GetMessageText(1054126)
                        strResult = Format(CDate(FieldValue), "yyyy-MM-dd")
                    Case Else
                        strResult = ""
                End Select
                Return strResult
            End Function
        End Class
        Public Employees As New List(Of EmployeeEntry)
        Public PeriodEndDate As Date
        ''' <summary>
        ''' A match needs both the staff code and the external code to be equal. Entries are never
        ''' removed, so a returned index stays valid for the batch's whole life.
        ''' </summary>
        Function FindOrAddEmployee(ByVal NewStaffCode As String, ByVal NewExternalPayrollCode As String) As Integer
            Dim EmpIndex As Integer
            Dim NewEntry As EmployeeEntry
            For EmpIndex = 0 To Employees.Count - 1
                If Employees.Item(EmpIndex).StaffCode = NewStaffCode AndAlso Employees.Item(EmpIndex).ExternalPayrollCode = NewExternalPayrollCode Then
                    Return EmpIndex
                End If
            Next
            NewEntry = New EmployeeEntry
            NewEntry.StaffCode = NewStaffCode
            NewEntry.ExternalPayrollCode = NewExternalPayrollCode
            Employees.Add(NewEntry)
            Return Employees.Count - 1
        End Function
        ''' <summary>
        ''' Employees are joined with CRLF. An employee with no groups adds empty text but still
        ''' gets a separator, so it shows up as a blank line.
        ''' </summary>
        Public Function BuildOutput() As String
            Dim strOutput As String
            Dim EmpIndex As Integer
            strOutput = ""
            For EmpIndex = 0 To Employees.Count - 1
                ' The company file is passed in the supervisor position, so it becomes the first
                ' five-character field of every line.
                strOutput = strOutput + Employees.Item(EmpIndex).BuildLeaveSummary(CompanyFile, LeaveNames)
                If EmpIndex <> Employees.Count - 1 Then strOutput = strOutput + vbCrLf
            Next
            Return strOutput
        End Function
    End Class
End Class
End Namespace
