' Builds a vCalendar from leave and availability records that fall in a date range the user picks,
' and saves it to a file the user chooses. The constructor fixes the allowed range and which
' record kinds to include. Load clamps the two date pickers to that range and sets the title from
' the user's site. The export button runs LoadLeave, which empties the shared calendar and calls
' LoadCal to refill it, then writes the calendar's text through the file utilities and offers to
' open the file. Failures on single leave records in LoadCal are gathered and shown as one message
' at the end instead of stopping the export.
Imports BridaToAPI

Namespace WelroDex
Public Class frmExportVcal


    ''' <summary>
    ''' Start and Stop_Renamed bound the date pickers, and Load may raise Stop_Renamed up to Start.
    ''' </summary>
    Dim Start As Date
    Dim Stop_Renamed As Date
    ''' <summary>
    ''' Event calendar filled by LoadCal and written by the export button. It lives as long as the
    ''' form, so LoadLeave clears it before each rebuild.
    ''' </summary>
    Dim myLkCal As New vCalendar
    Dim RDet As String
    Dim Sdet As String
    ''' <summary>
    ''' When True, LoadCal adds availability events, and an empty leave list no longer stops the
    ''' export.
    ''' </summary>
    Dim onefile As Boolean
    ''' <summary>
    ''' When True, leave records become events. If it is set alone and no leave falls in range,
    ''' LoadCal warns and stops.
    ''' </summary>
    Dim onlyProcessUserSite As Boolean

    ''' <summary>
    ''' The designer's own constructor.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The dates limit the range offered on the form (a year past the last date). Availability
    ''' is exported in one file with the leave when includeAvailability is set; leave booked at
    ''' the user's site is exported when includeLeave is set.
    ''' </summary>
    Public Sub New(ByVal startDate As Date, ByVal stopDate As Date, ByVal includeAvailability As Boolean, ByVal includeLeave As Boolean)
        InitializeComponent()
        Start = startDate
        Stop_Renamed = stopDate
        onefile = includeAvailability
        onlyProcessUserSite = includeLeave
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmExportVcal_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            dtFrom.MinDate = Start
            ' Keeps MaxDate from falling below MinDate, which would make the picker throw. If
            ' Stop_Renamed is 18 months before Start, a year later is still 6 months before Start,
            ' so Stop_Renamed moves up to Start and the range ends one year after Start.
            If Stop_Renamed.AddYears(1) >= Start Then

            Else
                Stop_Renamed = Start
            End If
            dtFrom.MaxDate = Stop_Renamed.AddYears(1)
            dtTo.MinDate = Start
            dtTo.MaxDate = Stop_Renamed.AddYears(1)
            ' dtTo starts at the latest allowed date, so the first range offered reaches the end
            ' of what is allowed.
            dtTo.Value = Stop_Renamed.AddYears(1)
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.ToString, MsgBoxStyle.OkOnly, Nothing)
        End Try
        Try
            ' With a single site, its name is used directly; otherwise the site is looked up by
            ' the session username.
            If _comodFiles.GarviDex.Sites.Count = 1 Then
                Me.Text = "Export Calendar - " & _comodFiles.GarviDex.Sites(0).FullSiteName
            Else
                Dim x As Integer = _comodFiles.GarviDex.Sites.IndexOf(Cloud.Session.modSession.Username)
                If x >= 0 Then
                    Me.Text = "Export Calendar - " & _comodFiles.GarviDex.Sites(x).FullSiteName
                Else
                    ' When the user's site is not found, the title stays at its default, the
                    ' serialised GarviDex settings are e-mailed as the message body, and the dialog
                    ' stays open.
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(689928) & App.RosterHelpers.CurrentUsername & StringTable.StringTable.GetMessageText(689956), MsgBoxStyle.OkOnly, Nothing)
                    Dim SiteXML As String = ""
                    SiteXML = GenericXmlSerializer.SerializeObject(_comodFiles.GarviDex)
                    modSportal.Send_EmailsAndAttachments("support@vendor.example", "GarviDex Sync", "Garvidex V6 calendar linking problem snapshot - " & Cloud.Session.modSession.Username, SiteXML, New List(Of String), "", "")
                End If
            End If
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.ToString, MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub

    Public Sub LoadCal()
        Dim L As List(Of clsLeaveDates.clsLeaveDate)
        Dim Tos As List(Of String)
        Dim vLeave As vCalendar.vEvent
        Dim Av_staffCode As String
        Dim sort_staffMember As Integer
        Dim staffName As String
        Dim splits As List(Of clRoster.clSplit)
        Dim shiftStart As DateTime
        Dim shiftEnd As DateTime
        Dim roleType As String
        Dim siteName As String
        Dim department As String
        Dim errMsg As String
        Dim shownStaff As SortedList(Of DateTime, List(Of String))
        Dim avEntry As clAvailability.Entry
        Dim startDate As DateTime
        Dim endDate As DateTime
        Dim include As Boolean
        Dim ThisDate As DateTime
        Dim DayWeek As DayOfWeek
        Dim staffCode As String
        Dim staffIndex As Integer
        Dim vAvail As vCalendar.vEvent
        Dim fullName As String
        Dim todayLeave As String
        Dim wholeDay As clPeriod
        Dim availDept As String
        Dim msg As String

        ' Leave records for the picked range, with the time of day dropped from both pickers.
        L = _comodMain.gLeaveDates.getLeaveFromDates(dtFrom.Value.Date, dtTo.Value.Date)
        Tos = New List(Of String)
        ' The warning quotes both dates, formatted with a pattern from the string table.
        If (L.Count = 0 AndAlso onlyProcessUserSite) And Not onefile Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(690058) & dtFrom.Value.Date.ToString(StringTable.StringTable.GetMessageText(217818)) & StringTable.StringTable.GetMessageText(63582) & dtTo.Value.Date.ToString(StringTable.StringTable.GetMessageText(217818)), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If onlyProcessUserSite Then
            For i As Integer = 0 To L.Count - 1
                vLeave = New vCalendar.vEvent("")
                Av_staffCode = L(i).getStaffCode
                ' Records whose staff code is not in the current staff list produce no event and
                ' no error.
                sort_staffMember = App.RosterHelpers.CurrentStaff.IndexOf(Av_staffCode, False)
                Try
                    If sort_staffMember >= 0 Then
                        staffName = App.RosterHelpers.CurrentStaff(sort_staffMember).FullName(False, True, False, False)
                        splits = L(i).getLeaveShiftStruct.ContainedSplits
                        ' Event times are the leave date plus minutes since midnight of the first
                        ' split's start and the last split's end, so splits from 540 to 1020 give
                        ' 09:00 to 17:00. An empty split list throws here and is caught below.
                        shiftStart = L(i).getDateOfLeave.AddMinutes(splits(0).Span.StartTime.MinutesSinceMidnight)
                        shiftEnd = L(i).getDateOfLeave.AddMinutes(splits(splits.Count - 1).Span.EndTime.MinutesSinceMidnight)
                        roleType = L(i).getLeaveShiftStruct.ContainedSplits(0).RoleType
                        vLeave.DTEnd = shiftEnd
                        vLeave.DTStart = shiftStart
                        vLeave.Description = staffName & StringTable.StringTable.GetMessageText(44902) & roleType & StringTable.StringTable.GetMessageText(16844)
                        ' FullSitename returns the first site's name whatever it is passed. The
                        ' staff member's first department is appended when there is one.
                        siteName = FullSitename(App.RosterHelpers.DefaultSiteName)
                        vLeave.Location = siteName
                        department = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(sort_staffMember).Code)
                        If department <> "" Then
                            vLeave.Location &= StringTable.StringTable.GetMessageText(44902) & department & StringTable.StringTable.GetMessageText(16844)
                        End If
                        vLeave.DTStamp = Now()
                        vLeave.Summary = vLeave.Description
                        myLkCal.Events.Add(vLeave)
                    End If
                Catch ex As Exception
                    ' A failing record adds its staff code and the exception text to Tos, and the
                    ' loop moves on to the next record.
                    errMsg = StringTable.StringTable.GetMessageText(690178) & Av_staffCode
                    errMsg = errMsg & StringTable.StringTable.GetMessageText(12150) & ex.ToString
                    Tos.Add(errMsg)
                End Try
            Next i
        End If

        If onefile Then
            ' Keyed by day, this lists the staff codes already handled on that day, so overlapping
            ' availability entries for one person give at most one event per day.
            shownStaff = New SortedList(Of DateTime, List(Of String))
            For j As Integer = 0 To _comodFiles.Avail.Count - 1
                avEntry = _comodFiles.Avail(j)
                startDate = avEntry.StartDate
                endDate = avEntry.EndDate
                include = True
                ' Entries wholly after dtTo or wholly before dtFrom are skipped; any overlap keeps
                ' the entry.
                If startDate > dtTo.Value.Date Then
                    include = False
                End If
                If endDate < dtFrom.Value.Date Then
                    include = False
                End If
                If include Then
                    ' Clips the entry to the picked range and drops the times so the loop walks
                    ' whole days. An entry spanning ten days whose last three fall in the range
                    ' gives three iterations.
                    endDate = If(endDate > dtTo.Value, dtTo.Value, endDate).Date
                    startDate = If(startDate >= dtFrom.Value, startDate, dtFrom.Value).Date
                    Do While startDate <= endDate
                        ThisDate = startDate.Date
                        DayWeek = ThisDate.DayOfWeek
                        staffCode = avEntry.StaffCode
                        staffIndex = App.RosterHelpers.CurrentStaff.IndexOf(staffCode, False)
                        If Not shownStaff.ContainsKey(ThisDate.Date) Then
                            shownStaff.Add(ThisDate.Date, New List(Of String))
                        End If
                        include = Not shownStaff(ThisDate.Date).Contains(staffCode)
                        If staffIndex >= 0 And include Then
                            vAvail = New vCalendar.vEvent("")
                            fullName = App.RosterHelpers.CurrentStaff(staffIndex).FirstName & StringTable.StringTable.GetMessageText(4832) & App.RosterHelpers.CurrentStaff(staffIndex).Surname
                            ' The code is recorded before availability is checked, so a day with
                            ' no availability text still blocks later entries for the same person
                            ' on that day.
                            shownStaff(ThisDate.Date).Add(staffCode)
                            todayLeave = ""
                            ' DayWeek is replaced by the GarviDex day index for the date, and that
                            ' value is what Available receives.
                            DayWeek = CType(_comodMain.GetGarviDexDayIndexFromDate(ThisDate), DayOfWeek)
                            ' The period from minute 0 to minute 1440 covers the whole day.
                            wholeDay = New clPeriod(New clTime(0), New clTime(1440))
                            todayLeave = _comodFiles.Avail.Available(ThisDate, CInt(DayWeek), wholeDay, staffCode, fullName)
                            ' Only non-empty text produces an event. It is placed in a fixed 9:00
                            ' to 10:00 slot on that day, with the text as both description and
                            ' summary.
                            If todayLeave <> "" Then
                                vAvail.DTEnd = ThisDate.Date.AddHours(10)
                                vAvail.DTStart = ThisDate.Date.AddHours(9)
                                vAvail.Description = todayLeave
                                vAvail.Location = FullSitename(App.RosterHelpers.DefaultSiteName)
                                availDept = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(staffIndex).Code)
                                If availDept <> "" Then
                                    vAvail.Location &= StringTable.StringTable.GetMessageText(44902) & availDept & StringTable.StringTable.GetMessageText(16844)
                                End If
                                vAvail.DTStamp = Now()
                                vAvail.Summary = vAvail.Description
                                myLkCal.Events.Add(vAvail)
                            End If
                        End If
                        ' Advances one day from the date itself, ending the loop once past the
                        ' clipped end.
                        startDate = ThisDate.AddDays(1)
                    Loop
                End If
                avEntry = Nothing
            Next j
        End If

        ' Collected errors are joined, each followed by the same separator, between an opening and
        ' a closing text, and shown in one message.
        If Tos.Count > 0 Then
            msg = StringTable.StringTable.GetMessageText(690224)
            For Each errLine As String In Tos
                msg = msg & errLine & StringTable.StringTable.GetMessageText(12150)
            Next
            msg = msg & StringTable.StringTable.GetMessageText(690358)
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, msg, MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub

    Public Sub LoadLeave()
        ' Clearing first stops repeated exports from the same form from duplicating events.
        myLkCal.Events.Clear()
        LoadCal()
    End Sub

    ''' <summary>
    ''' Returns the full name of the first site in GarviDex.Sites, so Sites must not be empty.
    ''' </summary>
    Public Function FullSitename(ByVal sitename As String) As String
        ' The sitename argument is not read, so callers passing a username or a default site name
        ' get the same text.
        Return _comodFiles.GarviDex.Sites(0).FullSiteName
    End Function

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Dim fileUtils As Utils
        Dim msg As String
        Try
            ' Declared as Object, so its members are resolved late bound.
            Dim sfd As Object = New SaveFileDialog
            fileUtils = New Utils
            sfd.Title = StringTable.StringTable.GetMessageText(690424) & FullSitename(App.RosterHelpers.CurrentUsername)
            sfd.FileName = StringTable.StringTable.GetMessageText(690448) & FullSitename(App.RosterHelpers.CurrentUsername) & StringTable.StringTable.GetMessageText(690472)
            ' The calendar is rebuilt from the current picker values before the save dialog opens.
            ' Cancelling the dialog leaves the built events in place but writes nothing.
            LoadLeave()
            myLkCal.Name = FullSitename(App.RosterHelpers.CurrentUsername)
            If sfd.ShowDialog = DialogResult.OK Then
                ' The calendar is written as its ToString text, and opening the file is offered
                ' only when SaveTofile reports success.
                If fileUtils.SaveTofile(Me, CStr(sfd.FileName), myLkCal.ToString, False) Then
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(441264), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing) = DialogResult.Yes Then
                        Try
                            fileUtils.OpenDefFile(CStr(sfd.FileName))
                        Catch ex As Exception
                            Dim openMsg As String = StringTable.StringTable.GetMessageText(690484)
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, openMsg, MsgBoxStyle.OkOnly, Nothing)
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any other failure, including one while building the calendar, is shown together with
            ' the exception text.
            msg = StringTable.StringTable.GetMessageText(690646)
            msg = msg & ex.ToString & StringTable.StringTable.GetMessageText(12150)
            msg &= StringTable.StringTable.GetMessageText(690760)
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, msg, MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub
End Class
End Namespace
