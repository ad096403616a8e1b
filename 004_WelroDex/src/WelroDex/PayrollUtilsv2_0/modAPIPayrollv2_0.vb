' Wraps payroll service calls, checks Australian and New Zealand identifiers, looks up bank names
' and BSB details, encodes and decodes payroll mapping strings, and collates timesheets into one
' row per employee. Each private call wrapper takes a call object whose fields carry the inputs
' and the service instance. It returns a new call object of the same class that holds only the
' outputs, the error message and the success flag. Timesheet collation runs from
' GetCollatedTimesheetRows through GetCollatedTimesheetRow, ProcessTimesheetDay and
' ProcessShiftSplits, and AddAdjustments runs last. Every display and comparison string comes from
' GetResourceString by numeric id.
Option Explicit On
Imports System.Text
Imports ObsaTo
Namespace WelroDex.PayrollUtilsv2_0
    Public Module modAPIPayrollv2_0
#Region "GetTaxTables"
        ''' <summary>
        ''' Request and response holder for the tax table lookup. FinancialYear, EffectiveDate and
        ''' Service are read from the request, and TaxTables, ErrorMessage and Succeeded are filled
        ''' on the returned copy.
        ''' </summary>
        Private Class TaxTablesCall
            Public FinancialYear As String
            Public EffectiveDate As Date
            Public TaxTables As Core.TaxTables
            Public ErrorMessage As String
            Public Succeeded As Boolean
            Public Service As Core
        End Class
        ''' <summary>
        ''' The result fields of the new object are handed to the service call as arguments so that
        ''' it can fill them. Only Succeeded is set from the return value. The returned object never
        ''' carries Service or the request inputs.
        ''' </summary>
        Private Function GetTaxTables(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As TaxTablesCall) As TaxTablesCall
            Dim ret As New TaxTablesCall
            ret.Succeeded = b.Service.GetTaxTables(b.FinancialYear, b.EffectiveDate, ret.TaxTables, ret.ErrorMessage)
            Return ret
        End Function
#End Region
#Region "GetPayrollSettings"
        ''' <summary>
        ''' OriginalSettings and UpdatedSettings are outputs of GetPayrollSettings and inputs to
        ''' UpdatePayrollSettings. A caller can therefore edit the fetched pair and send it back in
        ''' a new request.
        ''' </summary>
        Private Class PayrollSettingsCall
            Public ClientKey As String
            Public OriginalSettings As Core.PayrollSettings
            Public UpdatedSettings As Core.PayrollSettings
            Public ErrorMessage As String
            ''' <summary>
            ''' This field has no initializer, unlike Warnings in PayrunCall, so it is Nothing until
            ''' something assigns it.
            ''' </summary>
            Public Warnings As List(Of String)
            Public Succeeded As Boolean
            Public Client As Core
        End Class
        Private Function GetPayrollSettings(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As PayrollSettingsCall) As PayrollSettingsCall
            Dim ret As New PayrollSettingsCall
            ' The service receives the request's ClientKey and the new object's settings and error
            ' fields. Both the original and the updated settings come back in one call.
            ret.Succeeded = b.Client.GetPayrollSettings(b.ClientKey, ret.OriginalSettings, ret.UpdatedSettings, ret.ErrorMessage)
            Return ret
        End Function
        Private Function UpdatePayrollSettings(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As PayrollSettingsCall) As PayrollSettingsCall
            Dim ret As New PayrollSettingsCall
            ' The audit description from _comodMain.GetAuditDescription is sent first.
            ' ret.Warnings is passed while still Nothing, so any warnings list must come from the
            ' service.
            ret.Succeeded = b.Client.UpdatePayrollSettings(_comodMain.GetAuditDescription(), b.ClientKey, b.OriginalSettings, b.UpdatedSettings, ret.Warnings, ret.ErrorMessage)
            Return ret
        End Function
#End Region
#Region "PayrunStuff"
        ''' <summary>
        ''' A single holder shared by every payrun and payslip wrapper. Each wrapper reads only the
        ''' fields it needs and leaves the rest of the returned object at its defaults.
        ''' </summary>
        Private Class PayrunCall
            Public PayrunId As Long
            Public CompanyKey As String
            Public OriginalPayrun As Core.Payrun
            Public UpdatedPayrun As Core.Payrun
            Public Payruns As Core.PayrunList
            ''' <summary>
            ''' PayslipItems, PayslipIds and Warnings are created with each instance, so they start
            ''' empty rather than Nothing.
            ''' </summary>
            Public PayslipItems As New List(Of Core.Payslip)
            Public Payslips As Core.Payslips
            Public OriginalPayslip As Core.Payslip
            Public UpdatedPayslip As Core.Payslip
            Public PeriodEnd As Date
            Public PayslipIds As New List(Of Long)
            Public Totals As Core.PayrollFYTDTotals
            Public PayEvent As Core.ATOPayEvent
            Public IsTest As Boolean
            Public Result As Core.SubmitResult
            ''' <summary>
            ''' Each instance builds its own refresh object with False. UpdatePayrun and
            ''' UpdatePayslip pass the request's object to the service and then read DoRefresh,
            ''' RefreshFailed and FailReason from it.
            ''' </summary>
            Public Refresh As New Core.LocalCopyRefresh(False)
            Public ErrorMessage As String
            Public Warnings As New List(Of String)
            Public Succeeded As Boolean
            Public Service As Core
        End Class
        ''' <summary>
        ''' The request's own Refresh object goes to the service, not the one on ret. Any refresh
        ''' outcome therefore lands on b, and the block below moves it across.
        ''' </summary>
        Private Function UpdatePayrun(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As PayrunCall) As PayrunCall
            Dim ret As New PayrunCall
            ret.Succeeded = b.Service.UpdatePayrun(_comodMain.GetAuditDescription(), b.CompanyKey, b.OriginalPayrun, b.UpdatedPayrun, b.Refresh, ret.Warnings, ret.ErrorMessage)
            ' When DoRefresh is False, ret keeps Nothing for both payruns and its Refresh keeps
            ' its default state. Callers should check DoRefresh before they use those fields.
            If b.Refresh.DoRefresh Then
                ' These copy references to the request's payrun objects, which were the objects
                ' handed to the service call.
                ret.OriginalPayrun = b.OriginalPayrun
                ret.UpdatedPayrun = b.UpdatedPayrun
                ret.Refresh.RefreshFailed = b.Refresh.RefreshFailed
                ret.Refresh.FailReason = b.Refresh.FailReason
            End If
            Return ret
        End Function
        Private Function GetPayruns(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As PayrunCall) As PayrunCall
            Dim ret As New PayrunCall
            ' The whole payrun list for the company is written to ret.Payruns. OriginalPayrun and
            ' UpdatedPayrun stay Nothing.
            ret.Succeeded = b.Service.GetPayruns(b.CompanyKey, ret.Payruns, ret.ErrorMessage)
            Return ret
        End Function
        ''' <summary>
        ''' This wrapper calls the GetPayruns overload that takes a PayrunId. It fills one payrun
        ''' pair in OriginalPayrun and UpdatedPayrun, and leaves Payruns at Nothing.
        ''' </summary>
        Private Function GetPayrunsList(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As PayrunCall) As PayrunCall
            Dim ret As New PayrunCall
            ret.Succeeded = b.Service.GetPayruns(b.CompanyKey, b.PayrunId, ret.OriginalPayrun, ret.UpdatedPayrun, ret.ErrorMessage)
            Return ret
        End Function
        Private Function CreatePayslips(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As PayrunCall) As PayrunCall
            Dim ret As New PayrunCall
            ' The request's PayslipItems are sent under the given PayrunId with an audit
            ' description. Only Succeeded and ErrorMessage come back.
            ret.Succeeded = b.Service.CreatePayslips(_comodMain.GetAuditDescription(), b.CompanyKey, b.PayrunId, b.PayslipItems, ret.ErrorMessage)
            Return ret
        End Function
