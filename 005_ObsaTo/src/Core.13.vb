' Turns tab-separated payroll type keys into year-to-date pay figures, and holds thin API wrappers
' for a Mongo mirror, public holidays, reports and rosters. EncodeTypeKey builds a key from enum
' values, DecodeTypeKey checks and splits it again, and ProcessTypeKey uses the decoded parts to
' add a cent amount into the right bucket of an employee's YTD totals. The public holiday pair
' works as fetch-then-update: GetPubHols returns an original and an editable copy, and
' UpdatePubHols sends only the JSON difference between them. The other wrappers call SendAPIQuery
' with a query built from fixed names and dates formatted as yyyy-MM-dd.
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq

Partial Public Class Core

#Region "GOV"
#Region "GOV_PayEvents_public"
#Region "Pay_Rates"
#Region "Award"
    ''' <summary>
    ''' Decodes TypeKey and adds AmountInCents, as dollars, to inoutFYTDTotals. It returns False
    ''' with outError set when the key does not decode or when a category or subtype has no handler
    ''' here. Remuneration amounts merge into a single entry per income type. Leave, allowance,
    ''' salary sacrifice, lump sum, deduction, superannuation and fringe benefit amounts are each
    ''' appended as a new item on every call, so repeated keys give repeated items.
    ''' </summary>
    Private Function ProcessTypeKey(TypeKey As String, AmountInCents As Long, ByRef inoutFYTDTotals As ATOPayEvent.Employee.YTD, ByRef outError As String) As Boolean

        Dim TypeCategory As PayrollMappingType
        Dim Subtype As Object = Nothing
        Dim IncomeType As RemunerationType
        Dim IncomeSubType As Object = Nothing

        ' Decoding happens before any change to the totals, so a malformed key leaves
        ' inoutFYTDTotals untouched.
        If Not DecodeTypeKey(TypeKey, TypeCategory, Subtype, IncomeType, IncomeSubType, outError) Then
            Return False
        End If

        Select Case TypeCategory

            Case PayrollMappingType.REMUNERATION

                ' For remuneration keys, DecodeTypeKey stores the ATOIncomeType value in Subtype
                ' as an Integer, and the cast here reads it back as that enum.
                Dim DesiredIncomeType As ATOIncomeType = DirectCast(Subtype, ATOIncomeType)

                Dim nRemuneration As ATOPayEvent.Employee.Remuneration = Nothing
                Dim bFound As Boolean = False
                ' The loop is a linear search for the entry already holding this income type. If
                ' none is found, a new entry is added before the amount is known to be valid, so a
                ' later error return in this branch can still leave an empty entry in the list.
                For n = 0 To inoutFYTDTotals.Remuneration.Count - 1
                    If inoutFYTDTotals.Remuneration(n).IncomeType = DesiredIncomeType Then
                        nRemuneration = inoutFYTDTotals.Remuneration(n)
                        bFound = True
                        Exit For
                    End If
                Next
                If Not bFound Then
                    nRemuneration = New ATOPayEvent.Employee.Remuneration
                    nRemuneration.IncomeType = DesiredIncomeType
                    inoutFYTDTotals.Remuneration.Add(nRemuneration)
                End If

                Select Case IncomeType

                    Case RemunerationType.REGULAR
                        ' The division is floating point. For example, 12345 cents adds 123.45 and
                        ' -500 cents subtracts 5.
                        nRemuneration.Gross += AmountInCents / 100

                    Case RemunerationType.OVERTIME
                        nRemuneration.Overtime += AmountInCents / 100

                    Case RemunerationType.BONUS_OR_COMMISSION
                        nRemuneration.BonusesAndCommissions += AmountInCents / 100

                    Case RemunerationType.DIRECTORS_FEES
                        nRemuneration.Overtime += AmountInCents / 100

                    Case RemunerationType.CDEP
                        nRemuneration.CDEP += AmountInCents / 100

                    ' Each leave payment becomes a separate Leave item whose Type is the decoded
                    ' ATOLeaveType integer. Repeated calls for the same leave type are not summed.
                    Case RemunerationType.LEAVE
                        Dim nLeave As New ATOPayEvent.Employee.Leave
                        nLeave.Type = IncomeSubType
                        nLeave.Amount = AmountInCents / 100
                        nRemuneration.Leave.Add(nLeave)

                    Case RemunerationType.ALLOWANCE
                        Dim nAllowance As New ATOPayEvent.Employee.Allowance

                        ' Maps the combined allowance list onto the reported allowance codes. Some
                        ' values have a code of their own, and the rest become Other_Allowance_OD
                        ' with OtherType naming the kind. For example, Home_Office gives
                        ' Other_Allowance_OD plus Home_Office_H1, while Laundry gives only
                        ' Laundry_LD.
                        Select Case DirectCast(IncomeSubType, ATOAllowanceType_Combined)

                            Case ATOAllowanceType_Combined.Award_Transport_Payment
                                nAllowance.Type = ATOAllowanceType.Award_Transport_Payment_AD

                            Case ATOAllowanceType_Combined.Cents_per_Kilometre
                                nAllowance.Type = ATOAllowanceType.Cents_per_Kilometre_CD

                            Case ATOAllowanceType_Combined.General
                                nAllowance.Type = ATOAllowanceType.Other_Allowance_OD
                                nAllowance.OtherType = ATOOtherAllowanceType.General_G1

                            Case ATOAllowanceType_Combined.Home_Office
                                nAllowance.Type = ATOAllowanceType.Other_Allowance_OD
                                nAllowance.OtherType = ATOOtherAllowanceType.Home_Office_H1

                            Case ATOAllowanceType_Combined.Laundry
                                nAllowance.Type = ATOAllowanceType.Laundry_LD

                            Case ATOAllowanceType_Combined.Non_Deductible
                                nAllowance.Type = ATOAllowanceType.Other_Allowance_OD
                                nAllowance.OtherType = ATOOtherAllowanceType.Non_Deductible_ND

                            Case ATOAllowanceType_Combined.Overtime_Meal_Allowance
                                nAllowance.Type = ATOAllowanceType.Overtime_Meal_Allowance_MD

                            Case ATOAllowanceType_Combined.Private_Vehicle
                                nAllowance.Type = ATOAllowanceType.Other_Allowance_OD
                                nAllowance.OtherType = ATOOtherAllowanceType.Private_Vehicle_V1

                            Case ATOAllowanceType_Combined.Qualifications_or_Certificates
                                nAllowance.Type = ATOAllowanceType.Qualifications_or_Certificates_QN

                            Case ATOAllowanceType_Combined.Task
                                nAllowance.Type = ATOAllowanceType.Task_KN

                            Case ATOAllowanceType_Combined.Tool_Allowance
                                nAllowance.Type = ATOAllowanceType.Tool_Allowance_TD

                            Case ATOAllowanceType_Combined.Transport_or_Fares
                                nAllowance.Type = ATOAllowanceType.Other_Allowance_OD
                                nAllowance.OtherType = ATOOtherAllowanceType.Transport_or_Fares_T1

                            Case ATOAllowanceType_Combined.Travel_Allowance_or_Overseas_Accommodation
                                nAllowance.Type = ATOAllowanceType.Travel_Allowance_or_Overseas_Accommodation_RD

                            Case ATOAllowanceType_Combined.Uniform
                                nAllowance.Type = ATOAllowanceType.Other_Allowance_OD
                                nAllowance.OtherType = ATOOtherAllowanceType.Uniform_U1

                            ' A combined value that passed the IsDefined check in DecodeTypeKey
                            ' but has no mapping here ends up in this branch.
                            Case Else
                                outError = "Unable to process allowance type '" & DirectCast(IncomeSubType, ATOAllowanceType_Combined).ToString & "'"
                                Return False

                        End Select

                        ' The amount is set only after the type mapping succeeds, so a failed
                        ' mapping never adds an allowance item.
                        nAllowance.Amount = AmountInCents / 100
                        nRemuneration.Allowances.Add(nAllowance)

                    Case RemunerationType.SALARY_SACRIFICE
                        Dim nSalarySacrifice As New ATOPayEvent.Employee.SalarySacrifice
                        nSalarySacrifice.Type = IncomeSubType
                        nSalarySacrifice.Amount = AmountInCents / 100
                        nRemuneration.SalarySacrifice.Add(nSalarySacrifice)

                    Case RemunerationType.LUMP_SUM
                        Dim nLumpSum As New ATOPayEvent.Employee.LumpSum
                        nLumpSum.Type = IncomeSubType
                        nLumpSum.Amount = AmountInCents / 100
                        nRemuneration.LumpSum.Add(nLumpSum)

                    Case Else
                        outError = "Unable to process remuneration type '" & IncomeType.ToString & "'"
                        Return False

                End Select

                Return True

            ' Deductions, superannuation and fringe benefits sit directly on the YTD totals, not
            ' under a remuneration entry. Type takes the decoded subtype integer, and every call
            ' appends a new item.
            Case PayrollMappingType.DEDUCTION
                Dim nDeduction As New ATOPayEvent.Employee.Deduction
                nDeduction.Type = Subtype
                nDeduction.Amount = AmountInCents / 100
                inoutFYTDTotals.Deduction.Add(nDeduction)
                Return True

            Case PayrollMappingType.SUPERANNUATION
                Dim nSuperannuation As New ATOPayEvent.Employee.Superannuation
                nSuperannuation.Type = Subtype
                nSuperannuation.Amount = AmountInCents / 100
                inoutFYTDTotals.Superannuation.Add(nSuperannuation)
                Return True

            Case PayrollMappingType.FRINGE_BENEFIT
                Dim nFringeBenefit As New ATOPayEvent.Employee.FringeBenefit
                nFringeBenefit.Type = Subtype
                nFringeBenefit.Amount = AmountInCents / 100
                inoutFYTDTotals.FringeBenefit.Add(nFringeBenefit)
                Return True

            ' This branch catches a mapping type that TryParse accepted but that is not one of the
            ' four handled categories.
            Case Else
                outError = "Unable to process mapping type '" & TypeCategory.ToString & "'"
                Return False

        End Select

    End Function

    ''' <summary>
    ''' Builds a three-field remuneration key: mapping type, income type and subtype, joined by
    ''' tabs. Enums concatenate as their numeric values, so the key holds digits, for example
    ''' "R&lt;tab&gt;I&lt;tab&gt;S" with each letter standing for an integer. DecodeTypeKey treats
    ''' the third field as the RemunerationType.
    ''' </summary>
    Public Shared Function EncodeTypeKey(IncomeType As ATOIncomeType, SubType As IncomeType) As String
        Return PayrollMappingType.REMUNERATION & vbTab & IncomeType & vbTab & SubType
    End Function

    ''' <summary>
    ''' Leave keys have four fields. The third field is fixed to LEAVE, which tells DecodeTypeKey to
    ''' check the fourth field against ATOLeaveType.
    ''' </summary>
    Public Shared Function EncodeTypeKey(IncomeType As ATOIncomeType, SubType As ATOLeaveType) As String
        Return PayrollMappingType.REMUNERATION & vbTab & IncomeType & vbTab & RemunerationType.LEAVE & vbTab & SubType
    End Function

    ''' <summary>
    ''' Allowance keys follow the same four-field pattern as leave, with ALLOWANCE in the third
    ''' field and an ATOAllowanceType_Combined value in the fourth.
    ''' </summary>
    Public Shared Function EncodeTypeKey(IncomeType As ATOIncomeType, SubType As ATOAllowanceType_Combined) As String
        Return PayrollMappingType.REMUNERATION & vbTab & IncomeType & vbTab & RemunerationType.ALLOWANCE & vbTab & SubType
    End Function

    Public Shared Function EncodeTypeKey(IncomeType As ATOIncomeType, SubType As ATOSalarySacrificeType) As String
        Return PayrollMappingType.REMUNERATION & vbTab & IncomeType & vbTab & RemunerationType.SALARY_SACRIFICE & vbTab & SubType
    End Function

    ''' <summary>
    ''' Deduction and fringe benefit keys have two fields: the mapping type and its subtype.
    ''' DecodeTypeKey returns right after the second field for these categories.
    ''' </summary>
    Public Shared Function EncodeTypeKey(SubType As ATODeductionType) As String
        Return PayrollMappingType.DEDUCTION & vbTab & SubType
    End Function

    Public Shared Function EncodeTypeKey(SubType As ATOFringeBenefitType) As String
        Return PayrollMappingType.FRINGE_BENEFIT & vbTab & SubType
    End Function

    ''' <summary>
    ''' Checks a key field by field and returns the parts through ByRef outputs. outSubType and
    ''' outIncomeSubType are boxed Integers, not enum instances. Outputs for fields the key does not
    ''' contain are not assigned, so callers should only read those that fit the decoded category.
    ''' </summary>
    Public Shared Function DecodeTypeKey(TypeKey As String, ByRef outPayrollMappingType As PayrollMappingType, ByRef outSubType As Object, ByRef outRemunerationType As RemunerationType, ByRef outIncomeSubType As Object, ByRef outError As String) As Boolean

        ' Split always returns at least one element, so KeyParts(0) exists even for an empty key.
        ' An empty key then fails at the TryParse below.
        Dim KeyParts() As String = TypeKey.Split(vbTab)

        ' Enum.TryParse accepts both names and numeric strings. A number outside the enum still
        ' parses, and then falls through to the Case Else at the end.
        If Not [Enum].TryParse(KeyParts(0), outPayrollMappingType) Then
            outError = "Unable to parse mapping type '" & KeyParts(0) & "'"
            Return False
        End If

        ' A key with only a mapping type stops here. Every handled category needs a second field.
        If KeyParts.Count = 1 Then
            outError = "Unable to find subtype"
            Return False
        End If

        Select Case outPayrollMappingType

            Case PayrollMappingType.REMUNERATION
                ' CInt needs numeric text, so a non-numeric field throws an exception rather than
                ' reaching IsDefined. IsDefined then rejects numbers the enum does not declare.
                If Not [Enum].IsDefined(GetType(ATOIncomeType), CInt(KeyParts(1))) Then
                    outError = "Unable to parse remuneration subtype '" & KeyParts(1) & "'"
                    Return False
                End If
                ' The raw Integer is stored, not the ATOIncomeType value. ProcessTypeKey casts it
                ' back to the enum.
                outSubType = CInt(KeyParts(1))

                If KeyParts.Count < 3 Then
                    outError = "Unable to find income type"
                    Return False
                End If
                If Not [Enum].IsDefined(GetType(RemunerationType), CInt(KeyParts(2))) Then
                    outError = "Unable to parse income type '" & KeyParts(2) & "'"
                    Return False
                End If
                outRemunerationType = CInt(KeyParts(2))

                ' This check relies on the numeric order of RemunerationType. Any member declared
                ' with a value below LEAVE is complete with three fields. LEAVE and every value
                ' above it need a fourth field.
                If outRemunerationType < RemunerationType.LEAVE Then
                    Return True
                End If

                ' With LEAVE or a later type and only three fields, decoding fails here before any
                ' subtype is read.
                If KeyParts.Count < 4 Then
                    outError = "Unable to find income subtype"
                    Return False
                End If
                Select Case outRemunerationType
                    Case RemunerationType.LEAVE
                        If Not [Enum].IsDefined(GetType(ATOLeaveType), CInt(KeyParts(3))) Then
                            outError = "Unable to parse leave income subtype '" & KeyParts(3) & "'"
                            Return False
                        End If
                        outIncomeSubType = CInt(KeyParts(3))
                        Return True
                    Case RemunerationType.ALLOWANCE
                        If Not [Enum].IsDefined(GetType(ATOAllowanceType_Combined), CInt(KeyParts(3))) Then
                            outError = "Unable to parse allowance income subtype '" & KeyParts(3) & "'"
                            Return False
                        End If
                        outIncomeSubType = CInt(KeyParts(3))
                        Return True
                    Case RemunerationType.SALARY_SACRIFICE
                        If Not [Enum].IsDefined(GetType(ATOSalarySacrificeType), CInt(KeyParts(3))) Then
                            outError = "Unable to parse salary sacrifice income subtype '" & KeyParts(3) & "'"
                            Return False
                        End If
                        outIncomeSubType = CInt(KeyParts(3))
                        Return True
                    Case RemunerationType.LUMP_SUM
                        If Not [Enum].IsDefined(GetType(ATOLumpSumType), CInt(KeyParts(3))) Then
                            outError = "Unable to parse lump sum income subtype '" & KeyParts(3) & "'"
                            Return False
                        End If
                        outIncomeSubType = CInt(KeyParts(3))
                        Return True
                    Case RemunerationType.ETP
                        If Not [Enum].IsDefined(GetType(ATOETPType), CInt(KeyParts(3))) Then
                            outError = "Unable to parse ETP income subtype '" & KeyParts(3) & "'"
                            Return False
                        End If
                        outIncomeSubType = CInt(KeyParts(3))
                        Return True
                    Case Else
                        outError = "Unable to process income subtype '" & outRemunerationType.ToString & "'"
                        Return False
                End Select

            ' Deduction, superannuation and fringe benefit keys each check their second field
            ' against their own enum. Any fields after the second are ignored.
            Case PayrollMappingType.DEDUCTION
                If Not [Enum].IsDefined(GetType(ATODeductionType), CInt(KeyParts(1))) Then
                    outError = "Unable to parse deduction subtype '" & KeyParts(1) & "'"
                    Return False
                End If
                outSubType = CInt(KeyParts(1))
                Return True

            Case PayrollMappingType.SUPERANNUATION
                If Not [Enum].IsDefined(GetType(ATOSuperannuationType), CInt(KeyParts(1))) Then
                    outError = "Unable to parse superannuation subtype '" & KeyParts(1) & "'"
                    Return False
                End If
                outSubType = CInt(KeyParts(1))
                Return True

            Case PayrollMappingType.FRINGE_BENEFIT
                If Not [Enum].IsDefined(GetType(ATOFringeBenefitType), CInt(KeyParts(1))) Then
                    outError = "Unable to parse fringe benefit subtype '" & KeyParts(1) & "'"
                    Return False
                End If
                outSubType = CInt(KeyParts(1))
                Return True

            ' This branch is reached when TryParse accepted a number that is not one of the
            ' categories listed above.
            Case Else
                outError = "Unable to process payroll mapping type '" & outPayrollMappingType.ToString & "'"
                Return False

        End Select

    End Function

