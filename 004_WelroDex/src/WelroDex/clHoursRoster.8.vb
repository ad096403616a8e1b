' Builds one staff member's roster email as an HTML string and, at the same time, adds matching
' events to the caller's vCalendar. CreateEmailMessage walks 7 or 14 consecutive entries of the
' row's Days and turns each one into a table row holding the date, the printed shift times and the
' day's department notes. It adds one calendar event per printed shift for the ROSTER type, and a
' zero-length marker event for a day with no splits. The caller's flags control how breaks are
' shown, the open, close and first-patient wording, and whether department brackets appear. The
' finished table is then wrapped in the page header, staff and template details and the reply-to
' footer, and the clDay constructor creates the lists the builder reads.
Imports WelroDex.modEnums
Imports WelroDex.DailyCollatedHistory
Imports System.Web.HttpUtility
Imports System.Math
Imports WelroDex.c1Flex
Imports WelroDex.clHoursRoster

Namespace WelroDex
Partial Public Class clHoursRoster


#Region "Row Class"

        Partial Public Class clRow

#Region "Create Email Message - Roster"
            Public Function CreateEmailMessage(
ByRef VcalforEmp As vCalendar, ByVal sitePubHols As ObsaTo.Core.PubHols,
ByVal siteLocHols As ObsaTo.Core.PubHols, StartDate As Date,
ByVal StartingDayIndex As Integer, ByVal SiteName As String, StaffName As String,
ByVal RosterType As ObsaTo.Core.RosterType, ByVal TemplateName As String,
ByVal ProcessEmailWeekly As Boolean, ByVal IsSecondWeek As Boolean,
ByVal SuppressNoShiftWhenEmailingRoster As Boolean, ByVal ExcludeRolesFromPrinting As List(Of String),
ByVal SplitBrkDifferential As Integer, ByVal ShowDepts As Boolean, ByVal EmailText As String,
ByVal BreakPrint As enmBreakPrinting, ByVal EmailReplyTo As String) As String

                ' Holds only the day table. The page header and footer are assembled separately in
                ' FooterText and placed around this content at the end.
                Dim EmployeeEmailContent As String = sEmail.sStr.emHdrStart

                Dim s As String
                EmployeeEmailContent += sEmail.TRStart_Row2_BackColor

                EmployeeEmailContent += sEmail.THStart_Row1_Empty

                Dim RowCounter As Integer = 0
                Dim DayIdx As Integer
                Dim I As Integer
                ' The loop runs 7 times when ProcessEmailWeekly is set and 14 times otherwise. For
                ' example, StartingDayIndex 7 with weekly processing visits Days(7) through
                ' Days(13).
                For DayIdx = StartingDayIndex To StartingDayIndex + If(ProcessEmailWeekly, 6, 13)

                    ' A day is left out of the email entirely, with no row and no calendar event,
                    ' only when all four conditions hold: suppression is on, RosterType has value
                    ' 0, the day has no splits, and the day falls after today. Empty days that are
                    ' today or earlier are still listed.
                    If SuppressNoShiftWhenEmailingRoster AndAlso
                        RosterType = 0 AndAlso
                (Days(DayIdx).RosterSplits Is Nothing OrElse
                Days(DayIdx).RosterSplits.Count = 0) _
                AndAlso StartDate.AddDays(DayIdx - StartingDayIndex) > Now.Date Then
                        Continue For
                    End If

                    ' Rows alternate colour by RowCounter rather than DayIdx, so the striping
                    ' stays even when suppressed days are skipped. Even-numbered emitted rows get
                    ' no extra colour.
                    EmployeeEmailContent += sEmail.TRStart_RowShift & If(RowCounter Mod 2 = 0, "", sEmail.OddRowColor) & sEmail.TRStart_RowShiftEnd
                    Dim PublicHolidayPrefix As String = ""
                    ' The date is an offset from StartDate relative to the first index visited.
                    ' For example, StartingDayIndex 7 and DayIdx 9 give StartDate plus 2 days.
                    Dim CalculatedDate As Date = StartDate.AddDays(DayIdx - StartingDayIndex)
                    ' A day counts as a holiday if its date is a key in either the site's public
                    ' holiday collection or its local holiday collection.
                    Dim PublicHoliday As Boolean =