#End Region
#Region "Payslips"
        Private Function GetPayslips(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As PayrunCall) As PayrunCall
            Dim ret As New PayrunCall
            ' The request's PayslipIds list goes to the service together with the company key and
            ' the PayrunId, and the result is placed in ret.Payslips.
            ret.Succeeded = b.Service.GetPayslips(b.CompanyKey, b.PayrunId, b.PayslipIds, ret.Payslips, ret.ErrorMessage)
            Return ret
        End Function
        Private Function UpdatePayslip(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As PayrunCall) As PayrunCall
            Dim ret As New PayrunCall
            ' This follows the same pattern as UpdatePayrun: the request's Refresh object is
            ' passed in, and the payslip pair and refresh outcome are copied to ret only when
            ' DoRefresh is set.
            ret.Succeeded = b.Service.UpdatePayslip(_comodMain.GetAuditDescription(), b.CompanyKey, b.OriginalPayslip, b.UpdatedPayslip, b.Refresh, ret.Warnings, ret.ErrorMessage)
            If b.Refresh.DoRefresh Then
                ret.OriginalPayslip = b.OriginalPayslip
                ret.UpdatedPayslip = b.UpdatedPayslip
                ret.Refresh.RefreshFailed = b.Refresh.RefreshFailed
                ret.Refresh.FailReason = b.Refresh.FailReason
            End If
            Return ret
        End Function
        Private Function GetPayrollFYTDTotals(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As PayrunCall) As PayrunCall
            Dim ret As New PayrunCall
            ' Financial-year-to-date totals are requested up to the request's PeriodEnd date and
            ' returned in ret.Totals.
            ret.Succeeded = b.Service.GetPayrollFYTDTotals(b.CompanyKey, b.PeriodEnd, ret.Totals, ret.ErrorMessage)
            Return ret
        End Function
        Private Function SendPayrollToATO(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As PayrunCall) As PayrunCall
            Dim ret As New PayrunCall
            ' IsTest, PayEvent and PayrunId come from the request, and the sixth argument is
            ' always False here. The submission outcome is returned in ret.Result.
            ret.Succeeded = b.Service.SendPayrollToATO(_comodMain.GetAuditDescription(), b.CompanyKey, b.IsTest, b.PayEvent, b.PayrunId, False, ret.Result, ret.ErrorMessage)
            Return ret
        End Function
