' Creates a payroll employee in Xero from the app's contact, bank, tax and superannuation records,
' and keeps the module-level state that the Xero calls share. CreateEmployee builds a JSON body by
' joining string-table fragments with the escaped field values. It matches the super fund against
' the cached Records list, calling LoadXeroCategories first when that list is Nothing. It then
' sends the body through PostAPIMessage and reads the new employee id out of the XML reply. The
' module fields are set in the order written the first time the module is touched, so the
' certificate and URL texts are read at that moment.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

#Region "Imports"

Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates

#End Region

#Region "modXero"

Namespace WelroDex.Xero
Partial Public Module modXero

#Region "Private Variables"

    ''' <summary>
    ''' Cached super fund entries that CreateEmployee matches against. Nothing means they have not
    ''' been loaded yet, which makes CreateEmployee call LoadXeroCategories before matching.
    ''' </summary>
    Private Records As List(Of SessionState) = Nothing
    ''' <summary>
    ''' Set once when the module initialises, through GetInstance. If the certificate could not be
    ''' loaded at that point, this stays Nothing for the life of the module, and later changes to
    ''' its source are not picked up.
    ''' </summary>
    Private _clientCertificate As X509Certificate2 = CType(GetInstance(), X509Certificate2)
    ''' <summary>
    ''' LookupString returns Object, so CStr is needed here under Option Strict.
    ''' </summary>
    Private PrimaryLoginUrl As String = CStr(LookupString(281312))
    Private SecondaryLoginUrl As String = CStr(LookupString(281376))
    Private RedirectUrl As String = StringTable.StringTable.GetMessageText(281440)
    Private LastXeroUserName As String
    Private LastXeroPassword As String
    Private LastUseManualWebAuth As Boolean = False
    Private LastUseFullManualWebAuth As Boolean = False
    Private LastDefaultOrgName As String
    Private _retryCount As Integer = 0
    Private _tenantId As String
    Private _callbackUrl As String
    Private LoginDetailsSaved As Boolean = False
    ''' <summary>
    ''' Starts at the value of GetCurrentTime taken when the module initialises, so until something
    ''' else is assigned, the expiry moment equals module start-up.
    ''' </summary>
    Public mtXeroTokenExpiresAt As DateTime = GetCurrentTime()
    Private _requestCount As Integer = 0
    Private _isDebugLogging As Boolean = False
    Private _employeeNote As String = ""
    Private _statusText As String = ""
    Private ClientId As String = ""
    Private HasStoredToken As Boolean = False
    Private PendingResponseKey As String = ""
    Private _elapsedTimer As New Stopwatch
    Private _ownerForm As Form
    Private _isUpdatePending As Boolean = False
    Private _authFailed As Boolean = False

    ''' <summary>
    ''' Declares the Windows urlmon entry point. With CharSet.Ansi, pBuffer is marshalled as an ANSI
    ''' string, so any length passed alongside it refers to that single-byte form.
    ''' </summary>
    <DllImport("urlmon.dll", EntryPoint:="UrlMkSetSessionOption", CharSet:=CharSet.Ansi)>
    Private Function UrlMkSetSessionOption(dwOption As Integer, pBuffer As String, dwBufferLength As Integer, dwReserved As Integer) As Integer
    End Function

#End Region

