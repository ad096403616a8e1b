' Shows whether the helpdesk is open by converting the current local time to the Cen. Australia
' Standard Time zone. It tests the weekday, the OpenTimeHour and CloseTimeHour fields and
' IsNationalPublicHoliday, then fills the status labels with either the time left until closing or
' the local date and time of the next opening. Phone text is picked from the machine's standard
' time zone name. Buttons open mail, browser pages, or an asynchronous unattended-access download
' whose click handler and completion handler share the downloadComplete and downloadFile fields.
' OpenTimeHour and CloseTimeHour are public and start at zero, and with both at zero no hour
' passes the open test.
Imports System.Threading
Imports System.ComponentModel
Imports WelroDex.Cloud.Session


Namespace WelroDex
Public Class frmNewLookHelpdesk
    ''' <summary>
    ''' Helpdesk hours as whole hours of the day in South Australian time, compared against the Hour
    ''' of the converted time, so 9 and 17 mean open from 09:00 up to but not including 17:00.
    ''' </summary>
    Public CloseTimeHour, OpenTimeHour As Integer
    ''' <summary>
    ''' Set by the unattended-access click handler and cleared by the download completion handler;
    ''' the click handler's message loop runs while it is False.
    ''' </summary>
    Dim downloadComplete As Boolean
    ''' <summary>
    ''' Target path of the unattended-access download; it is deleted before each download and
    ''' started as a process once the download succeeds.
    ''' </summary>
    Dim downloadFile As String

    ''' <summary>
    ''' Kiosk mode shows only the unattended-access button; otherwise that button is hidden and the
    ''' remote-assistance and email buttons are shown.
    ''' </summary>
    Private Sub frmNewLookHelpdesk_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        nlbtnUnattendedAccess.Visible = gbKioskMode
        nlbtnRemoteAssistance.Visible = Not gbKioskMode
        nlbtnEmailHelpdesk.Visible = Not gbKioskMode
    End Sub

    ''' <summary>
    ''' HDOpen False appends a closed-hours message to the number text; the number is chosen by
    ''' matching the machine's zone name against fixed lower-case names.
    ''' </summary>
    Sub ShowPhoneNumbers(ByVal HDOpen As Boolean)

        Dim HDMsg As String
        Dim TZName As String

        ' Title is the assembly name followed by the major, minor, build and revision numbers,
        ' with separators taken from the string table.
        lblAppTitle.Text = My.Application.Info.AssemblyName & StringTable.StringTable.GetMessageText(51200) & My.Application.Info.Version.Major & StringTable.StringTable.GetMessageText(17374) & My.Application.Info.Version.Minor & StringTable.StringTable.GetMessageText(17374) & My.Application.Info.Version.Build & StringTable.StringTable.GetMessageText(51208) & My.Application.Info.Version.Revision

        lblLocationName.Text = StringTable.StringTable.GetMessageText(867384) & App.RosterHelpers.HeaderTitle & " - " & App.RosterHelpers.HeaderSubtitle & StringTable.StringTable.GetMessageText(44902) & _comodFiles.AppCredentials.LocationName & StringTable.StringTable.GetMessageText(867418) & modSession.Username & StringTable.StringTable.GetMessageText(16844)

        HDMsg = ""

        ' HDMsg stays empty while open, so the numbers are shown without any suffix.
        If Not HDOpen Then HDMsg = StringTable.StringTable.GetMessageText(867428)

        ' StandardName is used even during daylight saving and is lower-cased so it can match the
        ' cases below; any unmatched name falls to Case Else.
        TZName = System.TimeZone.CurrentTimeZone.StandardName.ToLower

        Select Case TZName

            Case "new zealand standard time"
                lblno1.Text = "NZ: 0800 555 010" & HDMsg
                lblno2.Visible = False

            Case "australian western standard time"
                lblno1.Text = StringTable.StringTable.GetMessageText(867554) & HDMsg
                lblno2.Visible = False

            Case "central standard time"
                lblno1.Text = StringTable.StringTable.GetMessageText(867554) & HDMsg
                lblno2.Visible = False

            Case "aus eastern standard time"
                lblno1.Text = "QLD: (07) 5550 0102" & HDMsg
                lblno2.Visible = False

            Case "tasmania standard time"
                lblno1.Text = "TAS: 1300 555 103" & HDMsg
                lblno2.Text = StringTable.StringTable.GetMessageText(867766) & HDMsg

            Case "cen. australia standard time"
                lblno1.Text = "SA: (08) 5550 0104" & HDMsg
                lblno2.Visible = False

            ' This case never appends HDMsg, so the closed-hours suffix does not appear for this
            ' zone.
            Case "new south wales standard time"
                lblno1.Text = "NSW: (02) 5550 0105"
                lblno2.Text = "Hotline: 24/7 Emergency Payroll: (02) 5550 0106"

            ' Unknown zones leave the first label blank and put the default number text in the
            ' second.
            Case Else
                lblno1.Text = ""
                lblno2.Text = StringTable.StringTable.GetMessageText(867554) & HDMsg

        End Select

    End Sub

    ''' <summary>
    ''' Returns the midnight of the next weekday that IsNationalPublicHoliday rejects, starting from
    ''' today if the hour is before OpenTimeHour, else from tomorrow. Example with OpenTimeHour 8:
    ''' Friday 06:30 gives Friday; Friday 10:00 starts at Saturday, skips Saturday and Sunday, and
    ''' returns Monday, or Tuesday if Monday is a holiday.
    ''' </summary>
    Function NextSABusinessDay(ByVal FromSADate As DateTime) As DateTime

        Dim sd As Date
        Dim td As Date
        Dim ds As DayOfWeek

        If FromSADate.Hour < OpenTimeHour Then
            td = FromSADate.Date
        Else
            sd = FromSADate.Date
            td = sd.AddDays(1)
        End If