sitePubHols.Items.ContainsKey(CalculatedDate) OrElse siteLocHols.Items.ContainsKey(CalculatedDate)

                    ' RosterType 0 shows the weekday with day and month, such as "Mon 3-Feb".
                    ' Every other type shows only the weekday, so template weeks carry no concrete
                    ' date.
                    Dim dateString As String =
If(RosterType = 0,
Format(CalculatedDate, "ddd d-MMM"),
Format(CalculatedDate, "ddd"))

                    If PublicHoliday Then
                        dateString += ". PH"
                    End If


                    EmployeeEmailContent += sEmail.THStart_RowHeader & PublicHolidayPrefix & sEmail.THStart_DayDate & dateString & sEmail.THEnd_DayDate

                    Dim VcalDayEvntStartingTime As Date
                    With Days(DayIdx)
                        EmployeeEmailContent += sEmail.THStart_RowHeader & PublicHolidayPrefix & sEmail.sStr.TagClose
                        Dim BreakHours As String = ""
                        ' A day with a Nothing or empty split list prints "Closed" in the hours
                        ' cell. It also gets a calendar entry, whatever the roster type.
                        If .RosterSplits Is Nothing OrElse
                            .RosterSplits.Count = 0 Then
                            BreakHours += "Closed"
                            'We are going to add in an event here to the vcal so that the
                            'person can see what happens on a day
                            Dim VcalEvent As New vCalendar.vEvent("")
                            ' Start and end are both 9 hours after midnight, which gives a
                            ' zero-length event at 09:00 that only marks the day in the calendar.
                            Dim TimeBeforeMidnight As Integer = 9 * 60
                            Dim TimeAfterMidnight As Integer = 9 * 60
                            Dim EventSummary As String = sEmail.REQUIRED_CLOSED_SHIFT
                            VcalEvent.Location = SiteName
                            VcalEvent.DTStart = CalculatedDate.Date.AddMinutes(TimeBeforeMidnight)
                            VcalEvent.DTEnd = CalculatedDate.Date.AddMinutes(TimeAfterMidnight)
                            VcalEvent.Summary = EventSummary
                            VcalEvent.Description = StaffName
                            VcalEvent.OrganizerName = VcalEvent.Description
                            VcalEvent.OrganizerEmail = ""

                            VcalforEmp.Events.Add(VcalEvent)

                        Else
                            ' The third argument tells LongPrintedSplits whether breaks will be
                            ' shown. It is True for every BreakPrint setting except
                            ' DO_NOT_PRINT_BREAKS.
                            Dim LoopSplits As clSplits = .LongPrintedSplits(ExcludeRolesFromPrinting, SplitBrkDifferential, (Not BreakPrint = enmBreakPrinting.DO_NOT_PRINT_BREAKS))
                            Dim EmailSplits = Clone(LoopSplits)
                            Dim HourDifference As Integer = 0
                            'Insert the breaks if they are PRINT_BREAK_TIMES
                            If Not BreakPrint = enmBreakPrinting.DO_NOT_PRINT_BREAKS Then
                                EmailSplits.Clear()
                                For I = 0 To LoopSplits.Count - 1
                                    Dim CurSplit As clSplit = LoopSplits(I)
                                    If I > 0 Then
                                        ' The gap is measured in minutes since midnight. For
                                        ' example, a split ending 12:00 followed by one starting
                                        ' 12:30 gives 30.
                                        HourDifference = LoopSplits(I).Span.StartTime.MinutesSinceMidnight - LoopSplits(I - 1).Span.EndTime.MinutesSinceMidnight
                                        If BreakPrint = enmBreakPrinting.PRINT_BREAK_TIMES Then
                                            Dim pSplit = LoopSplits(I - 1)
                                            Dim BrkSplit As clSplit = Clone(CurSplit)
                                            ' Only a positive gap gets a break entry. Back-to-back
                                            ' or overlapping splits are added with nothing in
                                            ' between.
                                            If (LoopSplits(I).Span.StartTime.MinutesSinceMidnight - LoopSplits(I - 1).Span.EndTime.MinutesSinceMidnight) > 0 Then
                                                ' The break entry spans exactly from the previous
                                                ' split's end to the current split's start. It is
                                                ' marked with the BreakTest department, no role, a
                                                ' NORMAL end type and no SMS flag, so the end-type
                                                ' wording below leaves it unchanged.
                                                BrkSplit.Span.StartTime = pSplit.Span.EndTime
                                                BrkSplit.Span.EndTime = CurSplit.Span.StartTime
                                                BrkSplit.Department = sEmail.BreakTest
                                                BrkSplit.RoleType = ""
                                                BrkSplit.IsLastSplitForDay = False
                                                BrkSplit.EndShiftType = enmSplitEnds.NORMAL
                                                BrkSplit.SendOnSMS = False
                                                EmailSplits.Add(BrkSplit.Department, BrkSplit.Span, BrkSplit.RoleType, BrkSplit.IsLastSplitForDay, BrkSplit.SendOnSMS, BrkSplit.EndShiftType)
                                            End If
                                        End If
                                    End If
                                    EmailSplits.Add(CurSplit.Department, CurSplit.Span, CurSplit.RoleType, CurSplit.IsLastSplitForDay, CurSplit.SendOnSMS, CurSplit.EndShiftType)
                                Next
                                ' The list with inserted breaks is printed only for
                                ' PRINT_BREAK_TIMES. For PRINT_BREAK_HOURS the original splits
                                ' stay in LoopSplits, and only HourDifference is used later.
                                If BreakPrint = enmBreakPrinting.PRINT_BREAK_TIMES Then
                                    LoopSplits = EmailSplits
                                End If
                            End If

                            For I = 0 To LoopSplits.Count - 1

                                Dim StartTimeStr As String = LoopSplits(I).Span.StartTime.ToString(False, False)
                                Dim EndTimeStr As String = LoopSplits(I).Span.EndTime.ToString(False, False)
                                ' By default the summary is "start dash end". The end-type cases
                                ' below may replace the start text, the end text or both with
                                ' placeholder wording, and rebuild the summary to match.
                                Dim SummaryString As String = StartTimeStr & sEmail.sStr.Dash_Print & EndTimeStr
                                'Here we are going to change the start and end time and summary to UNTIL

                                Select Case LoopSplits(I).EndShiftType
                                    ' UNTIL_CLOSE and UNTIL_REQUIRED apply to every split that
                                    ' carries them, not just the last one.
                                    Case enmSplitEnds.UNTIL_CLOSE
                                        EndTimeStr = sEmail.sStr.End_Close
                                        SummaryString = StartTimeStr & sEmail.sStr.Until_End & EndTimeStr
                                    Case enmSplitEnds.UNTIL_REQUIRED
                                        EndTimeStr = sEmail.sStr.End_Required
                                        SummaryString = StartTimeStr & sEmail.sStr.Until_End & EndTimeStr
                                    ' FROM_OPEN and FIRST_PATIENT change the start wording only on
                                    ' the day's first split. Later splits with these types keep
                                    ' their clock times.
                                    Case enmSplitEnds.FROM_OPEN
                                        If I = 0 Then
                                            StartTimeStr = sEmail.sStr.Open_Start
                                            SummaryString = sEmail.sStr.Start_From & StartTimeStr & sEmail.sStr.Dash_Print & EndTimeStr
                                        End If

                                    ' For the combined types, a single split gets both ends
                                    ' replaced. Otherwise the first split gets the start wording
                                    ' and the last split gets the end wording, and middle splits
                                    ' are unchanged. This type uses Open_First for the first of
                                    ' several splits, where the other cases use Open_Start.
                                    Case enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                                        If LoopSplits.Count = 1 Then
                                            StartTimeStr = sEmail.sStr.Open_Start
                                            EndTimeStr = sEmail.sStr.End_Close
                                            SummaryString = sEmail.sStr.Start_From & StartTimeStr & sEmail.sStr.Until_End & EndTimeStr
                                        ElseIf I = 0 Then
                                            StartTimeStr = sEmail.sStr.Open_First
                                            SummaryString = sEmail.sStr.Start_From & StartTimeStr & sEmail.sStr.Dash_Print & EndTimeStr
                                        ElseIf I = LoopSplits.Count - 1 Then
                                            EndTimeStr = sEmail.sStr.End_Close
                                            SummaryString = StartTimeStr & sEmail.sStr.Until_End & EndTimeStr
                                        End If

                                    ' A middle split also gets the Required ending when the gap to
                                    ' the next split exceeds SplitBrkDifferential. The OrElse
                                    ' stops LoopSplits(I + 1) from being read on the last split.
                                    ' When break entries have been inserted, the next item starts
                                    ' exactly where this split ends, so that gap test does not
                                    ' fire.
                                    Case enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                        If LoopSplits.Count = 1 Then
                                            StartTimeStr = sEmail.sStr.Open_Start
                                            EndTimeStr = sEmail.sStr.End_Required
                                            SummaryString = sEmail.sStr.Start_From & StartTimeStr & sEmail.sStr.Until_End & EndTimeStr
                                        ElseIf I = 0 Then
                                            StartTimeStr = sEmail.sStr.Open_Start
                                            SummaryString = sEmail.sStr.Start_From & StartTimeStr & sEmail.sStr.Dash_Print & EndTimeStr
                                        ElseIf (I = LoopSplits.Count - 1) OrElse
                                            LoopSplits(I + 1).Span.StartTime - LoopSplits(I).Span.EndTime > SplitBrkDifferential Then
                                            EndTimeStr = sEmail.sStr.End_Required
                                            SummaryString = StartTimeStr & sEmail.sStr.Until_End & EndTimeStr
                                        End If

                                    ' Works like FROM_OPEN but with the First_Patient wording, and
                                    ' it touches only the first split.
                                    Case enmSplitEnds.FIRST_PATIENT
                                        If I = 0 Then
                                            StartTimeStr = sEmail.sStr.First_Patient
                                            SummaryString = sEmail.sStr.Start_From & StartTimeStr & sEmail.sStr.Dash_Print & EndTimeStr
                                        End If

                                    Case enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                        If LoopSplits.Count = 1 Then
                                            StartTimeStr = sEmail.sStr.First_Patient
                                            EndTimeStr = sEmail.sStr.End_Close
                                            SummaryString = sEmail.sStr.Start_From & StartTimeStr & sEmail.sStr.Until_End & EndTimeStr
                                        ElseIf I = 0 Then
                                            StartTimeStr = sEmail.sStr.First_Patient
                                            SummaryString = sEmail.sStr.Start_From & StartTimeStr & sEmail.sStr.Dash_Print & EndTimeStr
                                        ElseIf I = LoopSplits.Count - 1 Then
                                            EndTimeStr = sEmail.sStr.End_Close
                                            SummaryString = StartTimeStr & sEmail.sStr.Until_End & EndTimeStr
                                        End If

                                    ' Follows the same rules as FROM_OPEN_UNTIL_REQUIRED,
                                    ' including the middle-split gap test against
                                    ' SplitBrkDifferential, but uses the First_Patient start
                                    ' wording.
                                    Case enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                        If LoopSplits.Count = 1 Then
                                            StartTimeStr = sEmail.sStr.First_Patient
                                            EndTimeStr = sEmail.sStr.End_Required
                                            SummaryString = sEmail.sStr.Start_From & StartTimeStr & sEmail.sStr.Until_End & EndTimeStr
                                        ElseIf I = 0 Then
                                            StartTimeStr = sEmail.sStr.First_Patient
                                            SummaryString = sEmail.sStr.Start_From & StartTimeStr & sEmail.sStr.Dash_Print & EndTimeStr
                                        ElseIf (I = LoopSplits.Count - 1) OrElse
                                            LoopSplits(I + 1).Span.StartTime - LoopSplits(I).Span.EndTime > SplitBrkDifferential Then
                                            EndTimeStr = sEmail.sStr.End_Required
                                            SummaryString = StartTimeStr & sEmail.sStr.Until_End & EndTimeStr
                                        End If
                                End Select

                                Dim DeptCell As String = ""
                                If ShowDepts Then
                                    ' Department and role are HTML-encoded before going into the
                                    ' cell. The start and end strings are inserted as they are.
                                    DeptCell = sEmail.sStr.LBracket & HtmlEncode(LoopSplits(I).Department) & sEmail.sStr.RBracket
                                End If
                                ' Each split adds a left-aligned start cell, then an end cell that
                                ' also holds the bracketed role (when one is set) and the optional
                                ' department.
                                BreakHours +=
