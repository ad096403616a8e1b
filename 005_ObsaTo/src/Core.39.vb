Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports ObsaTo.Core

Partial Public Class Core

#Region "Pay Schedule"

    ''' <summary>
    ''' A settings container with no logic. Strings start as "" and lists start empty, so a new Role
    ''' can be read without null checks on those members.
    ''' </summary>
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Role
        <APIChange> Public Name As String = ""
        <APIChange> Public IsWorked As Boolean = True
        <APIChange> Public IsLeave As Boolean = False
        <APIChange> Public RoleOpt As RoleOption
        <APIChange> Public UsePHRules As Boolean ' if false, empl_PayRates not required
        ''' <summary>
        ''' The PH and normal rule lists are kept separately, and both start empty.
        ''' </summary>
        <APIChange> Public PHRules As New List(Of Rule)
        <APIChange> Public Rules As New List(Of Rule)
        <APIChange> Public InOT As RoleOTOption
        <APIChange> Public UseOTPHRules As Boolean ' if false, empl_OTPayRates not required
        <APIChange> Public OTPHRules As New List(Of Rule)
        <APIChange> Public OTRules As New List(Of Rule) ' Only Rule.TimeType.PayLine
        ''' <summary>
        ''' Upper bound 6 gives seven day flags, indexes 0 to 6, all False on a new Role.
        ''' </summary>
        <APIChange> Public NADays(6) As Boolean
        <APIChange> Public ApplicNotPH As Boolean
        <APIChange> Public ApplicPHOnly As Boolean
        <APIChange> Public LoadPC As Single
        <APIChange> Public LoadAddToBase As Single
        <APIChange> Public LoadAddToTot As Single
        <APIChange> Public SendOnSMS As Boolean = False
        <APIChange> Public OnTopOfSalary As Boolean = False
        <APIChange> Public StretchWholeDay As Boolean = False
        <APIChange> Public CountsToOTDaily As Boolean = True
        <APIChange> Public CountsToOTWeekly As Boolean = True
        <APIChange> Public CountsToOTFN As Boolean = True
        <APIChange> Public CountsToOT2Wkly As Boolean = True
        <APIChange> Public CountsToOT4Wkly As Boolean = True
        <APIChange> Public CountsToOT8Wkly As Boolean = True
        <APIChange> Public NoRosterPrint As Boolean = False
        <APIChange> Public ApplicGroups As New List(Of String)
        <APIChange> Public Accrue As String = ""
        <APIChange> Public AccrueAdd As Boolean = False
        ''' <summary>
        ''' The default is 1 rather than 0, unlike the other Single fields, which start at 0.
        ''' </summary>
        <APIChange> Public AccrueMult As Single = 1
        <APIChange> Public AllowBook As Boolean = False
        <APIChange> Public NoHourlyAccrual As Boolean = False
        <APIChange> Public WageEasyPayRateCode As String = ""
        <APIChange> Public ExcludeFromTimesheets As Boolean = False
        <APIChange> Public NAExceptions As Boolean = False
        <APIChange> Public AltMappings As New List(Of AltRoleMap)
        <APIChange> Public OptAllow As New OptionalBoolean
        <APIChange> Public DoNotCountHoursInRosterStrip As Boolean = False ' Eg 24hr TH
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class AltRoleMap
        <APIChange> Public OrigCol As String = "" ' Col in original roster
        <APIChange> Public NewCol As String = "" ' Col in xfm roster
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Rule
        ''' <summary>
        ''' Seven day flags, indexes 0 to 6, all False by default.
        ''' </summary>
        <APIChange> Public NADays(6) As Boolean
        <APIChange> Public IncludeOT As Boolean ' True = count all hours, include OT and OT span, False = Only the hours within the Span (does not apply to OTPHRules or OTRules)
        <APIChange> Public OnlyCountInOT As Boolean ' ie Makes the rule inactive when not in OT
        <APIChange> Public TimeType As ApplicTimeType
        ''' <summary>
        ''' A new Period holds two Time values of 0:00.
        ''' </summary>
        <APIChange> Public Span As New Period
        <APIChange> Public Col As String = "" ' can use ColumnType.Hrs_Calc, ColumnType.Hrs_PH
        <APIChange> Public Excep As New List(Of Except) ' Applied in order
        <APIChange> Public NotCore As Boolean ' Subtract if SubtractY, else Subtract 'CallIns'
        <APIChange> Public Subtract As Boolean ' True=Subtract NonTotCol from Col
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class MinEngage
        <APIChange> Public MinsOnPH As Integer = -1 ' -1 means not included
        ''' <summary>
        ''' The array has upper bound 6, so it holds seven elements, and each one starts at 0, not
        ''' -1. A new MinEngage therefore has no day marked as excluded; set a day to -1 to exclude
        ''' it.
        ''' </summary>
        <APIChange> Public MinsOnDay(6) As Integer ' -1 means not included , can be -1 for just particular days, this overrides MinsOnPH
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class MinShiftBreak
        <APIChange> Public Use As Boolean = False
        <APIChange> Public HrsMin As Single
        <APIChange> Public HrsMax As Single
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class OT
        <APIChange> Public Use As Boolean
        <APIChange> Public PHRules As New OTPHRules
        <APIChange> Public Rules As New List(Of OTRule)

        ''' <summary>
        ''' These thresholds are in minutes, not hours; 38 hours is stored as 2280.
        ''' </summary>
        <APIChange> Public AftMinsWk As Integer = -1 ' Hours worked in week after this point get loaded , -1 means do not include
        <APIChange> Public AftMinsWk2 As Integer = -1 ' OT calc 2nd week
        <APIChange> Public AftMinsFN As Integer = -1 ' Hours worked in fortnight after this point get loaded , -1 means do not include
        <APIChange> Public AftMins2Wk As Integer = -1 ' Hours worked in 2nd weeks after this point get loaded , -1 means do not include
        <APIChange> Public AftMins4Wk As Integer = -1 ' Hours worked in 4 weeks after this point get loaded , -1 means do not include
        <APIChange> Public AftMins8Wk As Integer = -1 ' Hours worked in 8 weeks after this point get loaded , -1 means do not include
        <APIChange> Public CalcOTFromDayIndex As Integer = -1 ' In weekly calc, do not include before this day as it was counted in another week, eg The weekend is in another week, and staff get loaded for working Mon and Tue, but then are paid OT for Wkd that is in another week where they would get loaded for that anyway
        <APIChange> Public OverSecondMins As Integer = -1 ' -1 means further loading discarded. or, OrigMins over second point allowed to contribute (eg excess over 3rd and 4th hours is discarded)
        <APIChange> Public AllowOverride As Boolean = False ' (NEVER True, not used anywhere) This is used when scheduler rosters OT onto an employee that is already rostered for the same time. Employee will be paid at the higher OT rate
        <APIChange> Public Alloc As New Alloc
        <APIChange> Public Advanced As New AdvancedAlloc

        ' *** Set by WageEasy: ***
        <APIChange> Public MaxIsPerShift As Boolean = False
        <APIChange> Public DailyOTDoesNotContributeToWeeklyLimit As Boolean = False

        <APIChange> Public NonRosterHrs As New NonRosteredOT
        <APIChange> Public AfterStartTime As New OTAfterStartTime
        <APIChange> Public MaxStarts As New OTMaxStarts

        <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class OTMaxStarts
            <APIChange> Public PerWeek As Integer
            <APIChange> Public AllowBal As Boolean = False
        End Class

        <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class OTAfterStartTime
            <APIChange> Public Use As Boolean
            <APIChange> Public Minutes As Integer
        End Class

        <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class NonRosteredOT
            <APIChange> Public Use As Boolean
            <APIChange> Public Role As String = ""
        End Class
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class OTRule
        <APIChange> Public UseSpan As Boolean
        ''' <summary>
        ''' Seven day flags, indexes 0 to 6, all False by default.
        ''' </summary>
        <APIChange> Public NADays(6) As Boolean
        <APIChange> Public TimeType As ApplicTimeType
        <APIChange> Public Span As New Period
        ''' <summary>
        ''' This value is in minutes; 8 hours is 480.
        ''' </summary>
        <APIChange> Public AfterMins As Integer = -1 ' Mins worked in this range after this point, get OT , -1 = -not applicable (but still active, see Use)
        <APIChange> Public AfterMinsNoBreak As Integer = 0 ' as above (this definitely Not used anymore, use AfterMins)
        <APIChange> Public MinsBetweenShiftsLessThan As Integer = -1 ' not used anymore
        <APIChange> Public UseStartsAfter As Boolean = False
        <APIChange> Public StartsAfter As New Time

        Public ReadOnly Property Use As Boolean
            Get
                ' A rule counts as in use if any one trigger is set. A new OTRule, with UseSpan
                ' False, AfterMins -1, AfterMinsNoBreak 0 and UseStartsAfter False, is not in use.
                ' Setting AfterMins to 0 turns it on even with no span.
                Return UseSpan OrElse AfterMins > -1 OrElse AfterMinsNoBreak > 0 OrElse UseStartsAfter
            End Get
        End Property
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class OTPHRules
        <APIChange> Public UseSpan As Boolean
        <APIChange> Public TimeType As ApplicTimeType
        <APIChange> Public Span As New Period
        ''' <summary>
        ''' This value is in minutes; 7.6 hours is 456.
        ''' </summary>
        <APIChange> Public AfterMins As Integer = -1 ' Mins worked on PHs after this contributes to OT

        Public ReadOnly Property Use As Boolean
            Get
                ' AfterMins 0 counts as in use, while the default of -1 does not. A new OTPHRules
                ' is therefore not in use until UseSpan is set or AfterMins is raised to 0 or
                ' more.
                Return UseSpan OrElse AfterMins > -1
            End Get
        End Property
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Calc
        <APIChange> Public Col As String = ""
        ''' <summary>
        ''' Cols and Cols2 both start empty.
        ''' </summary>
        <APIChange> Public Cols As New List(Of String) ' Used by CalcColType.Min if over MinMins or MinH1Min
        <APIChange> Public Cols2 As New List(Of String) ' Used by CalcColType.Min if over MinMins or MinH1Min
        <APIChange> Public Type As CalcType
        <APIChange> Public Figure As Single
        <APIChange> Public Figure2 As Single
        <APIChange> Public ByDay As Boolean
        ''' <summary>
        ''' The default of -1 leaves no flag column set.
        ''' </summary>
        <APIChange> Public FlagColIndex As Integer = -1 ' Column to be incuded in the payline only if the value of this flag col is True
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class CasLoad
        <APIChange> Public Use As Boolean
        <APIChange> Public InBase As Boolean

        ' eg Casual Loading is 25...
        <APIChange> Public Percent As Single ' If Col is set, percentage should be in FTE hours eg 38 for 38 hours

        ' These are reference properties for Payroll API only, but there is no harm in setting them
        <APIChange> Public AddToCalc As Boolean
        ''' <summary>
        ''' These two flags sit apart from Use, InBase and Percent, which live in this class.
        ''' </summary>
        <APIChange> Public BeforeCalc As Boolean

    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Alloc
        <APIChange> Public Standard As New AllocDay
        <APIChange> Public PH As New AllocDay
        <APIChange> Public Sat As New AllocDay
        <APIChange> Public Sun As New AllocDay
        <APIChange> Public PerPay As Boolean
        <APIChange> Public PerWeek As Boolean
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class AllocDay
        <APIChange> Public Use As Boolean
        <APIChange> Public Col As String = "" ' If set, ColAftMins and ColAftCritTime must also be set
        ''' <summary>
        ''' The default is -1, while the other minute fields in this class start at 0.
        ''' </summary>
        <APIChange> Public AftMins As Integer = -1
        <APIChange> Public ColAftMins As String = "" ' If set, Col, ColAftCritTime and AftMins must also be set
        <APIChange> Public UseCritTime As Boolean
        <APIChange> Public CritTime As New Time
        <APIChange> Public ColAftCritTime As String = "" ' If set, Col and ColAftMins must also be set
        <APIChange> Public NextDay As Boolean
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class AdvancedAlloc
        <APIChange> Public Use As Boolean
        <APIChange> Public UsePHRules As Boolean ' if false, empl_AdvAllocPayRates not required
        <APIChange> Public PHRules As New List(Of Rule)
        <APIChange> Public Rules As New List(Of Rule)
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Period
        <APIChange> Public StartTime As New Time
        <APIChange> Public EndTime As New Time
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Time
        <APIChange> Public Hour As Integer
        <APIChange> Public Minute As Integer
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Hour and Minute are stored as given, with no range check.
        ''' </summary>
        Public Sub New(ByVal Hour As Integer, ByVal Minute As Integer)
            Me.Hour = Hour
            Me.Minute = Minute
        End Sub
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class [Except]
        ' Rule 10,15,20,25,30,35,40,45,50/54  PH/Sat/Sun + 10% for N1 and 30% for N2*
        <APIChange> Public Type As ExceptType
        ''' <summary>
        ''' A new Except starts with both times at 0:00 and both hour figures at 0.
        ''' </summary>
        <APIChange> Public Time As New Time
        <APIChange> Public Time2 As New Time
        <APIChange> Public Hours As Single
        <APIChange> Public Hours2 As Single
        <APIChange> Public Col As String = "" ' ColumnType.Hrs_Calc
        <APIChange> Public AddAlso As Boolean = False
    End Class


    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class AutoIns
        <APIChange> Public Use As Boolean
        <APIChange> Public Mins As Integer
        <APIChange> Public Type As String = ""
        <APIChange> Public OverMins As Integer
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Accrual
        <APIChange> Public Name As String = ""
        <APIChange> Public Basis As AccrualBasis
        <APIChange> Public AccrueDay As Integer
        <APIChange> Public AccrueMonth As Integer
        <APIChange> Public Minutes As Single
        <APIChange> Public AllowNegBal As Boolean = False
        <APIChange> Public NegBalValue As Single
        <APIChange> Public NoPromptOnNegBal As Boolean = False
        <APIChange> Public AddTSCol As String = ""
        <APIChange> Public MaxMins As Single
        ''' <summary>
        ''' The values are keyed by State, one Single per state.
        ''' </summary>
        <APIKeyFieldName("State"), APIChange> Public StateWeeks As New APIDictionaryList(Of State, Single)
    End Class

#End Region

#Region " Stapled Superfunds "

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class SubmitResult
        Public Success As Boolean
        Public MessageId As String
        Public Errors As New List(Of String)
        ''' <summary>
        ''' Errors are grouped per Long key. Adding a key that is already present throws, so append
        ''' to the existing list for that key instead.
        ''' </summary>
        Public EmpErrors As New Dictionary(Of Long, List(Of String))
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class StapledSuperFundRequest
        ''' <summary>
        ''' The field names in this class and its nested classes are the serialised names, since
        ''' none carry a rename attribute. Renaming a field changes the request shape.
        ''' </summary>
        Public payee As New PayeeItem
        Public declaration As New DeclarationItem

        <Serializable>
        Public Class PayeeItem
            Public personName As New Name
            Public personDemographic As New Demographic
            Public addressResidential As New Address
            Public addressPostal As New Address
        End Class
        <Serializable>
        Public Class Name
            Public familyName As String = ""
            Public givenName As String = ""
            Public otherGivenName As String = ""
        End Class
        <Serializable>
        Public Class Demographic
            ''' <summary>
            ''' The birth date is held as three separate integers. Any part left unset stays 0.
            ''' </summary>
            Public birthDm As Integer
            Public birthM As Integer
            Public birthY As Integer
        End Class
        <Serializable>
        Public Class Address
            Public line1 As String = ""
            Public line2 As String = ""
            Public localityName As String = ""
            Public stateOrTerritoryCode As String = ""
            Public countryCode As String = ""
            Public postCode As String = ""
        End Class
        <Serializable>
        Public Class DeclarationItem
            Public statementAcceptedIndicator As Boolean
        End Class
    End Class
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class StapledSuperFundResponse
        ''' <summary>
        ''' The member names follow the response shape, so renaming one changes the serialised name
        ''' Json.NET reads into it.
        ''' </summary>
        Public data As New DataItem
        ''' <summary>
        ''' This list starts empty, so an absent errors member leaves it empty rather than Nothing
        ''' on a new instance.
        ''' </summary>
        Public errors As New List(Of [Error])

        <Serializable>
        Public Class DataItem
            Public requestOutcome As New Outcome
            Public superfund As New SuperFundItem
        End Class
        <Serializable>
        Public Class Outcome
            Public reasonCode As String = ""
        End Class
        <Serializable>
        Public Class SuperFundItem
            Public australianBusinessNumber As String = ""
            Public organisationalName As String = ""
            Public superannuationProduct As New Product
            Public superannuationFund As New Fund
        End Class
        <Serializable>
        Public Class Product
            Public name As String = ""
        End Class
        <Serializable>
        Public Class Fund
            Public uniqueSuperannuationIdentifier As String = ""
            Public memberAccount As String = ""
        End Class
        <Serializable>
        Public Class [Error]
            Public code As String = ""
            Public detail As String = ""
            Public source As New ErrorSource
        End Class
        <Serializable>
        Public Class ErrorSource
            Public pointer As String = ""
        End Class
    End Class