#End Region
#End Region

#End Region
#End Region

#Region "Mongo mirror"
    ''' <summary>
    ''' Sends the link to the server as JSON in the "Link" query parameter of a PUT. The link's
    ''' SiteCode goes in the argument where the other calls pass the client.
    ''' </summary>
    Public Function MirrorSiteStaffLinkToMongo(siteStaffLink As SiteStaffLink, ByRef outError As String) As Boolean
        ' When server changes are switched off, the call reports success without sending anything.
        If mbDoNotChangeDataOnServer Then Return True
        Return SendAPIQuery(Of String)(RequestType.PUT, "PortalSiteStaffLink", siteStaffLink.SiteCode, "PortalSiteStaffLink", "", New Query({"Link", JSONSerialise(siteStaffLink)}), outError)
    End Function
#End Region

#Region "Client Areas"
    ''' <summary>
    ''' Returns two PubHols copies: one to keep as the baseline and one for the caller to edit.
    ''' UpdatePubHols later compares the two.
    ''' </summary>
    Public Function GetPubHols(Client As String, Area As String, ByRef outOrigPubHols As PubHols, ByRef outPubHolsToChange As PubHols, ByRef outError As String) As Boolean
        ' With FASTER set, a single SendAPIQuery overload fills both outputs. Otherwise the server
        ' copy is fetched once and then duplicated.
        If FASTER Then
            Return SendAPIQuery(Of PubHols)(RequestType.GET, "", Client, "PubHols", outOrigPubHols, outPubHolsToChange, New Query({"Area", Area}), outError)
        Else
            If SendAPIQuery(Of PubHols)(RequestType.GET, "", Client, "PubHols", outOrigPubHols, New Query({"Area", Area}), outError) Then
                ' Serialising and deserialising produces a separate object graph. This keeps edits
                ' to outPubHolsToChange from changing outOrigPubHols and hiding them from the
                ' diff.
                outPubHolsToChange = JSONDeserialise(Of PubHols)(JSONSerialise(outOrigPubHols))
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Sends only the changes between OrigPubHols and UpdatedPubHols. When
    ''' RefreshLocalCopies.DoRefresh is set, it also resets both copies to the state the server
    ''' returns. The early returns leave outWarnings as the caller passed it.
    ''' </summary>
    Public Function UpdatePubHols(AuditDescription As String, Client As String, Area As String, ByRef OrigPubHols As PubHols, ByRef UpdatedPubHols As PubHols, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
        If mbDoNotChangeDataOnServer Then Return True

        Dim Result As New Result(Of PubHols)
        Dim JSONDiff As String = GetJSONDiff(OrigPubHols, UpdatedPubHols)
        ' A diff of "{}", ignoring spaces, means nothing was edited, so no PUT is sent. A refresh
        ' can still re-fetch both copies through GetPubHols.
        If JSONDiff.Replace(" ", "") = "{}" Then
            If RefreshLocalCopies.DoRefresh Then
                Return GetPubHols(Client, Area, OrigPubHols, UpdatedPubHols, outError)
            Else
                Return True
            End If
        End If

        Dim oQuery As New Query({"Update", JSONDiff,
                                 "Area", Area})
        ' The Refresh parameter asks the server to return the saved item in Result.ReadItem, which
        ' is used below.
        If RefreshLocalCopies.DoRefresh Then oQuery.Parameters.Add(New QueryParameter("Refresh", "True"))
        Dim bSuccess As Boolean = SendAPIQuery(Of Result(Of PubHols))(RequestType.PUT, AuditDescription, Client, "PubHols", Result, oQuery, outError)
        ' Server warnings are copied even when the PUT fails, so the caller can still see them on
        ' a False return.
        outWarnings = New List(Of String)
        For n = 0 To Result.Warnings.Count - 1
            outWarnings.Add(Result.Warnings(n))
        Next
        ' Both copies are replaced only when the update succeeded, a refresh was requested and the
        ' read-back worked. After that, the next diff starts from the server's state.
        If bSuccess AndAlso RefreshLocalCopies.DoRefresh Then
            ' If the read-back failed, the local copies are left unchanged, and the failure and
            ' its reason are reported through RefreshLocalCopies.
            If Not Result.ReadItemFailed Then
                If FASTER Then
                    OrigPubHols = APIClone(Of PubHols)(Result.ReadItem, UpdatedPubHols)
                Else
                    OrigPubHols = JSONDeserialise(Of PubHols)(JSONSerialise(Result.ReadItem))
                    UpdatedPubHols = JSONDeserialise(Of PubHols)(JSONSerialise(Result.ReadItem))
                End If
            End If
            RefreshLocalCopies.RefreshFailed = Result.ReadItemFailed
            RefreshLocalCopies.FailReason = Result.ReadItemFailReason
        End If
        Return bSuccess

    End Function

#End Region

#Region "Reports"
    ''' <summary>
    ''' Requests the Payroll_Payrun report for an inclusive-looking date pair. Only the date part of
    ''' each argument is sent, as yyyy-MM-dd, so times of day are dropped.
    ''' </summary>
    Public Function ReportPayrollPayruns(Client As String, FromDate As Date, ToDate As Date, ByRef outResult As ReportPayrollPayrunsResult, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of ReportPayrollPayrunsResult)(RequestType.GET, "", Client, "Reports", outResult, New Query({"Report", "Payroll_Payrun",
                                                                                                                           "From", Format(FromDate, "yyyy-MM-dd"),
                                                                                                                           "To", Format(ToDate, "yyyy-MM-dd")}), outError)
    End Function

    ''' <summary>
    ''' Same request as ReportPayrollPayruns, but names the Payroll_Payslip report and fills a
    ''' payslip result type.
    ''' </summary>
    Public Function ReportPayrollPayslips(Client As String, FromDate As Date, ToDate As Date, ByRef outResult As ReportPayrollPayslipsResult, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of ReportPayrollPayslipsResult)(RequestType.GET, "", Client, "Reports", outResult, New Query({"Report", "Payroll_Payslip",
                                                                                                                           "From", Format(FromDate, "yyyy-MM-dd"),
                                                                                                                           "To", Format(ToDate, "yyyy-MM-dd")}), outError)
    End Function
#End Region

#Region "Rosters"
    ''' <summary>
    ''' Fetches the roster audit list for the roster starting on StartDate. Only the date part is
    ''' sent.
    ''' </summary>
    Public Function GetRosterAudit(Client As String, ByVal StartDate As Date, ByRef outAudit As AuditList, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of AuditList)(RequestType.GET, "", Client, "Rosters", outAudit, New Query({"StartDate", Format(StartDate, "yyyy-MM-dd"), "Get_Audit", "true"}), outError)
    End Function

    ''' <summary>
    ''' Requests roster shifts alone, with the ShiftsOnly flag, for the dates from StartDate to
    ''' EndDate, both sent as yyyy-MM-dd.
    ''' </summary>
    Public Function GetRosterShiftsOnly(Client As String, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outResult As RosterShiftsList, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of RosterShiftsList)(RequestType.GET, "", Client, "Rosters", outResult, New Query({"ShiftsOnly", True.ToString, "StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")}), outError)
    End Function

    ''' <summary>
    ''' Same request as GetRosterShiftsOnly plus the TwoDatesOnly flag. Date1 and Date2 are sent in
    ''' the StartDate and EndDate parameters.
    ''' </summary>
    Public Function GetRosterShiftsOnlyFor2Dates(Client As String, ByVal Date1 As Date, ByVal Date2 As Date, ByRef outResult As RosterShiftsList, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of RosterShiftsList)(RequestType.GET, "", Client, "Rosters", outResult, New Query({"ShiftsOnly", True.ToString, "TwoDatesOnly", True.ToString, "StartDate", Format(Date1, "yyyy-MM-dd"), "EndDate", Format(Date2, "yyyy-MM-dd")}), outError)
    End Function

    ''' <summary>
    ''' One request with TimesheetAlso returns roster and timesheet shifts together in a wrapper,
    ''' and the wrapper is unpacked into the two outputs. On failure neither output is assigned.
    ''' </summary>
    Public Function GetRosterAndTimesheetShiftsOnly(Client As String, StartDate As Date, EndDate As Date, ByRef outRosterShifts As RosterShiftsList, ByRef outTimesheetShifts As TimesheetShiftsList, ByRef outError As String) As Boolean
        Dim ShiftsWithExtras As New RosterShiftsWithExtras
        If SendAPIQuery(Of RosterShiftsWithExtras)(RequestType.GET, "", Client, "Rosters", ShiftsWithExtras, New Query({"ShiftsOnly", True.ToString, "StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd"), "TimesheetAlso", True.ToString}), outError) Then
            outRosterShifts = ShiftsWithExtras.RosterShifts
            outTimesheetShifts = ShiftsWithExtras.TimesheetShifts
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Combines the TwoDatesOnly flag with TimesheetAlso. The unpacking and the failure behaviour
    ''' are the same as in GetRosterAndTimesheetShiftsOnly.
    ''' </summary>
    Public Function GetRosterAndTimesheetShiftsOnlyFor2Dates(Client As String, ByVal Date1 As Date, ByVal Date2 As Date, ByRef outRosterShifts As RosterShiftsList, ByRef outTimesheetShifts As TimesheetShiftsList, ByRef outError As String) As Boolean
        Dim ShiftsWithExtras As New RosterShiftsWithExtras
        If SendAPIQuery(Of RosterShiftsWithExtras)(RequestType.GET, "", Client, "Rosters", ShiftsWithExtras, New Query({"ShiftsOnly", True.ToString, "TwoDatesOnly", True.ToString, "StartDate", Format(Date1, "yyyy-MM-dd"), "EndDate", Format(Date2, "yyyy-MM-dd"), "TimesheetAlso", True.ToString}), outError) Then
            outRosterShifts = ShiftsWithExtras.RosterShifts
            outTimesheetShifts = ShiftsWithExtras.TimesheetShifts
            Return True
        Else
            Return False
        End If
    End Function

#End Region

End Class