#End Region
#Region "Validation Functions"
        ''' <summary>
        ''' Test if BSB is a valid length and can be used in an API call.
        ''' </summary>
        ''' <param name="BSB"></param>
        ''' <returns></returns>
        Public Function IsValidBSB(ByVal BSB As String) As Boolean
            ' Only the length is tested. "123456" passes, and "123-456" fails because it has seven
            ' characters. A Nothing argument throws at .Length.
            Return BSB.Length = 6
        End Function
        ''' <summary>
        ''' Test if NZ account number is valid
        ''' </summary>
        ''' <param name="AccNum"></param>
        ''' <returns></returns>
        Public Function IsValidNZAccNum(ByVal AccNum As String) As Boolean
            ' Any 15- or 16-character string passes. No check is made that the characters are
            ' digits.
            Return AccNum.Length = 15 OrElse AccNum.Length = 16
        End Function
        ''' <summary>
        ''' Test if TFN is valid
        ''' </summary>
        ''' <param name="TFN"></param>
        ''' <returns></returns>
        Public Function IsValidTFN(ByVal TFN As String) As Boolean
            ' Characters matching the pattern held in resource 7406 are removed first, so the
            ' length tests below apply to the cleaned string.
            TFN = Text.RegularExpressions.Regex.Replace(TFN, GetResourceString(7406), "")
            Dim lngTFN As Long = 0
            ' The cleaned value must parse as a Long; otherwise the method returns False before
            ' any digit is read.
            If Not Long.TryParse(TFN, lngTFN) Then
                Return False
            End If
            ' Only 8- and 9-character values reach a result from the checksum. Shorter values fall
            ' to the final False, and longer ones compute Weight1 and then return False at the end
            ' of this block.
            If TFN.Length >= 8 Then
                Dim Weight1 As Long = 0, Weight2 As Long = 0, WeightCheck As Long = 0
                ' The first seven digits are weighted 1, 4, 3, 7, 5, 8 and 6. For 123456782 this
                ' gives 1+8+9+28+25+48+42 = 161.
                Weight1 = CLng(1 * CDbl(TFN.Substring(0, 1)) + 4 * CDbl(TFN.Substring(1, 1)) + 3 * CDbl(TFN.Substring(2, 1)) + 7 * CDbl(TFN.Substring(3, 1)) + 5 * CDbl(TFN.Substring(4, 1)) + 8 * CDbl(TFN.Substring(5, 1)) + 6 * CDbl(TFN.Substring(6, 1)))

                If TFN.Length = 8 Then
                    Weight2 = CLng(10 * CDbl(TFN.Substring(7, 1)))
                    ' An 8-digit value weights its last digit by 10 and is valid when the total is
                    ' a multiple of 11.
                    Return (Weight1 + Weight2) Mod 11 = 0
                ElseIf TFN.Length = 9 Then
                    ' A 9-digit value weights its eighth digit by 9 and its ninth by 10. For
                    ' 123456782 the total is 161 + 72 + 20 = 253, which is 23 × 11, so it passes.
                    Weight2 = CLng(9 * CDbl(TFN.Substring(7, 1)))
                    WeightCheck = CLng(10 * CDbl(TFN.Substring(8, 1)))
                    Return (Weight1 + Weight2 + WeightCheck) Mod 11 = 0
                End If

                Return False
            End If

            Return False
        End Function
        ''' <summary>
        ''' Test if ABN is valid
        ''' </summary>
        ''' <param name="ABN"></param>
        ''' <returns></returns>
        Public Function IsValidABN(ByVal ABN As String) As Boolean
            ' Only exactly 11 characters that parse as a Long are checked. Everything else returns
            ' False.
            If ABN.Length = 11 Then
                Dim lngABN As Long = 0
                If Long.TryParse(ABN, lngABN) Then
                    ' One is subtracted from the first digit, and the digits are weighted 10, 1,
                    ' 3, 5 and so on up to 19; the value is valid when the total is a multiple of
                    ' 89. For 51824753556 this is 40+1+24+10+28+63+55+39+75+85+114 = 534 = 6 × 89,
                    ' so it passes.
                    Return CLng(10 * (CDbl(ABN.Substring(0, 1)) - 1) + 1 * CDbl(ABN.Substring(1, 1)) + 3 * CDbl(ABN.Substring(2, 1)) + 5 * CDbl(ABN.Substring(3, 1)) + 7 * CDbl(ABN.Substring(4, 1)) + 9 * CDbl(ABN.Substring(5, 1)) + 11 * CDbl(ABN.Substring(6, 1)) + 13 * CDbl(ABN.Substring(7, 1)) + 15 * CDbl(ABN.Substring(8, 1)) + 17 * CDbl(ABN.Substring(9, 1)) + 19 * CDbl(ABN.Substring(10, 1))) Mod 89 = 0
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Tests if the USI is valid - that it meets the legislated definition of a USI
        ''' </summary>
        ''' <param name="USI">The USI to test for validity</param>
        ''' <param name="ABN">The ABN of the fund</param>
        ''' <returns>True if the USI meets the defined format</returns>
        Public Function IsValidUSI(ByVal USI As String, ByVal ABN As String) As Boolean
            ' Values of 12 characters or fewer skip every test and return True at the Else branch.
            If USI.Length >= 13 Then
                ' A non-empty ABN shorter than 11 characters makes any long-enough USI pass
                ' without further checks.
                If ABN.Length > 0 AndAlso ABN.Length < 11 Then
                    Return True
                End If
                ' A USI that starts with the fund's 11-character ABN passes when its next two
                ' characters parse as an Integer. For example, ABN 51824753556 with USI
                ' 51824753556001 passes, because "00" parses.
                If USI.Substring(0, 11) = ABN Then
                    Dim newUSI As String = USI.Substring(11, 2)
                    Dim ret As Integer = 0
                    If Integer.TryParse(newUSI, ret) Then
                        Return True
                    End If
                End If
                ' Otherwise the USI must be exactly 11 digits, a hyphen and a three-digit suffix.
                ' 000 never matches, and -001 to -999 all pass.
                Return Text.RegularExpressions.Regex.IsMatch(USI, "^\d{11}-([0]{2}[1-9]|[0]{1}[1-9][0-9]|[1-9][0-9]{2})$")
            Else
                ' A USI shorter than 13 characters is reported as valid.
                Return True
            End If
        End Function
