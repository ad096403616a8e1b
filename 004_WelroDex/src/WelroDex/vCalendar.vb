' Builds iCalendar text from in-memory objects: a vCalendar holds a vEvents list, each vEvent
' holds a vAlarms list, and each level's ToString writes its own BEGIN/END block around the text
' of its children. vCalendar.ToString adds the calendar header, then each event's text with its
' surrounding whitespace trimmed, then the footer. An event built with UTC output converts its
' start and end from its named time zone through the shared GetUTCTime helper. Nothing is cached,
' so the text reflects the objects' state at the moment ToString runs.
Namespace WelroDex
    <System.Serializable()> Public Class vCalendar
        Public Class vAlarm
            Public Trigger As TimeSpan
            Public Action As String
            Public Description As String
            Public Sub New()
                ' The default trigger of one day is written as "-P1DT0H0M", an alarm one day
                ' before the event.
                Trigger = TimeSpan.FromDays(1)
                Action = "DISPLAY"
                Description = "Alarm"
            End Sub
            Public Sub New(SetTrigger As TimeSpan)
                Trigger = SetTrigger
                Action = "DISPLAY"
                Description = "Alarm"
            End Sub
            Public Sub New(SetTrigger As TimeSpan, SetAction As String, SetDescription As String)
                Trigger = SetTrigger
                Action = SetAction
                Description = SetDescription
            End Sub
            Public Overrides Function ToString() As String
                Dim builder As New System.Text.StringBuilder
                builder.AppendFormat("BEGIN:VALARM{0}", Environment.NewLine)
                ' The sign is always "-", so the alarm fires before the event, and seconds are
                ' dropped: a trigger of 1 day 2 h 30 min 45 s becomes "-P1DT2H30M".
                builder.AppendFormat("TRIGGER;VALUE=DURATION:-P{0}DT{1}H{2}M{3}", Trigger.Days, Trigger.Hours, Trigger.Minutes, Environment.NewLine)
                builder.AppendFormat("ACTION:{0}{1}", Action, Environment.NewLine)
                builder.AppendFormat("DESCRIPTION:{0}{1}", Description, Environment.NewLine)
                builder.AppendFormat("END:VALARM{0}", Environment.NewLine)

                Return builder.ToString
            End Function
        End Class
        Public Class vEvent
            Public UseUTC As Boolean = False
            Public TimeZone As String
            Public UID As String, DTStart As Date, DTEnd As Date, DTStamp As Date, Summary As String, OrganizerName As String, OrganizerEmail As String, Location As String, Description As String, URL As String
            Public Alarms As vAlarms
            ''' <summary>
            ''' Gives the parameter text that ToString writes after "ORGANIZER;", so the line reads
            ''' "ORGANIZER;CN=X:MAILTO:y"; it is empty whenever OrganizerName is Nothing, which
            ''' makes ToString skip the line.
            ''' </summary>
            Public ReadOnly Property Organizer As String
                Get
                    Dim result As String = ""
                    If OrganizerName IsNot Nothing Then
                        result = "CN=" & OrganizerName & ":MAILTO:" & OrganizerEmail
                    End If
                    Return result
                End Get
            End Property
            Private Shared Function EscapeText(value As String) As String
                If value Is Nothing Then Return ""
                ' Backslashes are doubled first so the escapes added for ";" and "," are not
                ' doubled again; CRLF is replaced before lone CR and LF so a Windows line break
                ' becomes one "\n", not two.
                Return value.Replace("\", "\\").Replace(";", "\;").Replace(",", "\,").Replace(vbCrLf, "\n").Replace(vbCr, "\n").Replace(vbLf, "\n")
            End Function
            Public Overrides Function ToString() As String
                Dim builder As New System.Text.StringBuilder

                builder.AppendFormat("BEGIN:VEVENT{0}", Environment.NewLine)
                builder.AppendFormat("UID:{0}{1}", UID, Environment.NewLine)
                ' Only Summary and Description go through EscapeText; UID, Location and URL are
                ' written as given.
                builder.AppendFormat("SUMMARY:{0}{1}", EscapeText(Summary), Environment.NewLine)
                If Organizer <> "" Then
                    builder.AppendFormat("ORGANIZER;{0}{1}", Organizer, Environment.NewLine)
                End If
                builder.AppendFormat("LOCATION:{0}{1}", Location, Environment.NewLine)

                ' With UseUTC, times are converted from TimeZone to UTC and end in "Z"; otherwise
                ' they are written as local times with no zone, and DTSTAMP comes from the local
                ' clock.
                If UseUTC Then
                    GetUTCTime(DTStart, TimeZone)
                    builder.AppendFormat("DTSTART:{0}{1}", GetUTCTime(DTStart, TimeZone).ToString("yyyyMMddTHHmmssZ"), Environment.NewLine)
                    builder.AppendFormat("DTEND:{0}{1}", GetUTCTime(DTEnd, TimeZone).ToString("yyyyMMddTHHmmssZ"), Environment.NewLine)
                    builder.AppendFormat("DTSTAMP:{0}{1}", DateTime.UtcNow.ToString("yyyyMMddTHHmmssZ"), Environment.NewLine)
                Else
                    builder.AppendFormat("DTSTART:{0}{1}", DTStart.ToString("yyyyMMddTHHmmss"), Environment.NewLine)
                    builder.AppendFormat("DTEND:{0}{1}", DTEnd.ToString("yyyyMMddTHHmmss"), Environment.NewLine)
                    builder.AppendFormat("DTSTAMP:{0}{1}", Now.ToString("yyyyMMddTHHmmss"), Environment.NewLine)
                End If

                builder.AppendFormat("DESCRIPTION:{0}{1}", EscapeText(Description), Environment.NewLine)

                If URL IsNot Nothing Then
                    If URL.Length > 0 Then
                        builder.AppendFormat("URL:{0}{1}", URL, Environment.NewLine)
                    End If
                End If

                ' Both constructors create Alarms, so this loop always has a list; each alarm's
                ' block lands just before END:VEVENT.
                For Each alarm As vCalendar.vAlarm In Alarms
                    builder.Append(alarm.ToString)
                Next

                builder.AppendLine("END:VEVENT")

                Return builder.ToString

            End Function
            Public Sub New(USEUTCTime As Boolean, TimeZoneStr As String)
                UseUTC = USEUTCTime
                TimeZone = TimeZoneStr
                Alarms = New vAlarms
                ' Each event gets a fresh GUID, so two events built separately never share a UID.
                UID = Guid.NewGuid.ToString
            End Sub
            Public Sub New(TimeZoneStr As String)
                ' A non-empty time zone id turns on UTC output; "" or Nothing gives local times,
                ' since VB string comparison treats Nothing as "".
                UseUTC = Not (TimeZoneStr = "")
                TimeZone = TimeZoneStr
                Alarms = New vAlarms
                UID = Guid.NewGuid.ToString
            End Sub
        End Class
        Public Class vEvents
            Inherits System.Collections.CollectionBase

            Public Function Add(ByVal Value As vEvent) As vEvent
                InnerList.Add(Value)

                Return Value
            End Function

            Public Function Item(ByVal Index As Integer) As vEvent
                Return CType(InnerList(Index), vEvent)
            End Function

            ''' <summary>
            ''' Removes by position; an invalid index throws from InnerList.Item before the Nothing
            ''' check is reached. InnerList.Remove then drops the first entry equal to that object.
            ''' </summary>
            Public Overloads Sub Remove(ByVal Index As Integer)
                ' Check to see if there is an object at the supplied index.
                Dim Obj As vEvent = CType(InnerList.Item(Index), vEvent)
                If Not (Obj Is Nothing) Then
                    InnerList.Remove(Obj)
                End If
            End Sub

        End Class
        Public Class vAlarms
            Inherits System.Collections.CollectionBase

            Public Function Add(ByVal Value As vAlarm) As vAlarm
                InnerList.Add(Value)

                Return Value
            End Function

            Public Function Item(ByVal Index As Integer) As vAlarm
                Return CType(InnerList(Index), vAlarm)
            End Function

            ''' <summary>
            ''' Works like vEvents.Remove: it looks up the alarm by position and then removes the
            ''' first matching entry.
            ''' </summary>
            Public Overloads Sub Remove(ByVal Index As Integer)
                ' Check to see if there is an object at the supplied index.
                Dim Obj As vAlarm = CType(InnerList.Item(Index), vAlarm)
                If Not (Obj Is Nothing) Then
                    InnerList.Remove(Obj)
                End If
            End Sub
        End Class
        Public Events As vEvents
        Public Name As String
        Public Overrides Function ToString() As String
            Dim builder As New System.Text.StringBuilder
            builder.AppendFormat("BEGIN:VCALENDAR{0}", Environment.NewLine)

            ' The constructor sets Name to "", so X-WR-CALNAME appears only once a name is
            ' assigned.
            If Name <> "" Then
                builder.AppendFormat("X-WR-CALNAME:{0}{1}", Name, Environment.NewLine)
            End If
            builder.AppendFormat("VERSION:2.0{0}", Environment.NewLine)
            builder.AppendFormat("X-CALENDAR:{0}", Environment.NewLine)
            For Each e As Object In Events
                ' Trim removes the event's trailing newline so that exactly one
                ' Environment.NewLine separates events.
                builder.AppendFormat(CType(e, vEvent).ToString.Trim & "{0}", Environment.NewLine)
            Next
            builder.AppendFormat("END:VCALENDAR{0}", Environment.NewLine)
            Return builder.ToString
        End Function
        ''' <summary>
        ''' Reads forDate's clock value as wall time in the named zone. The Kind is reset to
        ''' Unspecified so ConvertTimeToUtc accepts it for any source zone, e.g. 09:00 in a UTC+2
        ''' zone gives 07:00. Any failure, such as an unknown id, falls back to ToUniversalTime,
        ''' which uses the machine's zone.
        ''' </summary>
        Public Shared Function GetUTCTime(forDate As Date, TimezoneStr As String) As Date
            Try
                Dim timeZone As TimeZoneInfo = TimeZoneInfo.FindSystemTimeZoneById(TimezoneStr)
                Return TimeZoneInfo.ConvertTimeToUtc(New DateTime(forDate.Ticks, DateTimeKind.Unspecified), timeZone)
            Catch ex As Exception
                Return forDate.ToUniversalTime
            End Try
        End Function
        ''' <summary>
        ''' The reverse of GetUTCTime: it reads forDate as UTC and returns the wall time in the
        ''' named zone, falling back to the machine's local zone on any failure.
        ''' </summary>
        Public Shared Function getLocalTimeFromUTC(forDate As Date, TimezoneStr As String) As Date
            Try
                Dim timeZone As TimeZoneInfo = TimeZoneInfo.FindSystemTimeZoneById(TimezoneStr)
                Return TimeZoneInfo.ConvertTimeFromUtc(New DateTime(forDate.Ticks, DateTimeKind.Unspecified), timeZone)
            Catch ex As Exception
                Return forDate.ToLocalTime
            End Try
        End Function
        ''' <summary>
        ''' Starts with an empty name and an empty event list, so ToString works at once and writes
        ''' only the header and footer.
        ''' </summary>
        Public Sub New()
            Name = ""
            Events = New vEvents
        End Sub
    End Class
End Namespace
