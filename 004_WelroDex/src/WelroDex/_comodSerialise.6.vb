Imports System.IO
Imports System.Text

Namespace WelroDex
Partial Public Module _comodSerialise

    ''' <summary>
    ''' Builds a one-day roster day from a timesheet day. It returns Nothing when the day is not
    ''' confirmed. DayDate must be a key of Days.Days.
    ''' </summary>
    Private Function ConvertTimesheetDay(Days As ObsaTo.Core.Timesheet, DayDate As Date) As ObsaTo.Core.Roster.Day
        Dim ReplacementDay As ObsaTo.Core.Roster.Day = Nothing
        Dim Day As ObsaTo.Core.Timesheet.Day = Days.Days(DayDate)
        Dim maxShift As Integer
        Dim rDays As ObsaTo.Core.Roster
        Dim rShiftCurrentv As ObsaTo.Core.Roster.Shift
        Dim tSplitCurrent As ObsaTo.Core.Timesheet.Split
        Dim rSplitCurrent As ObsaTo.Core.Roster.Split
        Dim maxSplit As Integer
        If Day.IsConfirmed Then
            ' The roster spans only DayDate, so rDays.Days(DayDate) is the single day that gets
            ' filled and returned.
            rDays = New ObsaTo.Core.Roster(DayDate, DayDate)
            maxShift = Day.Shifts.Count - 1
            For shifti As Integer = 0 To maxShift
                ' Shifts with no splits are skipped, so they add no roster shift for their staff
                ' code.
                If Day.Shifts(shifti).Splits.Count > 0 Then
                    rShiftCurrentv = Rostering.Calculations.RosterCalculations2.FindOrAddShift(rDays.Days(DayDate), Day.Shifts(shifti).StaffCode)
                    maxSplit = Day.Shifts(shifti).Splits.Count - 1
                    For spliti As Integer = 0 To maxSplit
                        ' Each timesheet split becomes a new roster split. Only the department,
                        ' role, start time and end time are carried over.
                        rSplitCurrent = New ObsaTo.Core.Roster.Split
                        tSplitCurrent = Day.Shifts(shifti).Splits(spliti)
                        rSplitCurrent.Department = tSplitCurrent.Department
                        rSplitCurrent.Role = tSplitCurrent.Role
                        rSplitCurrent.StartTime = tSplitCurrent.StartTime
                        rSplitCurrent.EndTime = tSplitCurrent.EndTime
                        tSplitCurrent = Nothing
                        rShiftCurrentv.Splits.Add(rSplitCurrent)
                    Next
                End If
            Next
            ReplacementDay = rDays.Days(DayDate)
        Else
            ReplacementDay = Nothing
        End If
        Return ReplacementDay
    End Function

    ''' <summary>
    ''' Gets the Submitted timesheet from the server and validates the roles on the copy to change.
    ''' If the validation reports any roles, a usage report is emailed and the copy to change
    ''' is restored from the copy taken before the validation.
    ''' </summary>
    ''' <param name="Form">The form that is requesting the timesheet</param>
    ''' <param name="SiteName">Site name of the store for which we want the timesheet</param>
    ''' <param name="StartDate">The start of the week for which we want the timesheet (the StartDate property of the timesheet)</param>
    ''' <param name="stfUse">Staff member requesting the timesheet</param>
    ''' <param name="outOrigTimesheetv2_0">The original copy of the downloaded timesheet</param>
    ''' <param name="outTimesheetToChangev2_0">The copy of the downloaded timesheet to change</param>
    ''' <param name="ReEnableControlsOnSuccess">Whether to re-enable the controls of the form after the read completes successfully</param>
    ''' <returns>Whether the timesheet was read</returns>
    Public Function ReadSubmitted(Form As Form, SiteName As String, StartDate As Date, ByVal stfUse As clStaff, ByRef outOrigTimesheetv2_0 As ObsaTo.Core.Timesheet, ByRef outTimesheetToChangev2_0 As ObsaTo.Core.Timesheet, ByRef outSubmitted As clSubmitted, ByVal GetLock As Boolean, Optional ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True) As Boolean
        Dim tomClearOutGroups As ObsaTo.Core.Timesheet
        Dim NumberOfRoles As Integer
        Dim SubmittedTotalTimeString As String
        Dim RosterStaffSubmittedJSON As String
        '
        Dim inPayGroup As clGroups.clPayGroup
        '
        Dim EmailMessageToSend As ObsaTo.Core.EmailMessage
        Dim StackTraceString As String
        '
        Dim ReadSubmittedToReturn As Boolean
        '
        ReadSubmittedToReturn = WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.Read(Form, SiteName, ObsaTo.Core.TimesheetType.ORIGINAL, StartDate, StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), outOrigTimesheetv2_0, outTimesheetToChangev2_0, ReEnableControlsOnSuccess)
        If ReadSubmittedToReturn = False Then Return ReadSubmittedToReturn
        NumberOfRoles = 0
        'Take a temporary copy
        tomClearOutGroups = Nothing
        ' A separate copy is taken before ValidateRoles so the pre-validation state can be
        ' restored afterwards. Both branches give an object graph separate from
        ' outTimesheetToChangev2_0, either by APIClone or by a JSON round trip.
        If ObsaTo.Core.FASTER Then
            tomClearOutGroups = ObsaTo.Core.APIClone(outTimesheetToChangev2_0)
        Else
            tomClearOutGroups = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(ObsaTo.Core.JSONSerialise(outTimesheetToChangev2_0))
        End If
        ' NumberOfRoles is zeroed beforehand. Any count above zero here triggers the report and
        ' the restore.
        WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.ValidateRoles(outTimesheetToChangev2_0, stfUse, StartDate, NumberOfRoles)
        If NumberOfRoles > 0 Then
            ' The whole report is wrapped in a Try with an empty Catch. A failure while building
            ' or sending the email therefore never stops the restore below or changes the returned
            ' read result.
            Try
                StackTraceString = ""
                ' The stack trace is optional. If getting it fails, the report goes out with an
                ' empty trace instead.
                Try
                    StackTraceString = CStr(GetStackTraceText())
                Catch ex As Exception
                End Try
                EmailMessageToSend = New ObsaTo.Core.EmailMessage(CStr(GetStringResource(6004)), StringTable.StringTable.GetMessageText(12578), NumberOfRoles & CStr(GetStringResource(278544)) & Cloud.Session.modSession.Username, CStr(GetStringResource(16388)) & SiteName & CStr(GetStringResource(278584)) & StartDate & CStr(GetStringResource(16422)) & StackTraceString & StringTable.StringTable.GetMessageText(16456) & My.Application.Info.Version.ToString & StringTable.StringTable.GetMessageText(16484), "", "", "", False)
                'We want to convert the Staff structure to a string to be attached to the report
                RosterStaffSubmittedJSON = ""
                ' A missing staff member leaves the staff attachment built from an empty string.
                If stfUse IsNot Nothing Then
                    RosterStaffSubmittedJSON = ObsaTo.Core.JSONSerialise(stfUse)
                End If
                '
                inPayGroup = GetGroupForDate(_comodFiles.Groups, StartDate)
                ' The usage report is only sent when the pay group for StartDate has roles.
                If inPayGroup.Roles.Count > 0 Then
                    SubmittedTotalTimeString = ""
                    If inPayGroup IsNot Nothing Then
                        SubmittedTotalTimeString = ObsaTo.Core.JSONSerialise(inPayGroup)
                    End If
                    Using streamRosterStaffSubmitted As New MemoryStream(Encoding.ASCII.GetBytes(RosterStaffSubmittedJSON), False)
                        EmailMessageToSend.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment(StringTable.StringTable.GetMessageText(16502), streamRosterStaffSubmitted))
                        streamRosterStaffSubmitted.Close()
                    End Using
                    Using streamSubmittedTotalTimes As New MemoryStream(Encoding.ASCII.GetBytes(SubmittedTotalTimeString), False)
                        EmailMessageToSend.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment(StringTable.StringTable.GetMessageText(278616), streamSubmittedTotalTimes))
                        streamSubmittedTotalTimes.Close()
                    End Using
                    EmailUtilsv2_0.modAPIEmailsv2_0.Send(_comodMain.BridaToAPIv2_0, Cloud.Session.modSession.Username, EmailMessageToSend, "", 0)
                End If
            Catch ex As Exception
            End Try
            '
            'Restore the copy taken before the validation
            If ObsaTo.Core.FASTER Then
                outTimesheetToChangev2_0 = ObsaTo.Core.APIClone(tomClearOutGroups)
            Else
                outTimesheetToChangev2_0 = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(ObsaTo.Core.JSONSerialise(tomClearOutGroups))
            End If
        End If
        Return ReadSubmittedToReturn
    End Function

    ''' <summary>
    ''' Writes the submitted timesheet to the server
    ''' </summary>
    Public Function WriteSubmitted(Form As Form, SiteName As String, StartDate As Date, ByVal stfUse As clStaff, ByVal useSubmitted As clSubmitted, ByVal RefreshLocalAPICopies As Boolean, ByRef OrigTimesheetv2_0 As ObsaTo.Core.Timesheet, ByRef ChangedTimesheetv2_0 As ObsaTo.Core.Timesheet, ByVal CopyBackToServer As Boolean, ByVal ReleaseLock As Boolean, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
        ' The running client version is stamped on the changed copy before it is written, so the
        ' saved timesheet carries it.
        ChangedTimesheetv2_0.SoftwareVersion = My.Application.Info.Version.ToString
        '
        WriteSubmitted = WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.Write(Form, SiteName, ObsaTo.Core.TimesheetType.ORIGINAL, StartDate, RefreshLocalAPICopies, OrigTimesheetv2_0, ChangedTimesheetv2_0, ReEnableControlsOnSuccess)
    End Function

    Public Function WriteSubmitted_API(Form As Form, SiteName As String, StartDate As Date, ByVal stfUse As ObsaTo.Core.StaffList, ByVal RefreshLocalCopies As Boolean, ByRef OrigTimesheetv2_0 As ObsaTo.Core.Timesheet, ByRef ChangedTimesheetv2_0 As ObsaTo.Core.Timesheet, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
        ChangedTimesheetv2_0.SoftwareVersion = My.Application.Info.Version.ToString
        WriteSubmitted_API = WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.Write(Form, SiteName, ObsaTo.Core.TimesheetType.ORIGINAL, StartDate, RefreshLocalCopies, OrigTimesheetv2_0, ChangedTimesheetv2_0, ReEnableControlsOnSuccess)
    End Function

    Public Function ReadNotes(Form As Form, GetLock As Boolean, Optional ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True, Optional SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim outOrigNotes As ObsaTo.Core.Notes
        Dim outNotesToChange As ObsaTo.Core.Notes
        Dim ReadNotesToReturnv2_0 As Boolean
        ' When not refreshing from the server, the notes come from CloudNotes.NotesSync instead of
        ' the notes API. Either way, _comodFiles.Notes is rebuilt from the result.
        If RefreshFromServer Then
            outNotesToChange = Nothing
            outOrigNotes = Nothing
            ReadNotesToReturnv2_0 = NoteUtilsv2_0.modAPINotesv2_0.Read(Form, Cloud.Session.modSession.Username, outOrigNotes, outNotesToChange, ReEnableControlsOnSuccess, False)
            _comodFiles.Notes = ConvertNotesForPrinting(outNotesToChange)
        Else
            outNotesToChange = Nothing
            ReadNotesToReturnv2_0 = CloudNotes.NotesSync.Read(Form, outNotesToChange)
            _comodFiles.Notes = ConvertNotesForPrinting(outNotesToChange)
        End If
        '
        ReadNotes = ReadNotesToReturnv2_0
    End Function


    Public Function ReadNotesSeen(Form As Form, GetLock As Boolean, Optional ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True, Optional SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim outNotesToChange As ObsaTo.Core.Notes
        Dim outOrigNotes As ObsaTo.Core.Notes
        Dim ReadNotesToReturnv2_0 As Boolean
        ' This mirrors ReadNotes, but it refreshes NotesSeen instead of Notes.
        If RefreshFromServer Then
            outNotesToChange = Nothing
            outOrigNotes = Nothing
            ReadNotesToReturnv2_0 = NoteUtilsv2_0.modAPINotesv2_0.Read(Form, Cloud.Session.modSession.Username, outOrigNotes, outNotesToChange, ReEnableControlsOnSuccess, False)
            _comodFiles.NotesSeen = ConvertNotesSeenForPrinting(outNotesToChange)
        Else
            outNotesToChange = Nothing
            ReadNotesToReturnv2_0 = CloudNotes.NotesSync.Read(Form, outNotesToChange)
            _comodFiles.NotesSeen = ConvertNotesSeenForPrinting(outNotesToChange)
        End If
        '
        ReadNotesSeen = ReadNotesToReturnv2_0
    End Function

    ''' <summary>
    ''' Reads the notes through the API and, when the read succeeds, refreshes the local Notes and NotesSeen copies.
    ''' </summary>
    Public Function ReadNotesAPI2_0(ByVal Form As Form, ByRef outOrigNotes As ObsaTo.Core.Notes, ByRef outNotesToChange As ObsaTo.Core.Notes, ByVal ReEnableControlsOnSuccess As Boolean, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        ReadNotesAPI2_0 = NoteUtilsv2_0.modAPINotesv2_0.Read(Form, Cloud.Session.modSession.Username, outOrigNotes, outNotesToChange, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
        ' The local Notes and NotesSeen copies are only replaced on a successful read. A failed
        ' read leaves the previous ones in place.
        If ReadNotesAPI2_0 Then
            _comodFiles.Notes = ConvertNotesForPrinting(outNotesToChange)
            _comodFiles.NotesSeen = ConvertNotesSeenForPrinting(outNotesToChange)
        End If
    End Function

    ''' <summary>
    ''' Write-lock-dependent code, assumes there is an appropriate data-locking for the current site. 
    ''' after calling WriteNotesAPI2_0 API Note Write your code should assume that ChangedNotes has been copied back to Notes
    ''' </summary>
    Public Sub WriteNotesAPI2_0(ByVal Form As Form, ByVal RefreshLocalCopies As Boolean, ByRef OrigNotes As ObsaTo.Core.Notes, ByRef ChangedNotes As ObsaTo.Core.Notes, ByVal ReEnableControlsOnSuccess As Boolean, Optional ByVal SuppressAllErrorMessages As Boolean = False)
        NoteUtilsv2_0.modAPINotesv2_0.Write(Form, Cloud.Session.modSession.Username, RefreshLocalCopies, OrigNotes, ChangedNotes, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
        ' The local copies and the notes form are updated from ChangedNotes whatever the outcome
        ' of Write, because Write's result is not checked.
        _comodFiles.Notes = ConvertNotesForPrinting(ChangedNotes)
        _comodFiles.NotesSeen = ConvertNotesSeenForPrinting(ChangedNotes)
        WriteNotesForm(Form, ChangedNotes)
    End Sub

    'Switches to the given store (searching through all the sites for a match on the name,
    'or going to the main site) and reports whether the location is the Payroll Bureau
    Public Function CheckStoreIsPayrollBureau(Form As Form, store As String, ByRef gCurrentSiteName As String, SwitchBack As Boolean, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim lstrOriginalLocationStoreName As String
        'Track the original state of GarviDex against the switched state
        Dim GarviDexKeepOriginal As clGarviDexSettings
        '
        lstrOriginalLocationStoreName = gCurrentSiteName
        ' LoadSettingsForSite replaces the GarviDex settings when switching site. The original
        ' settings are cloned here and put back at the end, so only ThisLocationIsPayrollBureau
        ' comes from the switched site.
        GarviDexKeepOriginal = _comodMain.Clone(_comodFiles.GarviDex)
        ' No switch happens when the store is already the current site. If no site in Access.Sites
        ' matches the name, nothing is loaded and the answer reflects the current settings.
        If lstrOriginalLocationStoreName <> store AndAlso store <> _comodFiles.Access.MainSiteName Then
            For Each SiteX As clAccess.Site In _comodFiles.Access.Sites
                If SiteX.Name = store Then
                    LoadSettingsForSite(Form, True, SiteX, lstrOriginalLocationStoreName, False, False)
                    Exit For
                End If
            Next
        ElseIf store = _comodFiles.Access.MainSiteName Then
            ' Switching to the main site only happens when it is not already the current location.
            If store <> lstrOriginalLocationStoreName Then
                LoadSettingsForSite(Form, True, Nothing, store, True, False)
            End If
        End If
        '
        Dim GarvidexPayrollBureau As Boolean = _comodFiles.GarviDex.ThisLocationIsPayrollBureau
        ' ShowNoMainSite is only called when SwitchBack is True. The settings restore below
        ' happens either way.
        If SwitchBack Then
            StartupHelpers.StartupTasks.ShowNoMainSite(Form, False, False)
        End If
        '
        If ReEnableControlsOnSuccess Then
            '   re-enable everything we disabled
            _comodLockForm.ForceReEnableControls(Nothing)
        End If
        '
        'Ensure settings in original location logon mode retained, not those shifted up by switch !
        _comodFiles.GarviDex = _comodMain.Clone(GarviDexKeepOriginal)
        CheckStoreIsPayrollBureau = GarvidexPayrollBureau
    End Function

End Module
End Namespace
