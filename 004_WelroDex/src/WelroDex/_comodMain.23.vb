' Holds the module's helper types: a list of titled groups of named roster entries with selection
' flags, a latitude/longitude pair that can be parsed from a comma-separated string, a
' serializable snapshot of a working and an original roster or timesheet, settings defaults, a
' form interface and two enums. The group list is searched by group position and entry name. It is
' also scanned to check whether any group is only partly selected.
Imports C1.Win.C1FlexGrid
Imports SolriNia.Core, ObsaTo.Core
Imports System.Drawing.Printing
Imports ObsaTo
Imports C1.C1Schedule
Imports System.Text, System.Transactions

Namespace WelroDex
Partial Public Module _comodMain
#Region "Classes"
    Partial Private Class CompanyFileIndex
        Inherits List(Of CompanyFileEntry)

        ''' <summary>
        ''' One titled group, whose constructor seeds the entry list with a single entry for the
        ''' given name, so a new group never starts empty.
        ''' </summary>
        Class CompanyFileEntry
            Public Title As String
            Public Entries As List(Of RosterEntry)

            Sub New(ByVal title As String, ByVal name As String)
                Me.Title = title
                Me.Entries = New List(Of RosterEntry)
                Me.Entries.Add(New RosterEntry(name))
            End Sub
        End Class

        Class RosterEntry
            Public Name2 As String
            Public Selected As Boolean = False

            Sub New(ByVal name As String)
                Me.Name2 = name
            End Sub
        End Class


        ''' <summary>
        ''' Returns the position of the first entry in the given group whose name equals name, or -1
        ''' when none matches. A groupIndex outside the list makes the list indexer throw.
        ''' </summary>
        Function IndexOfGroup(ByVal groupIndex As Integer, ByVal name As String) As Integer
            Dim index As Integer = -1
            For i As Integer = 0 To Me(groupIndex).Entries.Count - 1
                If Me(groupIndex).Entries(i).Name2 = name Then
                    index = i
                    Exit For
                End If
            Next
            Return index
        End Function

        ''' <summary>
        ''' Returns False at the first group that has at least one selected entry and at least one
        ''' unselected entry. It returns True when every group is either fully selected or fully
        ''' unselected, and also for an empty list. For example, a group with selections True, False
        ''' gives False, while True, True passes.
        ''' </summary>
        Function TryFindSelectedGroup(ByRef groupTitle As String, ByRef position As Integer) As Boolean
            For g As Integer = 0 To Me.Count - 1
                Dim anySelected As Boolean = False
                For q As Integer = 0 To Me(g).Entries.Count - 1
                    If Me(g).Entries(q).Selected Then
                        anySelected = True
                        Exit For
                    End If
                Next
                If anySelected Then
                    ' This loop runs only for a group with a selection, so one unselected entry
                    ' here marks the group as partly selected.
                    For s As Integer = 0 To Me(g).Entries.Count - 1
                        If Not Me(g).Entries(s).Selected Then
                            groupTitle = Me(g).Title
                            groupTitle = CStr(g)
                            Return False
                        End If
                    Next
                End If
            Next
            Return True
        End Function

    End Class

    Public Class MapPosition
        Public Latitude, Longitude As Double

        Public Sub New(ByVal Clocktimes_GPSX_Latitude As Double, ByVal Clocktimes_GPSY_Longitude As Double)
            Latitude = Clocktimes_GPSX_Latitude
            Longitude = Clocktimes_GPSY_Longitude
        End Sub

        ''' <summary>
        ''' Expects exactly two comma-separated parts, and any other count throws. Each part is
        ''' trimmed and read with Val, which takes the leading number and gives 0 when there is
        ''' none, so "51.5, -0.12" gives 51.5 and -0.12, and "abc,1" gives 0 and 1.
        ''' </summary>
        Public Sub New(ByVal Clocktimes_GPSX_ClockTimes_GPSY As String)
            If Strings.Split(Clocktimes_GPSX_ClockTimes_GPSY, ",").Length <> 2 Then
                Throw New Exception("Incorrect type")
            End If
            Dim Lat, Lng As String
            Lat = CType(Strings.Split(Clocktimes_GPSX_ClockTimes_GPSY, ",")(0), String).Trim
            Lng = CType(Strings.Split(Clocktimes_GPSX_ClockTimes_GPSY, ",")(1), String).Trim
            Latitude = Val(Lat)
            Longitude = Val(Lng)
        End Sub
    End Class

    ''' <summary>
    ''' Each filling constructor sets only one pair, either roster or timesheet. The other pair
    ''' stays Nothing, and StartDate, RotationWeek and TemplateName keep their defaults until
    ''' assigned.
    ''' </summary>
    <Serializable()> Public Class AutoSaveImage
        Public Rosterv2_0 As ObsaTo.Core.Roster
        Public RosterOrigv2_0 As ObsaTo.Core.Roster
        Public StartDate As Date
        Public RotationWeek As Integer

        Public TemplateName As String
        Public Timesheetv2_0 As ObsaTo.Core.Timesheet
        Public TimesheetOrigv2_0 As ObsaTo.Core.Timesheet

        Public Sub New()

        End Sub
        Public Sub New(ByVal Rosterv2_0 As ObsaTo.Core.Roster, ByVal RosterOrigv2_0 As ObsaTo.Core.Roster)
            Me.Rosterv2_0 = Rosterv2_0
            Me.RosterOrigv2_0 = RosterOrigv2_0
        End Sub

        Public Sub New(ByVal Timesheetv2_0 As ObsaTo.Core.Timesheet, ByVal TimesheetOrigv2_0 As ObsaTo.Core.Timesheet)
            Me.Timesheetv2_0 = Timesheetv2_0
            Me.TimesheetOrigv2_0 = TimesheetOrigv2_0
        End Sub
    End Class

    Public Class clsSportalSettingsCache
        Public AllowMobileClockNotesOnDesktop As Boolean
        Public ButtonTextForMobileClockNotesOnDesktop As String

        ''' <summary>
        ''' Mobile clock notes start disallowed on desktop, with a fixed default button caption.
        ''' </summary>
        Public Sub New()
            AllowMobileClockNotesOnDesktop = False
            ButtonTextForMobileClockNotesOnDesktop = "Mobile Clock Notes"
        End Sub
    End Class

    Public Interface iSubmitTimesheetForm
        Sub ExtUpdateSubmitted(ByVal ToUpdate As clSubmitted)
        Sub SetUndoRedoState()
    End Interface

    Public Enum DistanceType
        Miles
        KiloMeters
    End Enum
    ''' <summary>
    ''' Values are explicit, and DEPARTMENTANDROLE is 3, the sum of DEPARTMENT and ROLE.
    ''' </summary>
    Public Enum enumJobSplitType
        NONE = 0
        DEPARTMENT = 1
        [ROLE] = 2
        DEPARTMENTANDROLE = 3
    End Enum
#End Region

End Module
End Namespace
