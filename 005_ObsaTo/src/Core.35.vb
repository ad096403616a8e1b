' Declares serializable data classes, nested in Core, for HR onboarding templates and running
' onboarding workflows, policies and their sent copies, site groups, task libraries and task
' templates, BSB bank lookups, and payruns with their ATO pay-event payload. Fields that callers
' may edit carry the APIChange attribute, while creation times, stored-file details, finalisation
' flags and owner ids are ReadOnly fields that callers can only read. Top-level records inherit
' APICustomMongoListMember with a Long id (BSBListItem uses a String id), and each has a matching
' list class holding an Items collection. Status classes form a tree from a list, to a per-staff
' entry, to each sent item, to its stages or signatures. Most members are plain fields, and only a
' few properties and ToString compute anything.
Option Explicit On
Option Strict On
Imports Newtonsoft.Json
Partial Public Class Core


    Partial Public Class HROnboardingTemplate
        Inherits APICustomMongoListMember(Of Long)

        <APIChange()> Public Name As String = ""
        <APIChange()> Public Title As String = ""
        <APIChange()> Public Theme As New HROnboardingTemplateTheme
        ''' <summary>
        ''' Stages is an APIIDList whose members inherit APIIDListMember, so each template stage has
        ''' its own id inside the template, unlike the plain list of workflow stages.
        ''' </summary>
        <APIChange()> Public Stages As New APIIDList(Of HROnboardingTemplateStage)
        ''' <summary>
        ''' Task templates are held here as full HRTaskTemplate objects, not as ids.
        ''' </summary>
        <APIChange()> Public TaskTemplates As New List(Of HRTaskTemplate)

    End Class

    ''' <summary>
    ''' Both HROnboardingTemplate and HROnboardingWorkflow use this type for their Theme field, so
    ''' any field added here appears on both.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
