Imports WelroDex.MessageBox

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetv2_0

#Region "Public Functions"

    ''' <summary>
    ''' Removes the Roles from the Timesheet that are not valid for the Staff, the Day or the Day Parts.
    ''' </summary>
    ''' <param name="Timesheet">The Timesheet to Validate Roles for. Changes will be applied to this Timesheet Object</param>
    ''' <param name="stfUse">The Staff to use to get the Role for (if one does not exist already).</param>
    ''' <param name="StartDate">The first date in the Timesheet.</param>
    ''' <param name="outNumRemoved">Returned Value. The number of Roles removed from the Timesheet.</param>
    Public Sub ValidateRoles(ByRef Timesheet As ObsaTo.Core.Timesheet, stfUse As clStaff, StartDate As Date, ByRef outNumRemoved As Integer)
        outNumRemoved = 0
        ' The pay group in force on StartDate is applied to every day of the period, even if a
        ' group change falls inside it.
        Dim GroupToUse As clGroups.clPayGroup = DirectCast(GetGroupAt(_comodFiles.Groups, StartDate), clGroups.clPayGroup)
        ' Always walks 14 days from StartDate, whatever the fortnightly setting, so Timesheet.Days
        ' must hold every one of them.
        For i As Integer = 0 To 13
            Dim ThisDate As Date = StartDate.AddDays(i)
            For j As Integer = Timesheet.Days(ThisDate).Shifts.Count - 1 To 0 Step -1
                Dim ThisShift As ObsaTo.Core.Timesheet.Shift = Timesheet.Days(ThisDate).Shifts(j)
                For k As Integer = ThisShift.Splits.Count - 1 To 0 Step -1
                    ' Blank roles are skipped and are not counted as removed.
                    If ThisShift.Splits(k).Role = "" Then Continue For
                    Dim stfToUse As clGroups.clGroup = _comodMain.GetPayGroup(stfUse, ThisShift.StaffCode, GroupToUse)
                    ' A staff member not found in the pay group loses every role on the shift, and
                    ' each one is counted.
                    If stfToUse Is Nothing Then ThisShift.Splits(k).Role = "" : outNumRemoved += 1 : Continue For
                    'Check Valid Role
                    Dim RoleIndex As Integer = GroupToUse.IndexOfRole(ThisShift.Splits(k).Role, stfToUse.Name)

                    If RoleIndex <> -1 Then
                        If ValidShiftSplit(StartDate, i, GroupToUse, RoleIndex, ThisShift.Splits(k)) Then Continue For
                        ThisShift.Splits(k).Role = ""
                    Else
                        'Check Allowance - just to be safe!
                        If _comodFiles.SiteSettings.Allowances.IndexOf(ThisShift.Splits(k).Role) <> -1 Then Continue For
                        ThisShift.Splits(k).Role = ""
                    End If
                    ' Reached only after a role has been cleared, so the count matches the blanked
                    ' splits.
                    outNumRemoved += 1
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same rules as the clStaff overload, but staff are looked up in a StaffList. Keep the two in
    ''' step.
    ''' </summary>
    Public Sub ValidateRoles(ByRef Timesheet As ObsaTo.Core.Timesheet, stfUse As ObsaTo.Core.StaffList, StartDate As Date, ByRef outNumRemoved As Integer)
        outNumRemoved = 0
        Dim GroupToUse As clGroups.clPayGroup = DirectCast(GetGroupAt(_comodFiles.Groups, StartDate), clGroups.clPayGroup)
        For i As Integer = 0 To 13
            Dim ThisDate As Date = StartDate.AddDays(i)
            For j As Integer = Timesheet.Days(ThisDate).Shifts.Count - 1 To 0 Step -1
                Dim ThisShift As ObsaTo.Core.Timesheet.Shift = Timesheet.Days(ThisDate).Shifts(j)
                For k As Integer = ThisShift.Splits.Count - 1 To 0 Step -1
                    If ThisShift.Splits(k).Role = "" Then Continue For
                    Dim stfToUse As clGroups.clGroup = StaffUtilsv2_0.modAPIStaffv2_0.GetPayGroup(stfUse, ThisShift.StaffCode, GroupToUse)
                    If stfToUse Is Nothing Then ThisShift.Splits(k).Role = "" : outNumRemoved += 1 : Continue For
                    'Check Valid Role
                    Dim RoleIndex As Integer = GroupToUse.IndexOfRole(ThisShift.Splits(k).Role, stfToUse.Name)

                    If RoleIndex <> -1 Then
                        If ValidShiftSplit(StartDate, i, GroupToUse, RoleIndex, ThisShift.Splits(k)) Then Continue For
                        ThisShift.Splits(k).Role = ""
                    Else
                        'Check Allowance - just to be safe!
                        If _comodFiles.SiteSettings.Allowances.IndexOf(ThisShift.Splits(k).Role) <> -1 Then Continue For
                        ThisShift.Splits(k).Role = ""
                    End If
                    outNumRemoved += 1
                Next
            Next
        Next
    End Sub

    Private Function ValidShiftSplit(StartDate As Date, DayIndex As Integer, GroupToUse As clGroups.clPayGroup, RoleIndex As Integer, theSplit As ObsaTo.Core.Timesheet.Split) As Boolean
        ' Day parts include public and local holidays for that one date and decide both holiday
        ' rules below.
        Dim ThisDayParts As List(Of clPeriod) = _comodMain.GetDaysParts(StartDate.AddDays(DayIndex), _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)

        Dim ThisSplitPeriod As New clPeriod(StartDate.AddDays(DayIndex), theSplit.StartTime, theSplit.EndTime)

        ' ApplicPHOnly is checked first, so when both flags are set only the public-holiday-only
        ' rule applies.
        If GroupToUse.Roles(RoleIndex).ApplicPHOnly Then
            'Only Applicable on Public Holidays
            Dim FoundDayPart As Boolean = False
            ' The split must fit inside a single day part. Overlapping two day parts without lying
            ' inside either one still fails.
            For i As Integer = 0 To ThisDayParts.Count - 1
                'Check daypart
                If PeriodContains(ThisDayParts(i), ThisSplitPeriod, True) Then
                    FoundDayPart = True
                    Exit For
                End If
            Next
            If FoundDayPart = False Then Return False
        ElseIf GroupToUse.Roles(RoleIndex).ApplicNotPH Then
            'Not Applicable on Public Holidays
            For i As Integer = 0 To ThisDayParts.Count - 1
                'Check daypart
                If ThisDayParts(i).OverlapMinutes(ThisSplitPeriod) > 0 Then Return False
            Next
        End If

        ' Weekdays come from the split's own start and end dates, so a split crossing midnight
        ' must be allowed on both days. Example: StartDate on the 1st and a split from 22:00 on
        ' the 4th to 06:00 on the 5th gives indices 3 and 4.
        Dim StartDateDayIndex As Integer = CInt((theSplit.StartTime.Date - StartDate.Date).TotalDays)
        Dim EndDateDayIndex As Integer = CInt((theSplit.EndTime.Date - StartDate.Date).TotalDays)

        ' NADays is indexed by the weekday counted from the site's starting weekday, not by the
        ' raw day offset.
        If GroupToUse.Roles(RoleIndex).NADays(_comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, StartDateDayIndex)) Then
            'Not Applicable on this day of the week
            Return False
        ElseIf GroupToUse.Roles(RoleIndex).NADays(_comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, EndDateDayIndex)) Then
            'Not Applicable on this day of the week
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Attempts to Write the Changes to the BridaTo Server.
    ''' </summary>
    ''' <param name="Form">The Form that will Display the 'Writing' window.</param>
    ''' <param name="SiteName">The Site that the Timesheet belongs to.</param>
    ''' <param name="Type">The Timesheet Type to write to.</param>
    ''' <param name="StartDate">The first date of the Timesheet to write.</param>
    ''' <param name="RefreshLocalCopies">Whether to Refresh the Local Copies of the Timesheet and Staff.</param>
    ''' <param name="OrigTimesheet">The Original Timesheet (on the Server). Set to Nothing to add a Timesheet.</param>
    ''' <param name="ChangedTimesheet">The Changed Timesheet (on the Server) to replace the Original Timesheet with. Set Nothing to delete the Timesheet.</param>
    ''' <param name="ReEnableControlsOnSuccess">Set to True if the Controls should be Re-Enabled on Success, False otherwise.</param>
    ''' <returns>Returns whether the Write was Successful.</returns>
    Public Function Write(Form As Form, SiteName As String, Type As ObsaTo.Core.TimesheetType, StartDate As Date, _
                          RefreshLocalCopies As Boolean, ByRef OrigTimesheet As ObsaTo.Core.Timesheet, ByRef ChangedTimesheet As ObsaTo.Core.Timesheet, _
                          Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim ProcessToHandle As New TimesheetRequest
        With ProcessToHandle
            .CopyTitle = SiteName
            .PeriodStart = StartDate
            ' A new timesheet ends 13 or 6 days after StartDate. Example: a start on the 1st gives
            ' the 14th when fortnightly and the 7th otherwise. An existing one keeps its own end
            ' date.
            .PeriodEnd = If(OrigTimesheet Is Nothing, StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), GetTimesheetEndDate(OrigTimesheet))
            .SourceTimesheet = OrigTimesheet
            .TargetTimesheet = ChangedTimesheet
            .TimesheetType = Type
            .Site = _comodMain.BridaToAPIv2_0
            If RefreshLocalCopies = True Then
                .Refresh = New ObsaTo.Core.LocalCopyRefresh(True)
            End If
        End With

        Dim ProcessResult As TimesheetRequest = DirectCast(_comodLockForm.DoProcess(Form, AddressOf SaveTimesheet, ProcessToHandle, "", "", False, ReEnableControlsOnSuccess, False), TimesheetRequest)
        ' A Nothing result returns False without showing any message.
        If ProcessResult Is Nothing Then
            Return False
        End If
        If ProcessResult.IsEnabled = False Then
            modMessageBox.Show(Form, ProcessResult.CopyReason, My.Application.Info.AssemblyName)
            Return False
        End If
        If RefreshLocalCopies Then
            If ProcessResult.Refresh.RefreshFailed Then
                If _comodLockForm.PromptForRetry(Form, ProcessResult.Refresh.FailReason) Then
                    ' Re-reads with the changed timesheet's end date until the read succeeds or
                    ' the user declines another retry.
                    Do Until Read(Form, SiteName, Type, StartDate, GetTimesheetEndDate(ChangedTimesheet), OrigTimesheet, ChangedTimesheet, ReEnableControlsOnSuccess)
                        If PromptRetry(Form, LookupByIndex(16968)) = False Then Exit Do
                    Loop
                End If
            Else
                ' The caller's references are replaced with the copies the server returned.
                OrigTimesheet = ProcessResult.SourceTimesheet
                ChangedTimesheet = ProcessResult.TargetTimesheet
            End If
        End If

        ' Errors are shown but the write still returns True.
        If ProcessResult.Errors.Count > 0 Then
            Dim msg As String = ""
            For i As Integer = 0 To ProcessResult.Errors.Count - 1
                ' Errors are joined with a carriage return only, placed between entries and not
                ' before the first.
                msg &= If(msg = "", "", vbCr) & ProcessResult.Errors(i)
            Next
            modMessageBox.Show(Form, msg, My.Application.Info.AssemblyName)
        End If
        Return True

    End Function

    ''' <summary>
    ''' Attempts to Replace a Timesheet on the Roster with the information given. Shows a Progress Window on the Screen. This Function does not create Local Copies of the Timesheet.
    ''' </summary>
    ''' <param name="Form">The Form that will Display the Progress Window.</param>
    ''' <param name="SiteName">The Site to replace the Timesheet for.</param>
    ''' <param name="Type">The Timesheet Type to replace.</param>
    ''' <param name="Replacement">The Timesheet to replace with.</param>
    ''' <param name="ReEnableControlsOnSuccess">Set to True if the Controls the User uses to invoke this Method should be Re-Enabled when the Replace is successful, False otherwise.</param>
    ''' <returns>The Result of the Action.</returns>
    Function Replace(Form As Form, SiteName As String, Type As ObsaTo.Core.TimesheetType, Replacement As ObsaTo.Core.Timesheet, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim ProcessToHandle As New TimesheetRequest
        With ProcessToHandle
            .CopyTitle = SiteName
            .TargetTimesheet = Replacement
            .TimesheetType = Type
            .Site = _comodMain.BridaToAPIv2_0
        End With
        ' No period, source or refresh is set, so no local copies are refreshed.
        Dim ProcessResult As TimesheetRequest = DirectCast(_comodLockForm.DoProcess(Form, AddressOf ReplaceTimesheetData, ProcessToHandle, "", "", False, ReEnableControlsOnSuccess, False), TimesheetRequest)
        If ProcessResult Is Nothing Then
            Return False
        End If
        If ProcessResult.IsEnabled = False Then
            modMessageBox.Show(Form, ProcessResult.CopyReason, My.Application.Info.AssemblyName)
            Return False
        End If
        Return True

    End Function

    Public Function GetAudit(ByVal WL As ObsaTo.Core, SiteName As String, StartDate As Date, ByRef outAuditList As ObsaTo.Core.AuditList, ByRef outError As String) As Boolean
        Dim ProcessToHandle As New TimesheetListRequest

        With ProcessToHandle
            .Title = SiteName
            .SaveDate = StartDate
            .Owner = WL
        End With
        ' Runs with no owner form. On failure outAuditList is left untouched.
        Dim ProcessResult As TimesheetListRequest = DirectCast(_comodLockForm.DoProcess(Nothing, AddressOf LoadTimesheetAudit, ProcessToHandle, "", "", False, True, False), TimesheetListRequest)
        ' outError is only set when the request returns a result. A Nothing result leaves it
        ' unchanged.
        If ProcessResult Is Nothing Then
            Return False
        End If
        If ProcessResult.IsSaved = False Then
            outError = ProcessResult.Note
            Return False
        End If
        outAuditList = ProcessResult.Audits
        Return True
    End Function

#End Region

End Module
End Namespace
