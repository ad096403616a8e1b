' Posts one pay period's timesheet hours to the hosted payroll service through
' ReckonApiBridge.SendPayrollRequest, as the Finish and Commit steps of PayrollExporter.IAppInfo.
' Finish_Current_Store runs in a fixed order: it checks mapped class and job names against the
' cached _classQueryXml and _customerQueryXml results, sends a request carrying _companyFilePath,
' and queries entries that already exist in the period. It then asks whether to overwrite them and
' finally inserts one entry per non-zero hour value, either one request per employee or in batches
' of 50 employees. It relies on _employeeLines, _periodEndDate, _isWeekly, _parentForm and
' _progressCallback already holding the period's data, and any failure is shown to the user and
' returns False. Commit_Transaction adds nothing further.
Imports ObsaTo
Imports WelroDex.MessageBox
Imports WelroDex.Cloud.Session.modSession
Imports Payroll.Integration

Namespace WelroDex


    Partial Public Class clDB_Reckon_Hosted
        Implements PayrollExporter.IAppInfo

#Region "Functions"

#Region "Finish"

        ''' <summary>
        ''' Returns True without any request when DisableChangesToDataOnServer is set, and False at
        ''' once when Success is False. Otherwise it returns False on the first unmapped name,
        ''' failed request, exception or cancelled prompt, and True once every insert request has
        ''' gone through. Unmapped names come back in outError, while request failures are shown in
        ''' a message box instead.
        ''' </summary>
        Public Function Finish_Current_Store(ByVal SiteName As String,
                                             ByVal FullSiteName As String,
                                             ByVal RunningParallel As Boolean,
                                             ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                             ByVal Mappings As clGlobalSettings.MyobSettings,
                                             ByVal useSubmit As clSubmitted,
                                             ByVal Success As Boolean,
                                             ByVal ComparisonOnly As Boolean,
                                             ByVal Departments As clDepartments,
                                             ByVal Allowances As Core.APIDictionaryList(Of String, Core.Allowance),
                                             ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

            ' Notes:

            ' Class is called Job1Name
            ' Job is called Job2Name

            If DisableChangesToDataOnServer Then Return True

            ' If the log did not finish correctly, quit out.
            If Success = False Then
                Return False
            End If

            ' Prepare start and end date
            Dim DateFrom As Date = _periodEndDate.AddDays(If(_isWeekly, -6, -13))
            ' Every request in this method wraps its body between SOS_Prefix and SOS_Suffix,
            ' except the overwrite request, which rebuilds the prefix with a different second
            ' piece.
            Dim SOS_Prefix As String = ""
            SOS_Prefix += StringTable.StringTable.GetMessageText(164654)
            SOS_Prefix += StringTable.StringTable.GetMessageText(164700)
            SOS_Prefix += StringTable.StringTable.GetMessageText(164750)
            SOS_Prefix += StringTable.StringTable.GetMessageText(164768)
            Dim SOS_Suffix As String = ""
            SOS_Suffix += StringTable.StringTable.GetMessageText(164842)
            SOS_Suffix += StringTable.StringTable.GetMessageText(164874)


            ' Decided least error prone method was to check all accounts are OK, before we start posting.
            ' Only thing that could blitz a store, would be account errors.
            Dim Missing_Class_Names As New List(Of String) 'Departments / Classes
            ' All names are checked before anything is posted, so a single unmapped name stops the
            ' export before any request reaches the server.
            Dim Missing_Job_Names As New List(Of String) 'Employee Jobs

            ' Check Class/Jobs are all mapped
            If Mappings.ByDepartment OrElse Mappings.ByRole Then

                ' Loop through employees
                For i As Integer = 0 To _employeeLines.Count - 1

                    ' Loop through mappings
                    For j As Integer = 0 To _employeeLines(i).Map.Count - 1


                        ' Check Class is set
                        If _employeeLines(i).Map(j).Job1Name <> "" Then

                            ' Is class name in the list?
                            If Mappings.PromptCred = False OrElse (Mappings.ByDepartment AndAlso Mappings.ByRole) Then
                                ' Class names (Job1Name) are looked up by FullName in the cached
                                ' class query only when PromptCred is False or both ByDepartment
                                ' and ByRole are set. This is the same condition used to write
                                ' Job1Name into an entry, so every class name that is sent has
                                ' been checked.
                                Dim ClassFound As Boolean = False
                                For i3 As Integer = 0 To _classQueryXml.QBXMLMsgsRs.ClassQueryRs.ClassRet.Count - 1
                                    If _employeeLines(i).Map(j).Job1Name = _classQueryXml.QBXMLMsgsRs.ClassQueryRs.ClassRet(i3).FullName Then
                                        ClassFound = True
                                        Exit For
                                    End If
                                Next
                                ' The Contains test lists each missing name once, even when many
                                ' employees or days use it.
                                If ClassFound = False AndAlso Missing_Class_Names.Contains(_employeeLines(i).Map(j).Job1Name) = False Then
                                    Missing_Class_Names.Add(_employeeLines(i).Map(j).Job1Name)
                                End If
                            End If

                        End If


                        ' Check Job is set
                        If _employeeLines(i).Map(j).Job2Name <> "" Then

                            ' Is Job name in the list?
                            If Mappings.PromptCred OrElse (Mappings.ByDepartment AndAlso Mappings.ByRole) Then
                                ' Job names (Job2Name) are looked up in the cached customer query
                                ' under the opposite PromptCred test, which matches the condition
                                ' used when Job2Name is written into an entry.
                                Dim JobFound As Boolean = False
                                For i3 As Integer = 0 To _customerQueryXml.QBXMLMsgsRs.CustomerQueryRs.CustomerRet.Count - 1
                                    If _employeeLines(i).Map(j).Job2Name = _customerQueryXml.QBXMLMsgsRs.CustomerQueryRs.CustomerRet(i3).FullName Then
                                        JobFound = True
                                        Exit For
                                    End If
                                Next
                                If JobFound = False AndAlso Missing_Job_Names.Contains(_employeeLines(i).Map(j).Job2Name) = False Then
                                    Missing_Job_Names.Add(_employeeLines(i).Map(j).Job2Name)
                                End If
                            End If

                        End If

                    Next

                Next

            End If

            ' Check if job names not mapped
            If Missing_Class_Names.Count > 0 OrElse Missing_Job_Names.Count > 0 Then

                ' Missing names are joined with text 4824 between them, so missing names A and B
                ' give A, then the separator, then B.
                Dim ClassNames As String = ""
                For i = 0 To Missing_Class_Names.Count - 1
                    If ClassNames <> "" Then ClassNames += StringTable.StringTable.GetMessageText(4824)
                    ClassNames += Missing_Class_Names(i)
                Next

                Dim JobNames As String = ""
                For i = 0 To Missing_Job_Names.Count - 1
                    If JobNames <> "" Then JobNames += StringTable.StringTable.GetMessageText(4824)
                    JobNames += Missing_Job_Names(i)
                Next

                ' outError is assigned by the class part, and the job part is appended after it,
                ' with text 72780 between the two only when class names were also missing.
                If ClassNames <> "" Then ' Departments
                    outError = StringTable.StringTable.GetMessageText(164894) & ClassNames
                End If

                If JobNames <> "" Then ' Groups
                    If outError <> "" Then outError &= StringTable.StringTable.GetMessageText(72780)
                    outError &= StringTable.StringTable.GetMessageText(164998) & JobNames
                End If

                ' Nothing has been sent to the server at this point, so a mapping error leaves the
                ' company file untouched.
                Return False

            End If

            ' All required names exist

            ' Delete existing timesheets
            If Mappings.CreateXeroEntriesIndividually = False AndAlso
                DisableChangesToDataOnServer = False AndAlso
                _companyFilePath <> "" Then

                ' Prepare Statement
                Dim DelXml As String = SOS_Prefix & _companyFilePath & SOS_Suffix
                ' This request carries only the company file path inside the prefix and suffix,
                ' and it is skipped when entries are sent individually or when the path is empty.
                Dim DelXmlResponse As String = ""

                Try
                    'Create new entry
                    Dim DelXmlError As String = ""
                    ' A False result or an exception shows the message and returns before the
                    ' existing-entry query is made.
                    If ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, DelXml, DelXmlResponse, DelXmlError, ReckonApiBridge.SyncMode.Hosted, Nothing) = False Then
                        modMessageBox.Show(_parentForm, DelXmlError, StringTable.StringTable.GetMessageText(164134))
                        Return False
                    End If

                Catch ex As Exception
                    ' Inside a Catch block, Err.Description holds the message of the caught
                    ' exception.
                    modMessageBox.Show(_parentForm, Err.Description, StringTable.StringTable.GetMessageText(164134))
                    Return False
                End Try

            End If

            ' Add new timesheets

            Dim TimeAddXml As String = StringTable.StringTable.GetMessageText(165114)
            TimeAddXml += StringTable.StringTable.GetMessageText(165188)
            ' The queried range runs from DateFrom to _periodEndDate, where DateFrom is six days
            ' earlier for weekly periods and thirteen otherwise; a period ending on the 14th
            ' covers the 8th to the 14th weekly, or the 1st to the 14th otherwise, both formatted
            ' with text 12760.
            TimeAddXml += StringTable.StringTable.GetMessageText(165232) & DateFrom.ToString(StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(165262) 'Date From
            TimeAddXml += StringTable.StringTable.GetMessageText(165294) & _periodEndDate.ToString(StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(165320) 'Date To
            TimeAddXml += StringTable.StringTable.GetMessageText(165348)
            TimeAddXml += StringTable.StringTable.GetMessageText(165394)

            ' Prepare Statement
            Dim InsertXml_Complete As String = SOS_Prefix & TimeAddXml & SOS_Suffix

            'Create new entry
            Dim InsertXmlResponse As String = ""
            Dim InsertXmlError As String = ""
            ' A failed query stops before anything is inserted. When the response is empty, the
            ' existing-entry step is skipped and the inserts still go ahead.
            If ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, InsertXml_Complete, InsertXmlResponse, InsertXmlError, ReckonApiBridge.SyncMode.Hosted, Nothing) = False Then
                modMessageBox.Show(_parentForm, InsertXmlError, StringTable.StringTable.GetMessageText(165838))
                Return False
            End If

            ' Some entries may already exist. Read them if they do.

            If InsertXmlResponse <> "" Then
                ' Any exception while reading existing entries, prompting or overwriting them is
                ' reported, and the export stops before the inserts.
                Try
                    ' The response is read into the same QBXML type used for the class and
                    ' customer queries, and only its TimeTrackingRet list is used here.
                    Dim XmlTimesheets As QBXML = GenericXmlSerializer.DeserializeObject(Of QBXML)(InsertXmlResponse)

                    If XmlTimesheets.QBXMLMsgsRs.TimeTrackingQueryRs IsNot Nothing AndAlso XmlTimesheets.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet IsNot Nothing AndAlso XmlTimesheets.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet.Count > 0 Then
                        ' Cancel ends the export with nothing inserted, No keeps the existing
                        ' entries and still inserts the new ones, and Yes overwrites the matching
                        ' existing entries first.
                        Dim ApplyTimesheetUpdates As Boolean = False

                        Select Case modMessageBox.Show(_parentForm, StringTable.StringTable.GetMessageText(165442), My.Application.Info.AssemblyName, MessageBoxButtons.YesNoCancel)
                            Case DialogResult.Yes
                                ApplyTimesheetUpdates = True

                            Case DialogResult.No
                                ApplyTimesheetUpdates = False

                            Case DialogResult.Cancel
                                Return False
                        End Select

                        If ApplyTimesheetUpdates = True Then
                            ' Holds the UID of every employee line once, including lines that are
                            ' not suppliers, so it works as the set of employees exporting this
                            ' period.
                            Dim SuppliersDone As New List(Of String)
                            For i = 0 To _employeeLines.Count - 1
                                If SuppliersDone.Contains(_employeeLines(i).UID) = False Then
                                    SuppliersDone.Add(_employeeLines(i).UID)
                                End If
                            Next

                            ' Store list of timesheets that need to be corrected
                            ' Timesheet entity to existing times.

                            ' Remove timesheets for employees who are not exporting this period.
                            For i = XmlTimesheets.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet.Count - 1 To 0 Step -1
                                ' The loop walks backwards so that RemoveAt does not shift entries
                                ' not yet visited; for returned entries belonging to A, X and B,
                                ' where X is not exporting, only X's entry is dropped.
                                If SuppliersDone.Contains(XmlTimesheets.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet(i).EntityRef.ListID) = False Then
                                    XmlTimesheets.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet.RemoveAt(i)
                                End If
                            Next

                            ' Prepare overwrite statement
                            Dim OverwriteStatement As String = ""
                            ' Builds one statement per remaining entry, numbered by its list index
                            ' and keyed by its TxnID.
                            For i = 0 To XmlTimesheets.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet.Count - 1
                                OverwriteStatement &= StringTable.StringTable.GetMessageText(165598) & i & StringTable.StringTable.GetMessageText(33400)
                                OverwriteStatement += StringTable.StringTable.GetMessageText(165646)
                                OverwriteStatement += StringTable.StringTable.GetMessageText(165724) & XmlTimesheets.QBXMLMsgsRs.TimeTrackingQueryRs.TimeTrackingRet(i).TxnID & StringTable.StringTable.GetMessageText(165742)
                                OverwriteStatement += StringTable.StringTable.GetMessageText(165762)

                            Next

                            ' When every returned entry was dropped, the statement is empty and no
                            ' overwrite request is sent.
                            If OverwriteStatement <> "" Then
                                If DisableChangesToDataOnServer Then
                                Else
                                    ' The header reuses the first, third and fourth prefix pieces,
                                    ' but swaps the second piece for text 165788.
                                    Dim OverwriteXml_Complete As String = StringTable.StringTable.GetMessageText(164654) & StringTable.StringTable.GetMessageText(165788) & StringTable.StringTable.GetMessageText(164750) & StringTable.StringTable.GetMessageText(164768) & OverwriteStatement & SOS_Suffix

                                    Dim OverwriteXmlResponse As String = ""
                                    Dim OverwriteXmlError As String = ""
                                    If ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, OverwriteXml_Complete, OverwriteXmlResponse, OverwriteXmlError, ReckonApiBridge.SyncMode.Hosted, Nothing) = False Then
                                        modMessageBox.Show(_parentForm, OverwriteXmlError, StringTable.StringTable.GetMessageText(165838))
                                        Return False
                                    End If
                                End If
                            End If

                        End If
                    End If

                Catch ex As Exception
                    ' Hmm something went wrong there.
                    modMessageBox.Show(_parentForm, Err.Description, StringTable.StringTable.GetMessageText(165838))
                    Return False
                End Try
            End If


            ' Create entries for each day
            Dim InsertStatement_List As New List(Of String)
            ' iCount numbers every written entry across all employees and is never reset, so the
            ' numbers stay unique across batches, while iCount2 counts the employees in the
            ' current batch.
            Dim iCount As Integer = 0
            Dim iCount2 As Integer = 0
            Dim InsertStatement As String = ""

            ' Loop through employees
            For e = 0 To _employeeLines.Count - 1

                iCount2 += 1

                ' In individual mode, each employee starts a fresh statement that is sent at the
                ' end of that employee's loop.
                If Mappings.CreateXeroEntriesIndividually Then
                    InsertStatement = ""
                End If


                ' Reports progress before each employee's entries are built; with 20 employees,
                ' the sixth one (e = 5) reports 25, and the last reports 95, never 100.
                _progressCallback.Invoke(FullSiteName, CInt(e / _employeeLines.Count * 100))

                ' Loop through days
                For d = 0 To _employeeLines(e).Map.Count - 1

                    ' Loop each hour chunk
                    For i = 0 To _employeeLines(e).Map(d).Hours.Count - 1

                        ' If hours exist, insert daily record
                        Dim DayHours As Single = _employeeLines(e).Map(d).Hours(i)
                        ' Splits decimal hours into whole hours, minutes and seconds. For example,
                        ' 7.75 gives 7 h 45 m 0 s and 0.5 gives 0 h 30 m 0 s. The hours are rounded
                        ' to whole seconds first, so 8.3333 gives 8 h 20 m 0 s, not 8 h 19 m 60 s.
                        Dim DayHours_TotalSeconds As Long = CLng(Math.Round(CDbl(DayHours) * 3600, 0, MidpointRounding.AwayFromZero))
                        Dim DayHours_Hours As Single = DayHours_TotalSeconds \ 3600
                        Dim DayHours_Minutes As Single = (DayHours_TotalSeconds Mod 3600) \ 60
                        Dim DayHours_Seconds As Single = DayHours_TotalSeconds Mod 60

                        ' Entries whose duration rounds to zero are skipped: 0.0001 hours is 0.36
                        ' seconds and rounds to 0. Negative hours also produce no entry, because
                        ' -1.5 gives -1 h, -30 m and 0 s, and none of these is above zero.
                        If DayHours_Hours > 0 OrElse DayHours_Minutes > 0 OrElse DayHours_Seconds > 0 Then

                            InsertStatement += StringTable.StringTable.GetMessageText(165894) & iCount & StringTable.StringTable.GetMessageText(33400)
                            InsertStatement += StringTable.StringTable.GetMessageText(165958)

                            ' With DateFrom on the 8th, index i = 2 dates the entry on the 10th.
                            InsertStatement += StringTable.StringTable.GetMessageText(165996) & DateFrom.AddDays(i).ToString(StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(166018)

                            InsertStatement += StringTable.StringTable.GetMessageText(166042)
                            InsertStatement += StringTable.StringTable.GetMessageText(166068) & _employeeLines(e).UID & StringTable.StringTable.GetMessageText(166088)
                            InsertStatement += StringTable.StringTable.GetMessageText(166110)

                            ' Add class and Job here

                            ' Class
                            If _employeeLines(e).Map(d).Job2Name <> "" Then ' Job / Client is class
                                If Mappings.ByDepartment OrElse Mappings.ByRole Then
                                    If Mappings.PromptCred OrElse (Mappings.ByDepartment AndAlso Mappings.ByRole) Then
                                        InsertStatement += StringTable.StringTable.GetMessageText(166138)
                                        ' HtmlEncode escapes characters such as ampersands and
                                        ' angle brackets in the name, so they cannot break the
                                        ' request markup.
                                        InsertStatement += StringTable.StringTable.GetMessageText(166168) & System.Net.WebUtility.HtmlEncode(_employeeLines(e).Map(d).Job2Name) & StringTable.StringTable.GetMessageText(166192)
                                        InsertStatement += StringTable.StringTable.GetMessageText(166218)
                                    End If
                                End If
                            End If

                            ' The service item is written only when EmpJobCost is set, and it was
                            ' not checked against any list earlier. The duration that follows has
                            ' an hours part only above zero, always a minutes part (using text
                            ' 166352 when minutes are zero) and a seconds part only above zero, so
                            ' 7.75 gives 7 hours and 45 minutes.
                            If _employeeLines(e).Map(d).ServiceItemName <> "" AndAlso Mappings.EmpJobCost = True Then
                                InsertStatement += StringTable.StringTable.GetMessageText(166250)
                                InsertStatement += StringTable.StringTable.GetMessageText(166168) & System.Net.WebUtility.HtmlEncode(_employeeLines(e).Map(d).ServiceItemName) & StringTable.StringTable.GetMessageText(166192)
                                InsertStatement += StringTable.StringTable.GetMessageText(166286)
                            End If


                            ' Duration
                            InsertStatement += StringTable.StringTable.GetMessageText(166324) & If(DayHours_Hours > 0, DayHours_Hours & StringTable.StringTable.GetMessageText(159142), "") & If(DayHours_Minutes > 0, DayHours_Minutes & StringTable.StringTable.GetMessageText(23732), StringTable.StringTable.GetMessageText(166352)) & If(DayHours_Seconds > 0, DayHours_Seconds & StringTable.StringTable.GetMessageText(23376), "") & StringTable.StringTable.GetMessageText(166360)

                            ' Class
                            If _employeeLines(e).Map(d).Job1Name <> "" Then
                                ' Job1Name is written under the same flags that governed its check
                                ' earlier.
                                If Mappings.ByDepartment OrElse Mappings.ByRole Then
                                    If Mappings.PromptCred = False OrElse (Mappings.ByDepartment AndAlso Mappings.ByRole) Then
                                        InsertStatement += StringTable.StringTable.GetMessageText(166386)
                                        InsertStatement += StringTable.StringTable.GetMessageText(166168) & System.Net.WebUtility.HtmlEncode(_employeeLines(e).Map(d).Job1Name) & StringTable.StringTable.GetMessageText(166192)
                                        InsertStatement += StringTable.StringTable.GetMessageText(166410)
                                    End If
                                End If
                            End If

                            ' Payroll info
                            If _employeeLines(e).IsSupplier = False Then
                                ' Payroll Category
                                InsertStatement += StringTable.StringTable.GetMessageText(166436)
                                ' Only lines that are not suppliers carry a payroll category.
                                InsertStatement += StringTable.StringTable.GetMessageText(166168) & System.Net.WebUtility.HtmlEncode(_employeeLines(e).Map(d).PayrollCategoryName) & StringTable.StringTable.GetMessageText(166192)
                                InsertStatement += StringTable.StringTable.GetMessageText(166480)
                            End If


                            ' Notes
                            InsertStatement += StringTable.StringTable.GetMessageText(166526) & Format(Now, StringTable.StringTable.GetMessageText(166566)) & StringTable.StringTable.GetMessageText(166582)

                            ' The notes stamp the current time in format 166566, and lines that
                            ' are not suppliers get the extra text 166638.
                            If _employeeLines(e).IsSupplier = False Then
                                InsertStatement += StringTable.StringTable.GetMessageText(166638)
                            End If

                            InsertStatement += StringTable.StringTable.GetMessageText(166694)
                            InsertStatement += StringTable.StringTable.GetMessageText(166734)

                            ' Increments only for entries actually written, so skipped zero-hour
                            ' values leave no gaps in the numbering.
                            iCount += 1


                        End If

                    Next

                Next

                ' In individual mode, each employee's entries go in their own request, and a
                ' failure message names that employee. Requests already sent for earlier employees
                ' are not undone by this method.
                If Mappings.CreateXeroEntriesIndividually AndAlso DisableChangesToDataOnServer = False AndAlso InsertStatement <> "" Then

                    Dim InsertXml_Complete2 As String = SOS_Prefix & InsertStatement & SOS_Suffix

                    Dim InsertXmlResponse2 As String = ""
                    Try
                        'Create new entry
                        Dim InsertXmlError2 As String = ""
                        If ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, InsertXml_Complete2, InsertXmlResponse2, InsertXmlError2, ReckonApiBridge.SyncMode.Hosted, Nothing) = False Then
                            modMessageBox.Show(_parentForm, StringTable.StringTable.GetMessageText(166778) & _employeeLines(e).FullName & StringTable.StringTable.GetMessageText(4824) & InsertXmlError2, StringTable.StringTable.GetMessageText(165838))
                            Return False
                        End If
                    Catch ex As Exception
                        modMessageBox.Show(_parentForm, StringTable.StringTable.GetMessageText(166778) & _employeeLines(e).FullName & StringTable.StringTable.GetMessageText(4824) & Err.Description, StringTable.StringTable.GetMessageText(165838))
                        Return False
                    End Try

                End If

                ' Temporarily batch loops
                If iCount2 = 50 Then
                    ' Batches are cut every 50 employees, not every 50 entries, so 120 employees
                    ' give batches of 50, 50 and 20, with the last one added after the loop.
                    InsertStatement_List.Add(InsertStatement)
                    InsertStatement = ""
                    iCount2 = 0
                End If


            Next

            ' Adds the remaining partial batch, which holds anything not yet cut because fewer
            ' than 50 employees were left over.
            If InsertStatement <> "" Then
                InsertStatement_List.Add(InsertStatement)
            End If

            ' Batches are sent in order, and a failure stops the remaining ones while earlier
            ' batches stay posted. With no employee lines, or no non-zero hours, the list is empty
            ' and nothing is sent.
            If Mappings.CreateXeroEntriesIndividually = False AndAlso
                DisableChangesToDataOnServer = False AndAlso
                InsertStatement_List.Count > 0 Then

                ' Prepare Statement
                For i = 0 To InsertStatement_List.Count - 1
                    Dim InsertXml_Complete2 As String = SOS_Prefix & InsertStatement_List(i) & SOS_Suffix

                    Dim InsertXmlResponse2 As String = ""
                    Try
                        'Create new entry
                        Dim InsertXmlError2 As String = ""
                        If ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, InsertXml_Complete2, InsertXmlResponse2, InsertXmlError2, ReckonApiBridge.SyncMode.Hosted, Nothing) = False Then
                            modMessageBox.Show(_parentForm, InsertXmlError2, StringTable.StringTable.GetMessageText(165838))
                            Return False
                        End If
                    Catch ex As Exception
                        modMessageBox.Show(_parentForm, Err.Description, StringTable.StringTable.GetMessageText(165838))
                        Return False
                    End Try
                Next

            End If

            ' Reached after every request has succeeded, and also when there was nothing to
            ' insert.
            Return True

        End Function

#End Region

#Region "Commit"

        ''' <summary>
        ''' Always returns True and leaves outError unchanged, so every change is already made in
        ''' Finish_Current_Store.
        ''' </summary>
        Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction

            Return True

        End Function

#End Region

#End Region


    End Class

End Namespace
