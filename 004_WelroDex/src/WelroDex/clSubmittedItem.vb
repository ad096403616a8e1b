' Adds minute and wage totals to the nested clTSCol timesheet column, and spreads its wage across
' hour-long slots in proportion to how its recorded spans overlap each hour. Also holds a holiday
' name/calendar record, a progress callback type, and clSubmittedItem. clSubmittedItem is a
' serializable bundle of login, site, sheet and payroll settings for one site's pay run. The
' hourly spread calls rawGetMinutes to count only spanned minutes and rawGetWage for the amount to
' divide. Its constructor resolves which site's login acts as the main site.
Imports System.Data.SqlClient
Imports C1.C1Excel
Imports WelroDex.clMiscFunctions.clReports
Imports ObsaTo
Imports ObsaTo.Core
Imports ObsaTo.Core.Responses
Imports SolriNia.Core
Imports ObsaTo.Utils.Pays

Namespace WelroDex
Partial Public Class clSubmitted

#Region "Subclasses"
    Partial Public Class clTSCol

        ''' <summary>
        ''' With no span list, or an empty one and no unspanned minutes, returns rawMinutes and
        ''' leaves outMinsNoSpan at the caller's value. Otherwise it sums span minutes plus
        ''' rawMinsNoSpan and reports rawMinsNoSpan through outMinsNoSpan; spans of 60 and 30 with
        ''' 15 unspanned give 105 and out 15.
        ''' </summary>
        Public Function rawGetMinutes(Optional ByRef outMinsNoSpan As Single = 0) As Single
            Dim ret As Single
            If rawSpans Is Nothing OrElse (rawSpans.Count = 0 AndAlso rawMinsNoSpan = 0) Then
                Return rawMinutes
            End If
            ret = 0
            For a = 0 To rawSpans.Count - 1
                ret += rawSpans(a).Minutes
            Next
            ret += rawMinsNoSpan
            outMinsNoSpan = rawMinsNoSpan
            Return ret
        End Function

        ''' <summary>
        ''' Total pay for the column, which rawGetWageHourly spreads across hours.
        ''' </summary>
        Public Function rawGetWage() As Single
            Return rawBeforeBonus + rawBonus
        End Function

        ''' <summary>
        ''' Returns MaxHourIndex + 1 slots; slot w holds the wage earned by span minutes that
        ''' overlap hour w. Wage that cannot be tied to spans comes back in outNotAllocatedToASplit
        ''' instead.
        ''' </summary>
        Public Function rawGetWageHourly(ByRef outNotAllocatedToASplit As Single, ByVal MaxHourIndex As Integer) As Single()
            outNotAllocatedToASplit = 0
            Dim ret(MaxHourIndex), totalWage As Single, minsNonSplit As Single, totalMins As Single
            Dim wageMinute As Single

            ' Unspanned minutes are subtracted so the per-minute rate uses span minutes only. Wage
            ' 90, spans of 60 and 30, and 15 unspanned give totalMins 90 and a rate of 1 per
            ' minute.
            totalMins = rawGetMinutes(minsNonSplit)
            totalMins -= minsNonSplit
            totalWage = rawGetWage()

            ' Checking totalMins first also covers spans that total zero minutes and the
            ' empty-list-with-unspanned-minutes case, since that case leaves totalMins at 0.
            ' Either way the whole wage is reported as unallocated and every slot stays 0.
            If totalMins = 0 OrElse rawSpans Is Nothing OrElse (rawSpans.Count = 0 AndAlso rawMinsNoSpan = 0) Then
                outNotAllocatedToASplit = totalWage
                Return ret
            End If

            If rawSpans.Count > 0 Then
                wageMinute = totalWage / totalMins

                Dim WageMinuteAllocated As Integer
                For w = 0 To MaxHourIndex
                    ' One window per index, built from w to w + 1. Only overlap inside windows 0
                    ' to MaxHourIndex adds to the result.
                    Dim defaultPeriod = New clPeriod(w, 0, w + 1, 0)
                    For a = 0 To rawSpans.Count - 1
                        Dim ts = rawSpans(a)
                        ' A span from 9:30 to 10:30 at 1 per minute overlaps windows 9 and 10 by
                        ' 30 minutes each, adding 30 to each slot.
                        WageMinuteAllocated = defaultPeriod.OverlapMinutes(ts)
                        If WageMinuteAllocated > 0 Then
                            ret(w) += wageMinute * WageMinuteAllocated
                        End If
                    Next
                Next
            End If

            Return ret

        End Function

    End Class

    ''' <summary>
    ''' Pairs a holiday name with a calendar obtained through _comodMain.Clone; the parameterless
    ''' constructor leaves both Nothing.
    ''' </summary>
    Private Class PublicHolidayRecord
        Public HolidayName As String
        Public HolidayCalendar As clPubHols

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal pubHols As clPubHols)
            HolidayName = name
            HolidayCalendar = _comodMain.Clone(Of clPubHols)(pubHols)
        End Sub
    End Class

    ''' <summary>
    ''' Callback signature for reporting progress as a whole-number percentage.
    ''' </summary>
    Public Delegate Sub ProgressChangedEventHandler(ByVal Percentage As Integer)

#End Region

End Class

''' <summary>
''' One site's submission: the sheet and timesheet, accounting settings, site logins, department and
''' role settings, and payroll parameters.
''' </summary>
<Serializable>
Public Class clSubmittedItem
    Public FullSiteName As String
    Public SiteName As String
    Public PayGroupBatchName As String
    Public Server As String
    Public Password As String
    Public Sheet As clSubmitted
    Public Timesheet As ObsaTo.Core.Timesheet
    Public StartDate As Date
    Public Success As Boolean
    Public IsWeekly As Boolean
    Public NonPayrollRows As clSubmitted.clRows
    Public CompanyFile As String
    Public MYOBAdvanced As clGlobalSettings.MyobSettings.clMYOBAdvanced
    Public MYOBJobNumber As String
    Public TABSLocationID As String
    Public SeparatePayrollForMainSite As String
    Public OverrideStartingWeekDayIndexPlusOne As Integer
    Public ReallocatedHours As Boolean
    Public MainServer As String
    Public MainSiteName As String
    Public MainPassword As String
    Public DeptsControlledCentrally As Boolean
    Public Depts As clGarviDexSettings.clDepartments
    Public RolesControlledCentrally As Boolean
    Public Roles As clSiteSettings.clAllowances
    Public PayrollParameters As PayrollParams

    ''' <summary>
    ''' Values for an ATO pay event: the resubmit flag, tax tables, payer, declaration, actual
    ''' payment date and whether this is the last pay run of the financial year.
    ''' </summary>
    <Serializable>
    Public Class PayrollParams
        Public IsResubmit As Boolean
        Public TaxTables As TaxTables
        Public Payer As ATOPayEvent.ATOPayer
        Public Declaration As ATOPayEvent.ATODeclaration
        Public ActualPaymentDate As Date
        Public ThisIsTheFinalPayrunForThisFY As Boolean

        Public Sub New(ByVal IsResubmit As Boolean, ByVal TaxTables As TaxTables, ByVal Payer As ATOPayEvent.ATOPayer, ByVal Declaration As ATOPayEvent.ATODeclaration, ActualPaymentDate As Date, ThisIsTheFinalPayrunForThisFY As Boolean)
            Me.IsResubmit = IsResubmit : Me.TaxTables = TaxTables : Me.Payer = Payer : Me.Declaration = Declaration : Me.ActualPaymentDate = ActualPaymentDate
            Me.ThisIsTheFinalPayrunForThisFY = ThisIsTheFinalPayrunForThisFY
        End Sub
    End Class

    ''' <summary>
    ''' Award settings for the site, set from siteCustomisedAward.
    ''' </summary>
    Public customisedAward As CustomisedAward

    ''' <summary>
    ''' Leaves every field at its default and does no main-site lookup.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The same arguments as frmPayroll_API.PayrollItem's constructor, with the printable sheet in
    ''' place of the original timesheet. The Main fields start as this site's own login and are
    ''' replaced by the first site named SeparatePayrollForMainSite.
    ''' </summary>
    Public Sub New(ByVal Server As String, ByVal Password As String, ByVal CompanyFile As String, ByVal MYOBAdvanced As clGlobalSettings.MyobSettings.clMYOBAdvanced, ByVal Sheet As clSubmitted, ByVal Timesheet As ObsaTo.Core.Timesheet, ByVal SiteName As String, ByVal FullSiteName As String, ByVal StartDate As Date, ByVal IsWeekly As Boolean, ByVal PayGroupBatchName As String, ByVal MYOBJobNumber As String, ByVal TABSLocationID As String, ByVal SeparatePayrollForMainSite As String, ByVal siteCustomisedAward As CustomisedAward)
        Me.Server = Server
        Me.Password = Password
        Me.CompanyFile = CompanyFile
        Me.MYOBAdvanced = MYOBAdvanced
        Me.Sheet = Sheet
        Me.Timesheet = Timesheet
        Me.SiteName = SiteName
        Me.FullSiteName = FullSiteName
        Me.StartDate = StartDate
        Me.IsWeekly = IsWeekly
        Me.PayGroupBatchName = PayGroupBatchName
        Me.MYOBJobNumber = MYOBJobNumber
        Me.TABSLocationID = TABSLocationID
        Me.SeparatePayrollForMainSite = SeparatePayrollForMainSite
        Me.customisedAward = siteCustomisedAward
        ' These defaults stand when no separate main site is named or none of the configured sites
        ' matches the name.
        MainServer = Server
        MainSiteName = SiteName
        MainPassword = Password

        ' Nothing also skips the search, because Visual Basic compares a Nothing string as equal
        ' to String.Empty. Exit Sub ends the constructor at the first match, so later sites with
        ' the same name are ignored.
        If SeparatePayrollForMainSite <> String.Empty Then
            For I As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                Dim site As clGarviDexSettings.clSite = _comodFiles.GarviDex.Sites(I)
                If site.SiteName = SeparatePayrollForMainSite Then
                    MainServer = site.Server
                    MainSiteName = site.SiteName
                    MainPassword = site.Password
                    Exit Sub
                End If
            Next
        End If
    End Sub
End Class

End Namespace
