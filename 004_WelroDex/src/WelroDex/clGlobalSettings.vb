' Holds the program-wide settings as a tree of serialisable objects whose fields callers read and
' write directly, plus lookups that translate employee types, sites and locations through the
' stored mapping lists. Sub New fills every list and nested settings object, giving the MYOB and
' Parallel settings trees and the Parallel-prefixed lists their own instances, separate from the
' plain ones. Most lookups scan their list in stored order and return the first row that
' qualifies, or "", -1 or an empty list when none does. Several lookups first replace a Nothing
' list with an empty one, so even a read can change the object.
Namespace WelroDex
<Serializable()> Public Class clGlobalSettings

    ''' <summary>
    ''' Each Parallel-prefixed member gets a new instance rather than a reference to its plain
    ''' partner, so editing one set leaves the other unchanged; fields not assigned here, such as
    ''' SetupComplete or JobCostByRole, start at their type defaults of False, 0 or Nothing.
    ''' </summary>
    Sub New()
        Me.MYOB = New MyobSettings
        Me.Parallel = New MyobSettings
        Me.StoreMapping = New List(Of clStoreMapping)
        Me.ParallelStoreMapping = New List(Of clStoreMapping)
        Me.Meridian = New List(Of clTranslate)
        Me.ParallelMeridian = New List(Of clTranslate)

        Me.SMSInfo = New List(Of clSMSInfo)
        Me.RalderexServerName = ""
        Me.UsingRalderex = False

        Me.UsingPOSInterface = False
        Me.POSInterfaceSettings = New POSSalesSettings

        Me.Roster = New clRoster

        Me.ListOF_CustomAccrualImportLayout = New List(Of clsGenericAccrImport.clsFileMapping)
        Me.ParallelListOF_CustomAccrualImportLayout = New List(Of clsGenericAccrImport.clsFileMapping)

        Me.Audit = New clAudit
        Me.System = New clSystem
    End Sub

    ''' <summary>
    ''' Roster printing, publishing and alert options; fields that Sub New does not assign, such as
    ''' AlwaysPrintAllStaff, PercentageBudgetLoading or SpreadAmountAcrossBudgets, start at False or
    ''' 0.
    ''' </summary>
    <Serializable()> Public Class clRoster
        Sub New()
            Me.Publish = enmRosterPublishOptions.EMAIL
            Me.BreakPrint = enmBreakPrinting.PRINT_BREAK_HOURS
            Me.PrintAllDepartmentsIfShiftMatches = False    '20110128'
            Me.UseGradient = True
            Me.CustomHeaderText = ""
            Me.CustomDeptOrder = False
            Me.EnableManualTime = False
            Me.EnableAlertForMaxSplitHours = False
            Me.EnableAlertForMaxDeptHours = False
            ' Held in minutes, not hours: 5 * 60 gives 300, a five-hour figure, while
            ' EnableAlertForMaxSplitHours above still starts False.
            Me.MaxSplitMinutes = 5 * 60
            Me.EnableBudgetDollarCheck = False
            Me.EnableBudgetDollarCheckByDepartment = False
            Me.EmailOnRosterChanges = False
            Me.MultiDepts = False
            Me.RosterChangeEmails = ""
            Me.EnableDefaultPHRole = False
            Me.DefaultPHRole = ""
            Me.EnableRosterByEmployeeFooter = False
            Me.RosterByEmployeeFooterText = ""
            Me.PrintTextAtBottom = False
            Me.SortPrintedRoster = enmRosterSortOptions.SORT_BY_FIRST_NAME
            Me.TextToPrintAtBottom = ""
            Me.UseDailyNotes = True
            Me.OnlyPrintDaysWithShifts = False '20110418' '20130109' -- seems this was intended to be default setting.
            ' Assigned explicitly because the enum below has no member for 0, the value an
            ' unassigned field would hold; the default chosen is the second member.
            Me.WholeDay_Leave_Request_RosterLeaveAction = eLeaveBehaviourIntoRoster.RemoveRosterShift_And_UseLeaveShift
            Me.UseQualifications = False
            Me.RepublishOptional = False
        End Sub

        ''' <summary>
        ''' Members are numbered from 1, so a zero value matches neither option and a Select on this
        ''' enum would fall to its Case Else.
        ''' </summary>
        Public Enum eLeaveBehaviourIntoRoster
            InsertLeaveShift_Into_Roster = 1
            RemoveRosterShift_And_UseLeaveShift = 2
        End Enum

        Public Publish As enmRosterPublishOptions
        Public AllowRosterUntilCloseOrRequired As Boolean
        Public EnableSearchingContextMenu As Boolean
        Public AlwaysPrintAllStaff As Boolean

        Public BreakPrint As enmBreakPrinting
        Public DayByDayDetailed As Boolean
        Public DoNotPrintUnassignedShiftsOnRoster As Boolean
        Public ExtendNotes As Boolean
        Public NoSalaryCost As Boolean
        Public PercentageBudgetLoading As Single
        Public PrintBreaksInsteadOfDepts As Boolean
        Public PrintDailyCount As Boolean
        Public PrintRosterByDay As Boolean
        Public PrintTextAtBottom As Boolean
        Public SepNotesByDept As Boolean
        Public SortPrintedRoster As enmRosterSortOptions
        Public SpreadAmountAcrossBudgets As Single
        Public TextToPrintAtBottom As String

        Public EnableRosterByEmployeeFooter As Boolean
        Public RosterByEmployeeFooterText As String

        Public UseDailyNotes As Boolean
        Public UseGradient As Boolean
        Public CustomHeader As Boolean
        Public CustomHeaderText As String
        Public CustomDeptOrder As Boolean  '20161030'
        Public EnableManualTime As Boolean  '20170630'
        Public PrintAllDepartmentsIfShiftMatches As Boolean '20110128'
        Public EnableAlertForMaxSplitHours As Boolean '20140925'
        Public EnableAlertForMaxDeptHours As Boolean '20150407'
        Public MaxSplitMinutes As Integer '20140925'
        Public EnableBudgetDollarCheck As Boolean '20141103'
        Public EnableBudgetDollarCheckByDepartment As Boolean '20141106'
        Public EmailOnRosterChanges As Boolean '20170302' MCS006
        Public MultiDepts As Boolean '20170302' MCS006
        Public RosterChangeEmails As String '20170302' MCS006
        Public AllowDailyNote As Boolean '20170330' MCS013
        Public EnableDefaultPHRole As Boolean '20170817' MCS005
        Public DefaultPHRole As String '20170817' MCS005
        Public OnlyPrintDaysWithShifts As Boolean
        Public WholeDay_Leave_Request_RosterLeaveAction As eLeaveBehaviourIntoRoster
        Public UseQualifications As Boolean
        Public RepublishOptional As Boolean
    End Class
    <Serializable()> Public Class clSMSInfo
        Public StaffCode As String
        Public MobileNo As String
        Public DateReceived As Date
        Public MessageText As String
        Public MessageId As String
    End Class
    ''' <summary>
    ''' OpeningOffset and BlockLength are Byte fields, so each holds only 0 to 255, and assigning a
    ''' larger Integer raises an overflow at run time under VB's default checking.
    ''' </summary>
    <Serializable()> Public Class BusinessHoursDetail
        Public Span As clPeriod
        Public OpeningOffset As Byte '20170223' -- Bit and minute-block
        Public BlockLength As Byte '20170224' -- Bit and minute-block
    End Class
    ''' <summary>
    ''' One translation row read by MeridianGroupTranslate and AttacheGroupTranslate:
    ''' EmployTypePrefix and JobClassContains are the match keys, and PayGroup is the value they
    ''' return.
    ''' </summary>
    <Serializable()> Public Class clTranslate
        Public EmployTypePrefix As String
        Public JobClassContains As String
        Public PayGroup As String
    End Class
    <Serializable()> Public Class clACTAtek
        Public IP As String
        Public Port As Integer
        Public Username As String
        Public Password As String
    End Class
    ''' <summary>
    ''' Links a location string to a site: the location lookups match on MeridianLocation, the site
    ''' lookups match on SiteName, and Prefix is handed back through ByRef outputs.
    ''' </summary>
    <Serializable()> Public Class clStoreMapping
        Public MeridianLocation As String
        Public Prefix As String
        Public SiteName As String
    End Class
    ''' <summary>
    ''' Connection, mapping and timesheet-export settings; the owner keeps two independent
    ''' instances, MYOB and Parallel, and the lookup members here search only this instance's own
    ''' lists.
    ''' </summary>
    <Serializable()> Public Class MyobSettings
        ' The marker that opens a centralised payroll item's category ("marker~code~grouping") is a
        ' hidden text and is not rebuilt: it stays empty.
        Public Shared ReadOnly sCentralisedPayrollItem As String = String.Empty

        ''' <summary>
        ''' Creates all six lists so the lookups can iterate them without a Nothing check; the
        ''' timeout and batch numbers get working values while EnableTimeout and
        ''' EnableTimesheetBatchOverride start False.
        ''' </summary>
        Sub New()
            Me.CompanyFiles = New List(Of clCoFile)
            Me.MapPerPayGroup = New List(Of clMapPerPayGroup)
            Me.Mappings = New List(Of clMapping)
            Me.AccrualMappings = New List(Of clAccrualMapping)
            Me.EmployeeMappings = New List(Of clEmployeeMapping)
            Me.TimesheetColumnOrder = New List(Of clTimesheetColOrder)

            Me.UseFullManualXeroAuth = False
            Me.UseManualXeroAuth = False
            Me.AllocTSToDay = True
            Me.NoNegOneTS = False
            Me.ByDepartment = False
            Me.ByRole = False

            '20110524
            Me.EnableSuppliers = False
            '20110524

            Me.CreateXeroEntriesIndividually = False

            '20120426'
            Me.UseMYOBCloud = True
            '20120426'

            '20180116'
            Me.RequestTimeoutSeconds = 120
            Me.EnableTimeout = False
            Me.SplitTimesheetBatches = 50
            Me.EnableTimesheetBatchOverride = False
            ' The default status is read once from the string table by numeric id and stored, so a
            ' later change to that table does not reach an existing instance.
            Me.TimesheetStatus = StringTable.StringTable.GetMessageText(147072)
            '20180116'

            '20180909'
            Me.EmpJobCost = False
            '20180909'
        End Sub

        ''' <summary>
        ''' Sub New creates MYOBAdvanced, so a new company-file row never has it Nothing;
        ''' IndexOfCompanyFile finds rows by SiteName.
        ''' </summary>
        <Serializable()> Public Class clCoFile
            Sub New()
                Me.MYOBAdvanced = New clMYOBAdvanced
            End Sub

            Public SiteName As String
            Public CompanyFile As String
            Public JobNumber As String

            '20130527'
            Public Status As String
            '20130527'

            Public MYOBAdvanced As clMYOBAdvanced 'Only if premier connect or enterprise
        End Class
        <Serializable()> Public Class clMYOBAdvanced '20190214'
            Public URL As String
            Public ClientId As String
            Public ClientSecret As String
        End Class
        <Serializable()> Public Class clMapPerPayGroup
            Public Batch As String
            Public MapPerPayGroup As Boolean
        End Class
        ''' <summary>
        ''' The Protected parameterless constructor is open only to derived classes, so other code
        ''' must supply Batch, AccrualName and MYOBAccrual together when creating a row.
        ''' </summary>
        <Serializable()> Public Class clAccrualMapping
            Protected Sub New()
            End Sub
            Public Sub New(ByVal Batch As String, ByVal AccrualName As String, ByVal MYOBAccrual As String)
                Me.Batch = Batch
                Me.AccrualName = AccrualName
                Me.MYOBAccrual = MYOBAccrual
            End Sub

            Public Batch As String
            Public AccrualName As String
            Public MYOBAccrual As String
        End Class
        ''' <summary>
        ''' IndexOfEmployeeMap finds rows by Batch and EmployeeMap, and IndexOfEmployeeMYOBMap finds
        ''' them by Batch and MYOBEmployeeMap.
        ''' </summary>
        <Serializable()> Public Class clEmployeeMapping
            Protected Sub New()
            End Sub
            Public Sub New(ByVal Batch As String, ByVal EmployeeMap As String, ByVal MYOBEmployeeMap As String)
                Me.Batch = Batch
                Me.EmployeeMap = EmployeeMap
                Me.MYOBEmployeeMap = MYOBEmployeeMap
            End Sub

            Public Batch As String
            Public EmployeeMap As String
            Public MYOBEmployeeMap As String
        End Class
        ''' <summary>
        ''' Nothing here prevents two rows with the same Batch, PayGroup and ColumnName, so code
        ''' scanning Mappings meets duplicates in insertion order.
        ''' </summary>
        <Serializable()> Public Class clMapping
            Protected Sub New()
            End Sub
            Public Sub New(ByVal Batch As String, ByVal PayGroup As String, ByVal ColumnName As String, ByVal MYOBPayCategory As String)
                Me.Batch = Batch
                Me.PayGroup = PayGroup
                Me.ColumnName = ColumnName
                Me.MYOBPayCategory = MYOBPayCategory
            End Sub

            Public Batch As String
            Public PayGroup As String
            Public ColumnName As String
            Public MYOBPayCategory As String
        End Class
        ''' <summary>
        ''' IndexOfOrderNumber searches these rows by OrderNumber alone, ignoring Batch, so two
        ''' batches sharing a number resolve to whichever row comes first in the list.
        ''' </summary>
        <Serializable()> Public Class clTimesheetColOrder
            Protected Sub New()
            End Sub
            Public Sub New(ByVal Batch As String, ByVal ColumnName As String, ByVal OrderNumber As Integer)
                Me.Batch = Batch
                Me.ColumnName = ColumnName
                Me.OrderNumber = OrderNumber
            End Sub

            Public Batch As String
            Public ColumnName As String
            Public OrderNumber As Integer
        End Class

        Public Driver As String 'Accounting : Excel or MYOB

        Public CompanyFiles As List(Of clCoFile)

        Public UserID As String
        Public Password As String

        '20190621' -- R12.3
        Public UsePremier As Boolean
        Public UseEnterprise As Boolean

        Public MapPerPayGroup As List(Of clMapPerPayGroup)

        Public Mappings As List(Of clMapping)

        Public AccrualMappings As List(Of clAccrualMapping)
        Public EmployeeMappings As List(Of clEmployeeMapping)

        Public TimesheetColumnOrder As List(Of clTimesheetColOrder)
        Public TimesheetColumnCount As Integer

        Public DoNotUpdateHourlyRates As Boolean
        '20120703'
        Public UpdateRatesInXero As Boolean
        '20120704'
        Public OnlyCheckHourlyRates As Boolean


        '20120605' -- need to keep string properties Public
        Private msPremierConnectType As String
        ''' <summary>
        ''' Nothing and "" both read back as string-table text 386724, while the setter stores the
        ''' raw value; so a read never yields an empty string, and assigning "" and then reading
        ''' returns the table text.
        ''' </summary>
        Public Property PremierConnectType As String
            Get
                Select Case True
                    Case Me.msPremierConnectType Is Nothing
                        Return StringTable.StringTable.GetMessageText(386724)
                    Case Me.msPremierConnectType = ""
                        Return StringTable.StringTable.GetMessageText(386724)
                End Select

                Return Me.msPremierConnectType
            End Get
            Set(ByVal tCred As String)
                Me.msPremierConnectType = tCred
            End Set
        End Property

        Public AllocTSToDay As Boolean
        Public ByDepartment As Boolean
        Public ByRole As Boolean

        Public NoNegOneTS As Boolean
        Public DefaultJobCode As String

        '20090521
        Public PromptCred As Boolean

        '20090523
        Public UseManualXeroAuth As Boolean

        '20090528
        Public UseFullManualXeroAuth As Boolean

        '20110409
        Public CreateXeroEntriesIndividually As Boolean

        '20110524
        Public EnableSuppliers As Boolean

        '20120426'
        Public MyMYOBEmail As String
        Public MyMYOBPassword As String
        Public UseMYOBCloud As Boolean

        '20120613'
        Public RemoteIPAddress As String
        '20120613'

        '20180116'
        Public RequestTimeoutSeconds As Integer
        Public EnableTimeout As Boolean
        Public SplitTimesheetBatches As Integer
        Public EnableTimesheetBatchOverride As Boolean
        Public TimesheetStatus As String
        '20180116'

        '20180409'
        Public JobMapping As enmJobMapping
        '20180409'

        '20180909'
        Public EmpJobCost As Boolean
        '20180909'

        Default Public Property DBPerPayGroup(ByVal Batch As String) As Boolean
            Get
                ' Returns the flag of the first row with this Batch, and True for a batch with no
                ' row; e.g. with one row A=False, settings("A") is False and settings("B") is
                ' True.
                Dim n As Integer
                For n = 0 To Me.MapPerPayGroup.Count - 1
                    If Me.MapPerPayGroup.Item(n).Batch = Batch Then
                        Return Me.MapPerPayGroup.Item(n).MapPerPayGroup
                    End If
                Next

                Return True
            End Get
            Set(ByVal value As Boolean)
                ' Overwrites the first row with this Batch, or else appends one, so assignments
                ' through this property never add a second row for a listed batch; setting True
                ' for an unseen batch still adds a row although the getter already read True.
                Dim n As Integer
                For n = 0 To Me.MapPerPayGroup.Count - 1
                    If Me.MapPerPayGroup.Item(n).Batch = Batch Then
                        Me.MapPerPayGroup.Item(n).MapPerPayGroup = value
                        Return
                    End If
                Next

                Dim Item As New clMapPerPayGroup
                Item.Batch = Batch
                Item.MapPerPayGroup = value
                Me.MapPerPayGroup.Add(Item)
            End Set
        End Property

        Public Function IndexOfOrderNumber(ByVal OrderNumber As Integer) As Integer
            Dim n As Integer
            ' Returns the first index with this OrderNumber across all batches, or -1 when the
            ' list has none.
            For n = 0 To Me.TimesheetColumnOrder.Count - 1
                If Me.TimesheetColumnOrder.Item(n).OrderNumber = OrderNumber Then
                    Return n
                End If
            Next

            Return -1
        End Function
        Public Function IndexOfEmployeeMap(ByVal EmployeeMap As String, ByVal Batch As String) As Integer
            Dim n As Integer
            ' Batch and EmployeeMap must both match; the first such index is returned, or -1.
            For n = 0 To Me.EmployeeMappings.Count - 1
                If Me.EmployeeMappings.Item(n).Batch = Batch Then
                    If Me.EmployeeMappings.Item(n).EmployeeMap = EmployeeMap Then
                        Return n
                    End If
                End If
            Next

            Return -1
        End Function
        Public Function IndexOfEmployeeMYOBMap(ByVal MYOBEmployeeMap As String, ByVal Batch As String, ByVal GroupCols As List(Of String)) As Integer
            Dim n As Integer
            For n = 0 To Me.EmployeeMappings.Count - 1
                If Me.EmployeeMappings.Item(n).Batch = Batch Then
                    ' An empty GroupCols means no filter; otherwise a row counts only if its
                    ' MYOBEmployeeMap is in GroupCols, e.g. GroupCols {"X"} finds a row mapped to
                    ' "X" but returns -1 for a row mapped to "Y".
                    If GroupCols.Count = 0 OrElse (GroupCols.Contains(Me.EmployeeMappings.Item(n).MYOBEmployeeMap)) Then
                        If Me.EmployeeMappings.Item(n).MYOBEmployeeMap = MYOBEmployeeMap Then
                            Return n
                        End If
                    End If
                End If
            Next

            Return -1
        End Function
        Public Function IndexOfCompanyFile(ByVal SiteName As String) As Integer
            ' A Nothing CompanyFiles is replaced with an empty list before the scan, so this
            ' lookup can alter the settings and then return -1.
            If Me.CompanyFiles Is Nothing Then
                Me.CompanyFiles = New List(Of clCoFile)
            End If

            Dim n As Integer
            For n = 0 To Me.CompanyFiles.Count - 1
                If Me.CompanyFiles.Item(n).SiteName = SiteName Then
                    Return n
                End If
            Next

            Return -1
        End Function
    End Class

    Public RalderexServerName As String
    Public UsingRalderex As Boolean
    Public UsingPOSInterface As Boolean
    Public POSInterfaceSettings As POSSalesSettings

    Public SMSInfo As List(Of clSMSInfo)

    ''' <summary>
    ''' Meridian feeds both group-translate methods, and StoreMapping feeds the site and location
    ''' lookups; no method here reads their Parallel counterparts.
    ''' </summary>
    Public Meridian As List(Of clTranslate)
    Public ParallelMeridian As List(Of clTranslate)
    Public StoreMapping As List(Of clStoreMapping)
    Public ParallelStoreMapping As List(Of clStoreMapping)

    ''' <summary>
    ''' Two independent settings trees; GetMeridienLocations accepts either one through its
    ''' PayrollSettings argument, while the other methods here read neither.
    ''' </summary>
    Public MYOB As MyobSettings
    Public Parallel As MyobSettings

    Public Roster As clRoster

    Public SetupComplete As Boolean

    '20110530'
    Public DollarsOnTSSummary As Boolean
    Public HrsAndCodesOnTSSummary As Boolean
    Public PayGroupOnTSSummary As Boolean
    Public MinimumHoursOnTSSummary As Boolean

    '20110921
    Public JobCostByRole As Boolean

    '20160330'
    Public ListOF_CustomAccrualImportLayout As List(Of clsGenericAccrImport.clsFileMapping)
    '20160422'
    Public ParallelListOF_CustomAccrualImportLayout As List(Of clsGenericAccrImport.clsFileMapping)

    '20170814'
    Public Audit As clAudit

    ''' <summary>
    ''' General number settings; RoundingString formats the amounts in the budget grids.
    ''' </summary>
    Public [System] As clSystem

    ''' <summary>
    ''' The default "0.00", applied as a custom numeric format, always shows two decimals, e.g. 3
    ''' gives "3.00" and 12.5 gives "12.50".
    ''' </summary>
    <Serializable()> Public Class clSystem
        Sub New()
            Me.RoundingString = "0.00"
        End Sub

        Public RoundingString As String
    End Class

#Region " Methods "

    ''' <summary>
    ''' Returns the PayGroup of the first Meridian row whose keys match and whose group exists in
    ''' PayGroups, else ""; e.g. EmployType "casual", JobClass "" and a row CAS/any/Retail with
    ''' Retail present give "Retail".
    ''' </summary>
    Public Function MeridianGroupTranslate(ByVal PayGroups As clGroups.clPayGroup, ByVal JobClass As String, ByVal EmployType As String) As String
        If Me.Meridian Is Nothing Then
            Me.Meridian = New List(Of clTranslate)
        End If

        Dim nMeridianGroupTranslate As String
        nMeridianGroupTranslate = ""

        Dim nCount, n As Integer
        nCount = Me.Meridian.Count - 1
        For n = 0 To nCount
            ' EmployType is upper-cased but EmployTypePrefix is used as stored, so only a prefix
            ' written in upper case can match.
            If EmployType.ToUpper.StartsWith(Me.Meridian.Item(n).EmployTypePrefix) Then
                ' An empty JobClass accepts the row whatever its JobClassContains; otherwise both
                ' sides are upper-cased, so this test ignores case.
                If JobClass = "" OrElse JobClass.ToUpper.Contains(Me.Meridian.Item(n).JobClassContains.ToUpper) Then
                    'check for payroll group existance.
                    If PayGroups.IndexOfGroup(Me.Meridian.Item(n).PayGroup) = -1 Then
                        ' A row naming a pay group that PayGroups lacks is skipped, letting a
                        ' later row supply a group that does exist.
                        Continue For
                    End If

                    nMeridianGroupTranslate = Me.Meridian.Item(n).PayGroup
                    ' The first qualifying row wins, so row order in Meridian sets the priority
                    ' between overlapping rules.
                    Exit For
                End If
            End If
        Next

        Return nMeridianGroupTranslate
    End Function
    ''' <summary>
    ''' Scans Meridian like MeridianGroupTranslate, but EmployTypePrefix may appear anywhere in the
    ''' upper-cased EmployType, and an empty JobClass has no special case: "".Contains succeeds only
    ''' for a row whose JobClassContains is also empty.
    ''' </summary>
    Public Function AttacheGroupTranslate(ByVal PayGroups As clGroups.clPayGroup, ByVal JobClass As String, ByVal EmployType As String) As String
        If Me.Meridian Is Nothing Then
            Me.Meridian = New List(Of clTranslate)
        End If

        Dim nAttacheGroupTranslate As String
        nAttacheGroupTranslate = ""

        Dim nCount, n As Integer
        nCount = Me.Meridian.Count - 1
        For n = 0 To nCount
            If EmployType.ToUpper.Contains(Me.Meridian.Item(n).EmployTypePrefix) Then
                If JobClass.ToUpper.Contains(Me.Meridian.Item(n).JobClassContains.ToUpper) Then
                    'check for payroll group existance.
                    If PayGroups.IndexOfGroup(Me.Meridian.Item(n).PayGroup) = -1 Then
                        Continue For
                    End If

                    ' As above, the first row that passes all three tests decides the result, and
                    ' "" is returned when none does.
                    nAttacheGroupTranslate = Me.Meridian.Item(n).PayGroup
                    Exit For
                End If
            End If
        Next

        Return nAttacheGroupTranslate
    End Function
    Public Function GetSiteListFromStoreMappings(ByVal PayrollFormat As enmPayrollFormat) As List(Of String)
        Dim SiteList As New List(Of String)
        ' For these formats the list is GarviDex.Sites as is, duplicates included. Otherwise it
        ' holds each distinct SiteName from StoreMapping in first-seen order, and it is empty when
        ' StoreMapping is Nothing.
        Select Case PayrollFormat
            Case enmPayrollFormat.MICROPAY_MERIDIAN, enmPayrollFormat.ATTACHE_SINGLE_FILE, enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                Dim nIndex As Integer
                For nIndex = 0 To GarviDex.Sites.Count - 1
                    SiteList.Add(GarviDex.Sites.Item(nIndex).SiteName)
                Next
            Case Else
                If Not Me.StoreMapping Is Nothing Then
                    Dim nIndex As Integer
                    For nIndex = 0 To Me.StoreMapping.Count - 1
                        ' List.Contains compares strings ordinally, so two names differing only in
                        ' case are kept as separate sites.
                        If Not SiteList.Contains(Me.StoreMapping.Item(nIndex).SiteName) Then
                            SiteList.Add(Me.StoreMapping.Item(nIndex).SiteName)
                        End If
                    Next
                End If
        End Select

        Return SiteList
    End Function
    ''' <summary>
    ''' For the three listed formats the result comes from PayrollSettings' company files, not
    ''' StoreMapping: at most one row, with MeridianLocation taken from CompanyFile and Prefix left
    ''' unset; other formats return every StoreMapping row for the site, each passed through
    ''' _comodMain.Clone.
    ''' </summary>
    Public Function GetMeridienLocations(ByVal SiteName As String, ByVal PayrollFormat As enmPayrollFormat, ByVal PayrollSettings As MyobSettings) As List(Of clStoreMapping)
        Dim StoreMap As New List(Of clStoreMapping)
        Select Case PayrollFormat
            Case enmPayrollFormat.MICROPAY_MERIDIAN, enmPayrollFormat.ATTACHE_SINGLE_FILE, enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                Dim nIndex As Integer

                ' IndexOfCompanyFile may replace a Nothing CompanyFiles on the passed settings
                ' with an empty list as a side effect.
                nIndex = PayrollSettings.IndexOfCompanyFile(SiteName)

                ' A site without a company file gives an empty list, never Nothing.
                If nIndex <> -1 Then
                    Dim Item As New clStoreMapping
                    Item.MeridianLocation = PayrollSettings.CompanyFiles.Item(nIndex).CompanyFile
                    Item.SiteName = PayrollSettings.CompanyFiles.Item(nIndex).SiteName
                    StoreMap.Add(Item)
                End If
            Case Else
                If Not Me.StoreMapping Is Nothing Then
                    Dim nIndex As Integer
                    For nIndex = 0 To Me.StoreMapping.Count - 1
                        If Me.StoreMapping.Item(nIndex).SiteName = SiteName Then
                            StoreMap.Add(_comodMain.Clone(Me.StoreMapping(nIndex)))
                        End If
                    Next
                End If
        End Select

        Return StoreMap
    End Function
    ''' <summary>
    ''' The location match ignores case; the first matching row whose SiteName is found in
    ''' GarviDex.Sites supplies the returned full name, the prefix and the site index, and "" is
    ''' returned when no row qualifies.
    ''' </summary>
    Public Function GetFullStoreNameAndPrefix(ByVal FromMeridianLocation As String, ByRef outPrefix As String, ByRef outSiteIndex As Integer) As String
        Dim nStoreName As String
        nStoreName = ""

        If Me.StoreMapping Is Nothing Then
            Me.StoreMapping = New List(Of clStoreMapping)
        End If

        Dim i As Integer
        i = 0

        Do While (i <= Me.StoreMapping.Count - 1)
            If (CStr(Me.StoreMapping.Item(i).MeridianLocation).ToUpper = FromMeridianLocation.ToUpper) Then
                ' outPrefix is written on any location match, even when the site is missing from
                ' GarviDex.Sites. The search then moves on to later rows, and outPrefix is reset to
                ' "" if none resolves.
                outPrefix = Me.StoreMapping.Item(i).Prefix

                Dim nSiteIndex As Integer
                nSiteIndex = GarviDex.Sites.IndexOf(Me.StoreMapping.Item(i).SiteName)

                If nSiteIndex <> -1 Then
                    ' outSiteIndex is written only here, so on a miss the caller's variable keeps
                    ' whatever it held before the call.
                    outSiteIndex = nSiteIndex
                    nStoreName = GarviDex.Sites.Item(nSiteIndex).FullSiteName
                    Return nStoreName
                End If
            End If
            i = (i + 1)
        Loop

        outPrefix = ""

        Return nStoreName
    End Function
    ''' <summary>
    ''' Makes two passes over StoreMapping: the first prefers a row for the site whose trimmed,
    ''' upper-cased Prefix equals string-table text 6958, and only when none exists does the second
    ''' take the first row for the site whatever its Prefix.
    ''' </summary>
    Public Function GetTABSEntity(ByVal FromSiteName As String, ByRef outLocationId As String) As String
        Dim nFullTAB As String
        nFullTAB = ""

        If Me.StoreMapping Is Nothing Then
            Me.StoreMapping = New List(Of clStoreMapping)
        End If

        Dim i As Integer
        i = 0

        Do While (i <= Me.StoreMapping.Count - 1)
            If (CStr(Me.StoreMapping.Item(i).SiteName) = FromSiteName) Then
                If (CStr(Me.StoreMapping.Item(i).Prefix.Trim).ToUpper = StringTable.StringTable.GetMessageText(6958)) Then
                    ' Prefix is trimmed only for the comparison above; outLocationId receives the
                    ' value as stored.
                    outLocationId = Me.StoreMapping.Item(i).Prefix
                    nFullTAB = Me.StoreMapping.Item(i).MeridianLocation
                    Return nFullTAB
                End If
            End If

            i = (i + 1)
        Loop

        Dim j As Integer
        j = 0

        Do While (j <= Me.StoreMapping.Count - 1)
            If (CStr(Me.StoreMapping.Item(j).SiteName) = FromSiteName) Then
                outLocationId = Me.StoreMapping.Item(j).Prefix
                nFullTAB = Me.StoreMapping.Item(j).MeridianLocation
                Return nFullTAB
            End If

            j = (j + 1)
        Loop

        ' With no row for the site the result is "", and outLocationId is left as the caller
        ' passed it.
        Return nFullTAB
    End Function
    ''' <summary>
    ''' Lists the SiteName of each row whose MeridianLocation equals TABSEntity, in StoreMapping
    ''' order; e.g. matching rows S1, S2, S1 give S1, S2 with UniqueOnly True and S1, S2, S1 with
    ''' UniqueOnly False.
    ''' </summary>
    Public Function GetAllSitesWithTABSEntity(ByVal TABSEntity As String, ByVal UniqueOnly As Boolean) As List(Of String)
        If Me.StoreMapping Is Nothing Then
            Me.StoreMapping = New List(Of clStoreMapping)
        End If

        Dim Sites As New List(Of String)

        Dim n As Integer
        For n = 0 To Me.StoreMapping.Count - 1
            If Me.StoreMapping.Item(n).MeridianLocation = TABSEntity Then
                ' OrElse skips the Contains check when UniqueOnly is False, so duplicates are only
                ' looked for when they are to be dropped.
                If Not UniqueOnly OrElse Not Sites.Contains(Me.StoreMapping.Item(n).SiteName) Then
                    Sites.Add(Me.StoreMapping.Item(n).SiteName)
                End If
            End If
        Next

        Return Sites
    End Function
#End Region

End Class
End Namespace
