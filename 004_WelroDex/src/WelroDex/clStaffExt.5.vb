' Keeps per-staff settings in the Items list of Entry records, each keyed by Code, and exposes
' each setting as a property indexed by staff code. Every getter scans Items from the start and
' reads the first entry whose Code matches, and falls back to a fixed default when none does. The
' rate, mobile-clock flag, username and password setters add a new Entry when no code matches. The
' start-date, leave-length, contact and shift-limit setters only change entries that already exist
' and ignore unknown codes, so for a new staff code one of the adding setters must run first.
Namespace WelroDex
    Partial Public Class clStaffExt

        Public Property RateLastTS(ByVal StaffCode As String) As Single
            Get
                ' When no Code matches, control falls out of the loop and the getter returns the
                ' Single default of 0.
                For Index As Integer = 0 To Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        Return Items(Index).RateLastTS
                    End If
                Next
            End Get
            Set(value As Single)
                ' Only the first match is updated before returning, and a new Entry holding just
                ' Code and this value is built only when the scan finds nothing. A second set for
                ' the same code therefore updates that entry rather than adding a duplicate.
                Dim Staff As Entry
                For Index As Integer = 0 To Me.Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        Items(Index).RateLastTS = value
                        Return
                    End If
                Next
                Staff = New Entry
                Staff.Code = StaffCode
                Staff.RateLastTS = value
                Items.Add(Staff)
            End Set
        End Property

        Public Property AllowMobileClock(ByVal StaffCode As String) As Boolean
            Get
                For I As Integer = 0 To Items.Count - 1
                    If Items(I).Code = StaffCode Then
                        Return Items(I).AllowMobileClock
                    End If
                Next
                Return False
            End Get
            Set(value As Boolean)
                Dim Staff As Entry
                For I As Integer = 0 To Items.Count - 1
                    If Items(I).Code = StaffCode Then
                        Items(I).AllowMobileClock = value
                        Return
                    End If
                Next
                ' The new Entry carries only Code and this flag, and every other setting keeps its
                ' Entry default until set.
                Staff = New Entry
                Staff.Code = StaffCode
                Staff.AllowMobileClock = value
                Items.Add(Staff)
            End Set
        End Property

        Public Property MobileClockUsername(ByVal StaffCode As String) As String
            Get
                For Index As Integer = 0 To Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        ' A Nothing username in the entry becomes an empty string, so callers get
                        ' "" both for an unknown code and for an unset username.
                        Return If(IsNothing(Items(Index).MobileClockUsername), "", Items(Index).MobileClockUsername)
                    End If
                Next
                Return ""
            End Get
            Set(value As String)
                Dim I As Integer
                Dim Staff As Entry
                For I = 0 To Items.Count - 1
                    If Items(I).Code = StaffCode Then
                        Items(I).MobileClockUsername = value
                        Return
                    End If
                Next
                Staff = New Entry
                Staff.Code = StaffCode
                Staff.MobileClockUsername = value
                Items.Add(Staff)
            End Set
        End Property

        Public Property MobileClockPassword(ByVal StaffCode As String) As String
            Get
                For Index As Integer = 0 To Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        ' The stored value is returned as is, without the Nothing-to-empty
                        ' conversion the username getter applies.
                        Return Items(Index).MobileClockPassword
                    End If
                Next
                Return ""
            End Get
            Set(value As String)
                Dim Staff As Entry
                For I As Integer = 0 To Items.Count - 1
                    If Items(I).Code = StaffCode Then
                        Items(I).MobileClockPassword = value
                        Return
                    End If
                Next
                Staff = New Entry
                Staff.Code = StaffCode
                Staff.MobileClockPassword = value
                Items.Add(Staff)
            End Set
        End Property

        Public Property StartDateSet(ByVal StaffCode As String) As Boolean
            Get
                For Index As Integer = 0 To Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        Return Items(Index).StartDateSet
                    End If
                Next
                Return False
            End Get
            Set(value As Boolean)
                ' Unlike the rate and mobile-clock setters, this creates no Entry, so a value for
                ' an unknown code is dropped without notice.
                For Index As Integer = 0 To Me.Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        Items(Index).StartDateSet = value
                        Return
                    End If
                Next
                Return
            End Set
        End Property

        Public Property StartDate(ByVal StaffCode As String) As DateTime
            Get
                For Index As Integer = 0 To Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        Return Items(Index).StartDate
                    End If
                Next
                ' MinValue is returned for an unknown code, and it can't be told apart from a
                ' stored MinValue.
                Return DateTime.MinValue
            End Get
            Set(value As DateTime)
                For Index As Integer = 0 To Me.Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        Items(Index).StartDate = value
                        Return
                    End If
                Next
                Return
            End Set
        End Property

        Public Property LengthofWorkDayForLeave(ByVal StaffCode As String) As Single
            Get
                For Index As Integer = 0 To Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        Return Items(Index).LengthofWorkDayForLeave
                    End If
                Next
                ' An unknown code reads as 0, the same as a stored length of 0.
                Return 0
            End Get
            Set(value As Single)
                ' An unknown code is ignored here too, and no Entry is added.
                For Index As Integer = 0 To Me.Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        Items(Index).LengthofWorkDayForLeave = value
                        Return
                    End If
                Next
            End Set
        End Property

        Public Property StaffContactInfo(ByVal StaffCode As String) As ContactInfo
            Get
                For Index As Integer = 0 To Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        ' Only the first ContactInfo in the entry's list is exposed, and later
                        ' elements are never read here.
                        If Items(Index).ContactInfo IsNot Nothing AndAlso Items(Index).ContactInfo.Count > 0 Then Return Items(Index).ContactInfo(0)
                        ' A new empty ContactInfo is returned instead of Nothing but is not
                        ' stored, so changing it leaves the entry unchanged unless it is assigned
                        ' back through the setter.
                        Return New ContactInfo()
                    End If
                Next
                Return New ContactInfo()
            End Get

            Set(value As ContactInfo)
                ' The loop has no Return, so every entry with this Code gets the value, not just
                ' the first one.
                For Index As Integer = 0 To Me.Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        ' The list is created when missing so that slot 0 can be filled. An empty
                        ' list gets the value appended, and otherwise slot 0 is replaced while
                        ' later elements stay.
                        If Items(Index).ContactInfo Is Nothing Then
                            Items(Index).ContactInfo = New List(Of ContactInfo)
                        End If
                        If Items(Index).ContactInfo.Count = 0 Then
                            Items(Index).ContactInfo.Add(value)
                        Else
                            Items(Index).ContactInfo(0) = value
                        End If
                    End If
                Next
                Return
            End Set
        End Property

        Public Property ShiftLimitPerWeekSet(ByVal StaffCode As String) As Boolean
            Get
                For Index As Integer = 0 To Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        Return Items(Index).ShiftLimitPerWeekSet
                    End If
                Next
                Return False
            End Get
            Set(value As Boolean)
                ' Only an existing entry is changed, and an unknown code leaves Items untouched.
                For Index As Integer = 0 To Me.Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        Items(Index).ShiftLimitPerWeekSet = value
                        Return
                    End If
                Next
            End Set
        End Property

        Public Property ShiftLimitPerWeek(ByVal StaffCode As String) As Integer
            Get
                For Index As Integer = 0 To Items.Count - 1
                    If Items(Index).Code = StaffCode Then
                        Return Items(Index).ShiftLimitPerWeek
                    End If
                Next
                Return 0
            End Get
            Set(value As Integer)
                ' Exit For stops at the first match, which has the same effect as Return in the
                ' other setters, and unknown codes are ignored.
                For i As Integer = 0 To Me.Items.Count - 1
                    If Me.Items(i).Code = StaffCode Then
                        Items(i).ShiftLimitPerWeek = value
                        Exit For
                    End If
                Next
            End Set
        End Property

    End Class
End Namespace