#Region "Module Functions"

    ''' <summary>
    ''' Returns True only when the post succeeds and an employee id is read from the reply into
    ''' outXeroEmployeeId. Only BankDetails(0) and SuperDetails.superRecords(0) are sent; any
    ''' further entries are ignored. Despite its name, ReenableFormOnSuccess also controls every
    ''' failure path: when it is False, the form stays disabled with the wait cursor on whatever the
    ''' outcome, so the caller must restore it. BankDetails and superRecords must not be Nothing,
    ''' because their Count is read directly.
    ''' </summary>
    Public Function CreateEmployee(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, StartDate As DateTime?, ContactDetails As ObsaTo.Core.FlareEmployeeContactDetails, BankDetails As List(Of ObsaTo.Core.FlareEmployeeBankAccount), TaxDetails As ObsaTo.Core.FlareEmployeeTaxDetails, SuperDetails As ObsaTo.Core.FlareEmployeeSuperDetails, ByRef outXeroEmployeeId As String, Optional ReenableFormOnSuccess As Boolean = True) As Boolean
        Dim strResponse As String = ""
        Dim strError As String = ""
        ' Free-text values pass through EscapeJSONStringValue, so quotes or backslashes in names
        ' cannot break the body. Booleans, amounts, the USI-matched fund text and the TFN further
        ' down are appended without that escaping.
        Dim strJSON As String = StringTable.StringTable.GetMessageText(281462) & ObsaTo.modJSONParser.EscapeJSONStringValue(ContactDetails.firstName)

        If ContactDetails.middleName <> "" Then
            strJSON = strJSON & StringTable.StringTable.GetMessageText(281492) & ObsaTo.modJSONParser.EscapeJSONStringValue(ContactDetails.middleName)
        End If
        strJSON = strJSON & StringTable.StringTable.GetMessageText(281526) & ObsaTo.modJSONParser.EscapeJSONStringValue(ContactDetails.lastName)
        ' The title is left out both when it is empty and when it equals string-table entry
        ' 281554.
        If ContactDetails.title <> "" AndAlso ContactDetails.title <> StringTable.StringTable.GetMessageText(281554) Then
            strJSON = strJSON & StringTable.StringTable.GetMessageText(281570) & ObsaTo.modJSONParser.EscapeJSONStringValue(ContactDetails.title)
        End If
        ' The date of birth is always sent, in the form produced by FormatXeroDate.
        strJSON = strJSON & StringTable.StringTable.GetMessageText(281592) & FormatXeroDate(ContactDetails.dateOfBirth)
        strJSON &= StringTable.StringTable.GetMessageText(281626)
        strJSON = strJSON & StringTable.StringTable.GetMessageText(281662) & ObsaTo.modJSONParser.EscapeJSONStringValue(ContactDetails.addressLine1)
        If ContactDetails.addressLine2 <> "" Then
            strJSON = strJSON & StringTable.StringTable.GetMessageText(281696) & ObsaTo.modJSONParser.EscapeJSONStringValue(ContactDetails.addressLine2)
        End If
        strJSON = strJSON & StringTable.StringTable.GetMessageText(281732) & ObsaTo.modJSONParser.EscapeJSONStringValue(ContactDetails.city)
        strJSON = strJSON & StringTable.StringTable.GetMessageText(281752) & ObsaTo.modJSONParser.EscapeJSONStringValue(ContactDetails.state)
        strJSON = strJSON & StringTable.StringTable.GetMessageText(281776) & ObsaTo.modJSONParser.EscapeJSONStringValue(ContactDetails.postalCode)
        strJSON &= StringTable.StringTable.GetMessageText(13352)
        If ContactDetails.email <> "" Then
            strJSON = strJSON & StringTable.StringTable.GetMessageText(281808) & ObsaTo.modJSONParser.EscapeJSONStringValue(ContactDetails.email)
        End If
        If ContactDetails.mobilePhone <> "" Then
            strJSON = strJSON & StringTable.StringTable.GetMessageText(281830) & ObsaTo.modJSONParser.EscapeJSONStringValue(ContactDetails.mobilePhone)
        End If

        ' The start date is written only when it is supplied and is not Date.MinValue; either
        ' Nothing or MinValue leaves the field out of the body.
        If StartDate.HasValue Then
            If Not (StartDate = Date.MinValue) Then
                strJSON = strJSON & StringTable.StringTable.GetMessageText(281854) & FormatXeroDate(StartDate.Value)
            End If
        End If

        ' An empty bank list skips the whole bank section; otherwise only the first account's
        ' name, BSB and number are written.
        If BankDetails.Count > 0 Then
            strJSON &= StringTable.StringTable.GetMessageText(281884)
            strJSON = strJSON & StringTable.StringTable.GetMessageText(281924) & ObsaTo.modJSONParser.EscapeJSONStringValue(BankDetails(0).bankAccountName)
            strJSON = strJSON & StringTable.StringTable.GetMessageText(281956) & ObsaTo.modJSONParser.EscapeJSONStringValue(BankDetails(0).bankAccountBsb)
            strJSON = strJSON & StringTable.StringTable.GetMessageText(281974) & ObsaTo.modJSONParser.EscapeJSONStringValue(BankDetails(0).bankAccountNumber)
            strJSON &= StringTable.StringTable.GetMessageText(282012)
            strJSON &= StringTable.StringTable.GetMessageText(282064)
            strJSON &= StringTable.StringTable.GetMessageText(282102)
        End If
        strJSON &= StringTable.StringTable.GetMessageText(282110)

        ' A basis that matches none of the four cases, including an empty one, is sent as
        ' FULLTIME.
        Select Case TaxDetails.employmentBasis
            Case StringTable.StringTable.GetMessageText(268542)
                strJSON = strJSON & StringTable.StringTable.GetMessageText(282152) & EmploymentBasis.PARTTIME.ToString() & StringTable.StringTable.GetMessageText(7064)
            Case StringTable.StringTable.GetMessageText(268562)
                strJSON = strJSON & StringTable.StringTable.GetMessageText(282152) & EmploymentBasis.CASUAL.ToString() & StringTable.StringTable.GetMessageText(7064)
            Case StringTable.StringTable.GetMessageText(268578)
                strJSON = strJSON & StringTable.StringTable.GetMessageText(282152) & EmploymentBasis.LABOURHIRE.ToString() & StringTable.StringTable.GetMessageText(7064)
            Case StringTable.StringTable.GetMessageText(268602)
                strJSON = strJSON & StringTable.StringTable.GetMessageText(282152) & EmploymentBasis.SUPERINCOMESTREAM.ToString() & StringTable.StringTable.GetMessageText(7064)
            Case Else
                strJSON = strJSON & StringTable.StringTable.GetMessageText(282152) & EmploymentBasis.FULLTIME.ToString() & StringTable.StringTable.GetMessageText(7064)
        End Select

        ' With no TFN, one of four exemption categories is sent, and a category that matches none
        ' of them sends no TFN field at all. With a TFN, every occurrence of string 4832 is
        ' removed from it before it is appended.
        If TaxDetails.tfn = "" Then
            Select Case TaxDetails.tfnExemptionCategory
                Case StringTable.StringTable.GetMessageText(282194)
                    strJSON = strJSON & StringTable.StringTable.GetMessageText(282274) & TfnExemptionCategory.NOTQUOTED.ToString() & StringTable.StringTable.GetMessageText(7064)
                Case StringTable.StringTable.GetMessageText(282216)
                    strJSON = strJSON & StringTable.StringTable.GetMessageText(282274) & TfnExemptionCategory.PENDING.ToString() & StringTable.StringTable.GetMessageText(7064)
                Case StringTable.StringTable.GetMessageText(282234)
                    strJSON = strJSON & StringTable.StringTable.GetMessageText(282274) & TfnExemptionCategory.PENSIONER.ToString() & StringTable.StringTable.GetMessageText(7064)
                Case StringTable.StringTable.GetMessageText(282256)
                    strJSON = strJSON & StringTable.StringTable.GetMessageText(282274) & TfnExemptionCategory.UNDER18.ToString() & StringTable.StringTable.GetMessageText(7064)
            End Select
        Else
            strJSON = strJSON & StringTable.StringTable.GetMessageText(282320) & TaxDetails.tfn.Replace(StringTable.StringTable.GetMessageText(4832), "") & StringTable.StringTable.GetMessageText(7064)
        End If

        ' Boolean.ToString gives "True" or "False", so ToLower is needed to produce the JSON
        ' literals true and false; the other flag fields below do the same.
        strJSON = strJSON & StringTable.StringTable.GetMessageText(282360) & TaxDetails.isAustralianResidentForTaxPurposes.ToString().ToLower()
        ' Resident status takes precedence, then foreign resident, then working holiday maker. If
        ' all three flags are False, no residency status is written.
        If TaxDetails.isAustralianResidentForTaxPurposes Then
            strJSON = strJSON & StringTable.StringTable.GetMessageText(282436) & ResidencyStatus.AUSTRALIANRESIDENT.ToString() & StringTable.StringTable.GetMessageText(7064)
        ElseIf TaxDetails.isForeignResident Then
            strJSON = strJSON & StringTable.StringTable.GetMessageText(282436) & ResidencyStatus.FOREIGNRESIDENT.ToString() & StringTable.StringTable.GetMessageText(7064)
        ElseIf TaxDetails.isWorkingHolidayMaker Then
            strJSON = strJSON & StringTable.StringTable.GetMessageText(282436) & ResidencyStatus.WORKINGHOLIDAYMAKER.ToString() & StringTable.StringTable.GetMessageText(7064)
        End If
        strJSON = strJSON & StringTable.StringTable.GetMessageText(282480) & TaxDetails.isTaxFreeThresholdClaimed.ToString().ToLower()
        If TaxDetails.otherTaxOffsetEstimated Then
            strJSON = strJSON & StringTable.StringTable.GetMessageText(282538) & CStr(TaxDetails.taxOffsetEstimatedAmount)
        End If
        strJSON = strJSON & StringTable.StringTable.GetMessageText(282598) & TaxDetails.hasHELPDebt.ToString().ToLower()
        strJSON = strJSON & StringTable.StringTable.GetMessageText(282632) & TaxDetails.hasSFSSDebt.ToString().ToLower()
        If TaxDetails.isUpwardVariationRequested Then
            strJSON = strJSON & StringTable.StringTable.GetMessageText(282666) & CStr(TaxDetails.upwardVariationTaxWithholdingAmount)
        End If
        strJSON = strJSON & StringTable.StringTable.GetMessageText(282748) & TaxDetails.hasTradeSupportLoanDebt.ToString().ToLower()
        strJSON = strJSON & StringTable.StringTable.GetMessageText(282806) & TaxDetails.isEligibleToReceiveLeaveLoading.ToString().ToLower()
        strJSON &= StringTable.StringTable.GetMessageText(13352)

        ' The super section is considered only when at least one super record exists. Even then,
        ' it is written only if a cached fund matches.
        If SuperDetails.superRecords.Count > 0 Then
            ' The category list is loaded only when it is still Nothing. If loading fails, the
            ' error is shown, the form is restored according to the flag, and no employee is
            ' posted.
            If Records Is Nothing AndAlso Not LoadXeroCategories(Form, PayrollFormat, strError) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Form, strError, MsgBoxStyle.OkOnly, Nothing)
                If Form IsNot Nothing Then
                    If ReenableFormOnSuccess Then
                        Form.UseWaitCursor = False
                        Form.Enabled = True
                    End If
                End If
                Return False
            End If

            ' The match key is chosen in this order: a non-blank USI, else a non-blank ABN, else
            ' the fund name. For example, a USI of " ab12 " becomes "AB12" and is compared with
            ' NinthBuffer trimmed and upper-cased. An ABN is compared with string 4832 removed
            ' from both sides but is not trimmed. A name is upper-cased with string 4832 removed
            ' and compared with FirstBuffer treated the same way.
            Dim eMatchMode As SuperMatchMode = SuperMatchMode.ByName
            Dim strMatchValue As String = ""
            With SuperDetails.superRecords(0)
                If .usi.Trim() <> "" Then
                    eMatchMode = SuperMatchMode.ByUsi
                    strMatchValue = .usi.Trim().ToUpper()
                ElseIf .fundAbn.Trim() <> "" Then
                    eMatchMode = SuperMatchMode.ByAbn
                    strMatchValue = .fundAbn.Replace(StringTable.StringTable.GetMessageText(4832), "")
                Else
                    strMatchValue = .fundName.ToUpper().Replace(StringTable.StringTable.GetMessageText(4832), "")
                End If
            End With

            ' The first matching record wins because of Exit For. If none matches, the super
            ' section is omitted and the employee is still created. SeventhBuffer of the match is
            ' inserted as is, alongside the escaped member number.
            For i As Integer = 0 To Records.Count - 1
                With Records(i)
                    If (eMatchMode = SuperMatchMode.ByUsi AndAlso .NinthBuffer.Trim().ToUpper() = strMatchValue) OrElse (eMatchMode = SuperMatchMode.ByAbn AndAlso .SecondBuffer.Replace(StringTable.StringTable.GetMessageText(4832), "") = strMatchValue) OrElse (eMatchMode = SuperMatchMode.ByName AndAlso .FirstBuffer.ToUpper().Replace(StringTable.StringTable.GetMessageText(4832), "") = strMatchValue) Then
                        strJSON &= StringTable.StringTable.GetMessageText(282876)
                        strJSON = strJSON & StringTable.StringTable.GetMessageText(282922) & .SeventhBuffer & StringTable.StringTable.GetMessageText(7064)
                        strJSON = strJSON & StringTable.StringTable.GetMessageText(282956) & ObsaTo.modJSONParser.EscapeJSONStringValue(SuperDetails.superRecords(0).memberNumber)
                        strJSON &= StringTable.StringTable.GetMessageText(13352)
                        Exit For
                    End If
                End With
            Next
        End If
        ' Closes the body. Each optional section above appends its own closing fragment, so this
        ' one is always needed.
        strJSON &= StringTable.StringTable.GetMessageText(13352)

        ' The body is wrapped between entries 33694 and 27660 and posted with entry 176882 as the
        ' target. PostAPIMessage fills strResponse on success and strError on failure.
        Dim blnSuccess As Boolean = PostAPIMessage(Form, PayrollFormat, StringTable.StringTable.GetMessageText(176882), StringTable.StringTable.GetMessageText(33694) & strJSON & StringTable.StringTable.GetMessageText(27660), False, strResponse, strError, False, ReenableFormOnSuccess)
        If Not blnSuccess Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, strError, MsgBoxStyle.OkOnly, Nothing)
            If Form IsNot Nothing Then
                If ReenableFormOnSuccess Then
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                End If
            End If
            Return False
        Else
            ' The reply is expected to be XML. A parse failure shows entry 282994 followed by the
            ' exception message and returns False.
            Dim xmlDoc As New System.Xml.XmlDocument
            Try
                xmlDoc.LoadXml(strResponse)
            Catch ex As Exception
                MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(282994) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                If Form IsNot Nothing Then
                    If ReenableFormOnSuccess Then
                        Form.UseWaitCursor = False
                        Form.Enabled = True
                    End If
                End If
                Return False
            End Try

            Dim xmlNodes As System.Xml.XmlNodeList = Nothing
            ' DrillXMLNode follows a one-step path (entry 283058), and DrillXMLValue then reads
            ' entry 243396 into outXeroEmployeeId. These two failure paths return False without a
            ' message box, leaving the reason in strError.
            If Not DrillXMLNode(strError, xmlDoc.ChildNodes, xmlNodes, New String() {StringTable.StringTable.GetMessageText(283058)}) Then
                If Form IsNot Nothing Then
                    If ReenableFormOnSuccess Then
                        Form.UseWaitCursor = False
                        Form.Enabled = True
                    End If
                End If
                Return False
            ElseIf Not DrillXMLValue(strError, outXeroEmployeeId, xmlNodes, StringTable.StringTable.GetMessageText(243396)) Then
                If Form IsNot Nothing Then
                    If ReenableFormOnSuccess Then
                        Form.UseWaitCursor = False
                        Form.Enabled = True
                    End If
                End If
                Return False
            Else
                If Form IsNot Nothing Then
                    If ReenableFormOnSuccess Then
                        Form.UseWaitCursor = False
                        Form.Enabled = True
                    End If
                End If
                ' blnSuccess is always True at this point, since the False case returned earlier.
                Return blnSuccess
            End If
        End If
    End Function

#End Region

    ''' <summary>
    ''' Wraps GetMessageText and returns the text as Object, so callers under Option Strict must
    ''' convert it, as the field initialisers do.
    ''' </summary>
    Friend Function LookupString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' These helpers simply forward to shared helper classes and add no behaviour of their own.
    ''' </summary>
    Friend Function CompareStrings(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    Friend Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    Friend Function GetCurrentTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    ''' <summary>
    ''' The client certificate the Xero calls are signed with, or Nothing when its text cannot be
    ''' decoded into a certificate.
    ''' </summary>
    Friend Function GetInstance() As X509Certificate2
        Try
            Return LoadCertificate()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Friend Function ToStringValue(ByVal text As Object) As Object
        ' Forwards to the shared helper, keeping the Object-typed result for the caller to
        ' convert.
        Return Global.CompilerShims.RosterHelpers.ToStringValue(text)
    End Function

    Friend Function GetExceptionMessage(ByVal target As Object) As Object
        ' DirectCast requires target to be an Exception: any other type throws
        ' InvalidCastException, and Nothing throws NullReferenceException when Message is read.
        Return DirectCast(target, Exception).Message
    End Function
End Module

End Namespace
#End Region