#End Region
#Region "External API Calls"
        ''' <summary>
        ''' Search for the specified BSB and return the bank name and branch
        ''' </summary>
        ''' <param name="RoutingServer">The URL of the standard BridaTo API call for your region</param>
        ''' <param name="BSB">The 6-digit BSB</param>
        ''' <param name="APIKey">Your API Key</param>
        ''' <param name="APISecret">Your API Secret</param>
        ''' <param name="IP">The IP to attempt authentication as</param>
        ''' <returns>JSON string containing bank data</returns>
        ''' <remarks></remarks>
        Public Function GetBSBDetail(ByVal RoutingServer As String, ByVal BSB As String, ByVal APIKey As String, ByVal APISecret As String, ByVal IP As String) As String
            ' The request path is "bankdata?bsb=", then the BSB escaped by the JSON string
            ' escaper, then the suffix held in resource 7542. RoutingServer supplies the host.
            Dim JSON As String = "", URL As String = ""
            URL = "bankdata?bsb=" & ObsaTo.modJSONParser.EscapeJSONStringValue(BSB) & GetResourceString(7542)
            ' The response is delivered through the JSON argument as a GET request. The True flag
            ' and the credentials are passed straight to the security module's GetAPIResponse.
            SecurityUtilsv2_0.modAPISecurityv2_0.GetAPIResponse(RoutingServer, IP, True, "GET", APIKey, APISecret, URL, JSON)
            ' JSON starts as an empty string, so an empty string is returned if the call does not
            ' fill it.
            Return JSON
        End Function
        ''' <summary>
        ''' Search for the name of the bank for the specified APCA code.
        ''' </summary>
        ''' <param name="BankCode">The 2-digit bank code to look up.</param>
        ''' <returns>Returns the name of the bank, or the bank code itself if it is not known.</returns>
        ''' <remarks>This method uses local lookup tables and does not consume a GetBSBDetail credit (Currently free)</remarks>
        Public Function GetBankName(ByVal BankCode As String) As String
            ' The input code is the default, so an unknown code returns itself unchanged.
            Dim BankName As String = BankCode
            ' The cases are compared in order and the first match wins. Each case fetches its
            ' resource string at run time, so codes near the end cost more lookups. Several codes
            ' share one name, for example 7588, 7858 and 7878 all map to resource 8738.
            Select Case BankCode
                Case GetResourceString(7568) : BankName = GetResourceString(8598)
                Case GetResourceString(7578) : BankName = GetResourceString(8680)
                Case GetResourceString(7588) : BankName = GetResourceString(8738)
                Case GetResourceString(7598) : BankName = GetResourceString(8802)
                Case GetResourceString(7608) : BankName = GetResourceString(8852)
                Case GetResourceString(7618) : BankName = GetResourceString(8906)
                Case GetResourceString(7628), GetResourceString(7638) : BankName = GetResourceString(8922)
                Case GetResourceString(7648) : BankName = GetResourceString(8954)
                Case GetResourceString(7658) : BankName = GetResourceString(8994)
                Case GetResourceString(7668) : BankName = GetResourceString(9014)
                Case GetResourceString(7678) : BankName = GetResourceString(9056)
                Case GetResourceString(7688), GetResourceString(7698) : BankName = GetResourceString(9088)
                Case GetResourceString(7708) : BankName = GetResourceString(9126)
                Case GetResourceString(7718) : BankName = GetResourceString(9170)
                Case GetResourceString(7728) : BankName = GetResourceString(9196)
                Case GetResourceString(7738), GetResourceString(7748) : BankName = GetResourceString(9230)
                Case GetResourceString(7758) : BankName = GetResourceString(9278)
                Case GetResourceString(7768) : BankName = GetResourceString(9326)
                Case GetResourceString(7778) : BankName = GetResourceString(9376)
                Case GetResourceString(7788) : BankName = GetResourceString(9398)
                Case GetResourceString(7798) : BankName = GetResourceString(9418)
                Case GetResourceString(7808) : BankName = GetResourceString(9450)
                Case GetResourceString(7818), GetResourceString(7828) : BankName = GetResourceString(9476)
                Case GetResourceString(7838), GetResourceString(7848) : BankName = GetResourceString(9518)
                Case GetResourceString(7858) : BankName = GetResourceString(8738)
                Case GetResourceString(7868) : BankName = GetResourceString(9548)
                Case GetResourceString(7878) : BankName = GetResourceString(8738)
                Case GetResourceString(7888) : BankName = GetResourceString(9578)
                Case GetResourceString(7898) : BankName = GetResourceString(9600)
                Case GetResourceString(7908) : BankName = GetResourceString(9628)
                Case GetResourceString(7918), GetResourceString(7928) : BankName = GetResourceString(9660)
                Case GetResourceString(7938) : BankName = GetResourceString(9692)
                Case GetResourceString(7948) : BankName = GetResourceString(9752)
                Case GetResourceString(7958) : BankName = GetResourceString(9774)
                Case GetResourceString(7968) : BankName = GetResourceString(9796)
                Case GetResourceString(7978) : BankName = GetResourceString(9868)
                Case GetResourceString(7988) : BankName = GetResourceString(9916)
                Case GetResourceString(7998) : BankName = GetResourceString(9946)
                Case GetResourceString(8008), GetResourceString(8018) : BankName = GetResourceString(9992)
                Case GetResourceString(8028) : BankName = GetResourceString(10020)
                Case GetResourceString(8038) : BankName = GetResourceString(10030)
                Case GetResourceString(8048) : BankName = GetResourceString(10058)
                Case GetResourceString(8058) : BankName = GetResourceString(10114)
                Case GetResourceString(8068) : BankName = GetResourceString(10144)
                Case GetResourceString(8078) : BankName = GetResourceString(10190)
                ' Both codes in this case return the resource string of the first code itself, not
                ' a separate name entry.
                Case GetResourceString(8088), GetResourceString(8098) : BankName = GetResourceString(8088)
                Case GetResourceString(8108) : BankName = GetResourceString(10212)
                Case GetResourceString(8118), GetResourceString(8128) : BankName = GetResourceString(10264)
                Case GetResourceString(8138) : BankName = GetResourceString(10292)
                Case GetResourceString(8148) : BankName = GetResourceString(10360)
                Case GetResourceString(8158) : BankName = GetResourceString(10436)
                Case GetResourceString(8168) : BankName = GetResourceString(10508)
                Case GetResourceString(8178) : BankName = GetResourceString(10574)
                Case GetResourceString(8188) : BankName = GetResourceString(10594)
                Case GetResourceString(8198) : BankName = GetResourceString(10628)
                Case GetResourceString(8208) : BankName = GetResourceString(10656)
                Case GetResourceString(8218) : BankName = GetResourceString(10670)
                Case GetResourceString(8228) : BankName = GetResourceString(10726)
                Case GetResourceString(8238) : BankName = GetResourceString(10784)
                Case GetResourceString(8248) : BankName = GetResourceString(10830)
                Case GetResourceString(8258) : BankName = GetResourceString(10842)
                Case GetResourceString(8268) : BankName = GetResourceString(10892)
                Case GetResourceString(8278), GetResourceString(8288) : BankName = GetResourceString(10924)
                Case GetResourceString(8298) : BankName = GetResourceString(10940)
                Case GetResourceString(8308) : BankName = GetResourceString(10984)
                Case GetResourceString(8318) : BankName = GetResourceString(11012)
                Case GetResourceString(8328) : BankName = GetResourceString(11060)
                Case GetResourceString(8338) : BankName = GetResourceString(11086)
                Case GetResourceString(8348) : BankName = GetResourceString(11130)
                Case GetResourceString(8358) : BankName = GetResourceString(11178)
                Case GetResourceString(8368) : BankName = GetResourceString(11256)
                Case GetResourceString(8378) : BankName = GetResourceString(11306)
                Case GetResourceString(8388) : BankName = GetResourceString(11358)
                Case GetResourceString(8398) : BankName = GetResourceString(11386)
                Case GetResourceString(8408) : BankName = GetResourceString(11410)
                Case GetResourceString(8418) : BankName = GetResourceString(11460)
                Case GetResourceString(8428) : BankName = GetResourceString(11492)
                Case GetResourceString(8438) : BankName = GetResourceString(11566)
                Case GetResourceString(8448) : BankName = GetResourceString(11636)
                Case GetResourceString(8458) : BankName = GetResourceString(11678)
                Case GetResourceString(8468) : BankName = GetResourceString(11704)
                Case GetResourceString(8478), GetResourceString(8488) : BankName = GetResourceString(11748)
                Case GetResourceString(8498) : BankName = GetResourceString(11768)
                Case GetResourceString(8508) : BankName = GetResourceString(11840)
                Case GetResourceString(8518) : BankName = GetResourceString(11890)
                Case GetResourceString(8528) : BankName = GetResourceString(11910)
                Case GetResourceString(8538) : BankName = GetResourceString(11936)
                Case GetResourceString(8548) : BankName = GetResourceString(11968)
                Case GetResourceString(8558) : BankName = GetResourceString(12012)
                Case GetResourceString(8568) : BankName = GetResourceString(12054)
                Case GetResourceString(8578) : BankName = GetResourceString(12070)
                Case GetResourceString(8588) : BankName = GetResourceString(12102)
            End Select
            Return BankName
        End Function
