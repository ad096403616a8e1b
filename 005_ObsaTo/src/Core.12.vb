' Wraps the payroll side of the server API: each function builds a Query of name/value pairs,
' sends it through SendAPIQuery (or SendAPIQueryFaster) to the PayDetails, PayGroups or Payroll
' resource, and reports success as a Boolean with any error text in outError. Reads of editable
' records hand back two copies, an original and one to change, and the matching updates send only
' GetJSONDiff of that pair, so the original must stay unedited until the update runs. Every PUT
' returns True without contacting the server while mbDoNotChangeDataOnServer is set. FASTER
' selects an alternative call path in several functions, and server warnings from PUTs are copied
' into a fresh outWarnings list.
Partial Public Class Core

#Region "Class Variables"
#End Region

#Region "Pay Details"
    Public Function UpdatePayDetails(ByVal AuditDescription As String, ByVal Client As String, ByVal OrigPayDetails As PayDetails, ByVal UpdatedPayDetails As PayDetails, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        ' When server changes are suppressed the call reports success without sending anything,
        ' and outWarnings is not reassigned.
        If mbDoNotChangeDataOnServer Then Return True
        Dim Result As New Result(Of UserSettings)
        ' Only fields that differ between the two objects are sent, so the original passed in must
        ' be the unedited copy the server last returned.
        Dim json As String = GetJSONDiff(OrigPayDetails, UpdatedPayDetails)
        ' Only spaces are stripped before the comparison, so an empty diff means there is nothing
        ' to send and the call succeeds without a request.
        If json.Replace(" ", "") = "{}" Then
            Return True
        End If
        Dim Query As Query = New Query("Update", json)
        Dim Success As Boolean = SendAPIQuery(RequestType.PUT, AuditDescription, Client, "PayDetails", Result, Query, outError, "", Nothing, Nothing)
        ' A new list is created after the request, so outWarnings never carries entries from an
        ' earlier call, even when the request failed.
        outWarnings = New List(Of String)
        For i As Integer = 0 To Result.Warnings.Count - 1
            outWarnings.Add(Result.Warnings.Item(i))
        Next
        Return Success
    End Function

    Public Function UpdatePayLevels(ByVal AuditDescription As String, ByVal Client As String, ByVal SiteNames As List(Of String), ByVal Levels As APIDictionaryList(Of PayLevelItemKey, PayLevelItem), _
            ByVal LevelAutoChange As APIDictionaryList(Of String, PayLevelAutoChangeItem), ByVal WhenToChangeRates As TimingOfRateChange, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Dim Result As New Result(Of PayDetails)
        ' Site names are joined with tabs into one parameter, e.g. "North" and "South" become
        ' "North<Tab>South"; an empty list gives an empty string.
        Dim Sites As String = ""
        For i As Integer = 0 To SiteNames.Count - 1
            Sites += If(i = 0, "", ControlChars.Tab) & SiteNames(i)
        Next
        ' Levels are serialised keyed by their "Key" member and auto-change rules by "Name", all
        ' in one PUT together with the rate-change timing, which is sent as its CStr value.
        Dim Query As Query = New Query("UpdateLevels", JSONSerialise(Of PayLevelItemKey, PayLevelItem)(False, "Key", Levels), _
                                       "UpdateLevelAutoChanges", JSONSerialise(Of String, PayLevelAutoChangeItem)(False, "Name", LevelAutoChange), _
                                       "UpdateWhenToChangeRates", CStr(WhenToChangeRates), _
                                       "Sites", Sites)
        Dim Success As Boolean = SendAPIQuery(RequestType.PUT, AuditDescription, Client, "PayDetails", Result, Query, outError, "", Nothing, Nothing)
        outWarnings = New List(Of String)
        For i As Integer = 0 To Result.Warnings.Count - 1
            outWarnings.Add(Result.Warnings.Item(i))
        Next
        Return Success
    End Function

    ''' <summary>
    ''' Same request as the shorter overload, plus the qualification list and the central-control
    ''' flag; the qualification list alone is serialised with True as its first JSONSerialise
    ''' argument.
    ''' </summary>
    Public Function UpdatePayLevels(ByVal AuditDescription As String, ByVal Client As String, ByVal SiteNames As List(Of String), ByVal Levels As APIDictionaryList(Of PayLevelItemKey, PayLevelItem), _
            ByVal LevelAutoChange As APIDictionaryList(Of String, PayLevelAutoChangeItem), ByVal WhenToChangeRates As TimingOfRateChange, ByVal Qualifications As APIDictionaryList(Of String, QualificationItem), ByVal QualsControlledByCentral As Boolean, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Dim Result As New Result(Of PayDetails)
        Dim Sites As String = ""
        For i As Integer = 0 To SiteNames.Count - 1
            Sites += If(i = 0, "", ControlChars.Tab) & SiteNames(i)
        Next
        Dim Query As Query = New Query("UpdateLevels", JSONSerialise(Of PayLevelItemKey, PayLevelItem)(False, "Key", Levels), _
                                       "UpdateLevelAutoChanges", JSONSerialise(Of String, PayLevelAutoChangeItem)(False, "Name", LevelAutoChange), _
                                       "UpdateWhenToChangeRates", CStr(WhenToChangeRates), _
                                       "UpdateQualifications", JSONSerialise(Of String, QualificationItem)(True, "Name", Qualifications), _
                                       "UpdateQualsControlledByCentral", CStr(QualsControlledByCentral), _
                                       "Sites", Sites)
        Dim Success As Boolean = SendAPIQuery(RequestType.PUT, AuditDescription, Client, "PayDetails", Result, Query, outError, "", Nothing, Nothing)
        outWarnings = New List(Of String)
        For i As Integer = 0 To Result.Warnings.Count - 1
            outWarnings.Add(Result.Warnings.Item(i))
        Next
        Return Success
    End Function

    ''' <summary>
    ''' The server answers with a list, and only its first item is returned, so the caller relies on
    ''' the server sending at least one pay group.
    ''' </summary>
    Public Function GetPayGroups(ByVal Client As String, ByRef outPayGroups As PayGroups, ByRef outError As String) As Boolean
        Dim Result As New ResultList(Of PayGroups)
        If Not SendAPIQuery(RequestType.GET, "", Client, "PayGroups", Result, New Query(), outError, "", Nothing, Nothing) Then
            Return False
        End If
        outPayGroups = Result.ReadItem.Items(0)
        Return True
    End Function

    Public Function GetPayGroupBatches(ByVal Client As String, ByRef outPayGroupsList As List(Of PayGroups), ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        Dim Result As New ResultList(Of PayGroups)
        ' The "Batches" parameter asks for the batched form, and the whole item list is returned
        ' instead of only the first entry.
        If Not SendAPIQuery(RequestType.GET, "", Client, "PayGroups", Result, New Query("Batches", CStr(True)), outError, "", Nothing, Nothing) Then
            Return False
        End If
        outPayGroupsList = Result.ReadItem.Items
        outWarnings = New List(Of String)
        For i As Integer = 0 To Result.Warnings.Count - 1
            outWarnings.Add(Result.Warnings.Item(i))
        Next
        Return True
    End Function

    ''' <summary>
    ''' The pay event is serialised into the query together with the payrun id, the resubmit flag
    ''' and the GOLIVE flag, each as its CStr text ("True" or "False" for Booleans); outResult is
    ''' filled by SendAPIQuery from the server reply.
    ''' </summary>
    Public Function SendPayrollToATO(ByVal AuditDescription As String, ByVal Client As String, ByVal IsResubmit As Boolean, ByVal PayEvent As ATOPayEvent, ByVal PayrunId As Long, ByVal GoLive As Boolean, ByRef outResult As SubmitResult, ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        If Not SendAPIQuery(RequestType.PUT, AuditDescription, Client, "Payroll", outResult, New Query("SubmitToATO", JSONSerialise(PayEvent), "PayrunId", CStr(PayrunId), "IsResubmit", CStr(IsResubmit), "GOLIVE", CStr(GoLive)), outError, "", Nothing, Nothing) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' This lookup is not gated by mbDoNotChangeDataOnServer; the request body goes through
    ''' JSONSerialiseNonMongo rather than JSONSerialise, and the TFN travels as its own parameter.
    ''' </summary>
    Public Function StapledSuperFundLookup(ByVal Client As String, ByVal EmployeeTFN As String, ByVal EmployeeDetails As StapledSuperFundRequest, ByRef outResponse As StapledSuperFundResponse, ByRef outError As String) As Boolean
        Return SendAPIQuery(RequestType.GET, "", Client, "Payroll", outResponse, New Query("SSFLookup", CStr(True), "TFN", EmployeeTFN, "Request", JSONSerialiseNonMongo(EmployeeDetails)), outError, "", Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Both copies come back equal, so later edits go into outPayrollSettingsToChange and
    ''' UpdatePayrollSettings can diff them against outOrigPayrollSettings.
    ''' </summary>
    Public Function GetPayrollSettings(ByVal Client As String, ByRef outOrigPayrollSettings As PayrollSettings, ByRef outPayrollSettingsToChange As PayrollSettings, ByRef outError As String) As Boolean
        If FASTER Then
            Return SendAPIQuery(RequestType.GET, "", Client, "Payroll", outOrigPayrollSettings, outPayrollSettingsToChange, New Query(), outError, "", Nothing)
        Else
            If Not SendAPIQuery(RequestType.GET, "", Client, "Payroll", outOrigPayrollSettings, New Query(), outError, "", Nothing, Nothing) Then
                Return False
            End If
            ' A JSON round trip builds the editable copy as a separate object, so changing it
            ' leaves the original intact as the base for the diff.
            outPayrollSettingsToChange = JSONDeserialise(Of PayrollSettings)(JSONSerialise(outOrigPayrollSettings))
            Return True
        End If
    End Function

    Public Function UpdatePayrollSettings(ByVal AuditDescription As String, ByVal Client As String, ByVal OrigPayrollSettings As PayrollSettings, ByVal UpdatedPayrollSettings As PayrollSettings, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        ' Follows the same diff-and-send pattern as UpdatePayDetails, but against the Payroll
        ' resource.
        Dim Result As New Result(Of UserSettings)
        Dim json As String = GetJSONDiff(OrigPayrollSettings, UpdatedPayrollSettings)
        If json.Replace(" ", "") = "{}" Then
            Return True
        End If
        Dim Query As Query = New Query("Update", json)
        Dim Success As Boolean = SendAPIQuery(RequestType.PUT, AuditDescription, Client, "Payroll", Result, Query, outError, "", Nothing, Nothing)
        outWarnings = New List(Of String)
        For i As Integer = 0 To Result.Warnings.Count - 1
            outWarnings.Add(Result.Warnings.Item(i))
        Next
        Return Success
    End Function

    Public Function GetTaxTables(ByVal Client As String, ByVal PaymentDate As Date, ByRef outTaxTables As TaxTables, ByRef outError As String) As Boolean
        ' Only the calendar date is sent, in yyyy-MM-dd form, so any time part of PaymentDate is
        ' ignored when picking the tables.
        Dim Query As Query = New Query("TaxTables", Format(PaymentDate, "yyyy-MM-dd"))
        If FASTER Then
            Return SendAPIQuery(RequestType.GET, "", Client, "Payroll", Nothing, outTaxTables, Query, outError, "", Nothing)
        Else
            Return SendAPIQuery(RequestType.GET, "", Client, "Payroll", outTaxTables, Query, outError, "", Nothing, Nothing)
        End If
    End Function
#End Region

#Region "Payruns"
    Public Function GetPayruns(ByVal Client As String, ByRef outPayruns As PayrunList, ByRef outError As String) As Boolean
        If FASTER Then
            ' The client name is passed both as the target and as the value of the "Payruns"
            ' parameter.
            Return SendAPIQuery(RequestType.GET, "", Client, "Payroll", Nothing, outPayruns, New Query("Payruns", Client), outError, "", Nothing)
        Else
            Return SendAPIQuery(RequestType.GET, "", Client, "Payroll", outPayruns, New Query("Payruns", Client), outError, "", Nothing, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Returns the payrun twice, an original and an editable copy, for use with UpdatePayrun; in
    ''' the FASTER branch SendAPIQuery fills both.
    ''' </summary>
    Public Function GetPayruns(ByVal Client As String, ByVal PayrunId As Long, ByRef outOrigPayrun As Payrun, ByRef outPayrunToChange As Payrun, ByRef outError As String) As Boolean
        If FASTER Then
            Return SendAPIQuery(RequestType.GET, "", Client, "Payroll", outOrigPayrun, outPayrunToChange, New Query("Payrun", CStr(PayrunId)), outError, "", Nothing)
        Else
            If Not SendAPIQuery(RequestType.GET, "", Client, "Payroll", outOrigPayrun, New Query("Payrun", CStr(PayrunId)), outError, "", Nothing, Nothing) Then
                Return False
            End If
            outPayrunToChange = JSONDeserialise(Of Payrun)(JSONSerialise(outOrigPayrun))
            Return True
        End If
    End Function

    ''' <summary>
    ''' Both payrun copies are ByRef because a refresh replaces them with the server's saved state,
    ''' and RefreshLocalCopies is ByRef so the outcome of that refresh can be reported back.
    ''' </summary>
    Public Function UpdatePayrun(ByVal AuditDescription As String, ByVal Client As String, ByRef OrigPayrun As Payrun, ByRef UpdatedPayrun As Payrun, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Dim Result As New Result(Of Payrun)
        Dim json As String = GetJSONDiff(OrigPayrun, UpdatedPayrun)
        If json.Replace(" ", "") = "{}" Then
            ' With no changes to send, a requested refresh is done by re-reading the payrun, which
            ' replaces both copies; this needs a payrun id of at least 1, and RefreshFailed and
            ' FailReason are not set on this path.
            If RefreshLocalCopies.DoRefresh AndAlso UpdatedPayrun.Mongo_Id >= 1 Then
                Return GetPayruns(Client, UpdatedPayrun.Mongo_Id, OrigPayrun, UpdatedPayrun, outError)
            Else
                Return True
            End If
        End If
        ' The payrun id selects the record and "Update" carries the diff; the "Refresh" parameter
        ' added below asks the server to return the saved payrun in Result.
        Dim Query As Query = New Query("Payrun", CStr(UpdatedPayrun.Mongo_Id), "Update", json)
        If RefreshLocalCopies.DoRefresh Then
            Query.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If
        Dim Success As Boolean = SendAPIQuery(RequestType.PUT, AuditDescription, Client, "Payroll", Result, Query, outError, "", Nothing, Nothing)
        outWarnings = New List(Of String)
        For i As Integer = 0 To Result.Warnings.Count - 1
            outWarnings.Add(Result.Warnings.Item(i))
        Next
        ' Local copies are replaced only when the PUT succeeded, a refresh was requested and the
        ' server's copy could be read back; otherwise they stay as the caller's edited versions.
        If Success AndAlso RefreshLocalCopies.DoRefresh Then
            If Not Result.ReadItemFailed Then
                If FASTER Then
                    ' This branch assigns only OrigPayrun, built by APIClone from the returned
                    ' payrun with UpdatedPayrun passed in.
                    OrigPayrun = APIClone(Of Payrun)(Result.ReadItem, UpdatedPayrun)
                Else
                    ' Two separate round trips give two independent objects, so editing
                    ' UpdatedPayrun later does not alter OrigPayrun and the next diff stays
                    ' correct.
                    OrigPayrun = JSONDeserialise(Of Payrun)(JSONSerialise(Result.ReadItem))
                    UpdatedPayrun = JSONDeserialise(Of Payrun)(JSONSerialise(Result.ReadItem))
                End If
            End If
            ' These are recorded whenever a refresh was attempted, so callers can tell a
            ' saved-but-not-refreshed result (Success True, RefreshFailed True) from a full
            ' success.
            RefreshLocalCopies.RefreshFailed = Result.ReadItemFailed
            RefreshLocalCopies.FailReason = Result.ReadItemFailReason
        End If
        Return Success
    End Function

    Public Function CreatePayslips(ByVal AuditDescription As String, ByVal Client As String, ByVal PayrunId As Long, ByVal Payslips As List(Of Payslip), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Dim PayslipBatch As New PayslipBatch
        PayslipBatch.Items.AddRange(Payslips)
        Dim Result As New Result(Of Payrun)
        ' Diffing against a new, empty batch makes the JSON carry every payslip that was added; if
        ' the diff is still "{}", nothing is sent and the call succeeds.
        Dim json As String = GetJSONDiff(New PayslipBatch, PayslipBatch)
        If json.Replace(" ", "") = "{}" Then
            Return True
        End If
        Dim Query As Query = New Query("Payrun", CStr(PayrunId), "CreatePayslips", json)
        Return SendAPIQuery(RequestType.PUT, AuditDescription, Client, "Payroll", Result, Query, outError, "", Nothing, Nothing)
    End Function

    Public Function GetPayslips(ByVal Client As String, ByVal PayrunId As Long, ByVal StaffIds As List(Of Long), ByRef outPayslips As Payslips, ByRef outError As String) As Boolean
        Dim Query As Query = New Query("GetPayslips", CStr(PayrunId))
        ' With an empty StaffIds list no filter is added and the payslips of the whole payrun are
        ' requested; the list itself must not be Nothing, because Count is read on it.
        If StaffIds.Count > 0 Then
            Dim s As String = ""
            For i As Integer = 0 To StaffIds.Count - 1
                If i > 0 Then
                    s &= ","
                End If
                ' Each id is wrapped as NumberLong(...) and the list is bracketed, e.g. ids 5 and
                ' 9 become "[NumberLong(5),NumberLong(9)]".
                s &= "NumberLong(" & CStr(StaffIds(i)) & ")"
            Next
            s = "[" & s & "]"
            Query.Parameters.Add(New QueryParameter("StaffId", s))
        End If
        Return SendAPIQuery(RequestType.GET, "", Client, "Payroll", outPayslips, Query, outError, "", Nothing, Nothing)
    End Function

    Public Function UpdatePayslip(ByVal AuditDescription As String, ByVal Client As String, ByRef OrigPayslip As Payslip, ByRef UpdatedPayslip As Payslip, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True
        Dim Result As New Result(Of Payslip)
        Dim json As String = GetJSONDiff(OrigPayslip, UpdatedPayslip)
        If json.Replace(" ", "") = "{}" Then
            ' With nothing to send, a requested refresh needs both the payrun id and the staff id
            ' to be at least 1; otherwise the call simply reports success.
            If RefreshLocalCopies.DoRefresh AndAlso OrigPayslip.PayrunId >= 1 AndAlso OrigPayslip.StaffId >= 1 Then
                Dim Payslips As New Payslips
                ' The single payslip is fetched by filtering on its staff id, then looked up in
                ' the returned Items by the staff id as text.
                If GetPayslips(Client, OrigPayslip.PayrunId, New List(Of Long)({OrigPayslip.StaffId}), Payslips, outError) Then
                    OrigPayslip = Payslips.Items.Item(CStr(UpdatedPayslip.StaffId))
                    ' The editable copy is rebuilt from the fresh original by a JSON round trip,
                    ' so both hold the server state as separate objects.
                    UpdatedPayslip = JSONDeserialise(Of Payslip)(JSONSerialise(OrigPayslip))
                    Return True
                End If
                Return False
            Else
                Return True
            End If
        End If
        ' A payslip is addressed by its payrun id and staff id together, and the diff travels as
        ' "Update".
        Dim Query As Query = New Query("Payslip", CStr(OrigPayslip.PayrunId), "StaffId", CStr(UpdatedPayslip.StaffId), "Update", json)
        If RefreshLocalCopies.DoRefresh Then
            Query.Parameters.Add(New QueryParameter("Refresh", "True"))
        End If
        Dim Success As Boolean = SendAPIQuery(RequestType.PUT, AuditDescription, Client, "Payroll", Result, Query, outError, "", Nothing, Nothing)
        outWarnings = New List(Of String)
        For i As Integer = 0 To Result.Warnings.Count - 1
            outWarnings.Add(Result.Warnings.Item(i))
        Next
        ' The refresh handling after the PUT matches UpdatePayrun: copies are replaced only on a
        ' readable reply, and the refresh outcome is always recorded.
        If Success AndAlso RefreshLocalCopies.DoRefresh Then
            If Not Result.ReadItemFailed Then
                If FASTER Then
                    OrigPayslip = APIClone(Of Payslip)(Result.ReadItem, UpdatedPayslip)
                Else
                    OrigPayslip = JSONDeserialise(Of Payslip)(JSONSerialise(Result.ReadItem))
                    UpdatedPayslip = JSONDeserialise(Of Payslip)(JSONSerialise(Result.ReadItem))
                End If
            End If
            RefreshLocalCopies.RefreshFailed = Result.ReadItemFailed
            RefreshLocalCopies.FailReason = Result.ReadItemFailReason
        End If
        Return Success
    End Function
#End Region

#Region "PayrollTotals"
    Public Function GetPayrollFYTDTotals(ByVal Client As String, ByVal DateWithinFY As Date, ByRef outTotals As PayrollFYTDTotals, ByRef outError As String) As Boolean
        ' outTotals is reset first, so on any failure the caller gets an empty or partly filled
        ' set rather than old data.
        outTotals = New PayrollFYTDTotals()

        ' The financial year starts in July: the date is moved to the first of its month, then
        ' stepped back a month at a time until July is reached. A date in March of year Y gives 1
        ' July of Y-1, and a July date stays in its own year.
        Dim FromDate As Date = New Date(DateWithinFY.Year, DateWithinFY.Month, 1)
        While FromDate.Month <> 7
            FromDate = FromDate.AddMonths(-1)
        End While
        ' The end date is one day before the next 1 July, i.e. 30 June, and both dates are sent
        ' inclusive in yyyy-MM-dd form.
        Dim ToDate As Date = FromDate.AddYears(1).AddDays(-1)
        Dim PayGroupTotalsInternal As PayrollFYTDTotals_Internal = Nothing
        If FASTER Then
            If Not SendAPIQueryFaster(RequestType.GET, "", Client, "Payroll", PayGroupTotalsInternal, New Query("Totals", CStr(True), "From", Format(FromDate, "yyyy-MM-dd"), "To", Format(ToDate, "yyyy-MM-dd")), outError, "", Nothing, Nothing) Then
                Return False
            End If
        Else
            If Not SendAPIQuery(RequestType.GET, "", Client, "Payroll", PayGroupTotalsInternal, New Query("Totals", CStr(True), "From", Format(FromDate, "yyyy-MM-dd"), "To", Format(ToDate, "yyyy-MM-dd")), outError, "", Nothing, Nothing) Then
                Return False
            End If
        End If
        ' The server returns one entry per staff member, keyed by _id, each holding typed amounts
        ' in cents that are folded into that staff member's YTD figures.
        For i As Integer = 0 To PayGroupTotalsInternal.Items.Count - 1
            Dim psft As PayrollFYTDStaffTotal = PayGroupTotalsInternal.Items.Item(i)
            Dim StaffId As Long = psft._id
            Dim Staff As New PayrollFYTDTotals.Item()
            For j As Integer = 0 To psft.Items.Count - 1
                Dim psfti As PayrollFYTDStaffTotalItem = psft.Items.Item(j)
                ' ProcessTypeKey adds the amount to Staff.YTD by type key; one failure aborts the
                ' whole call with its error, leaving outTotals only partly filled.
                If Not ProcessTypeKey(psfti.TypeKey, psfti.AmountCents, Staff.YTD, outError) Then
                    Return False
                End If
            Next
            ' PAYGW is copied as a whole rather than built up from the typed items.
            Staff.PAYGW = psft.PAYGW
            outTotals.Add(StaffId, Staff)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Works like GetPayrollFYTDTotals, but uses the caller's From and To dates as given, with no
    ''' alignment to a financial year.
    ''' </summary>
    Public Function GetPayrollTotals(ByVal Client As String, ByVal FromDate As Date, ByVal ToDate As Date, ByRef outTotals As PayrollFYTDTotals, ByRef outError As String) As Boolean
        outTotals = New PayrollFYTDTotals()
        Dim PayGroupTotalsInternal As PayrollFYTDTotals_Internal = Nothing
        If FASTER Then
            If Not SendAPIQueryFaster(RequestType.GET, "", Client, "Payroll", PayGroupTotalsInternal, New Query("Totals", CStr(True), "From", Format(FromDate, "yyyy-MM-dd"), "To", Format(ToDate, "yyyy-MM-dd")), outError, "", Nothing, Nothing) Then
                Return False
            End If
        Else
            If Not SendAPIQuery(RequestType.GET, "", Client, "Payroll", PayGroupTotalsInternal, New Query("Totals", CStr(True), "From", Format(FromDate, "yyyy-MM-dd"), "To", Format(ToDate, "yyyy-MM-dd")), outError, "", Nothing, Nothing) Then
                Return False
            End If
        End If
        ' Each staff total is turned into an item in the same way as for the financial-year totals
        ' and added under its staff id.
        For i As Integer = 0 To PayGroupTotalsInternal.Items.Count - 1
            Dim psft As PayrollFYTDStaffTotal = PayGroupTotalsInternal.Items.Item(i)
            Dim StaffId As Long = psft._id
            Dim Staff As New PayrollFYTDTotals.Item()
            For j As Integer = 0 To psft.Items.Count - 1
                Dim psfti As PayrollFYTDStaffTotalItem = psft.Items.Item(j)
                If Not ProcessTypeKey(psfti.TypeKey, psfti.AmountCents, Staff.YTD, outError) Then
                    Return False
                End If
            Next
            Staff.PAYGW = psft.PAYGW
            outTotals.Add(StaffId, Staff)
        Next
        Return True
    End Function
#End Region

End Class
