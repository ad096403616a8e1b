' Collects timesheet hours for a payroll export in memory, one store at a time, and writes them
' out as comma-separated text at the end. Initialise picks the output folder. Write_Timesheet then
' checks each staff member's external payroll code and files the hours into a StoreBatch, keyed by
' staff member, column name, category and job. Finish_Current_Store turns that batch into text
' lines, appends them to a shared output string and starts a new batch. Finalise writes the whole
' string to Path. Most other interface members return fixed answers or report success without
' doing any work.
Namespace WelroDex
''' <summary>
''' All export state lives in three fields declared near the end of the class: the current store's
''' batch, the text built from finished stores, and the output folder. Calls are expected in this
''' order: Initialise, then Write_Timesheet for each pay line of a store, then Finish_Current_Store,
''' repeated for each store, and finally Finalise. Rows written for a store reach the output only
''' once Finish_Current_Store has run for it.
''' </summary>
Public Class clDB_MYOB_EXO
    Implements PayrollExporter.IAppInfo

#Region " Class Data Objects "
    ''' <summary>
    ''' Its only use is as the owner of the error message shown when Finalise cannot write.
    ''' </summary>
    Private _parentForm As Form                  ' (Set when Initialise() is called.
#End Region ' "Class Data Objects "

#Region " Public Properties "

    ''' <summary>
    ''' A fixed display name that does not depend on any settings.
    ''' </summary>
    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "MYOB EXO"
        End Get
    End Property
#End Region ' "Public Properties "

#Region " Common ADO Methods "

    ''' <summary>
    ''' Reports success and leaves outError untouched. Nothing is opened, because rows are only held
    ''' in memory until Finalise.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        ' =======================================================================================================
        Return True
    End Function

    ''' <summary>
    ''' Also reports success without doing any work. A store's rows are moved into the output text
    ''' by Finish_Current_Store, not here.
    ''' </summary>
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        ' ===============================================================================================
        Return True
    End Function

    ''' <summary>
    ''' Always answers False.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        ' ========================================================================
        Return False
    End Function

    ''' <summary>
    ''' Writes everything gathered by Finish_Current_Store to Path, replacing any existing content
    ''' because append is False. The text is encoded as ASCII, so characters outside ASCII become
    ''' replacement characters. Any exception is caught and shown in a message box owned by the form
    ''' given to Initialise, and the Sub then ends normally.
    ''' </summary>
    Public Sub Finalise(ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
        ' ===================================================================================================================
        Try
            ' -----     Write strings to an RToS file.
            My.Computer.FileSystem.WriteAllText(Path, _outputText, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(_parentForm, "Error writing file (" & ex.Message _
                            , MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closes off one store in four steps: record its leave roles, render the batch to text, append
    ''' that text to the shared output, and start a new empty batch. It returns True in every case
    ''' and never sets outError.
    ''' </summary>
    Public Function Finish_Current_Store(ByVal SiteName As String _
                                            , ByVal FullSiteName As String _
                                            , ByVal RunningParallel As Boolean _
                                            , ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat _
                                            , ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings _
                                            , ByVal useSubmit As WelroDex.clSubmitted _
                                            , ByVal Success As Boolean _
                                            , ByVal ComparisonOnly As Boolean _
                                            , ByVal Departments As WelroDex.clDepartments _
                                            , ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance) _
                                            , ByRef outError As String _
                                            ) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        ' ========================================================================================================
        If _comodFiles.GarviDex.CentralisedPayrollBureau = False Then FullSiteName = _comodFiles.GarviDex.Sites(0).FullSiteName

        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            Mappings.IndexOfCompanyFile(SiteName)
        End If

        ' Copies the name of every leave role in the submitted pay groups into the batch, skipping
        ' names already present, so a name that repeats in the role list is stored once.
        For b_ = 0 To useSubmit.PayGroups.Roles.Count - 1
            If useSubmit.PayGroups.Roles(b_).IsLeave Then
                If _storeBatch.LeaveRoles.Contains(useSubmit.PayGroups.Roles(b_).Name) = False Then _storeBatch.LeaveRoles.Add(useSubmit.PayGroups.Roles(b_).Name)
            End If
        Next

        ' Puts one newline between this store's text and the earlier stores' text, but only when
        ' something non-blank is already there. On the first call _outputText is Nothing, which
        ' compares equal to Nothing, so no leading newline is added.
        If _outputText <> Nothing AndAlso _outputText.Trim <> "" Then _outputText &= vbNewLine
        ' BuildSummary joins each staff record's lines with newlines and adds none after the last
        ' record, so each store adds a block with no trailing line break.
        _outputText &= _storeBatch.BuildSummary

        ' A new batch is needed before the next store starts. The old batch still holds this
        ' store's staff, and FindStaffIndex would otherwise add the next store's hours to the same
        ' records. The new batch starts with empty staff and leave-role lists.
        _storeBatch = New StoreBatch

        Return True
    End Function

    ''' <summary>
    ''' Prepares the run and chooses the output folder. A previous path that still exists on disk is
    ''' reused without asking, and the method returns True. Otherwise a folder picker is shown.
    ''' Cancelling returns False and leaves Path and inoutPreviousPath as they were. Choosing a
    ''' folder writes it back into inoutPreviousPath, so the caller receives the folder the user
    ''' picked.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form _
                               , ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings _
                               , ByRef inoutPreviousPath As String _
                               , ByVal PeriodEndDate As Date) As Boolean _
                                Implements PayrollExporter.IAppInfo.Initialise
        ' ============================================================================================================================================

        _parentForm = Form

        ' The date is set on the batch that exists now, which is the one the first store's rows go
        ' into.
        _storeBatch.PeriodEndDate = PeriodEndDate

        ' (Use the previous path directly if it still exists...)
        If inoutPreviousPath <> "" Then
            ' An empty previous path, or one whose folder no longer exists, falls through to the
            ' dialog.
            If My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
                ' Path gets a trailing backslash in both branches; for example, a folder X is
                ' stored as X\.
                Path = inoutPreviousPath & "\"
                Return True
            End If
        End If

        ' ----- Using the FolderBrowserDialog-class.
        Using fb_ As New FolderBrowserDialog
            fb_.Description = "Select path to save file to"
            ' Any exception from preselecting the previous path is swallowed so that the dialog
            ' still opens.
            Try
                fb_.SelectedPath = inoutPreviousPath
            Catch
            End Try
            ' Any result other than OK, including closing the dialog, ends Initialise with False
            ' before Path is touched.
            If fb_.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Return False

            ' Written back through ByRef so the caller holds the folder that was chosen.
            inoutPreviousPath = fb_.SelectedPath
            ' =================================================================

            Path = fb_.SelectedPath & "\"
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Reports success without assigning outResult, so the caller's variable keeps whatever it
    ''' already held.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String _
                                          , ByRef outError As String _
                                          ) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        ' =======================================================================================================
        Return True
    End Function

    ''' <summary>
    ''' Returns True and leaves outResult unchanged. Hours reach this class through Write_Timesheet
    ''' instead.
    ''' </summary>
    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo _
                                            , ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat _
                                            , ByVal StartDate As Date _
                                            , ByRef outResult As clDBTSInfo _
                                            , ByRef outError As String _
                                            ) As Boolean _
                                             Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        ' ====================================================================================================================================
        Return True
    End Function

    ''' <summary>
    ''' Returns True and leaves the job list as it was passed in.
    ''' </summary>
    Public Function Read_Jobs(ByRef outResult As List(Of String) _
                                , ByVal RunningParallel As Boolean _
                                , ByRef outError As String _
                                ) As Boolean _
                                Implements PayrollExporter.IAppInfo.Read_Jobs
        ' ====================================================================================================================================
        Return True
    End Function

    ''' <summary>
    ''' Returns True and leaves outSalaryItems unchanged.
    ''' </summary>
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String) _
                                            , ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat _
                                            , ByRef outError As String _
                                            ) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        ' =======================================================================================================
        Return True
    End Function

    ''' <summary>
    ''' Returns True and leaves outResult unchanged.
    ''' </summary>
    Public Function Read_Staff_Details(ByVal BaseHourlyName As String _
                                       , ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat _
                                       , ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings _
                                       , ByRef outResult As clDBEmpInfo _
                                       , ByRef outError As String _
                                       ) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        ' ==========================================================================================================================
        Return True
    End Function

    ''' <summary>
    ''' Does nothing. The current batch is neither cleared nor rendered, and the output text is not
    ''' changed.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String _
                                                             , ByVal FullSiteName As String _
                                                             ) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
        ' =======================================================================================================================
    End Sub

    ''' <summary>
    ''' Returns True without touching any state. The batch for this store was already created,
    ''' either by the field initialiser or by the previous Finish_Current_Store.
    ''' </summary>
    Public Function Start_Next_Store(ByVal SiteName As String _
                                     , ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat _
                                     , ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings _
                                     , ByVal payUse As WelroDex.clGroups.clPayGroup _
                                     , ByVal FileName As String _
                                     , ByVal UserID As String _
                                     , ByVal Password As String _
                                     , ByVal IsWeekly As Boolean _
                                     , ByRef outError As String _
                                     ) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' =======================================================================================================================
        Return True
    End Function

    ''' <summary>
    ''' Returns True without writing anything. The output is built only from the timesheet amounts
    ''' passed to Write_Timesheet.
    ''' </summary>
    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry _
                                       , ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat _
                                       , ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings _
                                       , ByVal HoursInPayPeriod As Single _
                                       , ByVal Rate As Single _
                                       , ByVal SalaryItems As List(Of String) _
                                       , ByRef outError As String _
                                       ) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        ' ========================================================================================================================
        Return True
    End Function

    ''' <summary>
    ''' Checks the staff member, then files one timesheet amount into the current batch.
    ''' PayrollCategory decides the category code and the file letter stored with the hours,
    ''' ColumnName becomes the group key, and Job1 becomes the job text. Every call that passes both
    ''' payroll-code checks returns True.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String _
                                    , ByVal RegisteredStore As String _
                                    , ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat _
                                    , ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings _
                                    , ByVal StaffEnt As ObsaTo.Core.StaffListItem _
                                    , ByVal payDetUse As ObsaTo.Core.PayDetails _
                                    , ByVal Rate As Single _
                                    , ByVal Multiplier As Single _
                                    , ByVal FixedRate As Single _
                                    , ByVal EmpRecID As String _
                                    , ByVal PayrollCategory As String _
                                    , ByVal timesheetDate As Date _
                                    , ByVal Hours As Single _
                                    , ByVal ColumnNameOrAlias As String _
                                    , ByVal ColumnName As String _
                                    , ByVal PayrollCodeFromBackEnd As String _
                                    , ByVal Department As String _
                                    , ByVal Allowance As String _
                                    , ByVal Job1 As String _
                                    , ByVal Job2 As String _
                                    , ByVal ReallocatedFrom As String _
                                    , ByRef outError As String _
                                    ) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        ' =================================================================================================================================================================
        Dim useOK_ As Boolean
        Dim idx2_ As Integer
        Dim CodeLetters_ As String
        Dim CheckCode_ As String

        ' ----- The employee must have an external payroll code.
        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            ' Blank means empty after trimming, so a code made only of spaces is rejected. The
            ' message is a table prefix, then the staff member's full name, then a table suffix.
            outError = StringTable.StringTable.GetMessageText(158982) & WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & StringTable.StringTable.GetMessageText(130512)
            Return False
        End If

        ' ----- ...and it must be numeric.
        CheckCode_ = StaffEnt.ExternalPayrollCode
        useOK_ = True
        ' The Do ... Loop While 1 = 0 body runs exactly once; it only wraps the conversion test.
        Do
            Try
                ' CInt throws for text that cannot become an Integer, such as letters or a value
                ' above Integer.MaxValue, and the converted value is thrown away. CInt also
                ' accepts text with a fractional part by rounding it, so a code like 12.5 passes
                ' this test.
                Dim Dud_ As String = CStr(CInt(CheckCode_))
            Catch
                useOK_ = False
            End Try
        Loop While 1 = 0
        If useOK_ = False Then
            ' Uses the same prefix as the blank-code case but a different table suffix, so the two
            ' failures give different messages.
            outError = StringTable.StringTable.GetMessageText(158982) & WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & StringTable.StringTable.GetMessageText(132360)
            Return False
        End If
        ' ============================================================================================================================================================================================================

        ' FindStaffIndex passes ExternalPayrollCode in as EmployeeName, so the first field of
        ' every output line is the external payroll code. This lookup runs after the checks
        ' above, so a rejected staff member leaves no record.
        idx2_ = _storeBatch.FindStaffIndex(StaffEnt.Code, StaffEnt.ExternalPayrollCode)

        Dim SingleLetter_ = PayrollCategory

        ' A category of up to two characters, including an empty one, is stored whole with file
        ' letter T. Such a row later takes whatever layout BuildTimesheetText chooses for T.
        If SingleLetter_.Length <= 2 Then
            _storeBatch.Staff(idx2_).AddTimesheet(SingleLetter_ _
                                                  , ColumnName _
                                                  , Hours _
                                                  , timesheetDate _
                                                  , Job1 _
                                                  , "T" _
                                                  )
            Return True
        End If

        ' Longer categories are split. For a five-character category, the first two characters are
        ' tested here, and on a match the last three become the stored code.
        CodeLetters_ = SingleLetter_.Substring(0, 2)

        Select Case CodeLetters_
            ' A match against any of these sixteen table strings means the category carries a
            ' prefix. Only the prefix's first character is kept, as the file letter; its second
            ' character is dropped from both stored values.
            Case StringTable.StringTable.GetMessageText(159038), StringTable.StringTable.GetMessageText(159046), _
                 StringTable.StringTable.GetMessageText(159054), StringTable.StringTable.GetMessageText(159062), _
                 StringTable.StringTable.GetMessageText(159070), StringTable.StringTable.GetMessageText(159078), _
                 StringTable.StringTable.GetMessageText(159086), StringTable.StringTable.GetMessageText(159094), _
                 StringTable.StringTable.GetMessageText(159102), StringTable.StringTable.GetMessageText(159110), _
                 StringTable.StringTable.GetMessageText(159118), StringTable.StringTable.GetMessageText(159126), _
                 StringTable.StringTable.GetMessageText(159134), StringTable.StringTable.GetMessageText(133054), _
                 StringTable.StringTable.GetMessageText(133062), StringTable.StringTable.GetMessageText(134516)
                ' ----- A recognised code prefix: the first letter is the file letter, the rest is the category.
                _storeBatch.Staff(idx2_).AddTimesheet(SingleLetter_.Substring(2) _
                                                      , ColumnName _
                                                      , Hours _
                                                      , timesheetDate _
                                                      , Job1 _
                                                      , SingleLetter_.Substring(0, 1) _
                                                      )
            ' An unrecognised prefix keeps the whole category, prefix included, and falls back to
            ' file letter T, the same as a short category.
            Case Else
                _storeBatch.Staff(idx2_).AddTimesheet(SingleLetter_ _
                                                      , ColumnName _
                                                      , Hours _
                                                      , timesheetDate _
                                                      , Job1 _
                                                      , "T" _
                                                      )
        End Select

        Return True

    End Function
#End Region ' "Common ADO Methods "

#Region " Direct From DB System Specific "

#End Region ' "Direct From DB System Specific "

#Region " FacilitiesProvided() Methods "

    ''' <summary>
    ''' Sets the out flag to True so that departments may be mapped to codes, and returns a fixed
    ''' heading.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        ' ============================================================================================================================
        outAllowMappingDepartmentsToCodes = True
        Return "DEPARTMENTS"

    End Function

    ''' <summary>
    ''' Answers False, which matches RefreshTimesheetColumnCodeList doing no work.
    ''' </summary>
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        ' ===================================================================================================================
        Return False
    End Function

    ''' <summary>
    ''' Sets both ByRef flags to True and returns an empty title. Pluralised is never assigned, so
    ''' the caller's value is kept. The Do ... Loop While 1 = 0 runs its body once.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean _
                                         , ByRef FreeText As Boolean _
                                         , ByRef Pluralised As String _
                                         ) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        ' =================================================================================================================================================
        Do
            ' ----- The 'FreeText' option is used where the user is being allowed to key in a code or codes. If <False>, the populated dropdown values are being mapped.
            FreeText = True

            AllowTimesheetColumnMapByStaffMember = True
        Loop While 1 = 0

        Return ""

    End Function