#End Region
#Region "Payroll Mapping"
        ''' <summary>
        ''' Builds the mapping string for an income item.
        ''' </summary>
        Public Function EncodePayrollMappingString(ByVal PayslipText As String, ByVal SuperApplies As Boolean, ByVal PAYGWApplies As Boolean, ByVal IncomeType As Core.ATOIncomeType, ByVal SubType As Core.IncomeType) As String
            ' The result is built from the super flag character, the PAYGW flag character, the
            ' 12144 resource piece, the payslip text, the 12150 separator and then the type key.
            ' Each flag is resource 12138 when true and 12132 when false.
            Return If(SuperApplies, GetResourceString(12138), GetResourceString(12132)) & If(PAYGWApplies, GetResourceString(12138), GetResourceString(12132)) & GetResourceString(12144) & PayslipText & GetResourceString(12150) & Core.EncodeTypeKey(IncomeType, SubType)
        End Function
        ''' <summary>
        ''' Builds the mapping string for a leave item.
        ''' </summary>
        Public Function EncodePayrollMappingString(ByVal PayslipText As String, ByVal SuperApplies As Boolean, ByVal PAYGWApplies As Boolean, ByVal IncomeType As Core.ATOIncomeType, ByVal SubType As Core.ATOLeaveType) As String
            ' The layout is identical to the income overload. Only the EncodeTypeKey overload
            ' differs, chosen by the type of SubType.
            Return If(SuperApplies, GetResourceString(12138), GetResourceString(12132)) & If(PAYGWApplies, GetResourceString(12138), GetResourceString(12132)) & GetResourceString(12144) & PayslipText & GetResourceString(12150) & Core.EncodeTypeKey(IncomeType, SubType)
        End Function
        ''' <summary>
        ''' Builds the mapping string for an allowance item.
        ''' </summary>
        Public Function EncodePayrollMappingString(ByVal PayslipText As String, ByVal SuperApplies As Boolean, ByVal PAYGWApplies As Boolean, ByVal IncomeType As Core.ATOIncomeType, ByVal SubType As Core.ATOAllowanceType_Combined) As String
            Return If(SuperApplies, GetResourceString(12138), GetResourceString(12132)) & If(PAYGWApplies, GetResourceString(12138), GetResourceString(12132)) & GetResourceString(12144) & PayslipText & GetResourceString(12150) & Core.EncodeTypeKey(IncomeType, SubType)
        End Function
        ''' <summary>
        ''' Builds the mapping string for a salary sacrifice item.
        ''' </summary>
        Public Function EncodePayrollMappingString(ByVal PayslipText As String, ByVal SuperApplies As Boolean, ByVal PAYGWApplies As Boolean, ByVal IncomeType As Core.ATOIncomeType, ByVal SubType As Core.ATOSalarySacrificeType) As String
            Return If(SuperApplies, GetResourceString(12138), GetResourceString(12132)) & If(PAYGWApplies, GetResourceString(12138), GetResourceString(12132)) & GetResourceString(12144) & PayslipText & GetResourceString(12150) & Core.EncodeTypeKey(IncomeType, SubType)
        End Function
        ''' <summary>
        ''' Builds the mapping string for a deduction item.
        ''' </summary>
        Public Function EncodePayrollMappingString(ByVal PayslipText As String, ByVal SuperApplies As Boolean, ByVal PAYGWApplies As Boolean, ByVal SubType As Core.ATODeductionType) As String
            ' No ATOIncomeType is taken here, so the type key is built from the deduction sub type
            ' alone. The fringe benefit overload below does the same.
            Return If(SuperApplies, GetResourceString(12138), GetResourceString(12132)) & If(PAYGWApplies, GetResourceString(12138), GetResourceString(12132)) & GetResourceString(12144) & PayslipText & GetResourceString(12150) & Core.EncodeTypeKey(SubType)
        End Function
        ''' <summary>
        ''' Builds the mapping string for a fringe benefit item.
        ''' </summary>
        Public Function EncodePayrollMappingString(ByVal PayslipText As String, ByVal SuperApplies As Boolean, ByVal PAYGWApplies As Boolean, ByVal SubType As Core.ATOFringeBenefitType) As String
            Return If(SuperApplies, GetResourceString(12138), GetResourceString(12132)) & If(PAYGWApplies, GetResourceString(12138), GetResourceString(12132)) & GetResourceString(12144) & PayslipText & GetResourceString(12150) & Core.EncodeTypeKey(SubType)
        End Function
        ''' <summary>
        ''' Splits a mapping string into its payslip text, flags and type key.
        ''' </summary>
        ''' <returns>True if the mapping string could be decoded.</returns>
        Public Function DecodePayrollMappingString(ByVal MappingString As String, ByRef outPayslipText As String, ByRef outPayrollMappingType As Core.PayrollMappingType, ByRef outSubType As Object, ByRef outRemunerationType As Core.RemunerationType, ByRef outIncomeSubType As Object, ByRef outSuperApplies As Boolean, ByRef outPAYGWApplies As Boolean, ByRef outError As String) As Boolean
            ' Values shorter than three characters are rejected with the 12156 message before the
            ' flag characters are read.
            If MappingString.Length < 3 Then
                outError = GetResourceString(12156)
                Return False
            End If
            ' Each flag is true only when its single character equals resource 12138. Any other
            ' character, including the 12132 form, reads as False.
            outSuperApplies = MappingString.Substring(0, 1) = GetResourceString(12138)
            outPAYGWApplies = MappingString.Substring(1, 1) = GetResourceString(12138)
            ' The first three characters are dropped: the two flag characters and the next one.
            ' This matches the encoder only while the 12138, 12132 and 12144 strings are each one
            ' character long.
            MappingString = MappingString.Substring(3)
            ' IndexOf finds the first separator. If the payslip text itself contains the 12150
            ' string, the split happens inside the text and the remainder is passed on as the type
            ' key.
            Dim separatorIndex As Integer = MappingString.IndexOf(GetResourceString(12150))
            If separatorIndex = -1 Then
                ' On this failure both flag outputs have already been set, but outPayslipText has
                ' not.
                outError = GetResourceString(12192)
                Return False
            End If
            outPayslipText = MappingString.Substring(0, separatorIndex)
            ' Skipping separatorIndex + 1 assumes a one-character separator. The final success and
            ' all type outputs come from Core.DecodeTypeKey.
            Return Core.DecodeTypeKey(MappingString.Substring(separatorIndex + 1), outPayrollMappingType, outSubType, outRemunerationType, outIncomeSubType, outError)
        End Function
