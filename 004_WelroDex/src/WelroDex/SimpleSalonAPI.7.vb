' Holds plain data types for salon operators and rosters, nested inside SimpleSalonAPI and its
' SSoperators class. Operator keeps each value in a private field behind a get/set property, and
' none of these properties check the value. Roster stores its start and end times as text and
' turns them into DateTime only when asked. SSRoster wraps one Roster with a success flag.
' SSRosterList carries a page of rosters with paging numbers and can group that page by calendar
' day, using each Roster's start-time parsing.
Namespace WelroDex
Partial Public Class SimpleSalonAPI

    Partial Public Class SSoperators

        Partial Public Class [Operator]
            ''' <summary>
            ''' Backing fields for the properties below. Each property reads and writes exactly one
            ''' of these fields. The property bodies, not the field names, decide which field each
            ''' value lives in, so check the property before renaming or reusing a field.
            ''' </summary>
            Private _firstnameValue As String
            Private _genderValue As String
            Private _avgClientSpendPerDay As Double
            Private _clientsPerDayValue As Integer
            Private _commissionRateProducts As Double
            Private _commissionRateVouchers As Double
            Private _targetRevenue As Double
            Private _firstName As String
            Private _levelIdValue As Integer
            Private _lastName As String
            Private _operatorIdValue As Integer
            Private _orderNumValue As Integer
            Private _employeeNumber As String
            Private _accountId As Integer
            Private _roleIdValue As Integer
            Private _showOnAppointmentPage As Boolean
            Private _isDeleted As Boolean
            Private _notes As String
            Private _currentLevel As SimpleSalonAPI.SSoperators.Level

            Public Property firstname As String
                Get
                    Return _firstnameValue
                End Get
                Set(value As String)
                    _firstnameValue = value
                End Set
            End Property

            Public Property gender As String
                Get
                    Return _genderValue
                End Get
                Set(value As String)
                    _genderValue = value
                End Set
            End Property

            Public Property kpi_avgclientspendperday As Double
                Get
                    Return _avgClientSpendPerDay
                End Get
                Set(value As Double)
                    _avgClientSpendPerDay = value
                End Set
            End Property

            Public Property kpi_clientsperday As Integer
                Get
                    Return _clientsPerDayValue
                End Get
                Set(value As Integer)
                    _clientsPerDayValue = value
                End Set
            End Property

            Public Property kpi_rebookrate As Double
                Get
                    Return _commissionRateProducts
                End Get
                Set(value As Double)
                    _commissionRateProducts = value
                End Set
            End Property

            Public Property kpi_retailsales As Double
                Get
                    Return _commissionRateVouchers
                End Get
                Set(value As Double)
                    _commissionRateVouchers = value
                End Set
            End Property

            Public Property kpi_wagesvssales As Double
                Get
                    Return _targetRevenue
                End Get
                Set(value As Double)
                    _targetRevenue = value
                End Set
            End Property

            ''' <summary>
            ''' Kept in _firstName, while firstname uses _firstnameValue, so the two properties hold
            ''' independent values.
            ''' </summary>
            Public Property lastname As String
                Get
                    Return _firstName
                End Get
                Set(value As String)
                    _firstName = value
                End Set
            End Property

            Public Property level_id As Integer
                Get
                    Return _levelIdValue
                End Get
                Set(value As Integer)
                    _levelIdValue = value
                End Set
            End Property

            Public Property mobile As String
                Get
                    Return _lastName
                End Get
                Set(value As String)
                    _lastName = value
                End Set
            End Property

            Public Property operator_id As Integer
                Get
                    Return _operatorIdValue
                End Get
                Set(value As Integer)
                    _operatorIdValue = value
                End Set
            End Property

            Public Property order_num As Integer
                Get
                    Return _orderNumValue
                End Get
                Set(value As Integer)
                    _orderNumValue = value
                End Set
            End Property

            Public Property phone As String
                Get
                    Return _employeeNumber
                End Get
                Set(value As String)
                    _employeeNumber = value
                End Set
            End Property

            ''' <summary>
            ''' Held as an Integer in _accountId, so any leading zeros in a PIN are not kept.
            ''' </summary>
            Public Property pin As Integer
                Get
                    Return _accountId
                End Get
                Set(value As Integer)
                    _accountId = value
                End Set
            End Property

            Public Property role_id As Integer
                Get
                    Return _roleIdValue
                End Get
                Set(value As Integer)
                    _roleIdValue = value
                End Set
            End Property

            Public Property show_on_appointment_page As Boolean
                Get
                    Return _showOnAppointmentPage
                End Get
                Set(value As Boolean)
                    _showOnAppointmentPage = value
                End Set
            End Property

            ''' <summary>
            ''' Backed by _isDeleted, and this setter is the only place in this class that changes
            ''' that field.
            ''' </summary>
            Public Property sms_appointment_updates_enabled As Boolean
                Get
                    Return _isDeleted
                End Get
                Set(value As Boolean)
                    _isDeleted = value
                End Set
            End Property

            Public Property welcome_page As String
                Get
                    Return _notes
                End Get
                Set(value As String)
                    _notes = value
                End Set
            End Property

            ''' <summary>
            ''' No copy is made here: the getter returns whatever the setter received.
            ''' </summary>
            Public Property level As SimpleSalonAPI.SSoperators.Level
                Get
                    Return _currentLevel
                End Get
                Set(value As SimpleSalonAPI.SSoperators.Level)
                    _currentLevel = value
                End Set
            End Property
        End Class

    End Class


    ''' <summary>
    ''' Describes one rostered block for an operator. The times stay as strings, so a missing or
    ''' malformed value only fails when a StrictLocal function parses it.
    ''' </summary>
    Public Class Roster
        Public Property company_id As Integer
        Public Property duration As Integer
        Public Property operator_id As Integer
        Public Property roster_id As Integer
        Public Property roster_type As SimpleSalonAPI.RosterType
        Public Property roster_type_id As Integer
        Public Property time_end As String
        Public Property time_start As String
        ''' <summary>
        ''' DateTimeOffset.Parse reads the text, and .DateTime drops the offset but keeps the clock
        ''' time as written. For example, a value ending 09:00:00+10:00 gives 09:00 with Kind
        ''' Unspecified, not converted to this machine's zone. Nothing throws ArgumentNullException,
        ''' and unparseable text throws FormatException.
        ''' </summary>
        Public Function StrictLocal_time_start() As DateTime
            Return DateTimeOffset.Parse(time_start).DateTime
        End Function
        Public Function StrictLocal_time_end() As DateTime
            Return DateTimeOffset.Parse(time_end).DateTime
        End Function
    End Class


    ''' <summary>
    ''' Result for a single roster: a success flag beside the Roster, which is Nothing until
    ''' assigned.
    ''' </summary>
    Public Class SSRoster
        Public Property success As Boolean
        Public Property roster As SimpleSalonAPI.Roster
    End Class


    ''' <summary>
    ''' One page of rosters, with page_number and rows_per_page describing where the page sits.
    ''' </summary>
    Public Class SSRosterList
        Public Property success As Boolean
        Public Property page_number As Integer
        Public Property rows_per_page As Integer
        Public Property rosters As System.Collections.Generic.List(Of SimpleSalonAPI.Roster)

        ''' <summary>
        ''' Nested here, so its full name is SSRosterList.RosterType. Roster.roster_type uses
        ''' SimpleSalonAPI.RosterType instead.
        ''' </summary>
        Public Class RosterType
            Public Property allow_bookings As Boolean
            Public Property colour As String
            Public Property company_id As Integer
            Public Property name As String
            Public Property roster_type_id As Integer
        End Class

        ''' <summary>
        ''' Groups the page by start day. Each roster's parsed start is cut to its Date and used as
        ''' the key, and the day's list is created the first time that day is seen. SortedList keeps
        ''' the days in ascending order, and rosters within a day keep their order from rosters. For
        ''' example, starts at 09:00 and 14:00 on one day and 08:00 on the next give two keys,
        ''' holding two entries and one entry. An empty list gives an empty result. If rosters is
        ''' Nothing or any time_start fails to parse, the call throws.
        ''' </summary>
        Public Function _RostersByDate() As SortedList(Of DateTime, List(Of Roster))
            Dim rsts As New SortedList(Of DateTime, List(Of Roster))
            For i As Integer = 0 To rosters.Count - 1
                ' The date comes from the offset-free clock time, so a roster near midnight is
                ' filed under the day written in its own offset, not the local day.
                Dim for_date As DateTime = rosters(i).StrictLocal_time_start.Date
                If Not rsts.ContainsKey(for_date) Then rsts.Add(for_date, New List(Of Roster))
                rsts.Item(for_date).Add(rosters(i))
            Next
            Return rsts
        End Function
    End Class

End Class
End Namespace
