' Keeps per-machine settings as serializable public fields: display and clock choices, window
' geometry and state, look flags, and a clDC list of DCEntry records. clDC keys each record by the
' exact triple of server, user name and location. AddOrUpdate looks that triple up with IndexOf,
' then either appends a new entry or rewrites the found one in place. Field initializers supply
' defaults for objects built with New.
Namespace WelroDex
<Serializable()> _
Public Class clMachineSettings
    Public UseSecondaryDisplay As Boolean
    Public DoNotUpdateSystemClockFromInternet As Boolean = True
    Public LastTimeWindowSize As RectangleF
    Public LastRosterWindowSize As RectangleF
    Public WindowState As FormWindowState
    Public DC As New clDC
    Public isSigma As Boolean
    Public LastSelectedSiteForNewLook As String = ""
    Public UseNewLook As Boolean = False
    Public NewLookHasBeenAutoSwitchedOn As Boolean = False
    Public LegacyLookDisabledInGarviDexSettings As Boolean = False
    Public SRTM As Boolean = False
    Public Lite As Boolean = False

    <Serializable()> _
    Public Class clDC

        Public Entries As New List(Of DCEntry)

        ''' <summary>
        ''' Scans in list order and returns the index of the first entry whose three key fields all
        ''' equal the arguments, or -1 when none match, which includes an empty list.
        ''' </summary>
        Public Function IndexOf(Server As String, UserName As String, Location As String) As Integer
            For i = 0 To Entries.Count - 1
                Dim E = Entries(i)
                If E.Server = Server AndAlso E.UserName = UserName AndAlso E.Location = Location Then
                    Return i
                End If
            Next
            Return -1
        End Function

        Public Sub AddOrUpdate(Server As String, UserName As String, Location As String, SessionHost As String, SessionUsername As String, SessionPassword As String, ForceTimeOffset As Boolean, ForceTimeOffsetZone As modEnums.enmTimeZone, RestartAt As Date, BusHrs As clGarviDexSettings.clBusHours, LocID As Integer, StartDayIndex As Integer, SplitBreakDiff As Integer, AssumeClockOffAfterHours As Integer)
            Dim i = IndexOf(Server, UserName, Location)
            Dim E As DCEntry
            ' The key fields are written only for a new entry, since a found entry already holds
            ' equal values, so repeated calls with one triple never create a duplicate.
            If i = -1 Then
                E = New DCEntry
                E.Server = Server
                E.UserName = UserName
                E.Location = Location
                Entries.Add(E)
            Else
                E = Entries(i)
            End If
            ' Each call overwrites the non-key fields it takes, so a caller must pass current
            ' values for all of them, not just the ones that changed.
            E.SessionHost = SessionHost
            E.SessionUsername = SessionUsername
            E.SessionPassword = SessionPassword
            E.ForceTimeOffset = ForceTimeOffset
            E.ForceTimeOffsetZone = ForceTimeOffsetZone
            E.Restart = RestartAt
            E.BusHrs = Clone(BusHrs)
            E.APILocID = LocID
            E.StartInd = StartDayIndex
            E.SplitBrk = SplitBreakDiff
            E.AssumeClockOffAfterHours = AssumeClockOffAfterHours
        End Sub

    End Class

    <Serializable()> _
    Public Class DCEntry
        Public Server As String
        Public UserName As String
        Public Location As String
        Public SessionHost As String
        Public SessionUsername As String
        Public SessionPassword As String
        Public Restart As Date
        Public BusHrs As clGarviDexSettings.clBusHours
        Public StartInd As Integer = 0
        Public SplitBrk As Integer = 90
        Public LocID As Integer = -1
        Public APILocID As Integer = -1
        Public AssumeClockOffAfterHours As Integer = 14
        Public ForceTimeOffset As Boolean = False
        Public ForceTimeOffsetZone As modEnums.enmTimeZone = modEnums.enmTimeZone.SA
    End Class

End Class
End Namespace