#End Region ' "FacilitiesProvided() Methods "

#Region " The 'Papa Bueno' Bit "

#End Region ' "The 'Papa Bueno' Bit "

#Region " Accruals "
    ''' <summary>
    ''' The part-period text comes from the string table; the full-period text is fixed.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        ' =========================================================================================================================================
        If ForPartPeriod Then
            Return StringTable.StringTable.GetMessageText(159192)
        Else
            Return "Prepopulate MYOB"
        End If
    End Function


    ''' <summary>
    ''' A fixed output-type string, returned exactly as written.
    ''' </summary>
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        ' ======================================================================
        Return ".RTOS "
    End Function
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        ' =============================================================================================================
        Return True   'Show DBSettings button
    End Function

    ''' <summary>
    ''' Returns True and leaves both output lists unchanged.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form _
                                                   , ByVal PayrollFormat As modEnums.enmPayrollFormat _
                                                   , ByVal Mappings As clGlobalSettings.MyobSettings _
                                                   , ByVal UserID As String _
                                                   , ByVal Password As String _
                                                   , ByVal SiteName As String _
                                                   , ByRef outPayCats As List(Of Xero.modXero.clsPayCat) _
                                                   , ByRef outTrackCats As List(Of Xero.modXero.clsPayCat) _
                                                   ) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        ' ==================================================================================================================================================================================================================================
        Return True
    End Function

#End Region 'Accruals

#Region " Accruals "

    ''' <summary>
    ''' Returns an empty title and leaves FreeText unassigned, so the caller's value stands.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        ' ==============================================================================================
        Return ""
    End Function

    ''' <summary>
    ''' Answers False, which matches RefreshAccrualsList doing no work.
    ''' </summary>
    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        ' ===============================================================================================
        Return False
    End Function

    ''' <summary>
    ''' Returns True and leaves outAccruals unchanged.
    ''' </summary>
    Public Function RefreshAccrualsList(ByVal Form As Form _
                                        , ByVal PayrollFormat As modEnums.enmPayrollFormat _
                                        , ByVal Mappings As clGlobalSettings.MyobSettings _
                                        , ByVal SiteName As String _
                                        , ByRef outAccruals As List(Of Xero.modXero.clsPayCat) _
                                        ) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        ' ========================================================================================================================================================================
        Return True
    End Function

    ''' <summary>
    ''' Returns False and leaves ChangeProgress as passed.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress _
                                             , ByVal FullSiteName As String _
                                             ) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        ' ==========================================================================================================================================
        Return False
    End Function

#End Region ' "Accruals "

#Region " Network Related "

#End Region ' "Network Related "

#Region " Class Data Objects "

    ''' <summary>
    ''' The batch for the store being written now. It is created here and replaced by
    ''' Finish_Current_Store after each store, so it is never Nothing.
    ''' </summary>
    Private _storeBatch As New StoreBatch
    ''' <summary>
    ''' Text of every finished store, joined by newlines. It is Nothing until the first
    ''' Finish_Current_Store, and Finalise writes it out.
    ''' </summary>
    Private _outputText As String
    '
    Public Path As String
    '
    Private Class StoreBatch
        '
        Public LeaveRoles As New List(Of String)       ' (The Holiday/Absence Allowances.)
        '
        ' ----- Employees.
        '
        Public Staff As New List(Of StaffRecord2)
        Public PeriodEndDate As Date

        ''' <summary>
        ''' Returns the index of the staff record whose code and name both match, adding a new
        ''' record when none does, so the result is always a valid index into Staff. The same code
        ''' with a different name gives a second record. The search is linear over the staff already
        ''' seen in this store.
        ''' </summary>
        Public Function FindStaffIndex(ByVal EmpCode As String _
                    , ByVal EmpName As String _
                    ) As Integer
            ' =====================================================================================================
            For b_ = 0 To Staff.Count - 1
                If Staff(b_).EmployeeCode = EmpCode Then
                    If Staff(b_).EmployeeName = EmpName Then Return b_
                End If
            Next

            ' A new record starts with no pay code groups; AddTimesheet fills them.
            Dim Stf = New StaffRecord2 With {.EmployeeCode = EmpCode _
                                             , .EmployeeName = EmpName _
                                             }
            Staff.Add(Stf)
            ' The new record is last in the list, so its index is Count - 1; for example, the
            ' first staff member of a store gets 0.
            Return Staff.Count - 1

        End Function

        ''' <summary>
        ''' Concatenates each staff record's lines in the order staff were first seen, with a
        ''' newline between records and none after the last. An empty batch gives an empty string.
        ''' </summary>
        Public Function BuildSummary() As String
            ' ======================================================================

            Dim AID_ = ""
            For b_ = 0 To Staff.Count - 1

                AID_ &= Staff(b_).BuildTimesheetText

                If b_ <> Staff.Count - 1 Then AID_ &= vbNewLine
            Next
            ' ==========================================================================================

            Return AID_
        End Function

        ''' <summary>
        ''' One staff member within a store. Hours are grouped by column name, then by category and
        ''' job.
        ''' </summary>
        Public Class StaffRecord2

            ''' <summary>
            ''' Filled from StaffEnt.Code and used only for matching in FindStaffIndex; it is not
            ''' written to the output.
            ''' </summary>
            Public EmployeeCode As String
            Public EmployeeName As String

            ''' <summary>
            ''' Each group made by AddTimesheet receives exactly one entry, in its constructor.
            ''' Later hours for the same key are added to that entry, never as a second entry.
            ''' </summary>
            Public PayCodeGroups As New List(Of PayCodeGroup)

            ''' <summary>
            ''' Adds hours to the entry that matches all three of Narration (the group code),
            ''' AllowanceID (the entry's column code) and JobText, or else creates a new group
            ''' holding a single entry. For example, two calls with the same column name, category
            ''' and job for 4 and 3.5 hours leave one entry of 7.5 hours with both dates. If only
            ''' the job differs, a separate group with the same group code is created, so group
            ''' codes are not unique. FileLetter is kept from the first call only.
            ''' </summary>
            Public Function AddTimesheet(ByVal AllowanceID As String _
                        , ByVal Narration As String _
                        , ByVal Units As Single _
                        , ByVal PayDate As Date _
                        , ByVal JobText As String _
                        , ByVal FileLetter As String _
                        ) As Boolean
                ' =========================================================================================================

                ' ----- Find existing Record if exists.
                Dim allowanceExists_ As Boolean
                Dim dateList_ As List(Of Date)

                allowanceExists_ = False

                For allowanceID_ = 0 To PayCodeGroups.Count - 1

                    ' GroupCode holds the Narration that was passed when the group was created.
                    If PayCodeGroups(allowanceID_).GroupCode = Narration Then

                        For pp_ = 0 To PayCodeGroups(allowanceID_).Timesheets.Count - 1

                            If PayCodeGroups(allowanceID_).Timesheets(pp_).ColumnCode = AllowanceID Then

                                If PayCodeGroups(allowanceID_).Timesheets(pp_).JobName = JobText Then
                                    allowanceExists_ = True
                                    PayCodeGroups(allowanceID_).Timesheets(pp_).Hours += Units
                                    ' Every contributing date is kept, duplicates included, so two
                                    ' rows on the same day list that day twice in the date text.
                                    PayCodeGroups(allowanceID_).Timesheets(pp_).Dates.Add(PayDate)
                                    Return True
                                End If

                            End If

                        Next

                    End If

                Next

                ' ----- If there's no allowance yet create it to hold this allowance in this date.
                dateList_ = New List(Of Date)
                ' This list becomes the entry's Dates by reference, so later matching calls append
                ' to this same list.
                dateList_.Add(PayDate)
                If allowanceExists_ = False Then
                    ' The arguments go in as (Narration, AllowanceID), while the constructor's
                    ' parameters read (AllowanceID, narration). The net effect is GroupCode =
                    ' Narration and ColumnCode = AllowanceID, which is exactly what the search
                    ' above compares.
                    PayCodeGroups.Add(New PayCodeGroup(Narration, AllowanceID, Units, dateList_, JobText, FileLetter))
                    Return True
                End If

                Return False

            End Function


            ''' <summary>
            ''' Renders one comma-separated line per timesheet entry, with a newline between entries
            ''' and between groups. Every line has twelve fields. The entry's PayrollCode, which is
            ''' the file letter from Write_Timesheet, picks one of three layouts. The layouts differ
            ''' in which field carries the column code, whether hours appear twice, and whether
            ''' dates are included. Each field's text comes from FormatField, which is keyed by a
            ''' table field name.
            ''' </summary>
            Public Function BuildTimesheetText() As String

                ' ----- To make a single String out of the Element of data.
                ' ======================================================================================

                Dim c_ As Integer
                Dim g_ As Integer
                Dim q_ As Integer
                Dim dates_ As String
                Dim dd_ As String
                Dim group_ As PayCodeGroup

                dd_ = ""

                ' With no groups, the loops are skipped and an empty string is returned.
                If PayCodeGroups.Count > 0 Then

                    For c_ = 0 To PayCodeGroups.Count - 1

                        group_ = PayCodeGroups(c_)

                        ' Groups made by AddTimesheet hold one entry, so this loop runs once per
                        ' group. Entry 0, which is read below for hours and column code, is
                        ' therefore the current entry.
                        For g_ = 0 To group_.Timesheets.Count - 1

                            ' ----- The dates of this entry.
                            dates_ = ""
                            ' Dates are formatted with a table format string and joined with a
                            ' table separator, in the order they were added. Only the second
                            ' layout below writes them.
                            For q_ = 0 To group_.Timesheets(g_).Dates.Count - 1
                                If dates_ <> "" Then dates_ &= StringTable.StringTable.GetMessageText(32762)
                                dates_ &= Format(group_.Timesheets(g_).Dates(q_), StringTable.StringTable.GetMessageText(131112))
                            Next

                            Select Case group_.Timesheets(g_).PayrollCode
                                ' First layout: the fourth field is empty, the column code is the
                                ' fifth field, the seventh is a fixed table value, and the
                                ' eleventh is empty, so the date list is not written.
                                Case StringTable.StringTable.GetMessageText(67422), StringTable.StringTable.GetMessageText(23586)
                                    dd_ &= FormatField(StringTable.StringTable.GetMessageText(1054474), EmployeeName) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054498), group_.Timesheets(g_).PayrollCode) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054510), group_.Timesheets(0).Hours) & _
                                           "," & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054524), group_.Timesheets(0).ColumnCode) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054548), group_.Timesheets(g_).JobName) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054572), StringTable.StringTable.GetMessageText(5324)) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054588), "") & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054608), "") & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054620), "") & _
                                           "," & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054640), "")

                                ' Second layout: the column code moves to the fourth field and the
                                ' fifth is empty. The hours are repeated as the seventh field, and
                                ' the joined dates fill the eleventh.
                                Case StringTable.StringTable.GetMessageText(23376), StringTable.StringTable.GetMessageText(135802), StringTable.StringTable.GetMessageText(12132)
                                    dd_ &= FormatField(StringTable.StringTable.GetMessageText(1054474), EmployeeName) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054498), group_.Timesheets(g_).PayrollCode) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054510), group_.Timesheets(0).Hours) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054664), group_.Timesheets(0).ColumnCode) & _
                                           "," & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054548), group_.Timesheets(g_).JobName) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054572), group_.Timesheets(0).Hours) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054588), "") & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054608), "") & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054620), "") & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054686), dates_) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054640), "")

                                ' Any other file letter uses the second layout's column position,
                                ' the first layout's fixed seventh field and an empty eleventh
                                ' field.
                                Case Else
                                    dd_ &= FormatField(StringTable.StringTable.GetMessageText(1054474), EmployeeName) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054498), group_.Timesheets(g_).PayrollCode) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054510), group_.Timesheets(0).Hours) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054664), group_.Timesheets(0).ColumnCode) & _
                                           "," & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054548), group_.Timesheets(g_).JobName) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054572), StringTable.StringTable.GetMessageText(5324)) & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054588), "") & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054608), "") & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054620), "") & _
                                           "," & _
                                           "," & _
                                           FormatField(StringTable.StringTable.GetMessageText(1054640), "")
                            End Select

                            ' Separators go only between lines, so the returned text never ends in
                            ' a newline.
                            If g_ <> group_.Timesheets.Count - 1 Then dd_ &= vbNewLine

                        Next

                        If c_ <> PayCodeGroups.Count - 1 Then dd_ &= vbNewLine

                    Next

                End If

                Return dd_

            End Function

            ''' <summary>
            ''' Turns one value into field text, choosing the conversion by the field's table name.
            ''' The hours-type names parse value, through its string form, as a Single and format it
            ''' with a table format, so they need numeric text. Two names ignore value and return
            ''' fixed table text. One name returns empty text for empty input, and another returns 0
            ''' for empty input. An unrecognised name gives an empty string.
            ''' </summary>
            Private Function FormatField(ByVal fieldName As String, ByVal value As Object) As String
                ' ======================================================================================
                Dim result_ As String

                Select Case fieldName
                    Case StringTable.StringTable.GetMessageText(1054474)
                        result_ = value.ToString
                    Case StringTable.StringTable.GetMessageText(1054498)
                        result_ = value.ToString
                    Case StringTable.StringTable.GetMessageText(1054510)
                        ' Going through value.ToString and then CSng lets a Single and numeric
                        ' text be formatted the same way; for example, 7.5 hours passes through as
                        ' the text 7.5.
                        result_ = Format(CSng(value.ToString), StringTable.StringTable.GetMessageText(1054708))
                    Case StringTable.StringTable.GetMessageText(1054524)
                        result_ = value.ToString
                    Case StringTable.StringTable.GetMessageText(1054548)
                        result_ = value.ToString
                    Case StringTable.StringTable.GetMessageText(1054572)
                        result_ = Format(CSng(value.ToString), StringTable.StringTable.GetMessageText(1054708))
                    Case StringTable.StringTable.GetMessageText(1054588)
                        ' The passed value is ignored, so every line gets the same table text in
                        ' this field.
                        result_ = StringTable.StringTable.GetMessageText(50742)
                    Case StringTable.StringTable.GetMessageText(1054608)
                        ' An empty value gives an empty field instead of a conversion; any other
                        ' value must be numeric text.
                        If value.ToString <> "" Then
                            result_ = Format(CSng(value.ToString), StringTable.StringTable.GetMessageText(1054708))
                        Else
                            result_ = ""
                        End If
                    Case StringTable.StringTable.GetMessageText(1054620)
                        result_ = StringTable.StringTable.GetMessageText(142788)
                    Case StringTable.StringTable.GetMessageText(1054640)
                        If value.ToString = "" Then
                            ' CStr(0.0) yields 0 without applying the format string used for
                            ' non-empty input.
                            result_ = CStr(0.0)
                        Else
                            result_ = Format(CSng(value.ToString), StringTable.StringTable.GetMessageText(1054728))
                        End If
                    Case StringTable.StringTable.GetMessageText(1054664)
                        result_ = value.ToString
                    Case StringTable.StringTable.GetMessageText(1054686)
                        result_ = value.ToString
                    Case Else
                        result_ = ""
                End Select

                Return result_

            End Function

            ''' <summary>
            ''' A set of entries sharing one column name; AddTimesheet explains why each holds a
            ''' single entry.
            ''' </summary>
            Public Class PayCodeGroup

                Public GroupCode As String
                Public Timesheets As New List(Of TimesheetEntry)

                Public Sub New()

                End Sub

                ''' <summary>
                ''' Creates the group together with its first entry. The date list is stored as
                ''' given, so the caller's list and the entry's Dates are the same object.
                ''' </summary>
                Public Sub New(ByVal AllowanceID As String _
                               , ByVal narration As String _
                               , ByVal units As Single _
                               , ByVal payDate As List(Of Date) _
                               , ByVal jobText As String _
                               , ByVal bucketType As String _
                               )
                    ' ===========================================================================================

                    GroupCode = AllowanceID
                    Timesheets.Add(New TimesheetEntry(narration, units, payDate, jobText, bucketType))

                End Sub

            End Class

            ''' <summary>
            ''' One output line: the total hours for one column code and job, the dates that fed
            ''' them, and the file letter in PayrollCode that picks the line's layout.
            ''' </summary>
            Public Class TimesheetEntry
                '
                Public ColumnCode As String
                '
                Public Hours As Single
                '
                Public Dates As List(Of Date)
                '
                Public JobName As String
                '
                Public PayrollCode As String
                '
                Public Sub New(ByVal narration As String, ByVal units As Single, ByVal payDate As List(Of Date), ByVal jobText As String, ByVal bucketType As String)

                    ' ============================================================================================================================================================
                    ColumnCode = narration
                    Hours = units
                    Dates = payDate

                    JobName = jobText
                    ' bucketType is the file letter from Write_Timesheet: T, unless a recognised
                    ' category prefix supplied one.
                    PayrollCode = bucketType

                End Sub

            End Class

        End Class

    End Class

#End Region ' Class Data Objects
End Class
End Namespace