#End Region
#Region "Timesheet Collation"
        Partial Public Class CollatedTimesheetRow
            Public YTD As Core.ATOPayEvent.Employee.YTD
            Public StaffListItem As Core.StaffListItem
            Public StaffDetailListItem As Core.StaffDetailListItem
            ''' <summary>
            ''' The dictionary is keyed by timesheet column index. The collation adds the totals of
            ''' every split and adjustment for an index into one column.
            ''' </summary>
            Public TSColumns As Dictionary(Of Integer, Core.Timesheet.Column)
            ''' <summary>
            ''' An empty row for one employee; the collation adds the columns.
            ''' </summary>
            Public Sub New(ByVal StaffListItem As Core.StaffListItem, ByVal StaffDetailListItem As Core.StaffDetailListItem)
                Me.StaffListItem = StaffListItem
                Me.StaffDetailListItem = StaffDetailListItem
                TSColumns = New Dictionary(Of Integer, Core.Timesheet.Column)
            End Sub
            ''' <summary>
            ''' The staff code is parsed as a Long, so a code that is not numeric throws
            ''' InvalidCastException whenever StaffId is read.
            ''' </summary>
            Public ReadOnly Property StaffId As Long
                Get
                    Return CLng(StaffListItem.Code)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Add up all the shift splits for each shift for each day into a CollatedTimesheetRow
        ''' </summary>
        ''' <param name="rowRet">The row to update</param>
        ''' <param name="splits">The list of splits to iterate through and add to the row's columns</param>
        ''' <remarks></remarks>
        Public Sub ProcessShiftSplits(ByRef rowRet As CollatedTimesheetRow, ByVal splits As Core.APIIDList(Of Core.Timesheet.Split))
            ' Every split's columns are merged into the row by column index. For example, if split
            ' A has 480000 MinsNoSpanTimes1000 in column 3 and split B has 120000, column 3 in the
            ' row ends at 600000, which is 600 minutes.
            For n As Integer = 0 To splits.Count - 1
                Dim currSplit As Core.Timesheet.Split = splits(n)
                For m As Integer = 0 To currSplit.TSColumns.Count - 1
                    Dim currColIndex As Integer = currSplit.TSColumns.Keys(m)
                    ' When the row already has this column, the three totals are summed and the
                    ' spans returned by _comodMain.Clone are appended. The first time an index
                    ' appears, the row receives the object that Clone returns instead of the
                    ' split's own column.
                    If rowRet.TSColumns.ContainsKey(currColIndex) Then
                        Dim currSplitCol As Core.Timesheet.Column = currSplit.TSColumns(currColIndex)
                        rowRet.TSColumns(currColIndex).BeforeBonusCentsTimes1000 += currSplitCol.BeforeBonusCentsTimes1000
                        rowRet.TSColumns(currColIndex).BonusCentsTimes1000 += currSplitCol.BonusCentsTimes1000
                        rowRet.TSColumns(currColIndex).MinsNoSpanTimes1000 += currSplitCol.MinsNoSpanTimes1000
                        rowRet.TSColumns(currColIndex).Spans.AddRange(_comodMain.Clone(Of List(Of Core.Timesheet.Column.Span))(currSplitCol.Spans))
                        currSplitCol = Nothing
                    Else
                        rowRet.TSColumns.Add(currColIndex, _comodMain.Clone(Of Core.Timesheet.Column)(currSplit.TSColumns(currColIndex)))
                    End If
                Next
                currSplit = Nothing
            Next
        End Sub
        ''' <summary>
        ''' Processes the first worked shift in the specified day for an employee (from a timesheet).
        ''' </summary>
        ''' <param name="FromTimesheet">The timesheet to pull the data from.</param>
        ''' <param name="timesheetDate">The date to process.</param>
        ''' <param name="rowRet">The row the data will be shunted into.</param>
        Public Sub ProcessTimesheetDay(ByVal FromTimesheet As Core.Timesheet, ByVal timesheetDate As Date, ByRef rowRet As CollatedTimesheetRow)
            ' Days is indexed by date, so the date must already be a key of Days.
            Dim tsday As Core.Timesheet.Day = FromTimesheet.Days(timesheetDate)
            For n As Integer = 0 To tsday.Shifts.Count - 1
                Dim tsshift As Core.Timesheet.Shift = tsday.Shifts(n)
                ' The shift's staff code is converted to Double and compared with the row's Long
                ' id, so codes such as "7" and "007" both match staff 7.
                If CDbl(tsshift.StaffCode) = rowRet.StaffId Then
                    ProcessShiftSplits(rowRet, tsshift.Splits)
                    ' Only the first matching shift in the day is added. Any later shift for the
                    ' same employee on that day is skipped.
                    Exit For
                End If
                tsshift = Nothing
            Next
            tsday = Nothing
        End Sub
        ''' <summary>
        ''' Processes all timesheet adjustments for an employee from the given timesheet.
        ''' </summary>
        ''' <param name="FromTimesheet">The timesheet to pull adjustments from.</param>
        ''' <param name="rowRet">The row the adjustments will be shunted into.</param>
        ''' <remarks>No checking for adjust breach (eg subtract more from employee in one day than they worked)
        ''' is made - this should already have been done by the submit dialog.</remarks>
        Public Sub AddAdjustments(ByVal FromTimesheet As Core.Timesheet, ByRef rowRet As CollatedTimesheetRow)
            ' Adjustments are keyed by the staff id as a string. Employees without an entry get no
            ' change.
            If FromTimesheet.Adjustments.ContainsKey(CStr(rowRet.StaffId)) Then
                For n As Integer = 0 To FromTimesheet.Adjustments(CStr(rowRet.StaffId)).Count - 1
                    Dim adjustItem As Core.Timesheet.Adjustment = FromTimesheet.Adjustments(CStr(rowRet.StaffId))(n)
                    If Not rowRet.TSColumns.ContainsKey(adjustItem.Index) Then
                        Dim newColumn As New Core.Timesheet.Column
                        ' Adjust is multiplied by 60 and by 1000 to reach the MinsNoSpanTimes1000
                        ' scale, which treats it as hours. An Adjust of 2 adds 120000, and a
                        ' negative Adjust reduces the total.
                        newColumn.MinsNoSpanTimes1000 = adjustItem.Adjust * 60 * 1000
                        ' An adjustment on a column index with no worked time creates a new column
                        ' whose only value is this adjustment.
                        rowRet.TSColumns.Add(adjustItem.Index, newColumn)
                    Else
                        rowRet.TSColumns(adjustItem.Index).MinsNoSpanTimes1000 += adjustItem.Adjust * 60 * 1000
                    End If
                    adjustItem = Nothing
                Next
            End If
        End Sub
        ''' <summary>
        ''' Takes a collection of details about the employee and merges the total of shift splits for each shift for each day into the one row. Adjustments (pay/subtract)
        ''' are then added to the row.
        ''' </summary>
        ''' <param name="FromTimesheet">The timesheet to collate data from.</param>
        ''' <param name="StaffListItem">The employee summary.</param>
        ''' <param name="StaffDetailListItem">The details for the summary.</param>
        ''' <returns>Returns the collated timesheet row.</returns>
        ''' <remarks></remarks>
        Public Function GetCollatedTimesheetRow(ByRef FromTimesheet As Core.Timesheet, ByVal StaffListItem As Core.StaffListItem, ByVal StaffDetailListItem As Core.StaffDetailListItem) As CollatedTimesheetRow
            ' All days are processed before the adjustments. Adding an adjustment to an existing
            ' column therefore changes the summed total rather than being replaced by shift data.
            Dim rowRet As New CollatedTimesheetRow(StaffListItem, StaffDetailListItem)
            ' The loop walks the Days keys by position, so it visits every date in the timesheet
            ' once.
            Dim dateTotal As Integer = FromTimesheet.Days.Count - 1
            For tsDay As Integer = 0 To dateTotal
                Dim currDate As Date = FromTimesheet.Days.Keys(tsDay)
                ProcessTimesheetDay(FromTimesheet, currDate, rowRet)
            Next
            AddAdjustments(FromTimesheet, rowRet)
            Return rowRet
        End Function
        ''' <summary>
        ''' Collates a row for each payroll employee who worked a shift in the timesheet.
        ''' </summary>
        ''' <param name="FromTimesheet">The timesheet to collate the rows from.</param>
        ''' <returns>Dictionary of collated timesheet rows keyed by staff id.</returns>
        ''' <remarks></remarks>
        Public Function GetCollatedTimesheetRows(ByVal FromTimesheet As Core.Timesheet) As Dictionary(Of Long, CollatedTimesheetRow)
            Dim summaryLookup As New Dictionary(Of Long, Core.StaffListItem)
            Dim detailLookup As New Dictionary(Of String, Core.StaffDetailListItem)
            Dim staffList As New List(Of Long)
            For Each currStaff As Core.StaffListItem In FromTimesheet.Staff
                ' Staff summaries are keyed by their numeric Code. Two summaries with the same
                ' code make Add throw ArgumentException.
                summaryLookup.Add(CLng(currStaff.Code), currStaff)
            Next
            For Each currStaffDetail As Core.StaffDetailListItem In FromTimesheet.StaffDetail
                ' Details are keyed by the text of Mongo_Id and later looked up by the staff code
                ' as text. A detail is only found where those two values agree.
                detailLookup.Add(CStr(currStaffDetail.Mongo_Id), currStaffDetail)
            Next
            ' The distinct staff codes from every shift on every day are collected in first-seen
            ' order. Staff who appear only in adjustments or the staff list get no row.
            For tsDay As Integer = 0 To FromTimesheet.Days.Count - 1
                For tsStaff As Integer = 0 To FromTimesheet.Days.Items.Values(tsDay).Shifts.Count - 1
                    Dim tsshift As Core.Timesheet.Shift = FromTimesheet.Days.Items.Values(tsDay).Shifts(tsStaff)
                    If Not staffList.Contains(CLng(tsshift.StaffCode)) Then
                        staffList.Add(CLng(tsshift.StaffCode))
                    End If
                    tsshift = Nothing
                Next
            Next
            Dim retCollatedTimesheet As New Dictionary(Of Long, CollatedTimesheetRow)
            For Each staffCode As Long In staffList
                ' A staff code from a shift that has no staff summary is skipped.
                If summaryLookup.ContainsKey(staffCode) Then
                    Dim currStaffSummary As Core.StaffListItem = summaryLookup(staffCode)
                    ' A blank detail object stands in when no detail matches, so
                    ' GetCollatedTimesheetRow always receives a detail object.
                    Dim currStaffDetail As New Core.StaffDetailListItem
                    If detailLookup.ContainsKey(CStr(staffCode)) Then
                        currStaffDetail = detailLookup(CStr(staffCode))
                    End If
                    ' Employees flagged IsNonPayroll are left out of the result, even though they
                    ' worked shifts.
                    If Not currStaffSummary.IsNonPayroll Then
                        ' The result is keyed by the summary's Mongo_Id, not by the staff code
                        ' used for the lookups. A repeated Mongo_Id makes Add throw.
                        retCollatedTimesheet.Add(currStaffSummary.Mongo_Id, GetCollatedTimesheetRow(FromTimesheet, currStaffSummary, currStaffDetail))
                    End If
                End If
            Next
            Return retCollatedTimesheet
        End Function
#End Region
        ''' <summary>
        ''' Every resource id used in this module is resolved through StringTable.GetMessageText.
        ''' The function is Friend, so other code in the same assembly can use it too.
        ''' </summary>
        Friend Function GetResourceString(ByVal id As Integer) As String
            Return StringTable.StringTable.GetMessageText(id)
        End Function
    End Module
End Namespace
