' Holds helper routines for leave merging, site credentials, roster comparison and roster
' finalising commands. LeaveDatesAddIfNew merges a new leave entry's splits with any leave already
' held for the same staff member and date. GetRosterDiff compares an original and an updated
' ObsaTo roster and reports the publish, change and delete flags. SendFinalisedRosters and
' SendFinalisedRoster build command text from LookupString pieces and pass it to
' Run_SportalSqlCmd. The Send_RosterChangeEmail overloads each fill their own argument slots and
' pass Nothing for the rest to a single nine-argument overload.
Imports C1.Win.C1Report 'Resharper disable once RedundantUsingDirective
Imports WelroDex.Cloud.Session
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0
Imports SolriNia.Core
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Module modSportal

    ' =================================================================================================

    Public Function LeaveDatesAddIfNew(NewItem As clsLeaveDates.clsLeaveDate, ByRef AddToLeaveDates As clsLeaveDates) As Boolean
        Dim Result As Boolean
        ' Looks up leave by staff code and the date part only, so a time of day on the leave date
        ' does not stop a match.
        Dim ExistingLeave As clsLeaveDates.clsLeaveDate = AddToLeaveDates.getLeaveFromStaffAndDate(NewItem.getStaffCode, NewItem.getDateOfLeave.Date)
        Result = True
        ' With no existing leave the item is added unchanged and True is returned, so the merge
        ' below runs only for a duplicate staff and date pair.
        If ExistingLeave Is Nothing Then
            AddToLeaveDates.Add(NewItem)
            Result = True
            Return Result
        End If
        Dim Splits As List(Of clRoster.clSplit)
        Dim ShiftStruct As modSubmitted.clShiftStruct
        With NewItem
            Dim StaffCode As String = .getStaffCode
            Splits = New List(Of clRoster.clSplit)
            ShiftStruct = .getLeaveShiftStruct
        End With
        ' Mark the new leave's splits so they can be told apart from the existing leave's splits.
        For IXNew = 0 To ShiftStruct.ContainedSplits.Count - 1
            Dim NewSplit As clRoster.clSplit = ShiftStruct.ContainedSplits(IXNew)
            ' The new leave's own split objects get the 32762 marker text on their Department.
            ' Existing splits pass through Clone below, so the existing leave's own objects are
            ' not altered by the merge.
            NewSplit.Department &= StringResources2.StringTable.GetMessageText(32762)
            Splits.Add(NewSplit)
        Next
        For IXExisting = 0 To ExistingLeave.getLeaveShiftStruct.ContainedSplits.Count - 1
            Dim ExistingSplit As clRoster.clSplit = Clone(ExistingLeave.getLeaveShiftStruct.ContainedSplits(IXExisting))
            Splits.Add(ExistingSplit)
        Next
        ' Orders splits by the text form of their start time, so each split only needs checking
        ' against its neighbour.
        Splits.Sort(Function(c1 As clRoster.clSplit, c2 As clRoster.clSplit) c1.Span.StartTime.ToString.CompareTo(c2.Span.StartTime.ToString))
        For IXSplit = 0 To Splits.Count - 2
            ' The Do loop stays on the same index after a removal (Continue Do), so the split that
            ' moved into the next slot is checked too. Exit Do moves on to the next index.
            Do
                ' Removals shorten the list while the For bound stays fixed, so this stops the
                ' pass once no next split is left.
                If IXSplit + 1 > Splits.Count - 1 Then Exit For
                Dim CurrentSplit As clRoster.clSplit = Splits(IXSplit)
                If CurrentSplit.Span.StartTime = CurrentSplit.Span.EndTime Then Exit Do ' zero length split, check the next one.
                Dim NextSplit As clRoster.clSplit = Splits(IXSplit + 1)
                Dim CurrentStart As Integer = CurrentSplit.Span.StartTime.MinutesSinceMidnight
                Dim CurrentEnd As Integer = CurrentSplit.Span.EndTime.MinutesSinceMidnight
                Dim NextStart As Integer = NextSplit.Span.StartTime.MinutesSinceMidnight
                Dim NextEnd As Integer = NextSplit.Span.EndTime.MinutesSinceMidnight
                ' On exact duplicates the marked (new) copy is removed first, so the existing
                ' leave's split is kept when both match.
                If CurrentStart = NextStart And CurrentEnd = NextEnd Then ' same times, keep only one of them.
                    If CurrentSplit.Department.EndsWith(StringResources2.StringTable.GetMessageText(32762)) Then
                        Splits.RemoveAt(IXSplit)
                        Result = False
                    ElseIf NextSplit.Department.EndsWith(CStr(LookupString(32762))) Then
                        Splits.RemoveAt(IXSplit + 1)
                        Result = False
                    Else
                        Splits.RemoveAt(IXSplit)
                        Result = False
                    End If
                    Continue Do
                End If
                ' Containment example: current 540–720 and next 600–660 minutes; next is dropped
                ' and current is compared with whatever follows.
                If CurrentStart <= NextStart And CurrentEnd >= NextEnd Then ' current split contains the next split.
                    If NextSplit.Department.EndsWith(CStr(LookupString(32762))) Then
                        Result = False
                    End If
                    NextSplit = Nothing
                    Splits.RemoveAt(IXSplit + 1)
                    Result = False
                    Continue Do
                End If
                ' Partial overlap example: current 540–720 and next 660–840. With different
                ' RoleType, next starts at 720 (12:00–14:00). With the same RoleType, current ends
                ' at 660 (9:00–11:00).
                If CurrentStart <= NextStart And CurrentEnd >= NextStart And CurrentEnd <= NextEnd Then ' current split overlaps the start of the next split.
                    If CurrentSplit.RoleType <> NextSplit.RoleType Then
                        NextSplit.Span.StartTime = New clTime(CurrentEnd)
                        Result = True
                    Else
                        CurrentSplit.Span.EndTime = New clTime(NextStart)
                        Result = True
                    End If
                ElseIf CurrentStart <= NextStart And CurrentEnd <= NextStart Then
                    Result = True
                End If
                Exit Do
            Loop
        Next
        ' Result keeps only the last value assigned in the loop: removals set False, trims and
        ' gaps set True.
        NewItem.getLeaveShiftStruct.ContainedSplits.Clear()
        Dim AddedSplit As clRoster.clSplit
        For Each AddedSplit In Splits
            ' The marker is stripped again once the splits no longer need to be told apart.
            AddedSplit.Department = AddedSplit.Department.Replace(CStr(LookupString(32762)), "")
            NewItem.getLeaveShiftStruct.ContainedSplits.Add(AddedSplit)
        Next
        ' remove zero length splits.
        For IXRemove = NewItem.getLeaveShiftStruct.ContainedSplits.Count - 1 To 0 Step -1
            If NewItem.getLeaveShiftStruct.ContainedSplits(IXRemove).Span.StartTime = NewItem.getLeaveShiftStruct.ContainedSplits(IXRemove).Span.EndTime Then
                NewItem.getLeaveShiftStruct.ContainedSplits.RemoveAt(IXRemove)
            End If
        Next
        ' NewItem now carries the merged splits of both leaves and is handed to addLeaveDate
        ' rather than Add.
        AddToLeaveDates.addLeaveDate(NewItem)
        Return Result
    End Function

    ' ----------------------------------------------------------------------------------------------------
    Public Function GetSiteInfo() As clLocation
        ' If we are logged into Sportal then get relevant user's login info.
        Dim ThisLoc As clLocation = Clone(AppCredentials)
        Dim Server As String = AppCredentials.Server
        Dim Username As String = AppCredentials.Username
        Dim InstallCode As String = AppCredentials.InstallCode
        ' Arguments 0, 3 and 4 are read only when at least five are given. Arguments 1 and 2 are
        ' not used here.
        If My.Application.CommandLineArgs.Count > 4 Then
            Server = My.Application.CommandLineArgs.Item(0)
            Username = My.Application.CommandLineArgs.Item(3)
            InstallCode = My.Application.CommandLineArgs.Item(4)
        Else
            Dim IsPayrollBureau As Boolean = GarviDex.ThisLocationIsPayrollBureau
        End If
        ' Only ThisLoc is changed; AppCredentials's fields are only read.
        ThisLoc.Server = Server
        ThisLoc.InstallCode = InstallCode
        ThisLoc.Username = Username
        Return ThisLoc
    End Function

    ' --------------------------------------------------------------------------------------------------------------------------
    Public Function GetRosterDiff(mRosterOrig As clRoster, mRoster As clRoster, mRosterAPIOrigv1_0 As SolriNia.Core.Roster, mRosterAPIv1_0 As SolriNia.Core.Roster, mRosterAPIOrigv2_0 As ObsaTo.Core.Roster, mRosterAPIv2_0 As ObsaTo.Core.Roster, CloudStaff As clStaff, StaffAPI As ObsaTo.Core.StaffList, ByRef BeingDeleted As Boolean, ByRef IsPublished As Boolean, ByRef WasPublished As Boolean, ByRef IsChanged As Boolean, ByRef IsDeleted As Boolean, ByRef RosterstartDate As Date, ByRef RosterEndDate As Date) As SortedList(Of String, String)
        ' ----------------------------------------------------------------------------------------------------
        ' Set flags for change in roster.  
        IsDeleted = BeingDeleted
        Dim RosterChanges As SortedList(Of String, String) = New SortedList(Of String, String)
        ' Runs on both the deleted and the non-deleted path, before any flag is worked out.
        ConvertToclStaffForPrinting(StaffAPI)
        If IsDeleted Then
            Dim DateCounter As Date
            RosterstartDate = mRosterAPIv2_0.StartDate
            RosterEndDate = mRosterAPIv2_0.EndDate
            Dim IsOrigFinalised As Boolean = mRosterAPIOrigv2_0.Finalised ' populate original roster's finalised flag so roster.property readers can be used.
            ' Counts over the original roster's days but builds each date from the updated
            ' roster's StartDate. A date missing from Days is skipped rather than failing.
            For DateCounter2 = 0 To mRosterAPIOrigv2_0.Days.Count - 1
                DateCounter = mRosterAPIv2_0.StartDate.AddDays(DateCounter2)
                If mRosterAPIOrigv2_0.Days.Items.ContainsKey(DateCounter) AndAlso mRosterAPIOrigv2_0.Days(DateCounter).Published Then
                    WasPublished = True
                    Exit For
                End If
            Next
        End If
        If Not IsDeleted Then
            Dim IsOrigRosterFinalised As Boolean = mRosterAPIOrigv2_0.Finalised ' populate original roster's finalised flag so roster.property readers can be used.
            Dim IsNewRosterFinalised As Boolean = mRosterAPIv2_0.Finalised ' populate new roster's finalised flag so roster.property readers can be used.
            Dim DateCounter As Date
            RosterstartDate = mRosterAPIv2_0.StartDate
            RosterEndDate = mRosterAPIv2_0.EndDate
            ' Stops at the first published day; one published day is enough to set the flag.
            For DateCounter2 = 0 To mRosterAPIv2_0.Days.Count - 1
                DateCounter = mRosterAPIv2_0.StartDate.AddDays(DateCounter2)
                If mRosterAPIv2_0.Days.Items.ContainsKey(DateCounter) AndAlso mRosterAPIv2_0.Days(DateCounter).Published Then
                    IsPublished = True
                    Exit For
                End If
            Next
            For DateCounter2 = 0 To mRosterAPIOrigv2_0.Days.Count - 1
                DateCounter = mRosterAPIOrigv2_0.StartDate.AddDays(DateCounter2)
                If mRosterAPIOrigv2_0.Days.Items.ContainsKey(DateCounter) AndAlso mRosterAPIOrigv2_0.Days(DateCounter).Published Then
                    WasPublished = True
                    Exit For
                End If
            Next
            ' compare the updated roster to the original roster.
            Dim IsUpdated As Boolean
            Dim RosterOrigJSON As String
            Dim RosterUpdatedJSON As String
            RosterOrigJSON = ObsaTo.Core.JSONSerialise(mRosterAPIOrigv2_0.Days)
            RosterUpdatedJSON = ObsaTo.Core.JSONSerialise(mRosterAPIv2_0.Days)
            ' Any difference in the serialised Days text counts as a change. Differences outside
            ' Days are not compared here.
            IsUpdated = RosterOrigJSON <> RosterUpdatedJSON
            IsChanged = IsUpdated
            If IsChanged Then
                RosterChanges = Global.RosterComparisons.RosterComparison.GetRosterDifferencesV2_1(mRosterAPIOrigv2_0, mRosterAPIv2_0, New List(Of String))
            End If
        End If ' Not BeingDeleted
        ' Empty when the roster is being deleted or the serialised days are identical.
        Return RosterChanges
    End Function

    ' --------------------------------------------------------------------------------------------------------------------------
    Public Sub SendFinalisedRosters(Sitecode As String, FinalisedRosters As clFinalisedRosters)
        If Not IsSiteUsingPortal(Sitecode) Then Exit Sub ' site not online so don't connect to it using the sportal api.
        If modSession.DisableChangesToDataOnServer Then Exit Sub
        ' Doubling single quotes keeps the site code intact when it sits inside quoted command
        ' text.
        Dim SafeSitecode As String = Replace(Sitecode, "'", "''")
        Dim SQLStr As String = ""
        Dim SQLParams As String = ""
        Dim SQLLine As String
        SQLStr = LookupString(69362) & SafeSitecode & LookupString(69460)
        SQLParams &= LookupString(69468)
        ' Each kept roster appends one line, made by replacing the three placeholders in the 69468
        ' template with the site code, start date and end date.
        For IX = 0 To FinalisedRosters.Count - 1
            Dim StartDate As Date = FinalisedRosters(IX).RosterStartDate
            ' End date is inclusive: start plus 13 days for a fortnightly roster, or plus 6 for a
            ' weekly one.
            Dim EndDate As Date = StartDate.AddDays(If(GarviDex.FortnightlyRoster, 13, 6))
            ' Don't finalise rosters that ended more than 2 weeks ago.
            If EndDate >= Now.AddDays(-14) Then
                SQLLine = SQLParams.Replace(CStr(LookupString(44198)), SafeSitecode)
                SQLLine = SQLLine.Replace(CStr(LookupString(69678)), Format(StartDate, CStr(LookupString(12760))))
                SQLLine = SQLLine.Replace(CStr(LookupString(69688)), Format(EndDate, CStr(LookupString(12760))))
                SQLStr = SQLStr & LookupString(12150) & SQLLine
            End If
        Next
        ' Runs even when no roster passed the date test, in which case only the leading statement
        ' is sent.
        Run_SportalSqlCmd(SQLStr)
    End Sub

    ' --------------------------------------------------------------------------------------------------------------------------
    Public Sub SendFinalisedRoster(Sitecode As String, RosterStartDate As Date, RosterFinalised As Boolean)
        If Not IsSiteUsingPortal(Sitecode) Then Exit Sub ' site not online so don't connect to it using the sportal api.
        If modSession.DisableChangesToDataOnServer Then Exit Sub
        Dim SafeSitecode As String = Replace(Sitecode, "'", "''")
        Dim SQLStr As String = ""
        ' The first statement uses only the site code and the start date, whatever the finalised
        ' flag.
        SQLStr = LookupString(69362) & SafeSitecode & LookupString(69698) & RosterStartDate.ToString(CStr(LookupString(12760))) & LookupString(32296)
        ' Only a finalised roster adds the second statement, which carries both the start date and
        ' the end date. For a fortnightly roster the end date is start plus 13.
        If RosterFinalised Then
            SQLStr &= LookupString(12150)
            SQLStr = SQLStr & LookupString(69752) & SafeSitecode & StringResources2.StringTable.GetMessageText(69914) &
                     RosterStartDate.ToString(StringResources2.StringTable.GetMessageText(12760)) & LookupString(69914) &
                     RosterStartDate.AddDays(If(GarviDex.FortnightlyRoster, 13, 6)).ToString(CStr(LookupString(12760))) &
                     LookupString(69924)
        End If
        Run_SportalSqlCmd(SQLStr)
    End Sub

    ' --------------------------------------------------------------------------------------------------------------------------
    Public Sub Send_RosterChangeEmail(mRosterOrig As clRoster, mRoster As clRoster, CloudStaff As clStaff, BeingDeleted As Boolean)
        ' v1 roster being used.
        Send_RosterChangeEmail(mRosterOrig, mRoster, Nothing, Nothing, Nothing, Nothing, CloudStaff, Nothing, BeingDeleted)
    End Sub

    ''' <summary>
    ''' Takes SolriNia rosters and passes Nothing for the clRoster, ObsaTo and staff list slots.
    ''' </summary>
    Public Sub Send_RosterChangeEmail(mRosterAPIOrigv1_0 As SolriNia.Core.Roster, mRosterAPIv1_0 As SolriNia.Core.Roster, CloudStaff As clStaff, BeingDeleted As Boolean)
        Send_RosterChangeEmail(Nothing, Nothing, mRosterAPIOrigv1_0, mRosterAPIv1_0, Nothing, Nothing, CloudStaff, Nothing, BeingDeleted)
    End Sub

    ''' <summary>
    ''' Passes the ObsaTo staff list in place of a clStaff, which this overload leaves as Nothing.
    ''' </summary>
    Public Sub Send_RosterChangeEmail(mRosterAPIOrigv2_0 As ObsaTo.Core.Roster, mRosterAPIv2_0 As ObsaTo.Core.Roster, StaffAPI As ObsaTo.Core.StaffList, BeingDeleted As Boolean)
        ' v2 roster in effect.
        Send_RosterChangeEmail(Nothing, Nothing, Nothing, Nothing, mRosterAPIOrigv2_0, mRosterAPIv2_0, Nothing, StaffAPI, BeingDeleted)
    End Sub

    ' ----------------------------------------------------------------------------------------------------
    Private Function GetStaticText() As String
        ' Returns the message text stored under 67722.
        Return LookupString(67722)
    End Function

End Module
End Namespace