#End Region

#Region "Payroll Integration"

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class PayrollSettings
        Inherits APIMongoListMember

        ''' <summary>
        ''' ReadOnly, and unlike its neighbours it has no APIChange attribute. It can only be set at
        ''' construction.
        ''' </summary>
        Public ReadOnly ATOSoftwareID As String = ""
        ''' <summary>
        ''' The default is ABN; EntityID is read together with it.
        ''' </summary>
        <APIChange> Public EntityType As EntityType = Core.EntityType.ABN
        <APIChange> Public EntityID As String = ""
        <APIChange> Public OrgName As String = ""
        <APIChange> Public BranchCode As String = ""
        <APIChange> Public Postcode As String = ""
        <APIChange> Public Contact As New PayrollContactSettings
        <APIChange> Public Employs As New EmploysSettings
        <APIChange> Public Bank As New PayrollBankSettings
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class PayrollContactSettings
        <APIChange> Public Name As String = ""
        <APIChange> Public Phone As String = ""
        <APIChange> Public Email As String = ""
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class PayrollBankSettings
        <APIChange> Public Name As String = ""
        ''' <summary>
        ''' The bank fields are strings, so leading zeros in BSB or account numbers are kept.
        ''' </summary>
        <APIChange> Public BSB As String = ""
        <APIChange> Public Number As String = ""
        <APIChange> Public Username As String = ""
        <APIChange> Public Userid As String = ""
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class EmploysSettings
        <APIChange> Public Shearers As Boolean
        <APIChange> Public Actors As Boolean
        <APIChange> Public WHMs As Boolean
        <APIChange> Public Seasonals As Boolean
    End Class
