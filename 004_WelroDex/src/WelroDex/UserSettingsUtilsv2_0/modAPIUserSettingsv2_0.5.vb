' Looks up allowances on a site's user settings by job code, and copies a site record's fields
' into a portal settings object. The two lookups return a position in the Allowances key order,
' not a key, and prefer an active allowance over an inactive one with the same code.
' ConvertPortalSiteSettingsToUserSettings hands the site record to one helper per settings
' section, and each helper fills the matching part of the portal settings. Most boolean fields are
' set by upper-casing a site value and comparing it with the text returned by
' GetMessageById(12138).
Imports ObsaTo.Core

Namespace WelroDex.UserSettingsUtilsv2_0

    Partial Public Module modAPIUserSettingsv2_0

#Region "Shared Functions"

        ''' <summary>
        ''' Scans the allowances in key order and returns the position of the first active allowance
        ''' whose JobCode equals Job. Only if none is active does it fall back to the first inactive
        ''' match. For example, with an inactive "A" at position 0 and an active "A" at position 1,
        ''' the result is 1. With only the inactive one, the result is 0. With no allowances, or no
        ''' match, the result is -1.
        ''' </summary>
        Public Function IndexOfJob(ByVal SiteUserSettings As ObsaTo.Core.UserSettings, ByVal Job As String) As Integer

            Dim Index As Integer = -1

            ' Holds the inactive allowances, keyed by their original position, so the second pass
            ' can return that position rather than a new one.
            Dim Alws As APIDictionaryList(Of Integer, Allowance) = New APIDictionaryList(Of Integer, Allowance)
            Dim I As Integer
            Dim c As Integer = SiteUserSettings.Allowances.Count - 1
            For I = 0 To c
                Dim key As String = SiteUserSettings.Allowances.Keys(I)
                Dim AllwRate As Allowance = SiteUserSettings.Allowances(key)

                ' An active match ends the search at once, so later entries are never checked or
                ' collected.
                If AllwRate.JobCode = Job AndAlso Not AllwRate.Inactive Then
                    Index = I
                    Return Index
                End If

                ' Inactive entries are set aside rather than matched here, so an active allowance
                ' later in the list still wins over an inactive one earlier in it.
                If AllwRate.Inactive Then
                    Alws(I) = AllwRate
                End If

            Next

            Dim J As Integer
            Dim d As Integer = Alws.Count - 1
            ' Walks the inactive entries in the order they were added, which keeps the original
            ' key order, and converts each stored key back to the position it was filed under.
            For J = 0 To d
                Dim inactiveKey As String = CStr(Alws.Keys(J))

                If Alws(CInt(inactiveKey)).JobCode = Job Then
                    Index = CInt(inactiveKey)
                    Return Index
                End If

            Next

            ' Reached when no allowance, active or inactive, has this job code, including when
            ' Allowances is empty and both loops are skipped.
            Return Index

        End Function

        ''' <summary>
        ''' Same two-pass search as IndexOfJob, but it matches on ParallelJobCode. An active match
        ''' is returned first, then the first inactive one, and otherwise -1.
        ''' </summary>
        Public Function IndexOfParallelJob(ByVal SiteUserSettings As ObsaTo.Core.UserSettings, ByVal Job As String) As Integer

            Dim Index As Integer = -1

            Dim Alws As APIDictionaryList(Of Integer, Allowance) = New APIDictionaryList(Of Integer, Allowance)
            Dim I As Integer
            Dim c As Integer = SiteUserSettings.Allowances.Count - 1
            For I = 0 To c
                Dim key As String = SiteUserSettings.Allowances.Keys(I)
                Dim AllwRate As Allowance = SiteUserSettings.Allowances(key)

                If AllwRate.ParallelJobCode = Job AndAlso Not AllwRate.Inactive Then
                    Index = I
                    Return Index
                End If

                If AllwRate.Inactive Then
                    Alws(I) = AllwRate
                End If

            Next

            Dim J As Integer
            Dim d As Integer = Alws.Count - 1
            For J = 0 To d
                Dim inactiveKey As String = CStr(Alws.Keys(J))

                If Alws(CInt(inactiveKey)).ParallelJobCode = Job Then
                    Index = CInt(inactiveKey)
                    Return Index
                End If

            Next

            Return Index

        End Function

        ''' <summary>
        ''' Fills sitePortalSettings section by section from one site record, with each helper
        ''' writing its own part.
        ''' </summary>
        Public Sub ConvertPortalSiteSettingsToUserSettings(ByRef sitePortalSettings As ObsaTo.Core.SitePortalSettings, ByVal siteRec As cls_WlCustomerSitesList)
            ' A missing site record leaves the portal settings exactly as they were passed in.
            If siteRec Is Nothing Then Exit Sub
            GeneralSettingsToPortal(sitePortalSettings, siteRec)
            LateClockingAlertsSettingsToPortal(sitePortalSettings.LateClkAlert, siteRec)
            LeaveRequestSettingsToPortal(sitePortalSettings.LeaveRequest, siteRec)
            StaffNoteSettingsToPortal(sitePortalSettings.StaffNote, siteRec)
            ViewRosterSettingsToPortal(sitePortalSettings.ViewRoster, siteRec)
            AvailabilitySettingsToPortal(sitePortalSettings.Availability, siteRec)
            PublishRosterSettingsToPortal(sitePortalSettings.PublishRoster, siteRec)
            ClockNotesSettingsToPortal(sitePortalSettings.ClockNotes, siteRec)
            CopyShiftSwapSettings(sitePortalSettings.ShiftSwap, siteRec)
        End Sub

        Private Sub GeneralSettingsToPortal(ByRef a As SitePortalSettings, ByVal b As cls_WlCustomerSitesList)
            With a
                ' IsActive depends only on the live flag, while Enabled below also accepts the
                ' portal, remote app or enabled flags.
                .IsActive = (GetSiteIsLive(b) = CStr(GetMessageById(12138)))
                ' Enabled needs at least one of the four access flags to match the 12138 text, and
                ' the terminated flag must equal the 12132 text. If the terminated flag differs,
                ' the site is disabled whatever the access flags say.
                .Enabled = (GetSiteIsLive(b) = CStr(GetMessageById(12138)) OrElse GetManPortAccess(b) = CStr(GetMessageById(12138)) OrElse b.RemoteAppAccess = CStr(GetMessageById(12138)) OrElse GetSiteEnabled(b) = CStr(GetMessageById(12138))) AndAlso GetSiteTerminated(b) = CStr(GetMessageById(12132))
                ' Val reads the leading number and ignores the rest, so "7.5h" gives 7.5 and a
                ' blank or non-numeric value gives 0.
                .BusinessHrs = Val(b.LengthOfDayHours)
                .BusinessStartsAt = b.DayStartsAt.ToString
                With .EmailLeaveAndAvailabilityToAdmin
                    .Set = b.EmailLeaveRequestToAdmin.ToString.ToUpper = CStr(GetMessageById(12138))
                    .Value = b.EmailToReceiveLeaveRequests.ToString
                End With
                ' The stored flag is a "do not allow" setting, so the result is inverted: manual
                ' clocking is allowed unless the flag matches.
                .AllowManualClock = GetDoNotAllowManualClockin(b).ToString.ToUpper <> CStr(GetMessageById(12138))
                .AllowBlankLocOnManualClock = GetAllowBlankLocOnManualClock(b).ToString.ToUpper = CStr(GetMessageById(12138))
                .ShowClockTimes = b.ShowClocktimesOnApp.ToString.ToUpper = CStr(GetMessageById(12138))
                .ShowPaidTimes = b.ShowPaidtimesonApp.ToString.ToUpper = CStr(GetMessageById(12138))
                .EnableLogBook = b.EnableLogBook.ToString.ToUpper = CStr(GetMessageById(12138))
                .TimeOffsetID = GetSiteTimeOffsetId(b).ToString
                .GPSAccuracyLow = GetGpsAccuracyLow(b).ToString.ToUpper = CStr(GetMessageById(12138))
                .UseDeptEmails = b.UseDeptLevelEmails.ToString.ToUpper = CStr(GetMessageById(12138))
                .ShowSurnameFirst = GetRosterPrintSurnameFirst(b).ToString.ToUpper = CStr(GetMessageById(12138))
            End With
        End Sub

        Private Sub LateClockingAlertsSettingsToPortal(ByRef a As LateClockSettings, ByVal b As cls_WlCustomerSitesList)
            With CType(a, LateClockSettings)
                Dim s As cls_WlCustomerSitesList.cls_LateClockSettings = New cls_WlCustomerSitesList.cls_LateClockSettings
                Try
                    ' Deserialisation errors are swallowed, so a bad stored value falls through to
                    ' the default settings below instead of stopping the whole conversion.
                    s = JSONDeserialise(Of cls_WlCustomerSitesList.cls_LateClockSettings)(CStr(GetLateClockSettingsJson(b)))
                Catch ex As Exception
                    'Error converting a pre 2.1.2 camel string to JSon
                End Try
                ' A null result is replaced by a fresh default instance, so the clock-in and
                ' clock-out checks and the alert targets still get values.
                If s Is Nothing Then s = New cls_WlCustomerSitesList.cls_LateClockSettings
                With .CheckClockIn
                    .Set = s.CheckClockIn
                    .Value = s.ClockInMinutesDiff
                End With
                With .CheckClockOut
                    .Set = s.CheckClockOut
                    .Value = s.ClockOutMinutesDiff
                End With
                .EmailAlertsTo = s.EmailAlertsTo
                .PushAlertsTo = s.PushAlertsTo
            End With
        End Sub

        Private Sub LeaveRequestSettingsToPortal(ByRef a As LeaveRequestSettings, ByVal b As cls_WlCustomerSitesList)
            With CType(a, LeaveRequestSettings)
                ' Each flag here becomes true only when its upper-cased value equals the 12138
                ' text. Any other value, including blank, gives false.
                .Enabled = GetLeaveBookingEnabled(b).ToString.ToUpper = CStr(GetMessageById(12138))
                .AllowBackDate = GetAllowBackDatedLeave(b).ToString.ToUpper = CStr(GetMessageById(12138))
                .AllowIntoFinalisedRoster = GetAllowLeaveIntoFinRoster(b).ToString.ToUpper = CStr(GetMessageById(12138))
                .AllowIntoPublishedRoster = GetAllowLeaveIntoPublishedRoster(b).ToString.ToUpper = CStr(GetMessageById(12138))
                .HideLeaveReqIfBooked = b.HideLeaveReqIfbooked.ToString.ToUpper = CStr(GetMessageById(12138))
                ' Val then CInt rounds to the nearest whole number, with halves going to the even
                ' number, so "2.5" gives 2 and "3.5" gives 4. Non-numeric text gives 0, and a
                ' number outside the Integer range raises an overflow.
                .MaxCountForDay = CInt(Val(GetMaxLeaveCountForDay(b)))
                .ShowLeaveCal = b.ShowLeaveCalFor.ToString
                .EmailStaffOnChanges = GetEmailStaffOnLeaveChanges(b).ToString.ToUpper = CStr(GetMessageById(12138))
                .AdminCanApproveOwnLeave = b.AdminUserCanApproveOwnLeave.ToString.ToUpper = CStr(GetMessageById(12138))
            End With
        End Sub

        Private Sub StaffNoteSettingsToPortal(ByRef a As StaffNoteSettings, ByVal b As cls_WlCustomerSitesList)
            With CType(a, StaffNoteSettings)
                .Enabled = b.AllowStaffNotesToEmployer.ToString.ToUpper = CStr(GetMessageById(12138))
                ' Set and Value are filled independently, so an address is copied even when
                ' emailing to the employer is off.
                With .EmailToEmployer
                    .Set = GetEmailStaffNotesToEmployer(b).ToString.ToUpper = CStr(GetMessageById(12138))
                    .Value = b.StaffNotesToEmployerEmail.ToString
                End With
                .UseDeptEmails = GetUseDeptLevelEmailsForNotes(b).ToString.ToUpper = CStr(GetMessageById(12138))
            End With
        End Sub

        Private Sub ViewRosterSettingsToPortal(ByRef a As ViewRosterSettings, ByVal b As cls_WlCustomerSitesList)
            With CType(a, ViewRosterSettings)
                ' Enabled, AllowViewUnpublished and AllowViewComplete are each read from their own
                ' site flag, and none of them depends on another.
                .Enabled = GetRosterEnabled(b).ToString.ToUpper = CStr(GetMessageById(12138))
                .AllowViewUnpublished = GetAllowViewingOfUnpublishedRoster(b).ToString.ToUpper = CStr(GetMessageById(12138))
                .AllowViewComplete = GetAllowViewCompleteRoster(b).ToString.ToUpper = CStr(GetMessageById(12138))
            End With
        End Sub

        Private Sub AvailabilitySettingsToPortal(ByRef a As AvailabilitySettings, ByVal b As cls_WlCustomerSitesList)
            With CType(a, AvailabilitySettings)
                .Enabled = GetAllowAvailability(b).ToString.ToUpper = CStr(GetMessageById(12138))
            End With
        End Sub

        Private Sub PublishRosterSettingsToPortal(ByRef a As PublishRosterSettings, ByVal b As cls_WlCustomerSitesList)
            With CType(a, PublishRosterSettings)
                ' The publish-change flags are copied one by one. The email settings are not
                ' forced off when EnablePubChange is false.
                .UseSnapshot = b.UsingPublishedRosterSnapshot.ToString.ToUpper = CStr(GetMessageById(12138))
                .RepublishOptional = b.RepublishOptional.ToString.ToUpper = CStr(GetMessageById(12138))
                .EnablePubChange = GetEnablePubchange(b).ToString.ToUpper = CStr(GetMessageById(12138))
                .EmailPubChangeByDept = b.SendEmailOnPubchangebyDept.ToString.ToUpper = CStr(GetMessageById(12138))
                .EmailPubChange = GetSendEmailOnPubchange(b).ToString.ToUpper = CStr(GetMessageById(12138))
                .TreatFirstPubAsPubChange = GetTreatFirstPubasPubchange(b).ToString.ToUpper = CStr(GetMessageById(12138))
                .RequirePubChangeConfirm = b.RequirePubChangeConfirm.ToString.ToUpper = CStr(GetMessageById(12138))
                With .Footer
                    ' The footer text is copied whether or not the footer is turned on, so the
                    ' portal keeps the text if it is later switched on.
                    .Set = b.UsePubChangeFooter.ToString.ToUpper = CStr(GetMessageById(12138))
                    .Value = GetPubChangeFooter(b).ToString
                End With
            End With
        End Sub

        Private Sub ClockNotesSettingsToPortal(ByRef a As ClockNotesSettings, ByVal b As cls_WlCustomerSitesList)
            With CType(a, ClockNotesSettings)
                ' The button and fixed texts are copied as they are, even when Enabled is false.
                .Enabled = GetAllowMobileClockNotesOnDesktop(b).ToString.ToUpper = CStr(GetMessageById(12138))
                .ButtonText = GetButtonTextForMobileClockNotesOnDesktop(b).ToString
                .FixedText = GetFixedTextForMobileClockNotesOnDesktop(b).ToString

            End With
        End Sub

#End Region

    End Module

End Namespace