Public Class HROnboardingTemplateTheme

        <APIChange()> Public Logo As String = ""
        <APIChange()> Public Colours As New List(Of String)

    End Class

    ''' <summary>
    ''' A single step of an onboarding template, kept in the template's Stages list.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HROnboardingTemplateStage
        Inherits APIIDListMember

        <APIChange()> Public Name As String = ""
        <APIChange()> Public Title As String = ""
        <APIChange()> Public Type As HRWorkflowStageType
        ''' <summary>
        ''' Both id fields start at -1 rather than 0 until a contract template or policy is
        ''' assigned.
        ''' </summary>
        <APIChange()> Public ContractTemplateId As Long = -1
        <APIChange()> Public PolicyId As Long = -1
        ''' <summary>
        ''' Starts at -1, and nothing in this class keeps StageOrder values unique or in sequence
        ''' across a template's stages.
        ''' </summary>
        <APIChange()> Public StageOrder As Long = -1
        <APIChange()> Public Content As String = ""
        <APIChange()> Public CustomFields As New List(Of HRCustomField)

    End Class

    ''' <summary>
    ''' A workflow has the same Title, Theme and TaskTemplates fields as a template, but each stage
    ''' records a sent contract or policy and its completion.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HROnboardingWorkflow
        Inherits APICustomMongoListMember(Of Long)

        ''' <summary>
        ''' SiteCode and StaffId are ReadOnly, so a workflow's owner cannot be reassigned through
        ''' this object after construction.
        ''' </summary>
        Public ReadOnly SiteCode As String = ""
        Public ReadOnly StaffId As Long
        <APIChange()> Public Title As String = ""
        <APIChange()> Public Theme As New HROnboardingTemplateTheme
        ''' <summary>
        ''' A plain List with no per-stage id, so stages are told apart only by their position in
        ''' the list.
        ''' </summary>
        <APIChange()> Public Stages As New List(Of HROnboardingWorkflowStage)
        <APIChange()> Public TaskTemplates As New List(Of HRTaskTemplate)

    End Class

    ''' <summary>
    ''' Unlike HROnboardingTemplateStage, this class has no base class, so a workflow stage carries
    ''' no id of its own.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HROnboardingWorkflowStage

        <APIChange()> Public Title As String = ""
        <APIChange()> Public Type As HRWorkflowStageType
        <APIChange()> Public SentContractId As Long = -1
        <APIChange()> Public SentPolicyId As Long = -1
        <APIChange()> Public Content As String = ""
        <APIChange()> Public S3GUID As String = "" 'File
        ''' <summary>
        ''' OptionalDate's Set flag shows whether the stage has been completed, and
        ''' HROnboardingWorkflowSentStatus.Finalised reads that flag on its own stage type.
        ''' </summary>
        <APIChange()> Public UTCCompleted As New OptionalDate
        <APIChange()> Public CompletedFromIP As String = "" 'Only used for self completed tasks

        <APIChange()> Public CustomFields As New List(Of HRCustomField)

    End Class

    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HROnboardingWorkflowStatusList

        <APIChange()> Public Items As New List(Of HROnboardingWorkflowStatus)

    End Class

    ''' <summary>
    ''' One entry per staff member in HROnboardingWorkflowStatusList, holding every onboarding
    ''' workflow sent to that person.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HROnboardingWorkflowStatus

        Public StaffId As Long
        Public Sent As New List(Of HROnboardingWorkflowSentStatus)

    End Class

    ''' <summary>
    ''' A summary of one sent onboarding workflow, where OnboardingId and SiteCode identify the
    ''' workflow and Stages gives each stage's completion state.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HROnboardingWorkflowSentStatus

        Public SiteCode As String = ""
        Public UTCCreated As Date
        Public Stages As New List(Of HROnboardingWorkflowSentStageStatus)
        Public OnboardingId As Long

        ''' <summary>
        ''' The workflow counts as finalised only when every stage has a completed time. For
        ''' example, with three stages where only the second is unset, the loop returns False at
        ''' index 1. An empty Stages list never enters the loop, so it returns True.
        ''' </summary>
        ReadOnly Property Finalised As Boolean
            Get
                For i = 0 To Stages.Count - 1
                    If Not Stages(i).UTCCompleted.Set Then
                        Return False
                    End If
                Next
                Return True
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A smaller copy of HROnboardingWorkflowStage that keeps only the fields a status report
    ''' needs.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HROnboardingWorkflowSentStageStatus
        Public Title As String = ""
        Public Type As HRWorkflowStageType
        Public UTCCompleted As New OptionalDate
        Public CompletedFromIP As String = "" 'For self completed
    End Class

    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRPolicyLibraryList

        <APIChange()> Public Items As New APICustomMongoList(Of HRPolicyLibrary)

    End Class

    ''' <summary>
    ''' A named set of policy ids tied to a site group, where SiteGroupId stays -1 until a group is
    ''' assigned.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
Public Class HRPolicyLibrary
        Inherits APICustomMongoListMember(Of Long)

        <APIChange()> Public Name As String = ""
        <APIChange()> Public SiteGroupId As Long = -1
        ''' <summary>
        ''' The list reference is ReadOnly and private, so callers see the ids only through PolIds
        ''' and cannot reassign the list.
        ''' </summary>
        Private ReadOnly PolicyIds As New List(Of Long)

        ''' <summary>
        ''' AsReadOnly wraps the private list instead of copying it, so the wrapper shows later
        ''' changes to PolicyIds, and callers who try to add or remove through it get a
        ''' NotSupportedException.
        ''' </summary>
        ReadOnly Property PolIds As IList(Of Long)
            Get
                Return PolicyIds.AsReadOnly
            End Get
        End Property

    End Class

    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRPolicyList

        <APIChange()> Public Items As New APICustomMongoList(Of HRPolicy)

    End Class

    ''' <summary>
    ''' A policy document, with editable HTML content and placeholders, and read-only details of a
    ''' stored PDF and of its place in a revision chain.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRPolicy
        Inherits APICustomMongoListMember(Of Long)

        Public ReadOnly UTCCreated As Date
        Public ReadOnly UTCLastUpdated As Date
        ''' <summary>
        ''' RevisionOfPolicyId and RootPolicyId link a revision to the policy it revises and to the
        ''' first policy in its chain, and HRPolicyRevisionHistory groups policies the same way.
        ''' </summary>
        Public ReadOnly RevisionOfPolicyId As Long
        Public ReadOnly RootPolicyId As Long

        <APIChange()> Public Name As String = ""
        <APIChange()> Public Title As String = ""
        <APIChange()> Public HTMLContent As String = ""

        ''' <summary>
        ''' These fields describe the stored PDF (file name, creation and change times, size in
        ''' bytes) and can only be read.
        ''' </summary>
        Public ReadOnly HasS3PDF As Boolean 'Read-only and provided as a convenience
        Public ReadOnly S3Filename As String = ""
        Public ReadOnly S3UTCContentCreated As Date
        Public ReadOnly S3UTCContentLastChanged As Date
        Public ReadOnly S3SizeBytes As Long

        <APIChange()> Public Signatures As New HRTemplateSignatures
        <APIChange()> Public Placeholders As New List(Of Placeholder)

        <APIChange()> Public Category As String = ""

        ''' <summary>
        ''' Deleted is an ordinary editable field, so a deleted policy stays in its list with this
        ''' flag set rather than being removed.
        ''' </summary>
        <APIChange()> Public Deleted As Boolean = False

    End Class

    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRPolicySentList

        <APIChange()> Public Items As New APICustomMongoList(Of HRPolicySent)

    End Class

    ''' <summary>
    ''' A copy of a policy sent to one staff member at one site, with its own title, content,
    ''' placeholders and signatures, so it can differ from the policy it came from.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRPolicySent
        Inherits APICustomMongoListMember(Of Long)

        Public ReadOnly UTCCreated As Date
        ''' <summary>
        ''' PolicyId and RootPolicyId tie the sent copy back to the revision it was made from and to
        ''' that revision's chain.
        ''' </summary>
        Public ReadOnly PolicyId As Long
        Public ReadOnly RootPolicyId As Long
        Public ReadOnly SiteCode As String = ""
        Public ReadOnly StaffId As Long

        <APIChange()> Public Title As String = ""
        <APIChange()> Public HTMLContent As String = ""

        Public ReadOnly HasS3PDF As Boolean 'Read-only and provided as a convenience
        Public ReadOnly S3Filename As String = ""
        Public ReadOnly S3UTCContentCreated As Date
        Public ReadOnly S3UTCContentLastChanged As Date
        Public ReadOnly S3SizeBytes As Long

        <APIChange()> Public Placeholders As New List(Of Placeholder)

        ''' <summary>
        ''' A sent copy holds an HRSignatureSet, while HRPolicy holds HRTemplateSignatures, so the
        ''' signature data of a template and of a sent copy use different types.
        ''' </summary>
        <APIChange()> Public Signatures As New HRSignatureSet

        ''' <summary>
        ''' Finalised, UTCFinalised and CreatedForOnboarding are ReadOnly, so callers cannot mark a
        ''' sent policy as finalised through this object.
        ''' </summary>
        Public ReadOnly Finalised As Boolean
        Public ReadOnly UTCFinalised As Date
        Public ReadOnly CreatedForOnboarding As Boolean

        <APIChange()> Public Category As String = ""

        ''' <summary>
        ''' Recalled is an OptionalDate, so its Set flag shows whether the sent policy has been
        ''' recalled.
        ''' </summary>
        Public ReadOnly Recalled As New OptionalDate

    End Class

    ''' <summary>
    ''' Groups the root policy of a revision chain with the policies that revise it.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRPolicyRevisionHistory

        Public RootPolicy As New HRPolicy
        Public Revisions As New List(Of HRPolicy)

    End Class

    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
