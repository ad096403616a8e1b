' Keeps two in-memory sets of clock punches and persists them under the ApplicationData
' ".clock.times" folder. CachedClockTimes holds punches not yet accepted by the server, and
' SyncedClockTimes holds a short recent window of punches. RecordClockTime appends each punch to
' both sets. SyncWeekClockTimes later pushes cached punches to the server one week at a time and
' drops the weeks that were written. Every public routine takes ClockTimesLock, and nested calls
' such as RecordClockTime into SaveClockTimes work because SyncLock is re-entrant on the same
' thread. File read or write failures end in an email sent through SendDiskSpaceNotification.
Imports System.Collections.ObjectModel
Imports ObsaTo.Core

Namespace ClockSync
Module ClockSyncHelpers

    ''' <summary>
    ''' Pending punches, written to ClockTimes.xml by SaveClockTimes and read back by
    ''' LoadClockTimes; a day is removed only after its week is written to the server.
    ''' </summary>
    Public CachedClockTimes As New ClockTimes
    ''' <summary>
    ''' Recent punches, trimmed by PurgeOldClockDays to yesterday and today, and either read from
    ''' the server or reloaded from its own local file in RefreshClockTimes.
    ''' </summary>
    Public SyncedClockTimes As ClockTimes
    ''' <summary>
    ''' Guards both ClockTimes fields and their files, so a sync or refresh can't interleave with a
    ''' punch being recorded.
    ''' </summary>
    Private ReadOnly ClockTimesLock As New Object

    ''' <summary>
    ''' Finds the staff member's entry for the day, or creates one, in each set in turn and appends
    ''' the same Time object to both. The cached set is saved before the synced set changes, so a
    ''' punch reaches disk in the pending file even if the later purge write fails. A second punch
    ''' by the same staff on the same day reuses the existing entry rather than adding a duplicate
    ''' one.
    ''' </summary>
    Public Sub RecordClockTime(FromForm As Form, DateValue As Date, StaffId As Long, Time As ClockTimes.ClockTime)
        SyncLock ClockTimesLock
            Dim Entry As ClockTimes.Entry

            ' FindEntryIndex returns -1 when the day has no entry for this StaffId.
            Dim Indx As Integer = StaffEntryLookup.EntryLookupModule.FindEntryIndex(CachedClockTimes.Days(DateValue), StaffId)

            If Indx = -1 Then
                Entry = New ClockTimes.Entry
                Entry.StaffId = StaffId

                CachedClockTimes.Days(DateValue).Entries.Add(Entry)
            Else
                Entry = CachedClockTimes.Days(DateValue).Entries(Indx)
            End If

            Entry.Times.Add(Time)

            ' The punch is on disk in the pending file before the synced copy is touched.
            SaveClockTimes(FromForm)

            Indx = StaffEntryLookup.EntryLookupModule.FindEntryIndex(SyncedClockTimes.Days(DateValue), StaffId)

            If Indx = -1 Then
                Entry = New ClockTimes.Entry
                Entry.StaffId = StaffId

                SyncedClockTimes.Days(DateValue).Entries.Add(Entry)
            Else
                Entry = SyncedClockTimes.Days(DateValue).Entries(Indx)
            End If

            Entry.Times.Add(Time)

            ' Also writes the synced copy to disk, so no separate save is needed here.
            PurgeOldClockDays(FromForm)
        End SyncLock
    End Sub

    ''' <summary>
    ''' The subject is assembled from string-table fragments chosen by whether the failure was a
    ''' read or a write and whether it concerned the synced or the pending copy. The body carries
    ''' the user name, the assembly name and all four parts of the assembly version.
    ''' </summary>
    Private Sub SendDiskSpaceNotification(IsSyncedCopy As Boolean, IsRead As Boolean, ErrorMsg As String)
        Dim Subject As String = StringTable.StringTable.GetMessageText(629244) &
            If(IsRead, StringTable.StringTable.GetMessageText(629284), StringTable.StringTable.GetMessageText(629260)) &
            StringTable.StringTable.GetMessageText(4832) &
            If(IsSyncedCopy, StringTable.StringTable.GetMessageText(629316), StringTable.StringTable.GetMessageText(629302)) &
            StringTable.StringTable.GetMessageText(629350) &
            If(IsRead, StringTable.StringTable.GetMessageText(629380), StringTable.StringTable.GetMessageText(530622)) &
            StringTable.StringTable.GetMessageText(629392)

        ' One particular error text is limited to one email per calendar day. The day of the last
        ' send is stored in the location settings, which are re-read first so the check sees the
        ' value currently on disk.
        If ErrorMsg.Contains(StringTable.StringTable.GetMessageText(629406)) Then
            WelroDex._comodSerialise.ReadLocationSettings()

            ' Compares dates only, so a second failure at any time on the same day sends nothing.
            If WelroDex._comodFiles.AppCredentials.LastDiskSpaceNotification.Date = Now.Date Then Exit Sub

            Dim Message As String = StringTable.StringTable.GetMessageText(629466) & WelroDex._comodFiles.AppCredentials.LocationName & StringTable.StringTable.GetMessageText(629570)

            WelroDex.EmailUtilsv2_0.modAPIEmailsv2_0.Send(WelroDex._comodMain.BridaToAPIv2_0, WelroDex.Cloud.Session.modSession.Username,
                New EmailMessage(StringTable.StringTable.GetMessageText(629790), StringTable.StringTable.GetMessageText(629842), Subject,
                    StringTable.StringTable.GetMessageText(629894) & WelroDex.Cloud.Session.modSession.Username &
                    StringTable.StringTable.GetMessageText(629910) & My.Application.Info.AssemblyName &
                    StringTable.StringTable.GetMessageText(51200) & CStr(My.Application.Info.Version.Major) &
                    StringTable.StringTable.GetMessageText(17374) & CStr(My.Application.Info.Version.Minor) &
                    StringTable.StringTable.GetMessageText(17374) & CStr(My.Application.Info.Version.Build) &
                    StringTable.StringTable.GetMessageText(51208) & CStr(My.Application.Info.Version.Revision) &
                    StringTable.StringTable.GetMessageText(12504) & Message & StringTable.StringTable.GetMessageText(16484), "", "", "", False), "", 0)

            ' Stamped only after Send returns, so an exception during sending leaves the old date
            ' and the next failure tries again.
            WelroDex._comodFiles.AppCredentials.LastDiskSpaceNotification = Now

            WelroDex._comodSerialise.WriteLocationSettings()
        Else
            ' Any other error is emailed every time it happens, with the raw ErrorMsg in the body.
            WelroDex.EmailUtilsv2_0.modAPIEmailsv2_0.Send(WelroDex._comodMain.BridaToAPIv2_0, WelroDex.Cloud.Session.modSession.Username,
                New EmailMessage(StringTable.StringTable.GetMessageText(6004), StringTable.StringTable.GetMessageText(12578), Subject,
                    StringTable.StringTable.GetMessageText(629894) & WelroDex.Cloud.Session.modSession.Username &
                    StringTable.StringTable.GetMessageText(629910) & My.Application.Info.AssemblyName &
                    StringTable.StringTable.GetMessageText(51200) & CStr(My.Application.Info.Version.Major) &
                    StringTable.StringTable.GetMessageText(17374) & CStr(My.Application.Info.Version.Minor) &
                    StringTable.StringTable.GetMessageText(17374) & CStr(My.Application.Info.Version.Build) &
                    StringTable.StringTable.GetMessageText(51208) & CStr(My.Application.Info.Version.Revision) &
                    StringTable.StringTable.GetMessageText(12504) & ErrorMsg & StringTable.StringTable.GetMessageText(16484), "", "", "", False), "", 0)
        End If
    End Sub

    ''' <summary>
    ''' Writes only CachedClockTimes. A failed write is reported as a write failure on the pending
    ''' copy.
    ''' </summary>
    Public Sub SaveClockTimes(FromForm As Form)
        SyncLock ClockTimesLock
            Dim ErrorMsg As String = ""

            If Not WelroDex._comodMain.WriteAPIObject(False, FromForm, IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".clock.times"), "ClockTimes.xml", CachedClockTimes, True, False, ErrorMsg, False) Then SendDiskSpaceNotification(False, False, ErrorMsg)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Replaces CachedClockTimes with the file contents. When the file check fails, the in-memory
    ''' set is left as it was.
    ''' </summary>
    Public Sub LoadClockTimes(FromForm As Form)
        If My.Computer.FileSystem.FileExists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & StringTable.StringTable.GetMessageText(629944)) Then
            SyncLock ClockTimesLock
                Dim ReadOk As Boolean = False

                ' A new empty ClockTimes is passed as the fallback object. When ReadOk comes back
                ' False, the notification below reports a read failure on the pending copy.
                CachedClockTimes = WelroDex._comodMain.ReadAPIObject(Of ClockTimes)(False, FromForm, IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".clock.times"), "ClockTimes.xml", New ClockTimes, True, False, ReadOk, False, False)

                If Not ReadOk Then SendDiskSpaceNotification(False, True, "No Clock File or Error in File.")
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Lists top-level files in the parent folder whose names match the file name followed by a
    ''' string-table suffix. It returns FilePath only when one of them has exactly the same name,
    ''' and returns "" when there is no match or the folder is missing.
    ''' </summary>
    Private Function FindMatchingFile(FilePath As String) As String
        Dim ParentPath As String = My.Computer.FileSystem.GetParentPath(FilePath)

        If My.Computer.FileSystem.DirectoryExists(ParentPath) Then
            Dim Files As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(ParentPath, FileIO.SearchOption.SearchTopLevelOnly, My.Computer.FileSystem.GetName(FilePath) & StringTable.StringTable.GetMessageText(630028))

            If Files.Count > 0 Then
                For I As Integer = 0 To Files.Count - 1
                    If My.Computer.FileSystem.GetName(Files(I)) = My.Computer.FileSystem.GetName(FilePath) Then Return FilePath
                Next
            End If
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Pushes pending punches to the server week by week. A week whose read or write fails stays in
    ''' the cache for a later call, and only weeks that were written are removed and re-saved.
    ''' </summary>
    Public Sub SyncWeekClockTimes(FromForm As Form, Optional ReReadOnRewrite As Boolean = True, Optional IsUserClockTimes As Boolean = False)
        SyncLock ClockTimesLock
            Dim FirstDate As Date? = Nothing
            Dim LastDate As Date? = Nothing

            ' Scans every cached day key to find the earliest and latest dates, because the keys
            ' are not assumed to be in order.
            For X As Integer = 0 To CachedClockTimes.Days.Count - 1
                Dim ThisDate As Date = CachedClockTimes.Days.Items.Keys(X).Date

                If Not FirstDate.HasValue OrElse ThisDate < FirstDate Then FirstDate = ThisDate
                If Not LastDate.HasValue OrElse ThisDate > LastDate Then LastDate = ThisDate
            Next

            ' With no cached days FirstDate stays empty and nothing is sent, but the startup task
            ' below can still run.
            If FirstDate.HasValue Then
                ' GetClockFileName returns text that CDate turns into the start of the week
                ' containing FirstDate. The loop steps seven days at a time until it passes
                ' LastDate. For example, if WeekStart falls 5 days before FirstDate and LastDate
                ' is 10 days after FirstDate, weeks start at WeekStart, +7 and +14. The +14 week
                ' starts 9 days after FirstDate, which is still on or before LastDate, so three
                ' weeks are sent.
                Dim WeekStart As Date = CDate(WelroDex._comodMain.GetClockFileName(FirstDate.Value, False))

                Do While WeekStart <= LastDate
                    Dim BaseTimes As ClockTimes = Nothing
                    Dim WeekTimes As ClockTimes = Nothing

                    ' Fetches the server's existing week (WeekStart to WeekStart+6) into BaseTimes
                    ' and WeekTimes, so cached punches are added to it rather than replacing it.
                    If WelroDex.ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(FromForm, WelroDex.Cloud.Session.modSession.Username, WeekStart, WeekStart.AddDays(6), BaseTimes, WeekTimes, False, IsUserClockTimes) Then
                        If WelroDex._comodFiles.GarviDex.Custom.UsesOptAllow Then WeekTimes.OptAllow = AllowanceHelpers.AllowanceUtils.CloneToDictionary(WelroDex._comodFiles.UserSettings.OptAllow)

                        For D As Integer = 0 To 6
                            Dim ThisDay As Date = WeekStart.AddDays(D)

                            ' Merges punches by StaffId. Each cached entry's times are appended to
                            ' the matching server entry, or to a new entry when the server has
                            ' none for that staff member.
                            For EntryIndex As Integer = 0 To CachedClockTimes.Days(ThisDay).Entries.Count - 1
                                With CachedClockTimes.Days(ThisDay).Entries(EntryIndex)
                                    Dim Indx As Integer = StaffEntryLookup.EntryLookupModule.FindEntryIndex(WeekTimes.Days(ThisDay), .StaffId)
                                    Dim WeekEntry As ClockTimes.Entry

                                    If Indx = -1 Then
                                        WeekEntry = New ClockTimes.Entry
                                        WeekEntry.StaffId = .StaffId

                                        WeekTimes.Days(ThisDay).Entries.Add(WeekEntry)
                                    Else
                                        WeekEntry = WeekTimes.Days(ThisDay).Entries(Indx)
                                    End If

                                    For TimeIndex As Integer = 0 To .Times.Count - 1
                                        WeekEntry.Times.Add(.Times(TimeIndex))
                                    Next
                                End With
                            Next
                        Next

                        ' On a successful write the week's seven dates are removed from the cache
                        ' and the smaller cache is saved at once. Otherwise a later call would
                        ' send the same punches again.
                        If WelroDex.ClockTimeUtilsv2_0.modAPIClockTimev2_0.Write(FromForm, WelroDex.Cloud.Session.modSession.Username, WeekStart, False, BaseTimes, WeekTimes, False, IsUserClockTimes, "") Then
                            For D As Integer = 0 To 6
                                CachedClockTimes.Days.Items.Remove(WeekStart.AddDays(D))
                            Next

                            SaveClockTimes(FromForm)
                        End If
                    End If

                    WeekStart = WeekStart.AddDays(7)
                Loop
            End If

            ' Runs for every call where ReReadOnRewrite is true, even when nothing was written.
            If ReReadOnRewrite Then StartupHelpers.StartupTasks.RunStartupTask()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Keeps only synced days in the half-open range [yesterday, tomorrow). If today is the 10th,
    ''' MinDate is the 9th and MaxDate the 11th, so only the 9th and 10th survive. The trimmed set
    ''' is then written to its own file.
    ''' </summary>
    Public Sub PurgeOldClockDays(FromForm As Form)
        SyncLock ClockTimesLock
            Dim MinDate As Date = Now.Date.AddDays(-1).Date
            Dim MaxDate As Date = MinDate.AddDays(2)

            ' Iterates backwards because removing a key shifts the positions of the later keys.
            For X As Integer = SyncedClockTimes.Days.Count - 1 To 0 Step -1
                Dim ThisDay As Date = SyncedClockTimes.Days.Items.Keys(X)

                If ThisDay.Date < MinDate OrElse ThisDay.Date >= MaxDate Then
                    SyncedClockTimes.Days.Items.Remove(ThisDay)
                End If
            Next

            ' Refreshes the allowance dictionary on the pending copy, not the synced one, before
            ' the synced copy is written.
            If WelroDex._comodFiles.GarviDex.Custom.UsesOptAllow Then CachedClockTimes.OptAllow = AllowanceHelpers.AllowanceUtils.CloneToDictionary(WelroDex._comodFiles.UserSettings.OptAllow)

            Dim ErrorMsg As String = ""

            ' A failed write is reported as a write failure on the synced copy.
            If Not WelroDex._comodMain.WriteAPIObject(False, FromForm, IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".clock.times"), StringTable.StringTable.GetMessageText(256498), SyncedClockTimes, True, False, ErrorMsg, False) Then SendDiskSpaceNotification(True, False, ErrorMsg)
        End SyncLock
    End Sub

    ''' <summary>
    ''' With ReadFromServer set, SyncedClockTimes is filled from the server for yesterday and today.
    ''' Otherwise it is reloaded from the local synced file written by PurgeOldClockDays.
    ''' </summary>
    Public Sub RefreshClockTimes(FromForm As Form, ReadFromServer As Boolean, Optional AllowPrompt As Boolean = True, Optional IsUserClockTimes As Boolean = False)
        SyncLock ClockTimesLock
            If ReadFromServer Then
                Dim CurrentDate As Date = Now.Date
                Dim BaseTimes As ClockTimes = Nothing

                ' Read fills SyncedClockTimes directly. A successful read is trimmed and saved
                ' locally through PurgeOldClockDays.
                If WelroDex.ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(FromForm, WelroDex.Cloud.Session.modSession.Username, CurrentDate.AddDays(-1), CurrentDate, BaseTimes, SyncedClockTimes, AllowPrompt, IsUserClockTimes) Then
                    PurgeOldClockDays(FromForm)
                End If

                ' Runs whether or not the first read succeeded. Punches stored under the
                ' configured external user name for the same two days are merged into
                ' SyncedClockTimes.
                If WelroDex._comodFiles.GarviDex.ReadClockTimesFromExternalLocation Then
                    Dim ExternalTimes As ClockTimes = Nothing

                    BaseTimes = Nothing
                    WelroDex.ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(FromForm, WelroDex._comodFiles.GarviDex.ExternalClockFileUsername, CurrentDate.AddDays(-1), CurrentDate, BaseTimes, ExternalTimes, False, False)

                    SyncedClockTimes = WelroDex._comodMain.MergeClockTimes(SyncedClockTimes, ExternalTimes)
                End If
            Else
                ' If the local synced file is not found, SyncedClockTimes keeps whatever it
                ' already holds.
                If My.Computer.FileSystem.FileExists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & StringTable.StringTable.GetMessageText(630060)) Then
                    Dim ReadOk As Boolean = False

                    SyncedClockTimes = WelroDex._comodMain.ReadAPIObject(Of ClockTimes)(False, FromForm, IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".clock.times"), StringTable.StringTable.GetMessageText(256498), New ClockTimes, True, False, ReadOk, True, False)

                    If Not ReadOk Then SendDiskSpaceNotification(True, True, "No Clock File or Error in File.")
                End If
            End If
        End SyncLock
    End Sub

End Module
End Namespace
