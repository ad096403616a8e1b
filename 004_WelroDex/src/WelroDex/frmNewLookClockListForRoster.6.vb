' Nested types for the roster clock-list form: a holder of two roster-entry lists, each entry
' holding an identifier, the shown name and a registration status, a comparer that orders entries
' by that name, and enums for protected options, overtime kinds and registration methods.
Option Explicit On

Imports SolriNia
Imports SolriNia.API.Interfaces
Imports ObsaTo
Imports ObsaTo.Core
Imports System.ComponentModel
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.NewLook.Colours
Imports WelroDex.NewLook.TimePicker
Imports WelroDex.NewLook
Imports WelroDex.Localisation

Namespace WelroDex
Partial Public Class frmNewLookClockListForRoster
    Inherits System.Windows.Forms.Form

    Private Class RosterListHolder
        ''' <summary>
        ''' Both lists start as Nothing because no constructor creates them, so callers must assign
        ''' lists before adding entries.
        ''' </summary>
        Public PrimaryEntries As List(Of RosterListHolder.RosterEntry)
        Public SecondaryEntries As List(Of RosterListHolder.RosterEntry)

        Public Class RosterEntry
            Public Identifier As String
            Public DisplayName As String
            Public Status As frmNewLookClockListForRoster.RegistrationStatus

            Public Sub New(ByVal entryId As String, ByVal entryName As String, ByVal entryStatus As frmNewLookClockListForRoster.RegistrationStatus)
                Identifier = entryId
                DisplayName = entryName
                Status = entryStatus
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' Orders roster entries by the name shown in the lists, case-insensitively. The secondary
    ''' list is ordered the same way.
    ''' </summary>
    Private NotInheritable Class EntryNameComparer
        Public Shared ReadOnly [Default] As New EntryNameComparer

        ''' <summary>
        ''' This matches the Comparison(Of T) shape, so it can be passed to List.Sort; for example,
        ''' "anna" and "Anna" compare as 0, and the order follows the current culture.
        ''' </summary>
        Public Function CompareEntriesByName(ByVal x As RosterListHolder.RosterEntry, ByVal y As RosterListHolder.RosterEntry) As Integer
            Return String.Compare(x.DisplayName, y.DisplayName, StringComparison.CurrentCultureIgnoreCase)
        End Function

        ''' <summary>
        ''' This only forwards to CompareEntriesByName, so both give the same order.
        ''' </summary>
        Public Function CompareEntriesByNameAlt(ByVal x As RosterListHolder.RosterEntry, ByVal y As RosterListHolder.RosterEntry) As Integer
            Return CompareEntriesByName(x, y)
        End Function
    End Class

    Public Enum AccessProtectedOptions
        ADMIN_SECTION = 0
        SUBMIT_TIME_SHEET = 1
        END_OF_DAY = 2
        STAFF_NOTES = 3
        NEW_LOOK_GENERAL = 4
        NEW_LOOK_DELETE_FINGERPRINT = 5
        NEW_LOOK_EDIT_CLOCK_TIMES = 6
    End Enum

    ''' <summary>
    ''' The values are powers of two so they can be combined, for example OVER_HOURS Or AFTER_TIME =
    ''' 5; NOT_OVERTIME (0) means no bit is set.
    ''' </summary>
    <Flags()>
    Public Enum OvertimeType
        NOT_OVERTIME = 0
        OVER_HOURS = 1
        BEFORE_TIME = 2
        AFTER_TIME = 4
    End Enum

    ''' <summary>
    ''' These are single codes, not flags; UNREGISTERED (0) is the default value of an unset Status
    ''' field.
    ''' </summary>
    Protected Enum RegistrationStatus
        UNREGISTERED = 0
        FINGERPRINT = 1
        PASSWORD = 2
        RFID = 3
        IRIS = 4
        FACE = 5
    End Enum

End Class
End Namespace