repeat:
        ds = td.DayOfWeek

        ' DayOfWeek values 1 to 5 are Monday to Friday; Sunday is 0 and Saturday is 6.
        If ds > 0 And ds < 6 Then
            If IsNationalPublicHoliday(td.Date) Then
                sd = td.AddDays(1)
                td = sd.Date
                GoTo repeat
            End If
            Return td

        End If
        ' Weekend day: step forward one day and test again; the loop ends only on a weekday that
        ' is not a holiday.
        sd = td.AddDays(1)
        td = sd.Date
        GoTo repeat

    End Function


    ''' <summary>
    ''' ConvertTime reads the Kind of the input, so Now, which is Local, is converted from the
    ''' machine's zone. If the zone id is not found or the conversion throws, the input comes back
    ''' unchanged, and the open or closed checks then run on local time.
    ''' </summary>
    Function ConvertLocalTimeToSATime(ByVal LocalDate As DateTime) As DateTime
        Try

            Dim Aus As TimeZoneInfo = TimeZoneInfo.FindSystemTimeZoneById("Cen. Australia Standard Time")
            Return TimeZoneInfo.ConvertTime(LocalDate, Aus)
        Catch ex As Exception
            Return LocalDate
        End Try
    End Function

    ''' <summary>
    ''' Converts from the South Australian zone to the machine's local zone by id, so the next
    ''' opening can be shown in local terms; on failure the input is returned unchanged.
    ''' </summary>
    Function ConvertSATimeToLocalTime(ByVal LocalDate As DateTime) As DateTime
        Try

            Dim Aus As TimeZoneInfo = TimeZoneInfo.FindSystemTimeZoneById("Cen. Australia Standard Time")
            Return TimeZoneInfo.ConvertTimeBySystemTimeZoneId(LocalDate, Aus.Id, TimeZoneInfo.Local.Id.ToString)
        Catch ex As Exception
            Return LocalDate
        End Try
    End Function

    ''' <summary>
    ''' Measures the minutes from now in SA time to CloseTimeHour on the same SA date and phrases
    ''' them as hours and minutes. Example: at 14:20 with CloseTimeHour 17 this gives 160 minutes,
    ''' so hh is 2 and mm is 40, producing "Open for 2 hours and 40 minutes".
    ''' </summary>
    Sub ShowOpen()
        Dim OpenValue As String
        Dim OpenFromDate As DateTime
        Dim a, b As DateTime
        Dim tdifMinutes As Integer
        Dim hh, mm As Integer

        OpenValue = ""
        OpenFromDate = ConvertLocalTimeToSATime(Now)
        a = OpenFromDate.Date
        b = a.AddHours(CloseTimeHour)
        tdifMinutes = DateDiff(DateInterval.Minute, OpenFromDate, b)
        OpenValue = "Open for "
        hh = tdifMinutes \ 60
        mm = tdifMinutes - (hh * 60)


        ' A unit is singular only for exactly 1, and a zero part is left out, so 14:00 with
        ' CloseTimeHour 17 gives "Open for 3 hours".
        If hh > 0 Then OpenValue = OpenValue & hh.ToString & If(hh > 1, " hours", " hour")

        ' " and " is inserted only when an hour part comes before the minutes.
        If mm > 0 Then OpenValue = OpenValue & If(hh > 0, " and ", "") & mm.ToString & If(mm > 1, " minutes", " minute")

        nllblhdstatus.Text = "The Helpdesk is currently Open"

        nllblOpen.Text = OpenValue

        nllblOpen.ForeColor = Color.Green

        lblClosedAlert.Visible = False

    End Sub

    ''' <summary>
    ''' Adds OpenTimeHour to the midnight of the next SA business day to get the SA opening instant,
    ''' then converts it to local time and formats it with the local zone abbreviation. Example: a
    ''' Saturday with OpenTimeHour 8 gives Monday 08:00 SA time, which a Perth machine shows as
    ''' Monday 06:30 while SA is on standard time.
    ''' </summary>
    Sub ShowClosed()
        Dim ClosedValue As String
        Dim HDOpensAt, CalcBusDay As DateTime
        Dim OpenFromDate As DateTime
        Dim OpenToDate As DateTime
        Dim OpenDateText As String

        ClosedValue = ""

        OpenFromDate = ConvertLocalTimeToSATime(Now)

        CalcBusDay = NextSABusinessDay(OpenFromDate)

        HDOpensAt = CalcBusDay.AddHours(OpenTimeHour)

        OpenToDate = ConvertSATimeToLocalTime(HDOpensAt)

        ' The holiday prefix is added only when today's SA date is itself a holiday.
        If IsNationalPublicHoliday(OpenFromDate) Then
            ClosedValue = StringTable.StringTable.GetMessageText(868016)
        End If

        OpenDateText = FormatNiceDate(OpenToDate, True, False, True, True, True, TimeZoneInfo.Local)

        ClosedValue = ClosedValue & StringTable.StringTable.GetMessageText(868088) & OpenDateText

        nllblhdstatus.Text = StringTable.StringTable.GetMessageText(868142)

        nllblOpen.Text = ClosedValue

        nllblOpen.ForeColor = Color.Red

        lblClosedAlert.Visible = True

    End Sub

    ''' <summary>
    ''' Maps a zone's standard name to a short abbreviation, using the machine's zone when none is
    ''' given. ForDate is not read, so daylight saving never changes the result, and any unlisted
    ''' zone gives "EST".
    ''' </summary>
    Function DeCodeTimeZone(ByVal ForDate As DateTime, Optional UseTZ As TimeZoneInfo = Nothing) As String

        Dim AUSTZ As String
        Dim WSTZ As String

        WSTZ = ""

        If UseTZ Is Nothing Then
            WSTZ = TimeZone.CurrentTimeZone.StandardName
        Else
            WSTZ = UseTZ.StandardName
        End If


        Select Case WSTZ.ToLower

            Case "new zealand standard time"
                AUSTZ = "NZST"

            Case "australian western standard time"
                AUSTZ = "WST"

            Case "central standard time"
                AUSTZ = "NTST"

            Case "aus eastern standard time"
                AUSTZ = "QST"

            Case "tasmania standard time"
                AUSTZ = "TST"

            Case "cen. australia standard time"
                AUSTZ = "SAST"

            Case "new south wales standard time"
                AUSTZ = "NSWST"

            Case Else
                AUSTZ = "EST"

        End Select

        Return AUSTZ

    End Function

    ''' <summary>
    ''' Decides open or closed from the current SA time; the ForDate argument is not read. Weekends
    ''' are closed, and weekdays are open only between the hour fields on a day that is not a
    ''' holiday. The public-holiday label is shown only in the open state, and the outcome decides
    ''' which phone text appears.
    ''' </summary>
    Private Sub DisplayAppropriate(ByVal ForDate As DateTime)
        Dim SADate As DateTime
        Dim ShowHelpdesk As Boolean

        SADate = ConvertLocalTimeToSATime(Now)

        ShowHelpdesk = True

        ' No TimeZoneInfo is passed here, so FormatNiceDate leaves out the zone text and the local
        ' time is shown on its own.
        lblcurrentTime.Text = StringTable.StringTable.GetMessageText(868344) & FormatNiceDate(Now, True, False, True, True, True)

        Select Case SADate.DayOfWeek

            Case DayOfWeek.Sunday, DayOfWeek.Saturday
                ShowClosed()
                lblPubHols.Visible = False
                ShowHelpdesk = False

            Case Else

                If SADate.Hour >= OpenTimeHour AndAlso SADate.Hour < CloseTimeHour AndAlso Not IsNationalPublicHoliday(SADate) Then
                    ShowOpen()
                    lblPubHols.Visible = True
                    ShowHelpdesk = True
                Else
                    ShowClosed()
                    lblPubHols.Visible = False
                    ShowHelpdesk = False
                End If

        End Select

        ShowPhoneNumbers(ShowHelpdesk)

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Function FormatSiteName() As String
        ' Trim removes spaces at either end, for example when the subtitle is empty.
        Return (App.RosterHelpers.HeaderTitle & " - " & App.RosterHelpers.HeaderSubtitle).Trim
    End Function

    ''' <summary>
    ''' Opens the default mail client with the site name as the subject; if starting it fails, the
    ''' error is shown in a message box.
    ''' </summary>
    Private Sub nlbtnEmailHelpdesk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nlbtnEmailHelpdesk.Click

        Try
            Dim sitecode = FormatSiteName()

            Dim mailString As String

            mailString = "helpdesk@support.example?Subject=" & sitecode

            Process.Start("mailto:" & mailString)
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try


    End Sub

    ''' <summary>
    ''' Opens the remote-assistance page in the default browser; a failure to start is swallowed
    ''' without any message.
    ''' </summary>
    Private Sub nlbtnRemoteAssistance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nlbtnRemoteAssistance.Click
        Try

            Process.Start("https://get.teamviewer.com/YOUR_MODULE_ID")

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The timer is stopped while the display refreshes and started again afterwards.
    ''' </summary>
    Private Sub tmrHD_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrHD.Tick
        tmrHD.Enabled = False

        DisplayAppropriate(Now)
        tmrHD.Enabled = True

    End Sub

    ''' <summary>
    ''' Joins an optional day name, the date, the time and a zone abbreviation, using format strings
    ''' from the string table. If both day-name flags are set, the short name wins because it is
    ''' assigned second. Zone text appears only when WhichTZ is given and ShowtimeZone is True, and
    ''' the time text is lower-cased.
    ''' </summary>
    Function FormatNiceDate(ByVal UseDate As DateTime, ByVal ShowLongDateFormat As Boolean, ByVal ShowShortDayName As Boolean, ByVal ShowLongDayName As Boolean, ByVal ShowTime As Boolean, ByVal ShowtimeZone As Boolean, Optional ByVal WhichTZ As TimeZoneInfo = Nothing) As String
        Dim TZText As String
        Dim DayText As String
        Dim DateText As String
        Dim TimeText As String
        Dim NiceDate As String

        TZText = ""
        DayText = ""
        DateText = ""
        TimeText = ""

        If Not WhichTZ Is Nothing Then
            If ShowtimeZone Then
                TZText = DeCodeTimeZone(UseDate, WhichTZ)
            End If
        End If

        If ShowLongDayName Then DayText = Format(UseDate, StringTable.StringTable.GetMessageText(219136))

        If ShowShortDayName Then DayText = Format(UseDate, StringTable.StringTable.GetMessageText(52292))

        If ShowTime Then TimeText = Format(UseDate, StringTable.StringTable.GetMessageText(554662)).ToLower

        If ShowLongDateFormat Then
            DateText = Format(UseDate, StringTable.StringTable.GetMessageText(868412))
        Else
            DateText = FormatDateTime(UseDate, DateFormat.ShortDate)
        End If

        NiceDate = ""

        If DayText <> "" Then NiceDate = DayText & StringTable.StringTable.GetMessageText(16830)

        NiceDate &= DateText

        If TimeText <> "" Then NiceDate = NiceDate & " - " & TimeText

        If TZText <> "" Then NiceDate = NiceDate & " - " & TZText

        ' A string-table separator anywhere in the result is replaced by " - ", and spaces at
        ' either end are trimmed.
        Return Trim(NiceDate.Replace(StringTable.StringTable.GetMessageText(25286), " - "))

    End Function

    ''' <summary>
    ''' The first status is drawn when the form becomes visible, before the timer's first tick.
    ''' </summary>
    Private Sub frmNewLookHelpdesk_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        DisplayAppropriate(Now)
        tmrHD.Enabled = True
    End Sub


    ''' <summary>
    ''' Asks for an access code, and an empty code disposes the client and returns. Otherwise it
    ''' removes any earlier file, ignoring errors, and downloads from a URL built from string-table
    ''' parts plus the site name, username and code. The completion handler is attached before the
    ''' download starts so the result is not missed.
    ''' </summary>
    Private Sub btnUnattendedAccess_Click(sender As Object, e As EventArgs) Handles nlbtnUnattendedAccess.Click

        Try
            Dim wc As New System.Net.WebClient
            Dim accessCode As String

            AddHandler wc.DownloadFileCompleted, AddressOf DownloadFile_DownloadFileCompleted

            accessCode = Helpers2.SkinModule.PromptInput(StringTable.StringTable.GetMessageText(868440), StringTable.StringTable.GetMessageText(868604), "")

            If accessCode = "" Then
                wc.Dispose()
                Return
            End If

            downloadComplete = True

            Try
                If My.Computer.FileSystem.FileExists(downloadFile) Then
                    My.Computer.FileSystem.DeleteFile(downloadFile)
                End If
            Catch ex As Exception

            End Try

            ' Each user-supplied part is escaped with EscapeDataString, so spaces and symbols in
            ' the site name, username or code stay inside their own URL segment.
            wc.DownloadFileAsync(New Uri(StringTable.StringTable.GetMessageText(868642) & Uri.EscapeDataString(App.RosterHelpers.HeaderTitle & " - " & App.RosterHelpers.HeaderSubtitle) & StringTable.StringTable.GetMessageText(869712) & Uri.EscapeDataString(modSession.Username) & StringTable.StringTable.GetMessageText(869712) & Uri.EscapeDataString(accessCode) & StringTable.StringTable.GetMessageText(869722)), downloadFile)

            ' Pumps window messages, once per second, for as long as downloadComplete is False.
            Do Until downloadComplete
                My.Application.DoEvents()
                Thread.Sleep(1000)
            Loop

        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message.ToString & " - " & If(ex.InnerException Is Nothing, "", ex.InnerException.Message.ToString), MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Disposes the WebClient passed as sender. On an error it shows the message and stops;
    ''' otherwise it clears downloadComplete, notifies the user and starts the downloaded file with
    ''' its associated program.
    ''' </summary>
    Private Sub DownloadFile_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        DirectCast(sender, System.Net.WebClient).Dispose()

        ' work out any error
        If Not e.Error Is Nothing Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, e.Error.Message, MsgBoxStyle.OkOnly, Nothing)
            Return
        End If

        downloadComplete = False

        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(869756), MsgBoxStyle.OkOnly, Nothing)

        Process.Start(downloadFile)
    End Sub


    Private Sub btnOpenWiki_Click(sender As Object, e As EventArgs) Handles btnOpenWiki.Click

        Try

            ' Opens the help wiki in the default browser; a failure to start is ignored.
            Process.Start("http://wiki.helpdesk.example/confluence/display/HELP/Helpdesk+Home")

        Catch ex As Exception

        End Try
    End Sub


End Class
End Namespace
