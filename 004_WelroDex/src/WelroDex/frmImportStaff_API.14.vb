' Fills the converted-data grid with active QuickBooks employees that are new to the staff list or
' differ from their stored record, so the user can review them before importing. A single employee
' query is sent through a QuickBooks session opened against the company file that the payroll
' database factory resolves for the current site. The session is always ended and closed before
' the response is read. Each employee is matched by full name against _staffList, and the
' comparison decides whether a row is added. ApplyAccessRights runs at the end of every path,
' including the early exit.
Imports ObsaTo.Core
Imports System.Web.Script.Serialization
Imports MemCompressor
Imports System.Security
Imports System.ServiceModel
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0
Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears and rebuilds the grid on each call, so running it twice shows only the latest query's
    ''' results rather than appending to them.
    ''' </summary>
    Private Sub ImportStaffFromQuickBooks()
        Dim lsQBRequest As Interop.QBFC10.IMsgSetRequest
        Dim lsQBSessionManager As Interop.QBFC10.QBSessionManager
        Dim lsQBResponse As Interop.QBFC10.IMsgSetResponse
        Dim lsQBResponseList As Interop.QBFC10.IResponseList
        Dim lsQBResponse1 As Interop.QBFC10.IResponse
        Dim lsQBEmployeeRetList As Interop.QBFC10.IEmployeeRetList

        'open connection and begin session with Quickbooks
        Dim strCompanyFile As String = ""
        lsQBSessionManager = New Interop.QBFC10.QBSessionManager
        lsQBRequest = lsQBSessionManager.CreateMsgSetRequest("", 2, 0)
        lsQBResponse = Nothing
        lsQBRequest.AppendEmployeeQueryRq()

        Me.UctGridConvertedData.usrRows.Clear()
        ' The combo items are cleared before Populate so that repeated runs do not pile up
        ' duplicate pay group entries.
        Me.UctGridConvertedData.usrColumns(10).ComboList.Items.Clear()
        Me.UctGridConvertedData.usrColumns(10).ComboList.Populate(PayGroupNames)

        ' The QuickBooks session opens only when this returns True. strCompanyFile starts empty
        ' and is the value BeginSession receives. If it returns False, the grid stays empty and
        ' only ApplyAccessRights runs.
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, GarvidexSettings.Sites(SiteIndex).SiteName, strCompanyFile, "", False, False, Nothing) Then

            'get employee details from Quickbooks
            Try
                ' Any exception from connecting, beginning the session or running the request is
                ' shown to the user. lsQBResponse then stays Nothing, so the parsing block below
                ' is skipped.
                lsQBSessionManager.OpenConnection("", "")
                lsQBSessionManager.BeginSession(strCompanyFile, Interop.QBFC10.ENOpenMode.omDontCare)

                lsQBResponse = lsQBSessionManager.DoRequests(lsQBRequest)
            Catch ex As Exception
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Finally
                ' EndSession and CloseConnection each sit in their own Try, so a failure in ending
                ' the session still lets the connection close. Neither failure reaches the user.
                If Not lsQBSessionManager Is Nothing Then
                    Try
                        lsQBSessionManager.EndSession()
                    Catch
                    End Try
                    Try
                        lsQBSessionManager.CloseConnection()
                    Catch
                    End Try
                End If
            End Try

            If Not lsQBResponse Is Nothing Then
                lsQBResponseList = lsQBResponse.ResponseList

                If Not lsQBResponseList Is Nothing Then
                    'Request and response is done at once, so the response list will contain only a single response
                    lsQBResponse1 = lsQBResponseList.GetAt(0)
                    ' Parsing continues only for a non-negative status code, a non-null detail and
                    ' a response type of 1002. Any other combination ends silently with an empty
                    ' grid.
                    If (lsQBResponse1.StatusCode >= 0) Then
                        If Not lsQBResponse1.Detail Is Nothing Then
                            If CInt(lsQBResponse1.Type.GetValue) = 1002 Then
                                lsQBEmployeeRetList = lsQBResponse1.Detail

                                If Not lsQBEmployeeRetList Is Nothing Then

                                    For index As Integer = 0 To lsQBEmployeeRetList.Count - 1
                                        Dim EmployeeRet As Interop.QBFC10.IEmployeeRet = lsQBEmployeeRetList.GetAt(index)

                                        ' Inactive employees are skipped entirely and never appear
                                        ' in the grid.
                                        If EmployeeRet.IsActive.GetValue = True Then

                                            ' One active employee without payroll info stops the
                                            ' whole import. Rows already added stay in the grid,
                                            ' and later employees are never read.
                                            If EmployeeRet.EmployeePayrollInfo Is Nothing Then
                                                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & EmployeeRet.Name.GetValue & "", MsgBoxStyle.OkOnly, Nothing)
                                                ApplyAccessRights()
                                                Exit Sub
                                            End If

                                            Dim LastName As String = EmployeeRet.LastName.GetValue
                                            Dim FirstName As String = EmployeeRet.FirstName.GetValue
                                            Dim DateOfBirth As String = If(EmployeeRet.BirthDate Is Nothing, "", EmployeeRet.BirthDate.GetValue.ToString)
                                            Dim Email As String = ""
                                            Dim Gender As String = If(EmployeeRet.Gender Is Nothing, "", EmployeeRet.Gender.GetValue.ToString)
                                            Gender = Replace(Gender, "", "")
                                            ' Only the hire year is kept, for example 10 March
                                            ' 2015 becomes "2015". This matches the year-only
                                            ' StartDate compared below.
                                            Dim CommencementDate As String = If(EmployeeRet.HiredDate Is Nothing, "", EmployeeRet.HiredDate.GetValue.ToString("yyyy"))
                                            Dim HourlyRateText As String = ""

                                            ' The first earnings entry whose rate is present and
                                            ' whose ortype is 0 supplies the rate, and the loop
                                            ' stops there. If no entry qualifies, HourlyRateText
                                            ' stays empty.
                                            If Not EmployeeRet.EmployeePayrollInfo.OREarnings Is Nothing Then
                                                If EmployeeRet.EmployeePayrollInfo.OREarnings.EarningsList.Count > 0 Then
                                                    For idx As Integer = 0 To EmployeeRet.EmployeePayrollInfo.OREarnings.EarningsList.Count - 1
                                                        If Not EmployeeRet.EmployeePayrollInfo.OREarnings.EarningsList.GetAt(idx).ORRate Is Nothing Then
                                                            If Not EmployeeRet.EmployeePayrollInfo.OREarnings.EarningsList.GetAt(idx).ORRate.Rate Is Nothing Then
                                                                If CInt(EmployeeRet.EmployeePayrollInfo.OREarnings.EarningsList.GetAt(idx).ORRate.ortype) = 0 Then
                                                                    HourlyRateText = EmployeeRet.EmployeePayrollInfo.OREarnings.EarningsList.GetAt(idx).ORRate.Rate.GetValue.ToString
                                                                    Exit For
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            End If

                                            Dim PayCode As String = ""

                                            'Check name against Roster to see if employee is already there
                                            Dim tmpStaffIndex As Integer = IndexOfName(LookupKey, _staffList, FirstName & " " & LastName, False, False, False, False, LookupKey, False)

                                            If tmpStaffIndex <> -1 Then
                                                ' Only matched staff get a pay code, taken from the
                                                ' stored record. New employees reach the grid with
                                                ' an empty pay code.
                                                PayCode = _staffList.Items(tmpStaffIndex).PayGroup

                                                Dim ExternalPayrollCode As String
                                                If RunningParallel Then
                                                    ExternalPayrollCode = _staffList.Items(tmpStaffIndex).ParallelPayrollCode
                                                Else
                                                    ExternalPayrollCode = _staffList.Items(tmpStaffIndex).ExternalPayrollCode
                                                End If
                                            End If

                                            If tmpStaffIndex = -1 Then
                                                ' New employees are always listed. The final False
                                                ' marks the row as not tied to an existing staff
                                                ' record, while the True at the later Add marks an
                                                ' update.
                                                Me.UctGridConvertedData.usrRows.Add(Nothing, New Object() {True, LastName, FirstName, HourlyRateText, DateOfBirth, PayCode, "", "", Email, "", Gender, CommencementDate, False})
                                            Else
                                                Dim ExistingItem As StaffListItem = _staffList.Items(tmpStaffIndex)
                                                Dim ImportRecordFound As Boolean = True
                                                Dim HourlyRate As Single = 0

                                                Dim tmpDate As Date = If(DateOfBirth = "", Date.MinValue, CDate(DateOfBirth))
                                                ' A missing QuickBooks birth date never counts as a
                                                ' match, which by itself makes the record show up as
                                                ' changed. When a birth date is present, it is
                                                ' compared by short-date text against the stored
                                                ' DOB.
                                                Dim tmpDOBMatch As Boolean = If(DateOfBirth = "", False, CDate(DateOfBirth).ToShortDateString = ExistingItem.DOB.Value.ToShortDateString)

                                                ' An empty QuickBooks rate falls back to the stored
                                                ' base rate and therefore matches. For example,
                                                ' stored 25.5 with no QuickBooks rate gives 25.5 and
                                                ' a match, while a QuickBooks rate of 27 gives a
                                                ' mismatch.
                                                HourlyRate = If(HourlyRateText <> "", CSng(HourlyRateText), ExistingItem.BaseHourlyRate)
                                                Dim tmpDefaultRate As Boolean = HourlyRate = ExistingItem.BaseHourlyRate

                                                ' The stored email wins. The QuickBooks email is
                                                ' used only when the stored one is empty.
                                                Email = ExistingItem.Email
                                                If Email = "" Then
                                                    Email = If(EmployeeRet.Email Is Nothing, "", EmployeeRet.Email.GetValue)
                                                End If

                                                Dim GenderMatch As Boolean = False
                                                Dim StartDateMatch As Boolean = False
                                                GenderMatch = ExistingItem.Gender = Gender

                                                Dim StartDate As String = ""
                                                ' If StartDate cannot be converted to a date, its
                                                ' raw value is used instead, which then only matches
                                                ' a commencement text that is exactly equal.
                                                Try
                                                    StartDate = CDate(ExistingItem.StartDate.Value).ToString("yyyy")
                                                Catch ex As Exception
                                                    StartDate = CStr(ExistingItem.StartDate.Value)
                                                End Try

                                                ' When a stored start date is set, a match needs
                                                ' equal years, for example "2015" and "2015". When
                                                ' none is set, a match needs an empty hire year.
                                                StartDateMatch = If(CommencementDate Is Nothing AndAlso StartDate <> "", True, (ExistingItem.StartDate.Set And CommencementDate = StartDate) Or (Not ExistingItem.StartDate.Set And CommencementDate.ToString = ""))

                                                ' The record counts as unchanged only if surname,
                                                ' first name, rate, birth date and pay code all
                                                ' agree. The name checks are exact comparisons, even
                                                ' though the lookup found the staff member by name.
                                                If LastName = ExistingItem.Surname AndAlso FirstName = ExistingItem.FirstName AndAlso tmpDefaultRate AndAlso tmpDOBMatch AndAlso PayCode = ExistingItem.PayGroup Then
                                                    ImportRecordFound = False
                                                End If

                                                ' A gender or start-year mismatch lists the employee
                                                ' even when all the fields above agree.
                                                ImportRecordFound = ImportRecordFound Or Not (GenderMatch And StartDateMatch)
                                                ' An employee whose stored email is empty but who
                                                ' gains one from QuickBooks is also listed, so the
                                                ' email can be filled in on import.
                                                ImportRecordFound = ImportRecordFound Or (ExistingItem.Email = "" AndAlso ExistingItem.Email <> Email)

                                                If ImportRecordFound Then
                                                    ' Unlike new rows, this row carries the resolved
                                                    ' numeric HourlyRate, which may be the stored
                                                    ' fallback, and the merged Email.
                                                    Me.UctGridConvertedData.usrRows.Add(Nothing, New Object() {True, LastName, FirstName, HourlyRate, DateOfBirth, PayCode, "", "", Email, "", Gender, CommencementDate, True})
                                                End If
                                                ExistingItem = Nothing
                                            End If

                                        End If
                                    Next index

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Reached after every run that does not exit early, whether or not QuickBooks returned any
        ' data.
        ApplyAccessRights()
    End Sub

End Class
End Namespace
