' Plain data classes model roster-service replies: a paged list of roster types, a paged list of
' rosters, and a single roster. Each reply carries a success flag beside its payload. Roster keeps
' start and end times as raw strings and parses them only when StrictLocal_time_start or
' StrictLocal_time_end is called. SSRosterList._RostersByDate builds on that parsing to group its
' rosters by start day. The classes hold no shared state and need no call order.
Imports WLAPI2 = ObsaTo.wfc_2_1PortClient
Imports System.ServiceModel

Namespace WelroDex.LorvoNo.ssClasses

    ''' <summary>
    ''' Roster.roster_type refers to this namespace-level class, not to the nested
    ''' SSRosterList.RosterType, which also carries company_id.
    ''' </summary>
    Public Class RosterType

        Private _colour As String

        Public Property roster_type_id As Int32
        Public Property name As String
        ''' <summary>
        ''' The setter stores the value as given, so a Nothing colour stays Nothing rather than
        ''' becoming an empty string.
        ''' </summary>
        Public Property colour As String
            Set(value As String)
                If IsNothing(value) Then
                    _colour = Nothing
                Else
                    _colour = value
                End If
            End Set
            Get
                Return _colour
            End Get
        End Property
        Public Property allow_bookings As Boolean

    End Class

    ''' <summary>
    ''' Paging counts and the owning company sit beside the roster_types page, so a caller can tell
    ''' how many rows exist beyond this page.
    ''' </summary>
    Public Class RosterTypesList

        Private _page_number As Int32
        Private _rows_per_page As Int32
        Private _total_rows As Int32
        Private _company_id As Int32

        Public Property success As Boolean
        ''' <summary>
        ''' An Int32 never tests as Nothing through IsNothing, so each of these setters always
        ''' stores the value it gets, and an unset value reads 0.
        ''' </summary>
        Public Property page_number As Int32
            Set(value As Int32)
                If IsNothing(value) Then
                    _page_number = Nothing
                Else
                    _page_number = value
                End If
            End Set
            Get
                Return _page_number
            End Get
        End Property
        Public Property rows_per_page As Int32
            Set(value As Int32)
                If IsNothing(value) Then
                    _rows_per_page = Nothing
                Else
                    _rows_per_page = value
                End If
            End Set
            Get
                Return _rows_per_page
            End Get
        End Property
        Public Property total_rows As Int32
            Set(value As Int32)
                If IsNothing(value) Then
                    _total_rows = Nothing
                Else
                    _total_rows = value
                End If
            End Set
            Get
                Return _total_rows
            End Get
        End Property
        Public Property company_id As Int32
            Set(value As Int32)
                If IsNothing(value) Then
                    _company_id = Nothing
                Else
                    _company_id = value
                End If
            End Set
            Get
                Return _company_id
            End Get
        End Property
        Public Property roster_types As List(Of RosterType)

    End Class

    Public Class SSRosterList

        Private _page_number As Int32

        Public Property success As Boolean
        Public Property page_number As Int32
            Set(value As Int32)
                If IsNothing(value) Then
                    _page_number = Nothing
                Else
                    _page_number = value
                End If
            End Set
            Get
                Return _page_number
            End Get
        End Property
        Public Property rows_per_page As Int32
        Public Property rosters As List(Of Roster)

        ''' <summary>
        ''' Groups rosters by the calendar day of their parsed start time. SortedList keeps the day
        ''' keys in ascending order, and each day's list keeps the rosters in their original order.
        ''' For example, rosters starting at 17:00 and 09:00 on the same day, in that order, share
        ''' one key and stay 17:00 then 09:00. An empty list gives an empty result, and a Nothing
        ''' list throws a NullReferenceException when Count is read.
        ''' </summary>
        Public Function _RostersByDate() As SortedList(Of Date, List(Of Roster))
            Dim r As New SortedList(Of Date, List(Of Roster))
            For i As Integer = 0 To rosters.Count - 1
                ' Each roster's time_start is parsed here, so a missing or malformed value throws
                ' and aborts the whole grouping.
                Dim dat As Date = rosters(i).StrictLocal_time_start.Date
                If Not r.ContainsKey(dat) Then
                    r.Add(dat, New List(Of Roster))
                End If
                r(dat).Add(rosters(i))
            Next
            Return r
        End Function

        ''' <summary>
        ''' This nested type is named SSRosterList.RosterType from outside the class and is separate
        ''' from the namespace-level RosterType.
        ''' </summary>
        Public Class RosterType

            Private _colour As String
            Private _company_id As Int32
            Private _name As String
            Private _roster_type_id As Int32

            Public Property allow_bookings As Boolean
            Public Property colour As String
                Set(value As String)
                    If IsNothing(value) Then
                        _colour = Nothing
                    Else
                        _colour = value
                    End If
                End Set
                Get
                    Return _colour
                End Get
            End Property
            Public Property company_id As Int32
                Set(value As Int32)
                    If IsNothing(value) Then
                        _company_id = Nothing
                    Else
                        _company_id = value
                    End If
                End Set
                Get
                    Return _company_id
                End Get
            End Property
            Public Property name As String
                Set(value As String)
                    If IsNothing(value) Then
                        _name = Nothing
                    Else
                        _name = value
                    End If
                End Set
                Get
                    Return _name
                End Get
            End Property
            Public Property roster_type_id As Int32
                Set(value As Int32)
                    If IsNothing(value) Then
                        _roster_type_id = Nothing
                    Else
                        _roster_type_id = value
                    End If
                End Set
                Get
                    Return _roster_type_id
                End Get
            End Property

        End Class

    End Class

    Public Class SSRoster

        Public Property success As Boolean
        Public Property roster As Roster

    End Class

    Public Class Roster

        Private _roster_id As Int32
        Private _time_end As String

        Public Property company_id As Int32
        Public Property duration As Int32
        Public Property operator_id As Int32
        ''' <summary>
        ''' The property starts at -1 and keeps that value unless it is assigned, unlike the other
        ''' Int32 properties, which start at 0.
        ''' </summary>
        Public Property dome_operator_id As Int32 = -1
        Public Property roster_id As Int32
            Set(value As Int32)
                If IsNothing(value) Then
                    _roster_id = Nothing
                Else
                    _roster_id = value
                End If
            End Set
            Get
                Return _roster_id
            End Get
        End Property
        Public Property roster_type As RosterType
        Public Property roster_type_id As Int32
        Public Property time_end As String
            Set(value As String)
                If IsNothing(value) Then
                    _time_end = Nothing
                Else
                    _time_end = value
                End If
            End Set
            Get
                Return _time_end
            End Get
        End Property
        ''' <summary>
        ''' The string is kept unparsed, so its format is checked only when StrictLocal_time_start
        ''' runs.
        ''' </summary>
        Public Property time_start As String

        ''' <summary>
        ''' DateTimeOffset.Parse reads any offset in the string, and .DateTime then drops that
        ''' offset without converting the time. A value ending 09:00:00+10:00 therefore gives 09:00,
        ''' with an Unspecified Kind. A Nothing string throws an ArgumentNullException, and text
        ''' that cannot be parsed throws a FormatException.
        ''' </summary>
        Public Function StrictLocal_time_start() As DateTime
            Return DateTimeOffset.Parse(time_start).DateTime
        End Function

        ''' <summary>
        ''' Same parsing as StrictLocal_time_start, applied to time_end.
        ''' </summary>
        Public Function StrictLocal_time_end() As DateTime
            Return DateTimeOffset.Parse(time_end).DateTime
        End Function

    End Class

End Namespace