sEmail.sStr.TDStartLeft & StartTimeStr &
sEmail.sStr.TDStart & EndTimeStr & If(LoopSplits(I).RoleType <> "", sEmail.sStr.LBracket &
HtmlEncode(LoopSplits(I).RoleType) & sEmail.sStr.RBracket, "") & DeptCell & sEmail.sStr.TDEnd_Only

                                ' Calendar events for individual shifts are created only for the
                                ' ROSTER type. Template emails list the shifts but add nothing to
                                ' the calendar apart from closed-day markers.
                                If RosterType = ObsaTo.Core.RosterType.ROSTER Then
                                    Dim VcalEvent As New vCalendar.vEvent("")

                                    ' Event times are midnight of the day plus the split's minutes
                                    ' since midnight. For example, a start of 510 minutes gives
                                    ' 08:30.
                                    VcalDayEvntStartingTime = StartDate.AddDays(DayIdx - StartingDayIndex).Date
                                    Dim teststarttime = LoopSplits(I).Span.StartTime.MinutesSinceMidnight
                                    Dim TestEndTime = LoopSplits(I).Span.EndTime.MinutesSinceMidnight
                                    Dim LocationString As String = ""
                                    If LoopSplits(I).Department <> "" Then
                                        LocationString += LoopSplits(I).Department
                                    End If
                                    If LoopSplits(I).RoleType <> "" Then
                                        ' Department and role are joined with Location_Separator
                                        ' only when both are present, so a lone role has no
                                        ' leading separator.
                                        LocationString += If(LocationString = "", "", sEmail.sStr.Location_Separator) & _
                                LoopSplits(I).RoleType
                                    End If

                                    VcalEvent.Location = SiteName
                                    VcalEvent.DTStart = VcalDayEvntStartingTime.AddMinutes(teststarttime)
                                    VcalEvent.DTEnd = VcalDayEvntStartingTime.AddMinutes(TestEndTime)
                                    ' The event's Location field holds the site name, while the
                                    ' department and role text goes at the front of the summary,
                                    ' joined directly to the time wording.
                                    VcalEvent.Summary = LocationString & If(SummaryString <> "", SummaryString, "")
                                    VcalEvent.Description = StaffName
                                    VcalEvent.OrganizerName = VcalEvent.Description
                                    VcalEvent.OrganizerEmail = ""

                                    VcalforEmp.Events.Add(VcalEvent)

                                End If

                            Next
                            ' Only the last gap of the day is reported, and only when it is
                            ' positive. A single-split day leaves HourDifference at 0, so no break
                            ' cell is added.
                            If BreakPrint = enmBreakPrinting.PRINT_BREAK_HOURS And HourDifference > 0 Then
                                Dim BreakHourDifference As Double
                                BreakHourDifference = HourDifference / 60
                                ' Gaps over one hour are shown in hours and anything else in
                                ' minutes. For example, 90 minutes gives "1.5" with Hours, while
                                ' 30 minutes gives "30.0" with Minutes, and exactly 60 minutes
                                ' also prints as "60.0" minutes because 1.0 is not greater than 1.
                                If BreakHourDifference > 1 Then
                                    BreakHours = BreakHours & sEmail.sStr.TDStartLeft & BreakHourDifference.ToString("0.0") & sEmail.sStr.Hours
                                Else
                                    BreakHours = BreakHours & sEmail.sStr.TDStartLeft & HourDifference.ToString("0.0") & sEmail.sStr.Minutes
                                End If
                            End If

                        End If
                        EmployeeEmailContent += BreakHours & sEmail.TDEnd_Only
                        'Add in the facility notes
                        EmployeeEmailContent += sEmail.THStart_RowHeader & PublicHolidayPrefix & sEmail.sStr.TagClose
                        ' Builds the notes cell from every DeptNotes entry in list order.
                        s = ""
                        For x As Integer = 0 To .DeptNotes.Count - 1
                            Dim sDept As String = .DeptNotes(x).Dept
                            Dim sNotes As String = .DeptNotes(x).Notes.Trim

                            ' Each note is trimmed, and its open and close bracket characters are
                            ' replaced with the minus sign before encoding.
                            sNotes = sNotes.Replace(sStr.OpenBracket, sStr.MinusSign).Replace(sStr.CloseBracket, sStr.MinusSign)

                            ' A note with no department is appended with no separator. A
                            ' departmental note is preceded by MinusSign whenever something is
                            ' already in the cell, then written as department, Colon, note.
                            If sDept = "" Then
                                s += HtmlEncode(sNotes)
                            Else
                                If s <> "" Then
                                    s += sStr.MinusSign
                                End If
                                s += HtmlEncode(sDept) & sStr.Colon & HtmlEncode(sNotes)
                            End If
                        Next
                        ' The notes cell is emitted even when there are no notes, so every day row
                        ' keeps the same number of cells.
                        s = sEmail.sStr.TDStartLeft & s & sEmail.sStr.TDEnd_Only
                        EmployeeEmailContent += s & sEmail.TDEnd_Only

                    End With 'days(Dayidx)
                    EmployeeEmailContent += sEmail.TREnd_Row

                    RowCounter += 1
                Next
                ' Closes the table after the last day row. A run where every day was suppressed
                ' still produces the header row and this closing tag.
                EmployeeEmailContent += sEmail.TREnd

                Dim UnderlineText As String = ""
                ' EmailText is inserted without HTML encoding, so any markup it contains reaches
                ' the email as is.
                If EmailText <> "" Then
                    UnderlineText = sEmail.sStr.LineBreak &
