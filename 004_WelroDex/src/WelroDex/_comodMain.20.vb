' Helpers used around clocking a shift in or out. They offer optional allowances, save a copy of
' the edited timesheet, delete the autosave file, decide whether a timesheet spans a fortnight,
' and handle mobile clock-note settings. SportalSettingsCache is the shared state:
' ReadSportalSettingsFromCache creates and loads it, TimeStaffNotesEnabled may overwrite it from
' the remote site record, and WriteSportalSettingsToCache persists it. The read and write methods
' build the same directory and file name, so those values must stay in step.
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.Cloud
Imports AllowanceHelpers
Imports MessageDialogs

Namespace WelroDex
Partial Public Module _comodMain

    ''' <summary>
    ''' Returns Nothing, not an empty list, in three cases: no allowance passes the clock-in or
    ''' clock-out filter, the user answers No, or the popup closes without OK. Callers must handle
    ''' Nothing.
    ''' </summary>
    Public Function PromptforOptAllowanceSelectionForClock(UseTheseAllowances As List(Of OptAllowance), IsClockingIn As Boolean) As List(Of ObsaTo.Core.OptAllowance.Input)

        Dim ClockingDirection As AllowanceVisibility = AllowanceVisibility.Do_Not_Show_When_Clocking
        Dim FilteredAllowances As List(Of OptAllowance) = UseTheseAllowances
        ' The direction passed to the popup matches the filter used, so clock-in allowances are
        ' shown as clock-in.
        If IsClockingIn Then
            ClockingDirection = AllowanceVisibility.On_Clock_In
            FilteredAllowances = AllowanceUtils.FilterClockInAllowances(UseTheseAllowances)
        Else
            ClockingDirection = AllowanceVisibility.On_Clock_Out
            FilteredAllowances = AllowanceUtils.FilterClockOutAllowances(UseTheseAllowances)
        End If

        Dim Returnvar As List(Of OptAllowance.Input) = Nothing
        If FilteredAllowances.Count > 0 Then
            ' The user confirms before the popup opens, so declining skips the allowance form
            ' entirely.
            If MessageBoxCompat.ShowMessage(Nothing, _
                   "This shift is eligible for overtime/allowances as entered in the desktop software." & vbNewLine & "Do you want to add any of these allowances?", _
                   MsgBoxStyle.YesNo, "") = DialogResult.Yes Then
                Dim OptAllPopup As New frmOptAllowancePopup(FilteredAllowances, Returnvar, ClockingDirection)
                ' Only an OK result copies the popup's selections; Cancel leaves Returnvar as
                ' Nothing.
                If OptAllPopup.ShowDialog() = DialogResult.OK Then
                    Returnvar = OptAllPopup.ReturnAllowances
                End If
            End If
        End If
        Return Returnvar
    End Function


    ''' <summary>
    ''' Write popup cloud save detail to filepath. Either userdata\username\timesheet.roster (Snapshot of every timesheet change) OR userdata\username\autosave.roster (1 space auto save timesheets)
    ''' </summary>
    ''' <param name="Form">Form visually in top layer (at time of confirming timesheet)</param>
    ''' <param name="TimesheetStartDate">Startdate of a timesheet or previous staff SiteDayIndex</param>
    ''' <param name="SiteTimesheetOrig">Original timesheet before editing (if staff clocking in)</param>
    ''' <param name="SiteTimesheet">Timesheet recently updated</param>
    ''' <remarks>Not Thread Safe</remarks>
    Public Sub SaveSnapshotTimesheet(Form As Form, TimesheetStartDate As Date, SubUse As clSubmitted, SiteTimesheetOrig As Timesheet, SiteTimesheet As Timesheet)
        ' Both branches copy SiteTimesheet before building the AutoSaveImage, so later edits to
        ' the caller's timesheet do not alter the saved image.
        If FASTER Then
            Dim DuplicateOfOldTS As Timesheet = APIClone(SiteTimesheet) 'Do not change Originating Timesheet
            Dim CloudStorage As AutoSaveImage = New AutoSaveImage(DuplicateOfOldTS, SiteTimesheetOrig)
            CloudStorage.StartDate = TimesheetStartDate
            ' When PromptforRestoreTimesheet is set, rstUndoRedo is written to FileSnapshot.
            ' Otherwise the image built above is written to FileAutoSave.
            If PromptforRestoreTimesheet Then
                WriteAPIObject(WriteToDisk:=False, Form:=Form, directoryPath:=Paths.Roster(Cloud.Session.Host, Cloud.Session.Username), filename:=FileSnapshot, component:=rstUndoRedo,
                               Compress:=True, ZipEncrypted:=False)
            Else
                WriteAPIObject(WriteToDisk:=False, Form:=Form, directoryPath:=Paths.Roster(Cloud.Session.Host, Cloud.Session.Username), filename:=FileAutoSave, component:=CloudStorage,
                   Compress:=True, ZipEncrypted:=False)
            End If
        Else
            ' The copy is made by a JSON round trip, so only what the serialiser writes reaches
            ' the copy.
            Dim DuplicateOfWincash As Timesheet = JSONDeserialise(Of Timesheet)(JSONSerialise(SiteTimesheet))
            Dim CloudStorage As AutoSaveImage = New AutoSaveImage(DuplicateOfWincash, SiteTimesheetOrig)
            CloudStorage.StartDate = TimesheetStartDate
            If PromptforRestoreTimesheet Then
                WriteAPIObject(WriteToDisk:=False, Form:=Form, directoryPath:=Paths.Roster(Cloud.Session.Host, Cloud.Session.Username), filename:=FileSnapshot, component:=rstUndoRedo,
                               Compress:=True, ZipEncrypted:=False)
            Else
                WriteAPIObject(WriteToDisk:=False, Form:=Form, directoryPath:=Paths.Roster(Cloud.Session.Host, Cloud.Session.Username), filename:=FileAutoSave, component:=CloudStorage,
                  Compress:=True, ZipEncrypted:=False)
            End If
        End If
        Return
    End Sub

    ''' <summary>
    ''' Delete tempory file saved for potentially recovering unconfirmed timesheet in the event of software crash 
    ''' </summary>
    Public Sub DeleteAutoSaveTimesheet()
        Try
            ' FileAutoSave is appended to the roster path with no separator added, so the path
            ' must already end in one for the file to be found.
            If FileIO.FileSystem.FileExists(Paths.Roster(Cloud.Session.Host, Cloud.Session.Username) & FileAutoSave) Then
                ' The file goes to the Recycle Bin rather than being erased. Only error dialogs
                ' are shown.
                FileIO.FileSystem.DeleteFile(Paths.Roster(Cloud.Session.Host, Cloud.Session.Username) & FileAutoSave,
                                                           FileIO.UIOption.OnlyErrorDialogs,
                                                           FileIO.RecycleOption.SendToRecycleBin)
            End If
        Catch
        End Try
        Return
    End Sub

    Public Function FortnightlyTimesheetFromDates(GarviDex As clGarviDexSettings, Startdate As Date, enddate As Date) As Boolean
        Try
            ' The fortnightly setting wins over the dates.
            If GarviDex.FortnightlyTimesheet Then
                Return True
            Else
                ' DateDiff counts day boundaries, so the 1st to the 14th gives 13 and passes,
                ' while the 1st to the 15th gives 14 and fails. A 13-day difference is a 14-day
                ' inclusive span.
                If DateDiff(DateInterval.Day, Startdate, enddate) = 13 Then 'A fortnight!
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ' If the date check throws, the result falls back to the setting alone.
            Return GarviDex.FortnightlyTimesheet
        End Try
    End Function

    ''' <summary>
    ''' The button text is returned through the ByRef argument. Every path loads the cache first, so
    ''' SportalSettingsCache is never Nothing when it is read here.
    ''' </summary>
    Public Function TimeStaffNotesEnabled(ConnectedToServer As Boolean, ByRef ButtonTextForMobileClockNotesOnDesktop As String) As Boolean
        If ConnectedToServer Then
            Dim RemoteCompanyDetail As cls_WlCustomerSitesList = modSportal.GetSportalSiteRec(Cloud.Session.Username)
            ' With no remote record, the last cached values are used, the same as when offline.
            If RemoteCompanyDetail Is Nothing Then
                ReadSportalSettingsFromCache()
                ButtonTextForMobileClockNotesOnDesktop = SportalSettingsCache.ButtonTextForMobileClockNotesOnDesktop
                Return SportalSettingsCache.AllowMobileClockNotesOnDesktop
            Else
                ' The cache is loaded before two fields are overwritten, so its other fields are
                ' kept when it is written back.
                ReadSportalSettingsFromCache()
                ' A DBNull value from the remote record becomes False, which turns notes off.
                SportalSettingsCache.AllowMobileClockNotesOnDesktop = RemoteCompanyDetail.AllowMobileClockNotesOnDesktop.ReplaceDBNull(False)
                SportalSettingsCache.ButtonTextForMobileClockNotesOnDesktop = RemoteCompanyDetail.ButtonTextForMobileClockNotesOnDesktop.ReplaceDBNull()
                ' Persisting here lets later offline calls return these remote values.
                WriteSportalSettingsToCache()
                ButtonTextForMobileClockNotesOnDesktop = SportalSettingsCache.ButtonTextForMobileClockNotesOnDesktop
                Return SportalSettingsCache.AllowMobileClockNotesOnDesktop
            End If
        Else
            ReadSportalSettingsFromCache()
            ButtonTextForMobileClockNotesOnDesktop = SportalSettingsCache.ButtonTextForMobileClockNotesOnDesktop
            Return SportalSettingsCache.AllowMobileClockNotesOnDesktop
        End If
    End Function

    Public Sub WriteSportalSettingsToCache()
        ' Nothing to write until the cache has been created, normally by
        ' ReadSportalSettingsFromCache.
        If SportalSettingsCache IsNot Nothing Then
            Dim LocalDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "/GarviDex"
            Const LocalFilename As String = "SportalSettingsCache.cld"
            WriteAPIObject(WriteToDisk:=True, Form:=Nothing, directoryPath:=LocalDirectory, filename:=LocalFilename, component:=SportalSettingsCache, Compress:=False, ZipEncrypted:=False)
        End If
    End Sub

    ''' <summary>
    ''' Load SportalSettingsCache from either local file or if not exist CreateNew clsSportalSettingsCache()
    ''' </summary>
    Public Sub ReadSportalSettingsFromCache()
        ' The instance must exist before SyncLock, which cannot lock on Nothing. It is also passed
        ' as the component to load into.
        If SportalSettingsCache Is Nothing Then
            SportalSettingsCache = New clsSportalSettingsCache()
        End If
        SyncLock SportalSettingsCache
            ' No message is requested when nothing loads.
            ReadAPIObject(ReadFromDisk:=True, Form:=Nothing, directoryPath:=Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "/GarviDex",
              filename:="SportalSettingsCache.cld", component:=SportalSettingsCache, NotThreadSafe:=False, DisplayMsgIfNoLoad:=False)
        End SyncLock
    End Sub

End Module
End Namespace