Public Class HRPolicyStatusList

        <APIChange()> Public Items As New List(Of HRPolicyStatus)

    End Class

    ''' <summary>
    ''' One entry per staff member in HRPolicyStatusList, listing every policy sent to that person.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRPolicyStatus

        Public StaffId As Long
        Public Sent As New List(Of HRPolicySentStatus)

    End Class

    ''' <summary>
    ''' A summary of one sent policy, where PolicySentId points to the HRPolicySent record and
    ''' PolicyId to the policy it came from.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
Public Class HRPolicySentStatus

        Public SiteCode As String = ""
        Public UTCCreated As Date
        Public Finalised As Boolean
        Public UTCFinalised As Date
        Public PolicyId As Long
        Public PolicySentId As Long
        Public Signatures As New HRSignatureStatus

    End Class

    ''' <summary>
    ''' Holds the counter-signature and employee signature states of one sent policy.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRSignatureStatus

        Public Counter As New HRPolicyCounterSigStatus
        Public Employee As New HRPolicyEmpSigStatus

    End Class

    ''' <summary>
    ''' Required says whether a counter-signature is needed. UTCSigned is a plain Date, so an
    ''' unsigned state can only show as its default value, not as a separate flag.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
Public Class HRPolicyCounterSigStatus
        Public Required As Boolean
        Public UTCSigned As Date
    End Class

    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