EmailText & sEmail.sStr.TDEnd_Only
                End If
                If RosterType = ObsaTo.Core.RosterType.TEMPLATE Then
                    UnderlineText += sEmail.FOOTERTEXTFORTEMPLATES
                End If
                ' FooterText ends up holding the whole document. It starts with the cloud email
                ' HTML prefix and header parts, and the day table is inserted in the middle.
                Dim FooterText As String = ObsaTo.Core.Cloud.EmailHtml
                FooterText += sEmail.Footer1
                FooterText += sEmail.HeadPart1
                FooterText += sEmail.HeadPart2
                FooterText += sEmail.HeadPart3
                FooterText += sEmail.HeadPart4
                FooterText += sEmail.HeadPart5
                FooterText += sEmail.HeadPart6
                FooterText += sEmail.HeadPart7
                FooterText += sEmail.HeadPart8
                FooterText += sEmail.HeadPart9
                FooterText += sEmail.NameRowStart & HtmlEncode(StaffName) & sEmail.NameRowEnd

                ' Template emails add the site and template names after the staff name. Weekly
                ' template emails also add which week is shown, using IsSecondWeek to choose
                ' between week 1 and week 2.
                If RosterType = ObsaTo.Core.RosterType.TEMPLATE Then
                    FooterText += sEmail.sStr.Location & HtmlEncode(SiteName) & sEmail.sStr.Template & HtmlEncode(TemplateName) & sEmail.sStr.TDEnd_Only

                    If ProcessEmailWeekly Then
                        FooterText += sEmail.Week_Displayed & If(IsSecondWeek, sEmail.Week_2, sEmail.Week_1) & sEmail.sStr.TDEnd_Only
                    End If
                End If
                FooterText += EmployeeEmailContent
                ' The sign-off names the reply-to address and the site, with both values
                ' HTML-encoded.
                FooterText += UnderlineText & sEmail.sStr.Configured_to & HtmlEncode(EmailReplyTo) & sEmail.RowEnd
                FooterText += "by the above " & HtmlEncode(SiteName)
                FooterText += " Roster Team."
                FooterText += sEmail.BodyEnd
                FooterText += sEmail.footer2
                FooterText += sEmail.HtmlEnd

                ' The returned string is the complete HTML message. The calendar events have
                ' already been added to VcalforEmp as a side effect.
                Return FooterText

            End Function

#End Region



        End Class

#End Region

#Region "Day Class"

        <Serializable>
        Partial Public Class clDay
            Public EndTimeType As enmSplitEnds
            Public ShiftQualifications As List(Of String)
            Public TotalDayWage As Single
            ''' <summary>
            ''' Read by the email builder, which uses each entry's Dept and Notes to fill the notes
            ''' cell of the day's row.
            ''' </summary>
            Public DeptNotes As List(Of clDeptNotes)

            ''' <summary>
            ''' Creates every list field so that code counting or looping over them, such as the
            ''' notes loop in the email builder, does not meet Nothing on a newly constructed day.
            ''' </summary>
            Public Sub New()

                RosterSplits = New clSplits

                PaidSplits = New clSplits
                ShiftQualifications = New List(Of String)
                DeptNotes = New List(Of clDeptNotes)

            End Sub

        End Class

#End Region

End Class
End Namespace
