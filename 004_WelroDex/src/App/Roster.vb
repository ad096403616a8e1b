' Groups roster data holders and thin helper functions in one module. One class wraps a single
' Roster, and the other bundles a label with roster, availability and staff objects; both can be
' built empty or from a full constructor. The helpers take loosely typed values and either pass
' them to static methods on other classes or cast them and read one member, so callers can pass
' Object values without naming concrete types.
Imports SolriNia.Core
Imports WelroDex
Imports System.Xml.Serialization
Namespace App
 Partial Module RosterHelpers
Partial Public Class AutoSaveImageAPI1
    ''' <summary>
    ''' Public field, so the parameterless constructor leaves it Nothing until a caller assigns it.
    ''' </summary>
    Public Rosterv1_0 As Roster
    Public Sub New()

    End Sub
    Public Sub New(ByVal Rosterv1_0 As Roster)
        Me.Rosterv1_0 = Rosterv1_0
    End Sub
End Class
Public Class RosterEntry
    Public Label As String
    Public Roster As clRoster
    Public Availability As clAvailability
    Public Staff As clStaff
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Stores each argument as given with no checks, so any of them may be Nothing.
    ''' </summary>
    Public Sub New(ByVal entryLabel As String, ByVal entryRoster As clRoster, ByVal entryAvailability As clAvailability, ByVal entryStaff As clStaff)
        Label = entryLabel
        Roster = entryRoster
        Availability = entryAvailability
        Staff = entryStaff
    End Sub

End Class
''' <summary>
''' Receives the day and date as text rather than as a Date value.
''' </summary>
Public Delegate Sub DateSelectedHandler(ByVal DayText As String, ByVal DateText As String)

    Friend Function CompareDates(ByVal first As Date, ByVal second As Date) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CompareDates(first, second)
    End Function

    Friend Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    Friend Function CountStaffEntries(ByVal entries As Object) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CountStaffEntries(entries)
    End Function

    Friend Function GetOverlapMinutes(ByVal a As Object, ByVal b As Object) As Integer
        Return Global.WelroDex.RosterStripAPIv1_0.GetOverlapMinutes(a, b)
    End Function

    Friend Function ParseDate(ByVal a As Object) As Date
        Return Global.RosterPrinting2.RosterPrintHelper.ParseDate(a)
    End Function

    Friend Function UseCustomisedAward(ByVal sheet As Object, ByVal award As Object) As Object
        Return Global.CompilerShims.RosterHelpers.UseCustomisedAward(sheet, award)
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException unless timesheets is a TimesheetList, and index goes
    ''' straight to the list's indexer, so its range rules apply.
    ''' </summary>
    Friend Function GetTimesheetAt(ByVal timesheets As Object, ByVal index As Integer) As Object
        Return DirectCast(timesheets, ObsaTo.Core.TimesheetList)(index)
    End Function

    Friend Function GetTimesheetDetailEndDate(ByVal target As Object) As Date
        Return DirectCast(target, ObsaTo.Core.TimesheetDetail).EndDate
    End Function

    ''' <summary>
    ''' staffCode is converted with CStr before the lookup, and the cast throws if staff is not a
    ''' clStaff.
    ''' </summary>
    Friend Function IndexOfStaff(ByVal staff As Object, ByVal staffCode As Object, ByVal includeTerminated As Boolean) As Integer
        Return DirectCast(staff, Global.WelroDex.clStaff).IndexOf(CStr(staffCode), includeTerminated)
    End Function
End Module
End Namespace