#End Region

#Region "Tax Tables"
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class TaxTables
        Inherits APICustomMongoListMember(Of Date)

        ''' <summary>
        ''' The field is private, so callers reach each scale's coefficients only through the
        ''' read-only default indexer below.
        ''' </summary>
        <APIChange, APIKeyFieldName("Scale")> Private mItems As New APIDictionaryList(Of TaxScaleType, List(Of Coefficient))
        ''' <summary>
        ''' Default property, so a table can be indexed directly, e.g. tables(scaleType), returning
        ''' that scale's coefficient list.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal ScaleType As TaxScaleType) As List(Of Coefficient)
            Get
                Return mItems.Item(ScaleType)
            End Get
        End Property

        <APIChange> Public No_TFN__NAT_1004 As New Rate
        <APIChange> Public TFN_Provided As New Rate
        <APIChange> Public MedicareScale2__NAT_1004 As New MedicareAdjustment
        <APIChange> Public MedicareScale6__NAT_1004 As New MedicareAdjustment
        <APIChange> Public MedicarePensioner__NAT_4466 As New MedicareAdjustment
        ''' <summary>
        ''' Unlike the other lists in this class, this one has no New, so on a fresh instance it is
        ''' Nothing until assigned. Check it before iterating.
        ''' </summary>
        <APIChange> Public MedicareDependents As List(Of MedicareDependent)
        <APIChange> Public AdditionalChildThreshold As Integer
        ''' <summary>
        ''' This value is scaled by 10000, as are the other Times10000 fields. Divide by 10000.0 to
        ''' get the real figure.
        ''' </summary>
        <APIChange> Public AdditionalChildReductionTimes10000 As Long
        <APIChange> Public SeasonalWorkerProgramRateTimes10000 As Long
        <APIChange> Public WorkingHolidayMakers__NAT_75331 As New List(Of IncomeRange)
        <APIChange> Public ActorsForeignResident__NAT_1023 As New List(Of IncomeRangeWithBase)

        ' ATO recommenday 1.48% for this 
        <APIChange> Public SuperPecentageTimes100 As Integer ' query this from payroll API
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class Coefficient
        ''' <summary>
        ''' This is the lower bound of the band and is inclusive, whereas IncomeRange stores an
        ''' inclusive upper bound. Keep the two directions apart when comparing earnings.
        ''' </summary>
        <APIChange> Public WeeklyEarningsGreaterThanOrEqualTo As Integer
        <APIChange> Public aTimes10000 As Long
        <APIChange> Public bTimes10000 As Long
        Public Overrides Function ToString() As String
            ' The coefficients are fixed-point values scaled by 10000, so four decimal places are
            ' stored exactly as Long. For example, Coefficient(100, 1500, 30) prints ">=$100
            ' 0.1500 0.0030".
            Return ">=$" & WeeklyEarningsGreaterThanOrEqualTo & " " & Format(aTimes10000 / 10000.0, "0.0000") & " " & Format(bTimes10000 / 10000.0, "0.0000")
        End Function
        ''' <summary>
        ''' Calling this from code is a compile error. It exists only so serialisers that need a
        ''' parameterless constructor can create the object, so removing it stops Coefficient from
        ''' being read back.
        ''' </summary>
        <Obsolete("For serialiser only", True)> Public Sub New()
        End Sub
        Public Sub New(ByVal WeeklyEarningsGreaterThanOrEqualTo As Integer, ByVal aTimes10000 As Long, ByVal bTimes10000 As Long)
            Me.WeeklyEarningsGreaterThanOrEqualTo = WeeklyEarningsGreaterThanOrEqualTo
            Me.aTimes10000 = aTimes10000
            Me.bTimes10000 = bTimes10000
        End Sub
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class IncomeRange
        ''' <summary>
        ''' This is the inclusive upper bound of the band. A rate of 0.3250 is stored as 3250 in
        ''' TaxRateTimes10000.
        ''' </summary>
        <APIChange> Public IncomeLessThanOrEqualTo As Integer
        <APIChange> Public TaxRateTimes10000 As Long
        Public Overrides Function ToString() As String
            Return "<=$" & IncomeLessThanOrEqualTo & " " & Format(TaxRateTimes10000 / 10000.0, "0.0000")
        End Function
        ''' <summary>
        ''' Serialiser-only constructor, as in Coefficient; code must call the two-argument
        ''' constructor.
        ''' </summary>
        <Obsolete("For serialiser only", True)> Public Sub New()
        End Sub
        Public Sub New(ByVal IncomeLessThanOrEqualTo As Integer, ByVal TaxRateTimes10000 As Long)
            Me.IncomeLessThanOrEqualTo = IncomeLessThanOrEqualTo
            Me.TaxRateTimes10000 = TaxRateTimes10000
        End Sub
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class IncomeRangeWithBase
        <APIChange> Public IncomeLessThanOrEqualTo As Integer
        <APIChange> Public TaxRateTimes10000 As Long
        <APIChange> Public BaseTax As Integer
        ''' <summary>
        ''' Serialiser-only constructor, as in Coefficient; code must call the three-argument
        ''' constructor.
        ''' </summary>
        <Obsolete("For serialiser only", True)> Public Sub New()
        End Sub
        ''' <summary>
        ''' The arguments run income, base tax, rate, which is not the field order. Callers must
        ''' pass them in this order or the base tax and the rate are swapped.
        ''' </summary>
        Public Sub New(ByVal IncomeLessThanOrEqualTo As Integer, ByVal BaseTax As Integer, ByVal TaxRateTimes10000 As Long)
            Me.IncomeLessThanOrEqualTo = IncomeLessThanOrEqualTo
            Me.BaseTax = BaseTax
            Me.TaxRateTimes10000 = TaxRateTimes10000
        End Sub
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class Rate
        <APIChange> Public ResidentTimes10000 As Long
        <APIChange> Public ForeignResidentTimes10000 As Long
        Public Sub New()
        End Sub
        Public Overrides Function ToString() As String
            ' The rates are scaled by 10000; a ResidentTimes10000 of 4700 prints as "Resident
            ' 0.4700".
            Return "Resident " & Format(ResidentTimes10000 / 10000.0, "0.0000") & ", Foreign " & Format(ForeignResidentTimes10000 / 10000.0, "0.0000")
        End Function
    End Class

#End Region

End Class
