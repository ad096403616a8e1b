' Defines serializable records that hold staff data: location names with abbreviations, per-staff
' entries covering clocking, roster, hour limits, leave and emergency contacts, and non-payroll
' details with per-site Flare settings and an entitlement exclusion list. The outer class adds a
' property that reads or writes one entry's PIN flag by staff code, searching Items linearly for
' the first item whose Code matches. The records hold data and do no checking; rules such as "no
' exclusion list means entitled to everything" live in the accessors shown here.
Imports SolriNia.API
Namespace WelroDex
Partial Public Class clStaffExt

    <Serializable()> _
    Public Class clLocAbbrev

        Public Name As String
        Public Abbrev As String

        ''' <summary>
        ''' The constructor that takes no arguments is Protected, so code outside this class and its
        ''' subclasses must supply both Name and Abbrev.
        ''' </summary>
        Protected Sub New()
        End Sub

        Sub New(ByVal Name As String, ByVal Abbrev As String)
            Me.Name = Name
            Me.Abbrev = Abbrev
        End Sub
    End Class

    <Serializable()> _
    Public Class Entry
        ''' <summary>
        ''' Staff record. The two hour limits, the weekly shift limit and the start date each pair a
        ''' Boolean flag with a value, and the value counts only when its flag is True.
        ''' </summary>
        Public ScannerID As Integer
        Public Code As String
        Public Password As String
        Public KeyTagID As Long
        Public DispName As String
        Public Email As String
        Public MobileNo As String
        Public HideOnClockList As Boolean
        Public ClockWithPassword As Boolean
        Public HideOnPrintedRoster As Boolean
        Public ExcludeFromBudget As Boolean
        Public AlwaysShowOnEOD As Boolean
        Public HideOnEndOfDay As Boolean
        Public Departments As List(Of String)
        Public RateLastTS As Single
        Public EmailLastTS As String
        Public LocIDs As List(Of Integer)

        Public AllowMobileClock As Boolean
        Public MobileClockUsername As String
        Public MobileClockPassword As String
        ' Hide from view (used for admin users)
        Public hideFromNonAdminUsers As Boolean

        Public DoLimitHours As Boolean ' Limit work hours per week
        Public LimitHoursValue As Single
        Public DoMinHours As Boolean
        Public MinHoursValue As Single

        Public ShiftTemplateStartDate As DateTime
        Public ShiftTemplate As List(Of clShiftTemplate)
        Public EmployeeQualifications As List(Of clEmployeeQualifications)
        Public StartDateSet As Boolean
        Public StartDate As Date
        Public LengthofWorkDayForLeave As Single

        Public ContactInfo As List(Of ContactInfo)

        Public ShiftLimitPerWeekSet As Boolean
        Public ShiftLimitPerWeek As Integer


        Public UseNewPINAlgorithm As Boolean


        ''' <summary>
        ''' Creates the lists so callers can Add without checking for Nothing. ShiftTemplate is not
        ''' created here, so it stays Nothing until it is assigned.
        ''' </summary>
        Public Sub New()

            LocIDs = New List(Of Integer)
            DoLimitHours = False
            LimitHoursValue = 0
            DoMinHours = False
            MinHoursValue = 0
            EmployeeQualifications = New List(Of clEmployeeQualifications)
            Departments = New List(Of String)
            EmailLastTS = ""
            Me.ContactInfo = New List(Of ContactInfo)
            ShiftLimitPerWeek = 0
            ShiftLimitPerWeekSet = False
            LengthofWorkDayForLeave = 0

            UseNewPINAlgorithm = False
        End Sub

        ''' <summary>
        ''' A record displays and formats as its Code alone. The result is Nothing while Code is
        ''' unset.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Code
        End Function
    End Class

    <Serializable()> _
    Public Class ContactInfo

        Private _contactname As String
        Private _contactEmail As String
        Private _contactMobile As String
        Private _contactPhoneNumber As String
        Private _contactAddress As String
        Private _contactRelation As String

        ''' <summary>
        ''' Every field starts as an empty string, so the getters return "" for a new contact rather
        ''' than Nothing. The setters store whatever they are given, including Nothing.
        ''' </summary>
        Public Sub New()

            _contactname = ""
            _contactEmail = ""
            _contactMobile = ""
            _contactPhoneNumber = ""
            _contactAddress = ""
            _contactRelation = ""


        End Sub

        Public Property Contactname() As String
            Get
                Return _contactname
            End Get
            Set(ByVal value As String)
                _contactname = value
            End Set
        End Property

        Public Property ContactEmail() As String
            Get
                Return _contactEmail
            End Get
            Set(ByVal value As String)

                _contactEmail = value
            End Set
        End Property

        Public Property ContactMobile() As String
            Get
                Return _contactMobile
            End Get
            Set(ByVal value As String)
                _contactMobile = value

            End Set
        End Property

        Public Property ContactPhoneNumber() As String
            Get
                Return _contactPhoneNumber
            End Get
            Set(ByVal value As String)

                _contactPhoneNumber = value
            End Set
        End Property

        Public Property ContactAddress() As String
            Get
                Return _contactAddress
            End Get
            Set(ByVal value As String)

                _contactAddress = value
            End Set
        End Property

        Public Property ContactRelation() As String
            Get
                Return _contactRelation
            End Get
            Set(ByVal value As String)

                _contactRelation = value
            End Set
        End Property

    End Class

    <Serializable()> _
Partial Public Class clNonPayroll
        Public StaffCode As String
        Public Surname As String
        Public FirstName As String
        Public Sites As List(Of String)
        Public PayGroup As String
        Public BaseHourlyRate As Single
        Public FixedHours As Single
        Public UseManualMins As Boolean
        ''' <summary>
        ''' Holds 14 values, indexes 0 to 13, after the ReDim in the constructor. UseManualMins only
        ''' tells callers whether to use them.
        ''' </summary>
        Public ManualMins() As Single
        Public AltRates As List(Of clStaff.clAltRate)
        Public DOB As Date
        Public Gender As String
        ''' <summary>
        ''' Nothing means the person is entitled to everything. The EntitledTo setter sets this back
        ''' to Nothing when it removes the last exclusion.
        ''' </summary>
        Public msNotEnt As List(Of String)

        ' Flare settings
        Public Flare As List(Of clFlareSettings)

        Sub New()

            Flare = New List(Of clFlareSettings)

            ReDim ManualMins(13)
            Sites = New List(Of String)
            AltRates = New List(Of clStaff.clAltRate)
        End Sub

        ''' <summary>
        ''' Returns the index in Flare of the first entry for SiteCode, and adds a new entry at the
        ''' end if none exists. Example: with entries for "A" and "B", asking for "B" returns 1, and
        ''' asking for "C" appends an entry and returns 2. Calling it twice with the same code adds
        ''' only one entry.
        ''' </summary>
        Public Function CreateFlareSettingsIfNew(SiteCode As String) As Integer
            Dim i As Integer
            Dim tFlare As clFlareSettings

            For i = 0 To Flare.Count - 1
                If Flare(i).SiteCode = SiteCode Then
                    Return i
                End If
            Next

            tFlare = New clFlareSettings
            tFlare.SiteCode = SiteCode
            Flare.Add(tFlare)
            Return Flare.Count - 1
        End Function

        <Serializable()> _
        Partial Public Class clFlareSettings

        End Class

        ''' <summary>
        ''' Returns the stored list itself, so changes the caller makes to it change this object's
        ''' entitlements.
        ''' </summary>
        Public Function GetNotEntitledTo() As List(Of String)
            Return msNotEnt
        End Function

        ''' <summary>
        ''' Stores the caller's list by reference and does not copy it, so later EntitledTo writes
        ''' change that same list. An empty list passed in stays empty rather than becoming Nothing,
        ''' and GetNotEntitledTo then returns it as it is.
        ''' </summary>
        Public Sub SetNotEntitledTo(SetTo As List(Of String))
            If SetTo Is Nothing Then
                msNotEnt = Nothing
            Else
                msNotEnt = SetTo
            End If

        End Sub

        ''' <summary>
        ''' Reading gives False only when Entitlement appears in the exclusion list. Writing True
        ''' removes every copy of it, and writing False adds it once.
        ''' </summary>
        Public Property EntitledTo(Entitlement As String) As Boolean
            Get
                If msNotEnt Is Nothing Then Return True

                Dim i As Integer
                For i = 0 To msNotEnt.Count - 1
                    If msNotEnt(i) = Entitlement Then
                        Return False
                    End If
                Next
                Return True
            End Get
            Set(value As Boolean)
                If value Then

                    If msNotEnt Is Nothing Then Exit Property

                    Dim i As Integer
                    ' Walks backwards so RemoveAt does not shift the next item into the index just
                    ' checked. Example: {"A","A","B"} with Entitlement "A" loses both copies and
                    ' leaves {"B"}.
                    For i = msNotEnt.Count - 1 To 0 Step -1
                        If msNotEnt(i) = Entitlement Then
                            msNotEnt.RemoveAt(i)
                        End If
                    Next

                    ' Sets an emptied list back to Nothing, so "no exclusions" always reads the
                    ' same way. Setting "B" to True on {"B"} leaves msNotEnt as Nothing.
                    If msNotEnt.Count = 0 Then
                        msNotEnt = Nothing
                    End If

                Else
                    If msNotEnt Is Nothing Then
                        msNotEnt = New List(Of String)
                    End If

                    ' Returns early if the entitlement is already excluded, so writing False twice
                    ' never stores a duplicate.
                    For i As Integer = 0 To msNotEnt.Count - 1
                        If msNotEnt(i) = Entitlement Then
                            Exit Property
                        End If
                    Next


                    msNotEnt.Add(Entitlement)


                End If
            End Set
        End Property
    End Class

    ' Repeats ShiftLimitPerWeek of clStaffExt.5.vb (line 230), which is built with this Set joined to it.
#If False Then
    Public WriteOnly Property ShiftLimitPerWeek(StaffCode As String) As Integer
        Set(value As Integer)
            For i As Integer = 0 To Me.Items.Count - 1
                If Me.Items(i).Code = StaffCode Then
                    Items(i).ShiftLimitPerWeek = value
                    Exit For
                End If
            Next
        End Set
    End Property
#End If


    ''' <summary>
    ''' Acts only on the first item whose Code equals StaffCode. Reading an unknown code returns
    ''' False, the default for rtn, and writing an unknown code does nothing and raises no error.
    ''' </summary>
    Public Property UseNewPINAlgorithm(StaffCode As String) As Boolean

        Get
            Dim rtn As Boolean

            For i As Integer = 0 To Me.Items.Count - 1
                If Me.Items(i).Code = StaffCode Then
                    rtn = Me.Items(i).UseNewPINAlgorithm
                    Exit For
                End If
            Next
            Return rtn

        End Get
        Set(value As Boolean)

            For i As Integer = 0 To Me.Items.Count - 1
                If Me.Items(i).Code = StaffCode Then
                    Me.Items(i).UseNewPINAlgorithm = value
                    Exit For
                End If
            Next
        End Set
    End Property

End Class
End Namespace
