' Keeps per-staff display and clocking flags in the Items list, keyed by staff code, and per-staff
' entitlement lists in the NonPayrollStaff list. Each getter scans its list in order and returns
' the first entry whose code matches. When nothing matches, a getter returns False, an empty
' string or an empty list. Most setters update the first matching entry or append a new one, so a
' setting can be written before that staff member has any entry. The two properties that take a
' clStaff.Entry check its central override flag before the local list.
Option Explicit On
Option Strict ON

Imports System.Data.SqlClient
Imports ObsaTo.Core
Imports System.Web.Script.Serialization

Namespace WelroDex
Partial Public Class clStaffExt

    Public Property HideOnClockList(StaffRec As clStaff.Entry) As Boolean

        Get

            ' A set central override wins over the local entry. The setter below never touches the
            ' override, so while the flag is set, a value written here is stored but not returned.
            If StaffRec.CentralOverrideHideOnClockListSet Then
                Return StaffRec.CentralOverrideHideOnClockListValue
            End If

            ' The search is linear and the first match wins. If duplicate codes exist, later
            ' entries are never read or updated.
            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffRec.Code Then
                    Return Items(x).HideOnClockList
                End If
            Next

            ' A staff member with no entry and no override reads as not hidden.
            Return False

        End Get

        Set
            ' This upserts: it changes the first entry with the same code, or falls through to
            ' append a new Entry carrying only the code and this flag.
            For Each tItem As Entry In Items
                If tItem.Code = StaffRec.Code Then
                    tItem.HideOnClockList = Value
                    Return
                End If
            Next

            'its not in the list so lets add it

            Dim tSTaff As New Entry

            tSTaff.Code = StaffRec.Code
            tSTaff.HideOnClockList = Value

            Items.Add(tSTaff)

        End Set

    End Property

    Public Property AlwaysShowOnEOD(StaffCode As String) As Boolean

        Get

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffCode Then
                    Return Items(x).AlwaysShowOnEOD
                End If
            Next

            ' Nothing converted to Boolean is False, so a missing entry reads as False, the same
            ' as an explicit False.
            Return Nothing

        End Get

        Set

            ' This setter follows the same update-or-append pattern used by every property here
            ' that takes a string code, so repeated sets for one code never add a second entry.
            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffCode Then
                    Items(x).AlwaysShowOnEOD = Value
                    Return
                End If
            Next

            'its not in the list so lets add it

            Dim tSTaff As New Entry

            tSTaff.Code = StaffCode
            tSTaff.AlwaysShowOnEOD = Value

            Items.Add(tSTaff)

        End Set

    End Property

    Public Property HideOnEndOfDay(StaffCode As String) As Boolean

        Get

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffCode Then
                    Return Items(x).HideOnEndOfDay
                End If
            Next

            Return Nothing

        End Get

        Set

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffCode Then
                    Items(x).HideOnEndOfDay = Value
                    Return
                End If
            Next

            'its not in the list so lets add it

            Dim tSTaff As New Entry

            tSTaff.Code = StaffCode
            tSTaff.HideOnEndOfDay = Value

            Items.Add(tSTaff)

        End Set

    End Property

    Public Property ClockWithPassword(StaffCode As String) As Boolean

        Get

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffCode Then
                    Return Items(x).ClockWithPassword
                End If
            Next

            Return Nothing

        End Get

        Set

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffCode Then
                    Items(x).ClockWithPassword = Value
                    Return
                End If
            Next

            'its not in the list so lets add it

            Dim tSTaff As New Entry

            tSTaff.Code = StaffCode
            tSTaff.ClockWithPassword = Value

            Items.Add(tSTaff)

        End Set

    End Property

    ''' <summary>
    ''' This setter follows the same pattern as HideOnClockList: the central override decides the
    ''' getter's result but is ignored when storing.
    ''' </summary>
    Public Property hideFromNonAdminUsers(StaffRec As clStaff.Entry) As Boolean

        Get

            If StaffRec.CentralOverrideHideFromNonAdminUsersSet Then
                Return StaffRec.CentralOverrideHideFromNonAdminUsersValue
            End If

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffRec.Code Then
                    Return Items(x).hideFromNonAdminUsers
                End If
            Next

            Return Nothing

        End Get

        Set

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffRec.Code Then
                    Items(x).hideFromNonAdminUsers = Value
                    Return
                End If
            Next

            'its not in the list so lets add it

            Dim tSTaff As New Entry

            tSTaff.Code = StaffRec.Code
            tSTaff.hideFromNonAdminUsers = Value

            Items.Add(tSTaff)

        End Set

    End Property

    ''' <summary>
    ''' This overload keys on a StaffListItem's code and has no central override check. Unlike the
    ''' other setters, it does not append an entry when the code is absent, so the assigned value is
    ''' dropped.
    ''' </summary>
    Public Property hideFromNonAdminUsers(StaffRec As StaffListItem) As Boolean

        Get

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffRec.Code Then
                    Return Items(x).hideFromNonAdminUsers
                End If
            Next

            Return Nothing

        End Get

        Set

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffRec.Code Then
                    Items(x).hideFromNonAdminUsers = Value
                    Return
                End If
            Next

        End Set

    End Property

    ''' <summary>
    ''' This follows the string-code pattern. An absent code reads as False and gets a new entry on
    ''' set.
    ''' </summary>
    Public Property HideOnPrintedRoster(StaffCode As String) As Boolean

        Get

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffCode Then
                    Return Items(x).HideOnPrintedRoster
                End If
            Next

            Return Nothing

        End Get

        Set

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffCode Then
                    Items(x).HideOnPrintedRoster = value
                    Return
                End If
            Next

            'its not in the list so lets add it

            Dim tSTaff As New Entry

            tSTaff.Code = StaffCode
            tSTaff.HideOnPrintedRoster = value

            Items.Add(tSTaff)

        End Set

    End Property

    ''' <summary>
    ''' The getter returns whatever GetNotEntitledTo gives for the matching clNonPayroll. With no
    ''' match, it returns a fresh empty list, so callers never get Nothing from the fallback path.
    ''' </summary>
    Public Property EntitledTo(ByVal StaffCode As String) As List(Of String)

        Get

            For x As Integer = 0 To NonPayrollStaff.Count - 1
                If NonPayrollStaff(x).StaffCode = StaffCode Then
                    Return NonPayrollStaff(x).GetNotEntitledTo()
                End If
            Next

            Return New List(Of String)

        End Get

        Set(value As List(Of String))

            ' This upserts into NonPayrollStaff rather than Items. A new clNonPayroll gets the
            ' code before SetNotEntitledTo stores the list.
            For x As Integer = 0 To NonPayrollStaff.Count - 1
                If NonPayrollStaff(x).StaffCode = StaffCode Then
                    NonPayrollStaff(x).SetNotEntitledTo(value)
                    Return
                End If
            Next

            Dim lItem As New clNonPayroll

            lItem.StaffCode = StaffCode
            lItem.SetNotEntitledTo(value)

            NonPayrollStaff.Add(lItem)

        End Set

    End Property

    ''' <summary>
    ''' Unknown codes read as an empty string. The setter only updates existing entries, so setting
    ''' this for a code with no entry has no effect.
    ''' </summary>
    Public Property EmailLastTS(StaffCode As String) As String

        Get

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffCode Then
                    Return Items(x).EmailLastTS
                End If
            Next

            Return ""

        End Get

        Set

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffCode Then
                    Items(x).EmailLastTS = value
                    Return
                End If
            Next

        End Set

    End Property

    ' Repeats RateLastTS of clStaffExt.5.vb (line 8), the copy that is built.
#If False Then
    ''' <summary>
    ''' For a Single, Return Nothing yields 0, so an unmatched code would read as a rate of zero.
    ''' </summary>
    Public ReadOnly Property RateLastTS(StaffCode As String) As Single

        Get

            For x As Integer = 0 To Items.Count - 1
                If Items(x).Code = StaffCode Then
                    Return Items(x).RateLastTS
                End If
            Next

            Return Nothing

        End Get

    End Property
#End If

End Class
End Namespace
