' Declares serializable data classes, nested in Core, that carry payroll and time-keeping data:
' ATO pay event structures for an employee, payslips with their tax and super breakdowns, HR
' tasks, staff leave, roster and timesheet list entries, and per-location settings. Container
' classes such as Payslips, TaskList, LeaveList, StaffLeaveList and Lists hold collections of the
' item classes. LocationOptions nests margin, window, auto-authorisation and time-clock settings,
' and the time-clock settings in turn nest devices and email settings. The only behaviour is
' read-only property getters over private fields and toString overrides that format list entries
' for display. Every collection field is created by its initializer, so a new instance has empty
' lists rather than Nothing, and no order of calls is needed; System.Drawing is imported for the
' RectangleF in LocationTimeSettings.
Imports System.Reflection
Imports System.Drawing

Partial Public Class Core
#Region "Top Level Data Structures"
#Region "Transaction String"
#End Region
#Region "Associated Data Structures"
    ''' <summary>
    ''' ATO PayEvent sent to the server
    ''' </summary>

    Partial Public Class ATOPayEvent
        ''' <summary>
        ''' Employee Structure
        ''' </summary>

        Partial Public Class Employee
            ''' <summary>
            ''' Remuneration associated with this EmpEmployment
            ''' </summary>

            <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Remuneration
                ''' <summary>
                ''' Mandatory
                ''' </summary>

                <APIChange> Public IncomeType As ATOIncomeType

                ''' <summary>
                ''' Optional - If not present, defaults to Australian
                ''' </summary>

                <APIChange> Public Country As ATOCountry

                ''' <summary>
                ''' PAYGW and the other amounts in this structure are Single, which keeps only about
                ''' seven significant digits: 123456.78 is stored as 123456.78125, so sums built
                ''' from these fields can differ from cent-exact figures.
                ''' </summary>
                <APIChange> Public PAYGW As Single

                ''' <summary>
                ''' Recommendation said that Foreign Tax Withheld can never be set unless IncomeType is a Dividend.
                ''' However, existing forms do not prevent this and the current design, which requires linking of
                ''' Dividend to FT-Withheld, requires user to enter it so that the PayEvent is balanced.
                ''' So must enable this for all income types - it is the responsibility of the RenviLio
                ''' client team to ensure that the input is valid
                ''' </summary>

                <APIChange> Public ForeignTaxWithheld As Single

                ''' <summary>
                ''' Should be same as Gross Foreign Income/(Gross Foreign Income + Foreign Tax Withheld)
                ''' </summary>

                <APIChange> Public ExemptForeignIncome As Single

                ''' <summary>
                ''' Assume meaning here to be Gross Foreign Income
                ''' </summary>

                <APIChange> Public Gross As Single

                ''' <summary>
                ''' Leave, SalarySacrifice, LumpSum and ETP each share their name with the Employee
                ''' class they list; any number of entries can be added, and each list starts empty
                ''' rather than Nothing.
                ''' </summary>
                <APIChange> Public Leave As New List(Of Leave)
                ''' <summary>
                ''' Allowances
                ''' </summary>

                <APIChange> Public Allowances As New List(Of Allowance)

                ''' <summary>
                ''' Overtime
                ''' </summary>

                <APIChange> Public Overtime As Single

                ''' <summary>
                ''' Bonuses and commission
                ''' </summary>

                <APIChange> Public BonusesAndCommissions As Single

                ''' <summary>
                ''' Directors fees
                ''' </summary>

                <APIChange> Public DirectorsFees As Single

                ''' <summary>
                ''' CDEP where applicable
                ''' </summary>

                <APIChange> Public CDEP As Single

                ''' <summary>
                ''' Salary sacrifice
                ''' </summary>

                <APIChange> Public SalarySacrifice As New List(Of SalarySacrifice)

                ''' <summary>
                ''' Lump sums to be added here
                ''' </summary>

                <APIChange> Public LumpSum As New List(Of LumpSum)

                ''' <summary>
                ''' Employment termination payments
                ''' </summary>

                <APIChange> Public ETP As New List(Of ETP)

            End Class

            ''' <summary>
            ''' Deductions relevant for this Payrun
            ''' </summary>

            <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Deduction

                ''' <summary>
                ''' Deduction, Superannuation and FringeBenefit share one shape, an enum type plus a
                ''' Single amount; nothing here ties Amount's sign or range to Type, so any such
                ''' checks belong to the code that fills them.
                ''' </summary>
                <APIChange> Public Type As ATODeductionType

                <APIChange> Public Amount As Single
            End Class

            ''' <summary>
            ''' Superannuation cont
            ''' </summary>

            <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Superannuation

                <APIChange> Public Type As ATOSuperannuationType

                <APIChange> Public Amount As Single
            End Class

            ''' <summary>
            ''' FringeBenefit
            ''' </summary>

            <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class FringeBenefit

                <APIChange> Public Type As ATOFringeBenefitType

                <APIChange> Public Amount As Single
            End Class

            ''' <summary>
            ''' EmpEmployment Structure
            ''' </summary>

            <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class EmpEmployment

                ''' <summary>
                ''' Date EmpEmployer started this EmpEmployment
                ''' </summary>

                <APIChange> Public StartDate As New OptionalDate

                ''' <summary>
                ''' Date EmpEmployer ended this date. Can be left unset if still employed by this company
                ''' </summary>

                <APIChange> Public EndDate As New OptionalDate

                ''' <summary>
                ''' Employment Basis (OnlyIf: Mandatory)
                ''' </summary>

                <APIChange> Public Basis As ATOEmploymentBasis

                ''' <summary>
                ''' Indicates how far into the employment contract that the EmpEmployer ceased. Note that in a DRAFT build for 2021 R1, the API Doc had
                ''' <list type="bullet">
                ''' <item>Optional: Yes</item>
                ''' <item>Only If: Payrun/Employee/EmpEmployer/EndDate set</item>
                ''' </list>
                ''' In v6.352.0 of UATAPI, both the optional and only if attributes have been deleted.
                ''' </summary>

                <APIChange> Public CessationType As ATOCessationType

                ''' <summary>
                ''' Tax treatment to be applied for this EmpEmployment
                ''' </summary>

                <APIChange> Public Tax As New TaxTreatment

            End Class

            ''' <summary>
            ''' The tax treatment to be applied for this EmpEmployment
            ''' </summary>

            <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class TaxTreatment

                ''' <summary>
                ''' Tax Scale
                ''' </summary>

                <APIChange> Public Scale As ATOTaxScale

                ''' <summary>
                ''' Tax options (primarily declaration)
                ''' </summary>

                <APIChange> Public Options As ATOTaxOptions

                ''' <summary>
                ''' Account for student loan?
                ''' </summary>

                <APIChange> Public StudentLoan As Boolean

                ''' <summary>
                ''' How to account for medicare in this EmpEmployment
                ''' </summary>

                <APIChange> Public Medicare As New Medicare

                ''' <summary>
                ''' Use tax offset (if not on Austudy)
                ''' </summary>

                <APIChange> Public Offset As Single

            End Class

            ''' <summary>
            ''' How to treat medicare levy, both surcharge and exemptions
            ''' </summary>

            <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Medicare

                ''' <summary>
                ''' Surcharge status for this EmpEmployee
                ''' </summary>

                <APIChange> Public Surcharge As ATOMedicareLevySurchargeOptions
                ''' <summary>
                ''' Exemption status for this employee for this EmpEmployment
                ''' </summary>

                <APIChange> Public Exemption As ATOMedicareLevyExemptionOptions

                ''' <summary>
                ''' Flag set if low-income reduction claimed
                ''' </summary>

                <APIChange> Public ClaimReduction As Boolean

                ''' <summary>
                ''' Does this reduction have a spouse?
                ''' </summary>

                <APIChange> Public ReductionHasSpouse As Boolean

                ''' <summary>
                ''' Number of children in this reduction
                ''' </summary>

                <APIChange> Public ReductionChildCount As Integer
            End Class

            ''' <summary>
            ''' ETP Structure
            ''' </summary>

            <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class ETP

                ''' <summary>
                ''' ETP Payment Type
                ''' </summary>

                <APIChange> Public Type As ATOETPType

                ''' <summary>
                ''' Date of Payment
                ''' </summary>

                <APIChange> Public DateOfPayment As Date

                ''' <summary>
                ''' Tax free amount
                ''' </summary>

                <APIChange> Public TaxFree As Single

                ''' <summary>
                ''' Taxable amount
                ''' </summary>

                <APIChange> Public Taxable As Single

                ''' <summary>
                ''' PAYG Withheld
                ''' </summary>

                <APIChange> Public PAYG As Single
            End Class

            ''' <summary>
            ''' Salary Sacrifice structure
            ''' </summary>

            <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class SalarySacrifice

                ''' <summary>
                ''' Salary Sacrifice type
                ''' </summary>

                <APIChange> Public Type As ATOSalarySacrificeType

                ''' <summary>
                ''' Amount of sacrifice
                ''' </summary>

                <APIChange> Public Amount As Single
            End Class

            ''' <summary>
            ''' LumpSum structure
            ''' </summary>

            <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class LumpSum

                ''' <summary>
                ''' Type
                ''' </summary>

                <APIChange> Public Type As ATOLumpSumType

                ''' <summary>
                ''' Indicates the financial year on which the original PayEvent occurs
                ''' </summary>

                <APIChange> Public FYForLumpSumE As Integer

                ''' <summary>
                ''' Amount for this lump sum
                ''' </summary>

                <APIChange> Public Amount As Single
            End Class

            ''' <summary>
            ''' Leave structure
            ''' </summary>

            <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Leave

                ''' <summary>
                ''' Type of this leave
                ''' </summary>

                <APIChange> Public Type As ATOLeaveType

                ''' <summary>
                ''' Amount of this leave
                ''' </summary>

                <APIChange> Public Amount As Single
            End Class

            ''' <summary>
            ''' Allowance structure
            ''' </summary>

            <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Allowance

                ''' <summary>
                ''' Type of this allowance
                ''' </summary>

                <APIChange> Public Type As ATOAllowanceType

                ''' <summary>
                ''' If Other given as Type, must provide the ATOOtherAllowanceType.
                ''' </summary>

                <APIChange> Public OtherType As ATOOtherAllowanceType

                ''' <summary>
                ''' Amount of this allowance
                ''' </summary>

                <APIChange> Public Amount As Single
            End Class
        End Class

    End Class

    ''' <summary>
    ''' Payslips keeps one Payslip per key in an APIDictionaryList whose keys are String, although
    ''' the key field it names, StaffId, is a Long in Payslip.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Payslips
        <APIChange, APIKeyFieldName("StaffId"), APIMaintainKeysDespiteDefaultValues> Public Items _
            As New APIDictionaryList(Of String, Payslip)

    End Class

    ''' <summary>
    ''' Payslip holds one staff member's result for one pay run: period dates, calculation bases and
    ''' PAYGW, a TaxComponents breakdown, line items, super items, financial-year-to-date components
    ''' and per-column timesheet totals.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Payslip
        ''' <summary>
        ''' PayrunId and SiteCode are ReadOnly and Payslip declares no constructor, so VB code
        ''' cannot move them off 0 and ""; only a reflection-based path such as a serializer can
        ''' fill them.
        ''' </summary>
        Public ReadOnly PayrunId As Long
        Public ReadOnly SiteCode As String = ""
        <APIChange> Public StaffId As Long
        <APIChange> Public PayrunStartDate As Date
        <APIChange> Public PayrunEndDate As Date
        ''' <summary>
        ''' The CentsTimes1000 fields are Long fixed-point values three places finer than a cent,
        ''' and being integers they add without rounding: going by the name, a base of 123456 cents
        ''' is stored as 123456000.
        ''' </summary>
        <APIChange> Public CalcSuperOnCentsTimes1000 As Long
        <APIChange> Public CalcPAYGWOnCentsTimes1000 As Long
        ''' <summary>
        ''' PAYGW here is an Integer, unlike the Single PAYGW in Remuneration, so moving a value
        ''' across rounds it to a whole number, and VB's CInt uses banker's rounding: 12.5 becomes
        ''' 12 while 13.5 becomes 14.
        ''' </summary>
        <APIChange> Public PAYGW As Integer
        <APIChange> Public TaxComponents As New TaxComponents
        <APIChange> Public PayslipItems As New List(Of PayslipItem)
        <APIChange> Public PayslipSuperItems As New List(Of PayslipSuperItem)
        <APIChange> Public FYTDComponents As New List(Of FYTDComponent)
        <APIChange> Public TSColumns As New List(Of TSColumn)
        ''' <summary>
        ''' TSColumn uses the same thousandth-of-a-cent scaling for its amounts and also scales
        ''' minutes by 1000, so 7 hours 30 minutes is 450 minutes, stored as 450000 in
        ''' MinsTimes1000.
        ''' </summary>
        <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class TSColumn
            <APIChange> Public Name As String = ""
            ''' <summary>
            ''' A new TSColumn has ColIndex -1, not 0, so code that uses it as a list position must
            ''' check for that value first; indexing a List with -1 throws
            ''' ArgumentOutOfRangeException.
            ''' </summary>
            <APIChange> Public ColIndex As Integer = -1
            <APIChange> Public BeforeBonusCentsTimes1000 As Long = 0
            <APIChange> Public BonusCentsTimes1000 As Long = 0
            <APIChange> Public MinsTimes1000 As Long = 0
        End Class
    End Class
    ''' <summary>
    ''' TaxComponents mixes an Integer Loan with Double medicare and offset figures; ScalesUsed can
    ''' hold several TaxScaleType values and starts empty.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class TaxComponents
        <APIChange> Public ScalesUsed As New List(Of TaxScaleType)
        <APIChange> Public Loan As Integer
        <APIChange> Public MedicareAdjustment As Double
        <APIChange> Public TaxOffset As Double
        <APIChange> Public MedicareIncrease As Double
    End Class
    ''' <summary>
    ''' Both Total and Units are scaled by 1000: 7.5 units is stored as 7500, and a total of 18750
    ''' cents is stored as 18750000.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PayslipItem
        <APIChange> Public Description As String = ""
        <APIChange> Public TotalCentsTimes1000 As Long
        <APIChange> Public UnitsTimes1000 As Long
    End Class
    ''' <summary>
    ''' AmountCents here is a whole number of cents in a Long, while FYTDComponent below uses a
    ''' Double field of the same name that can hold fractional cents, so values copied between them
    ''' need rounding.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PayslipSuperItem
        <APIChange> Public Fund As String = ""
        <APIChange> Public AmountCents As Long
    End Class
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class FYTDComponent
        ''' <summary>
        ''' TypeKey is a String rather than an enum and defaults to empty.
        ''' </summary>
        <APIChange> Public TypeKey As String = ""
        <APIChange> Public AmountCents As Double
    End Class
    ''' <summary>
    ''' TaskList holds Task items in an APICustomMongoList; each Task inherits a Long key from
    ''' APICustomMongoListMember.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class TaskList
        <APIChange> Public Items As New APICustomMongoList(Of Task)
    End Class
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class Task
        Inherits APICustomMongoListMember(Of Long)

        ''' <summary>
        ''' These four fields are ReadOnly with initializers and Task has no constructor, so VB code
        ''' cannot set them; UTCCreated keeps Date's default and CreatedFromHRTaskTemplateId keeps
        ''' -1 until a reflection-based path such as a serializer fills them.
        ''' </summary>
        Public ReadOnly SiteCode As String = ""
        Public ReadOnly UTCCreated As DateTime
        Public ReadOnly CreatedFromHRTaskTemplateId As Long = -1
        Public ReadOnly EmailGUID As String = ""
        ''' <summary>
        ''' HRTaskType and HRTaskTypeId are separate fields and nothing here links them, so code
        ''' that sets one must keep the other consistent.
        ''' </summary>
        <APIChange> Public HRTaskType As HRTaskType
        <APIChange> Public HRTaskTypeId As Long = -1
        <APIChange> Public Title As String = ""
        <APIChange> Public Description As String = ""
        <APIChange> Public AssignedTo As New HRWorkflowIdentifier
        <APIChange> Public Notify As New TaskNotify
        ''' <summary>
        ''' UTCDue is an OptionalDate and can be left unset, while the notify and repeat schedules
        ''' hold their next time as a plain Date.
        ''' </summary>
        <APIChange> Public UTCDue As New OptionalDate
        <APIChange> Public Escalate As New HRTaskEscalate
        ''' <summary>
        ''' UTCCompleted is ReadOnly too, so the field itself cannot be reassigned after
        ''' construction; a new task starts with a fresh OptionalDate here.
        ''' </summary>
        <APIChange> Public ReadOnly UTCCompleted As New OptionalDate
        <APIChange> Public Repeat As New TaskRepeat
    End Class
    ''' <summary>
    ''' Basis picks the TaskRepetition rule; Nth and Month are plain Integers with no range checks
    ''' here, and UTCNext is a plain Date, so it holds Date.MinValue until set.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class TaskRepeat
        <APIChange> Public Basis As TaskRepetition
        <APIChange> Public Nth As Integer
        <APIChange> Public Month As Integer
        <APIChange> Public X As DayOfWeek
        <APIChange> Public UTCNext As Date
    End Class
    ''' <summary>
    ''' StaffId starts at -1 rather than 0, while Email and Name start empty.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class TaskAssign
        <APIChange> Public StaffId As Long = -1
        <APIChange> Public Email As String = ""
        <APIChange> Public Name As String = ""
    End Class
    ''' <summary>
    ''' UTCLast is an OptionalDate and can stay unset, whereas UTCNext is a plain Date that defaults
    ''' to Date.MinValue; both frequency fields default to 0.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class TaskNotify
        <APIChange> Public FreqMins As Integer
        <APIChange> Public OverdueFreqMins As Integer
        <APIChange> Public UTCLast As New OptionalDate
        <APIChange> Public UTCNext As Date
    End Class
    ''' <summary>
    ''' LeaveList holds LeaveListItem entries in an APICustomMongoList, each with its own Long key,
    ''' whereas StaffLeaveList below keys plain leave lists by a String.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class LeaveList
        <APIChange> Public Items As New APICustomMongoList(Of LeaveListItem)
    End Class
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class StaffLeaveList
        ''' <summary>
        ''' The attribute names StaffId as the key field, yet StaffLeaveListItem has no StaffId
        ''' field of its own; each value only wraps a plain List(Of LeaveItem).
        ''' </summary>
        <APIChange, APIKeyFieldName("StaffId")> Public Items As New APIDictionaryList(Of String, StaffLeaveListItem)
    End Class
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class StaffLeaveListItem
        <APIChange> Public Items As New List(Of LeaveItem)
    End Class
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class LeaveListItem
        Inherits APICustomMongoListMember(Of Long)  ' THIS IS THE _id

        ''' <summary>
        ''' msSite has no setter and is never assigned here, so Client returns "" unless a
        ''' reflection-based path such as a serializer fills the private field.
        ''' </summary>
        Private msSite As String = ""
        <APIChange> Public StaffId As Long
        ''' <summary>
        ''' Items is an APIIDList, so each LeaveItem gets its ID through APIIDListMember, unlike the
        ''' plain List used in StaffLeaveListItem.
        ''' </summary>
        <APIChange> Public Items As New APIIDList(Of LeaveItem)
        Public ReadOnly Property Client As String
            Get
                Return msSite
            End Get
        End Property
    End Class
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class LeaveItem
        Inherits APIIDListMember
        <APIChange> Public [Date] As Date
        <APIChange> Public Splits As New List(Of LeaveSplit)
        <APIChange> Public PortalReqId As Long = 0
        ''' <summary>
        ''' Shows the date as day/month/two-digit year without leading zeros, with "/" replaced by
        ''' the culture's date separator, then the split count: a day with three splits ends " - 3
        ''' splits", one with none shows the date alone, and a single split reads " - 1 splits".
        ''' </summary>
        Public Overrides Function toString() As String
            Return Format([Date], "d/M/yy") & _
            If(Splits.Count = 0, "", " - " & Splits.Count & " splits")
        End Function
    End Class
    ''' <summary>
    ''' LeaveSplit is one part of a leave day: a Period span with an optional role and department.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class LeaveSplit
        <APIChange> Public Span As New Period
        <APIChange> Public Role As String = ""
        <APIChange> Public Department As String = ""
        ''' <summary>
        ''' Leaves the hour unpadded but pads minutes to two digits, and drops an empty department
        ''' or role: a span from 9:05 to 17:30 with department "Kitchen" and no role gives
        ''' "9:05-17:30 Dept:Kitchen".
        ''' </summary>
        Public Overrides Function toString() As String
            Return Span.StartTime.Hour & ":" & Format(Span.StartTime.Minute, "00") & "-" _
            & Span.EndTime.Hour & ":" & Format(Span.EndTime.Minute, "00") _
            & If(Department = "", "", " Dept:" & Department) _
            & If(Role = "", "", " Role:" & Role)
        End Function
    End Class
    ''' <summary>
    ''' Timesheets and Paysheets both hold TimesheetListItem, so entries are told apart only by
    ''' which list holds them; none of these fields carry APIChange.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Lists
        Public Rosters As New List(Of RosterListItem)
        Public Rotations As New List(Of RotationListItem)
        Public Templates As New List(Of TemplateListItem)
        Public Timesheets As New List(Of TimesheetListItem)
        Public Paysheets As New List(Of TimesheetListItem)
    End Class

    ''' <summary>
    ''' All fields are private, with read-only properties and no setter or constructor, so values
    ''' arrive only through a reflection-based path such as a serializer; a new instance reports
    ''' Date.MinValue dates and Published False.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class RosterListItem
        Private mtStartDate, mtEndDate As Date
        Private mbPublished As Boolean
        Public ReadOnly Property StartDate As Date
            Get
                Return mtStartDate
            End Get
        End Property
        Public ReadOnly Property EndDate As Date
            Get
                Return mtEndDate
            End Get
        End Property
        Public ReadOnly Property Published As Boolean
            Get
                Return mbPublished
            End Get
        End Property
        ''' <summary>
        ''' Shows only the date range in d/M/yy form, so a published and an unpublished roster for
        ''' the same dates display identically.
        ''' </summary>
        Public Overrides Function toString() As String
            Return Format(mtStartDate, "d/M/yy") & " - " & Format(mtEndDate, "d/M/yy")
        End Function
    End Class

    ''' <summary>
    ''' toString yields "Week " plus the number, so RotationWeek 3 shows "Week 3" and an unset item
    ''' shows "Week 0".
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class RotationListItem
        Private miRotationWeek As Integer
        Public ReadOnly Property RotationWeek As Integer
            Get
                Return miRotationWeek
            End Get
        End Property
        Public Overrides Function toString() As String
            Return "Week " & miRotationWeek
        End Function
    End Class

    ''' <summary>
    ''' toString returns the template name as stored, so an unset item displays as an empty string.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class TemplateListItem
        Private msTemplateName As String = ""
        Public ReadOnly Property TemplateName As String
            Get
                Return msTemplateName
            End Get
        End Property
        Public Overrides Function toString() As String
            Return msTemplateName
        End Function
    End Class

    ''' <summary>
    ''' The submitted flag lives in a private field exposed only through Submitted; toString leaves
    ''' it out, showing just the date range as RosterListItem does.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class TimesheetListItem
        Private mtStartDate, mtEndDate As Date
        Private IsSubmitted As Boolean
        Public ReadOnly Property StartDate As Date
            Get
                Return mtStartDate
            End Get
        End Property
        Public ReadOnly Property EndDate As Date
            Get
                Return mtEndDate
            End Get
        End Property
        Public ReadOnly Property Submitted As Boolean
            Get
                Return IsSubmitted
            End Get
        End Property
        Public Overrides Function toString() As String
            Return Format(mtStartDate, "d/M/yy") & " - " & Format(mtEndDate, "d/M/yy")
        End Function
    End Class
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class EmailAddressUsername
        Public Username As String = ""
        Public Email As String = ""
    End Class

    ''' <summary>
    ''' LocationOptions is one location's settings record, an APICustomMongoListMember with a Long
    ''' key, holding display, timesheet window, auto-authorisation and time-clock options plus API
    ''' login entries.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class LocationOptions
        Inherits APICustomMongoListMember(Of Long)

        ''' <summary>
        ''' msSite and mlOldLocationId are never assigned here, so Client and OldLocationId give ""
        ''' and 0 unless a reflection-based path such as a serializer fills them.
        ''' </summary>
        Private msSite As String = ""
        Private mlOldLocationId As Long
        <APIChange> Public LocationName As String = ""
        <APIChange> Public Margins As New MarginSizes
        ''' <summary>
        ''' LastUsername has no initializer, so unlike most strings here it starts as Nothing; VB's
        ''' = treats Nothing as equal to "", but calling a member such as Length on it throws.
        ''' </summary>
        <APIChange> Public LastUsername As String
        <APIChange> Public ShowSurnameLast As Boolean = True
        <APIChange> Public LastPayrunNo As Integer
        <APIChange> Public ShowEmptyColsOnBreakdowns As Boolean
        ''' <summary>
        ''' ViewTS and SubmitTS keep position and size as Singles, all zero until set.
        ''' </summary>
        <APIChange> Public ViewTS As New LocationRect
        <APIChange> Public SubmitTS As New LocationRect
        <APIChange> Public TSAutoAuth As New TSAutoAuth
        <APIChange> Public Time As New LocationTimeSettings
        <APIChange> Public PollPOS As Boolean = False
        <APIChange> Public APILogins As New List(Of APILoginEntry)
        <APIChange> Public Superseded As Boolean = False
        Public ReadOnly Property Client As String
            Get
                Return msSite
            End Get
        End Property
        Public ReadOnly Property OldLocationId As Long
            Get
                Return mlOldLocationId
            End Get
        End Property
    End Class
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class APILoginEntry
        <APIChange> Public Email As String = ""
        <APIChange> Public Display As String = ""
    End Class
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class TSAutoAuth
        <APIChange> Public Use As Boolean
        <APIChange> Public Username As String = ""
        <APIChange> Public Password As String = ""
    End Class
    ''' <summary>
    ''' All four margins start at 0.5, so a new location has equal margins on every side.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class MarginSizes
        <APIChange> Public Left As Single = 0.5
        <APIChange> Public Right As Single = 0.5
        <APIChange> Public Top As Single = 0.5
        <APIChange> Public Bottom As Single = 0.5
    End Class
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class LocationRect
        <APIChange> Public X As Single
        <APIChange> Public Y As Single
        <APIChange> Public Width As Single
        <APIChange> Public Height As Single
    End Class
    ''' <summary>
    ''' Most flags default to False, and the numeric defaults, such as font sizes, scan count and
    ''' thresholds, come from initializers here, so a newly created instance already carries them
    ''' before anything is loaded into it.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class LocationTimeSettings
        <APIChange> Public Initialised As Boolean
        <APIChange> Public NoFPReqd As Boolean
        <APIChange> Public DPHighPriority As Boolean
        <APIChange> Public FontSize As Integer = 16
        <APIChange> Public AutoMinAfterClock As Boolean
        <APIChange> Public RunInSystemTray As Boolean
        <APIChange> Public ClockWithoutNameClick As Boolean
        <APIChange> Public Submitting As New SubmittingSettings
        <APIChange> Public ClockMethod As ClockMethod = ClockMethod.U_ARE_U_4000
        <APIChange> Public HideLastClockTime As Boolean
        <APIChange> Public EmailPayDetails As New EmailPayDetails
        <APIChange> Public TimeLastClosed As Date
        <APIChange> Public ScannerThreshold As ScannerThreshold
        <APIChange> Public Emails As New TimeEmailSettings
        <APIChange> Public ClockWithPIN As Boolean
        <APIChange> Public ShowRosteredTimes As Boolean
        <APIChange> Public Camera As String = ""
        <APIChange> Public CameraIndex As Integer = 0
        <APIChange> Public SyncTimeWithPC As Boolean
        <APIChange> Public UseExternalDevices As Boolean
        ''' <summary>
        ''' ExternalDevices is an APIIDList, so each ExternalDevice gets its ID through
        ''' APIIDListMember.
        ''' </summary>
        <APIChange> Public ExternalDevices As New APIIDList(Of ExternalDevice)
        <APIChange> Public NLScanPrints As Integer = 2
        <APIChange> Public NLMainScreenFontSize As Single = 9.742
        <APIChange> Public NLRoleSelectFontSize As Single = 9.742
        ''' <summary>
        ''' RectangleF is a structure placed here at the origin with width 538 and height 664;
        ''' copying it to a local gives an independent copy, so edits made there must be written
        ''' back to this field.
        ''' </summary>
        <APIChange> Public NLClockRoleFormSize As New RectangleF(0, 0, 538, 664)
        <APIChange> Public HighlightNameForClockout As Boolean
        <APIChange> Public FaceScannerThreshold As Integer = 75
        <APIChange> Public DarkMode As Boolean = False
        <APIChange> Public AAAMode As Boolean = False
        <APIChange> Public SendPushForLateClock As Boolean = False
        <APIChange> Public ScreensaverTimeoutMins As Integer
    End Class
    ''' <summary>
    ''' Port is held as a String rather than a number, so it must be parsed before use as a port;
    ''' TimeOffset is an Integer defaulting to 0.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class ExternalDevice
        Inherits APIIDListMember
        <APIChange> Public Use As Boolean
        <APIChange> Public IP As String = ""
        <APIChange> Public Port As String = ""
        <APIChange> Public Location As String = ""
        <APIChange> Public TimeOffset As Integer = 0
    End Class
    ''' <summary>
    ''' The three strings have no initializers and start as Nothing, unlike most strings in this
    ''' file.
    ''' </summary>
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class EmailPayDetails
        <APIChange> Public Subject As String
        <APIChange> Public Message As String
        <APIChange> Public CC As String
    End Class
    <Serializable, Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class TimeEmailSettings
        <APIChange> Public Use As Boolean
        ''' <summary>
        ''' Sent maps a String key, named StaffCode by its attribute, to a Date; Stored is a
        ''' separate plain list of strings.
        ''' </summary>
        <APIChange, APIKeyFieldName("StaffCode")> Public Sent As New APIDictionaryList(Of String, Date)
        <APIChange> Public Stored As New List(Of String)
        <APIChange> Public SendTo As String = ""
        ''' <summary>
        ''' Tolerance starts at 15, and WagePcnts is an OptionalString created by its initializer,
        ''' so it is never Nothing on a new instance.
        ''' </summary>
        <APIChange> Public Tolerance As Integer = 15
        <APIChange> Public WagePcnts As New OptionalString
    End Class
#End Region
#End Region
End Class