Public Class HRPolicyEmpSigStatus
        Public UTCSigned As Date
    End Class

    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRSiteGroupList

        <APIChange()> Public Items As New APICustomMongoList(Of HRSiteGroup)

    End Class

    ''' <summary>
    ''' A named group of sites that policy and task libraries point to through their SiteGroupId
    ''' fields.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRSiteGroup
        Inherits APICustomMongoListMember(Of Long)

        <APIChange()> Public Name As String = ""
        ''' <summary>
        ''' APIUnorderedUniqueList holds the site strings of the group, and by its name order
        ''' carries no meaning and each string appears once.
        ''' </summary>
        <APIChange()> Public Sites As New APIUnorderedUniqueList(Of String)

    End Class

    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRTaskLibraryList

        <APIChange()> Public Items As New APICustomMongoList(Of HRTaskLibrary)

    End Class

    ''' <summary>
    ''' A named set of task templates for a site group, held both as full template objects and as a
    ''' private list of template ids.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRTaskLibrary
        Inherits APICustomMongoListMember(Of Long)

        <APIChange()> Public Name As String = ""
        <APIChange()> Public SiteGroupId As Long = -1

        <APIChange()> Public TaskTemplates As New APIIDList(Of HRTaskTemplate)

        'NOTE: All TaskTemplateIds must be orig items that cannot be changed by the client
        Private ReadOnly TaskTemplateIds As New List(Of Long)

        ''' <summary>
        ''' A read-only view of the private id list: it shows later changes to TaskTemplateIds, and
        ''' callers cannot add or remove ids through it.
        ''' </summary>
        ReadOnly Property TemplateIds As IList(Of Long)
            Get
                Return TaskTemplateIds.AsReadOnly
            End Get
        End Property

    End Class

    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRTaskTemplateList

        <APIChange()> Public Items As New APICustomMongoList(Of HRTaskTemplate)

    End Class

    ''' <summary>
    ''' A task template holds the task's title and description, who it is assigned to, its due rule,
    ''' escalation, repeat settings and task type.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRTaskTemplate
        Inherits APICustomMongoListMember(Of Long)

        <APIChange()> Public Title As String = ""
        <APIChange()> Public Description As String = ""

        <APIChange()> Public AssignTo As New HRTaskTemplateAssign

        ''' <summary>
        ''' The due time is described by three fields: a basis date (DueBasis), a unit (DuePeriod)
        ''' and a count (Due). The enum values are not defined here, so how they combine depends on
        ''' the code that reads them.
        ''' </summary>
        <APIChange()> Public DueBasis As HRTaskTemplateBasisDate
        <APIChange()> Public DuePeriod As HRTaskTemplateDuePeriod
        <APIChange()> Public Due As Integer

        <APIChange()> Public Escalation As New HRTaskTemplateEscalate

        <APIChange()> Public Repeat As New TaskRepeat

        <APIChange()> Public Type As HRTaskType

    End Class

    ''' <summary>
    ''' Assignment settings for a task: the workflow identifier of the assignee, a notification rule
    ''' built from basis, period and count the same way as the due rule, and repeat intervals in
    ''' minutes.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
Public Class HRTaskTemplateAssign
        <APIChange()> Public Workflow As New HRTaskWorkflowIdentifier
        <APIChange()> Public NotifyBasis As HRTaskTemplateBasisDate
        <APIChange()> Public NotifyPeriod As HRTaskTemplateDuePeriod
        <APIChange()> Public Notify As Integer 'Notifications sent for the task workflow identifier
        ''' <summary>
        ''' FreqMins and OverdueFreqMins are plain Integers with no range check, so zero or negative
        ''' values are not rejected here.
        ''' </summary>
        <APIChange()> Public FreqMins As Integer
        <APIChange()> Public OverdueFreqMins As Integer
    End Class

    ''' <summary>
    ''' Template-level escalation: when Use is True, the escalation target is given by Workflow and
    ''' the timing as a number of days before the due date.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRTaskTemplateEscalate
        <APIChange()> Public Use As Boolean
        <APIChange()> Public Workflow As New HRTaskWorkflowIdentifier
        <APIChange()> Public DaysBeforeDue As Integer
    End Class

    ''' <summary>
    ''' Id fields default to -1 and text fields to "", so an unused choice can be told apart from a
    ''' chosen one.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRTaskWorkflowIdentifier
        'Use one of the following:
        <APIChange()> Public StaffId As Long = -1
        <APIChange()> Public OrgChartEntryId As Long = -1
        <APIChange()> Public Email As String = ""
        <APIChange()> Public Name As String = ""
    End Class

    ''' <summary>
    ''' Escalation on a task, which stores a fixed UTCNotifyOn time and an HRWorkflowIdentifier,
    ''' where the template version stores DaysBeforeDue and an HRTaskWorkflowIdentifier.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
Public Class HRTaskEscalate

        <APIChange()> Public Use As Boolean
        <APIChange()> Public UTCNotifyOn As New OptionalDate
        <APIChange()> Public Workflow As New HRWorkflowIdentifier

    End Class

    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class BSBList
        Public Items As New APICustomMongoList(Of BSBListItem)
    End Class

    ''' <summary>
    ''' One row of the BSB lookup, the only record here whose id type argument is String rather than
    ''' Long.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class BSBListItem
        Inherits APICustomMongoListMember(Of String) 'BSB code is the ID
        Public BankCode As String = ""
        Public Name As String = ""
        Public Address As String = ""
        Public Suburb As String = ""
        Public State As String = ""
        Public Postcode As String = ""
    End Class

    ''' <summary>
    ''' Read-only list of payrun summaries, where the private list can be read only through the
    ''' indexer and Count.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class PayrunList

        Private mItems As New List(Of PayrunDetail)

        ''' <summary>
        ''' Indexes straight into the private List, so any Index below 0 or at least Count throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Default ReadOnly Property Item(Index As Integer) As PayrunDetail
            Get
                Return mItems(Index)
            End Get
        End Property

        ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

    End Class

    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class PayrunDetail

        ''' <summary>
        ''' The private _id is exposed through Mongo_Id and has no setter, so PayrunDetail, which
        ''' has no base class, carries its own id.
        ''' </summary>
        Private _id As Long

        Public ReadOnly TransmittedToATO As New OptionalDate
        Public ReadOnly PaymentDate As New OptionalDate
        Public ReadOnly PayCount As Integer
        Public ReadOnly PAYGTotal As Single
        Public ReadOnly WagesTotal As Single
        Public ReadOnly PayrunStartDate As Date
        Public ReadOnly PayrunEndDate As Date
        Public ReadOnly IsWeekly As Boolean

        ReadOnly Property Mongo_Id As Long
            Get
                Return _id
            End Get
        End Property

        Public Overrides Function ToString() As String

            ' Builds text such as "Paid on d/M/yy", where day and month have no leading zero and
            ' the year has two digits, then adds " (sent to ATO on ...)" in the same format only
            ' when TransmittedToATO is Set.
            Return "Paid on " & Format(PaymentDate.Value, "d/M/yy") & If(TransmittedToATO.Set, " (sent to ATO on " & Format(TransmittedToATO.Value, "d/M/yy") & ")", "")

        End Function

    End Class

    ''' <summary>
    ''' An editable payrun: its dates, weekly flag and the ATO pay-event payload can change, while
    ''' TransmittedToATO can only be read.
    ''' </summary>
    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class Payrun
        Inherits APICustomMongoListMember(Of Long)

        Public ReadOnly TransmittedToATO As New OptionalDate

        <APIChange()> Public ATOPayEvent As New ATOPayEvent

        <APIChange()> Public PayrunStartDate As Date
        <APIChange()> Public PayrunEndDate As Date
        <APIChange()> Public IsWeekly As Boolean

    End Class

    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Partial Public Class ATOPayEvent

        ''' <summary>
        ''' The pay event groups the payer, payrun totals, declaration, supplier and the
        ''' per-employee records into one object that Payrun holds.
        ''' </summary>
        <APIChange()> Public Payer As New ATOPayer
        <APIChange()> Public PreviousPayrollInstanceGUID As String = ""
        <APIChange()> Public Payrun As New ATOPayrun
        <APIChange()> Public Declaration As New ATODeclaration
        <APIChange()> Public Supplier As New ATOSupplier
        <APIChange()> Public Employees As New List(Of Employee)

        <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
        Public Class ATOPayer

            <APIChange()> Public ABN As String = ""
            <APIChange()> Public WPN As String = "" 'Withholding Payer Number
            <APIChange()> Public OrgName As String = ""
            <APIChange()> Public Contact As New Contact
            <APIChange()> Public BranchCode As String = ""
            <APIChange()> Public PostCode As String = ""
            <APIChange()> Public Country As ATOCountry

        End Class

        <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
        Public Class ATOPayrun

            ''' <summary>
            ''' PaymentDate is an OptionalDate, so whether a payment date has been given is read
            ''' from its Set flag.
            ''' </summary>
            <APIChange()> Public PaymentDate As New OptionalDate
            <APIChange()> Public Total As New Totals
            'StartDate and EndDate should just be read from the Payrun object this belongs to

        End Class

        <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
        Public Class ATOSupplier

            <APIChange()> Public ABN As String = ""
            <APIChange()> Public TaxAgentNumber As String = ""
            <APIChange()> Public Contact As New Contact
            <APIChange()> Public Declaration As New ATODeclaration

        End Class

        <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
        Public Class Contact

            <APIChange()> Public Name As String = ""
            <APIChange()> Public PhoneAreaCode As String = ""
            <APIChange()> Public PhoneNumber As String = ""
            <APIChange()> Public Email As String = ""

        End Class

        <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
        Public Class ATODeclaration

            ''' <summary>
            ''' Records whether the declaration text was accepted, on which date, and the name or
            ''' email of the login that accepted it.
            ''' </summary>
            <APIChange()> Public TextAccepted As Boolean
            <APIChange()> Public DateAccepted As Date
            <APIChange()> Public UserLoginFullNameOrEmail As String = ""

        End Class

        <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
        Public Class Totals

            ''' <summary>
            ''' All four totals are Single values, the same type as PayrunDetail's PAYGTotal and
            ''' WagesTotal.
            ''' </summary>
            <APIChange()> Public PAYG As Single
            <APIChange()> Public Wages As Single
            <APIChange()> Public ChildSupportGarnished As Single
            <APIChange()> Public ChildSupportDeductions As Single

        End Class

        <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
        Partial Public Class Employee

            <APIChange()> Public TFN As String = ""
            ''' <summary>
            ''' Starts as NotSupplied, so an employee with neither a TFN nor an exemption code keeps
            ''' that value.
            ''' </summary>
            <APIChange()> Public TFNExemptionCode As ATOTFNExemptionCode = ATOTFNExemptionCode.NotSupplied
            <APIChange()> Public ABN As String = ""
            <APIChange()> Public PayrollIdentifier As String = ""
            <APIChange()> Public PreviousPayrollIdentifier As String = ""
            <APIChange()> Public Surname As String = ""
            <APIChange()> Public FirstGivenName As String = ""
            <APIChange()> Public SecondGivenName As String = ""
            <APIChange()> Public DOB As New OptionalDate
            <APIChange()> Public Address As New EmpAddress
            <APIChange()> Public Email As String = ""
            <APIChange()> Public Phone As String = ""
            <APIChange()> Public Payrun As New EmpPayrun
            <APIChange()> Public Employment As New EmpEmployment

            <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
            Public Class EmpAddress

                <APIChange()> Public Line1 As String = ""
                <APIChange()> Public Line2 As String = ""
                <APIChange()> Public Suburb As String = ""
                <APIChange()> Public Postcode As String = ""
                ''' <summary>
                ''' State and Country also start as NotSupplied instead of the first value of the
                ''' enum.
                ''' </summary>
                <APIChange()> Public State As ATOState = ATOState.NotSupplied
                <APIChange()> Public Country As ATOCountry = ATOCountry.NotSupplied

            End Class

            <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
            Public Class EmpPayrun

                ''' <summary>
                ''' Nullable Dates, so Nothing marks a missing period here, where the rest of the
                ''' pay event uses OptionalDate.
                ''' </summary>
                <APIChange()> Public StartDate As Date?
                <APIChange()> Public EndDate As Date?
                <APIChange()> Public FinalRunForFY As Boolean
                <APIChange()> Public YTD As New YTD

            End Class

            <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
            Public Class YTD

                ''' <summary>
                ''' Each year-to-date category is a list, so an employee can have any number of
                ''' entries of each kind, including none.
                ''' </summary>
                <APIChange()> Public Remuneration As New List(Of Remuneration)
                <APIChange()> Public Deduction As New List(Of Deduction)
                <APIChange()> Public Superannuation As New List(Of Superannuation)
                <APIChange()> Public FringeBenefit As New List(Of FringeBenefit)

            End Class

        End Class

    End Class

End Class
