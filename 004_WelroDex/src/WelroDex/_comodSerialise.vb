' Loads and saves this program's settings into module-level globals: Machine from a machine
' settings file, AppCredentials from the user's roaming data folder, LocOpts from the local
' location options file, and GlobalSettings and Colours from the server or a locally saved copy.
' Most file reads make two attempts at the same folder and file. ReadTheObject goes first, and
' ReadAPIObject is used only when the FromAppData flag is False after that call. Writes go back
' through WriteAPIObject or the location options file, and UploadLocOptsToServer also replaces the
' gOrigLoginSettings and gCurrentLoginSettings pair. Order matters: ReadLocOpts and
' UploadLocOptsToServer dereference AppCredentials, so ReadLocationSettings must run first. The
' remaining members are thin wrappers that forward to other modules or cast an Object argument to
' the expected type.
Namespace WelroDex
Partial Public Module _comodSerialise
    ''' <summary>
    ''' The folder is decided by whether sMachineSettingsFile exists in the parent of the
    ''' application folder. When it does, Settings.wms is read from that parent folder; otherwise it
    ''' is read from the all-users CommonApplicationData folder. In both cases Machine ends up
    ''' holding the result of the last read attempted.
    ''' </summary>
    Public Sub ReadMachineSettings()
        Dim FromAppData As Boolean
        Dim APPDATALocation As String

        'Get the Machine Settings from the serialised file (if it exists)
        APPDATALocation = My.Computer.FileSystem.GetParentPath(My.Application.Info.DirectoryPath)
        If Not (My.Computer.FileSystem.FileExists(APPDATALocation & sMachineSettingsFile)) Then
            'This should never get called, however unforeseen circumstances could mean that we don't actually have a machine settings file in the folder
            'where our running code is, in which case we need a sensible place to look
            Machine = WelroDex.Cloud.Session.modSession.ReadTheObject(Of clMachineSettings)(False, Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\", "Settings.wms", New clMachineSettings, True, True, FromAppData, True)
            If FromAppData = True Then
                Exit Sub
            End If
            ' This second attempt overwrites Machine with whatever ReadAPIObject returns for the
            ' same folder and file.
            Machine = ReadAPIObject(Of clMachineSettings)(False, Nothing, Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\", "Settings.wms", New clMachineSettings, False, False, False, True, False)
            Exit Sub
        End If

        ' This is the same two-step read as above, done in the parent folder of the application.
        Machine = WelroDex.Cloud.Session.modSession.ReadTheObject(Of clMachineSettings)(False, APPDATALocation, "Settings.wms", New clMachineSettings, True, True, FromAppData, True)
        If FromAppData = True Then
            Exit Sub
        End If
        Machine = ReadAPIObject(Of clMachineSettings)(False, Nothing, APPDATALocation, "Settings.wms", New clMachineSettings, False, False, False, True, False)
    End Sub
    ''' <summary>
    ''' Makes the same folder choice as ReadMachineSettings, so Machine is saved to the place the
    ''' next read will look.
    ''' </summary>
    Public Sub WriteMachineSettings()
        Dim APPDATALocation As String

        APPDATALocation = My.Computer.FileSystem.GetParentPath(My.Application.Info.DirectoryPath)
        If My.Computer.FileSystem.FileExists(APPDATALocation & sMachineSettingsFile) = True Then
            WriteAPIObject(False, Nothing, APPDATALocation, "Settings.wms", Machine, True, False, "", False)
        Else
            WriteAPIObject(False, Nothing, Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\", "Settings.wms", Machine, True, False, "", False)
        End If
    End Sub
    ''' <summary>
    ''' LOs starts as Nothing and is filled by LocationOptionsFile.Read, then converted to the older
    ''' clLocOpts form using gCurrentLoginSettings, so the current login settings should be loaded
    ''' first.
    ''' </summary>
    Public Sub ReadLocOpts(ByVal Form As System.Windows.Forms.Form, Optional ByVal OverrideSessionHost As String = "", Optional ByVal OverrideSessionUsername As String = "")
        Dim LOs As ObsaTo.Core.LocationOptions
        LOs = Nothing
        ' With no GarviDex and a licence, a temporary GarviDex exists only for this read and is
        ' cleared afterwards, so global state is left as it was. This path also skips the
        ' LocationName fallback below.
        If GarviDex Is Nothing AndAlso IsLicensed() Then
            GarviDex = New clGarviDexSettings
            Licensing.LocationOptionsFile.Read(Form, LOs)
            LocOpts = ConvertLocationOptionsToOldFormat(LOs, gCurrentLoginSettings)
            GarviDex = Nothing
            Exit Sub
        End If
        Licensing.LocationOptionsFile.Read(Form, LOs)
        LocOpts = ConvertLocationOptionsToOldFormat(LOs, gCurrentLoginSettings)
        If LocOpts.LocationName = "" Then
            ' With exactly five command-line arguments, an empty LocationName is left empty rather
            ' than taken from AppCredentials.
            If My.Application.CommandLineArgs.Count = 5 Then
                Exit Sub
            End If
            ' AppCredentials must already be loaded, since it is dereferenced here.
            LocOpts.LocationName = AppCredentials.LocationName
        End If
    End Sub
    ''' <summary>
    ''' The conversion also uses gCurrentLoginSettings. This only writes the local options file, and
    ''' nothing goes to the server; UploadLocOptsToServer does that.
    ''' </summary>
    Public Sub WriteLocOpts(ByVal Form As System.Windows.Forms.Form)
        Dim outOrigLocationOptions As ObsaTo.Core.LocationOptions
        outOrigLocationOptions = WelroDex.LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.ConvertToNewLocOptsFormat(LocOpts, gCurrentLoginSettings)
        WriteFormLocation(Form, outOrigLocationOptions)
    End Sub
    ''' <summary>
    ''' outLoginSettingsToChange starts as Nothing and is passed to the conversion. Whatever it
    ''' holds afterwards is written to the server as the changed login settings and then becomes the
    ''' new baseline.
    ''' </summary>
    Public Sub UploadLocOptsToServer(ByVal Form As System.Windows.Forms.Form)
        Dim outLoginSettingsToChange As ObsaTo.Core.LoginSettings = Nothing
        Dim outLocationOptionsToChange As ObsaTo.Core.LocationOptions = WelroDex.LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.ConvertToNewLocOptsFormat(LocOpts, outLoginSettingsToChange)
        ' With exactly five command-line arguments, the location options are not uploaded, but the
        ' login settings below are still written.
        If My.Application.CommandLineArgs.Count = 5 Then
        Else
            If outLocationOptionsToChange.LocationName = "" Then
                outLocationOptionsToChange.LocationName = AppCredentials.LocationName
            End If
            ' gOrigLocationOptions is passed as the original alongside the changed options, and an
            ' empty LocationName is first filled from AppCredentials.
            WelroDex.LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.Write(Nothing, AppCredentials.Username, gOrigLocationOptions, outLocationOptionsToChange, False, True)
        End If
        ' Uses the credentials in Access, with the password read through GetAccessPassword, and
        ' gOrigLoginSettings as the original set.
        WelroDex.SecurityUtilsv2_0.modAPISecurityv2_0.WriteLoginSettings(Nothing, Access.UserName, GetAccessPassword(Access), gOrigLoginSettings, outLoginSettingsToChange, False, True)
        ' After the write, the written settings become gOrigLoginSettings. gCurrentLoginSettings
        ' is then set from a Clone of them, which is the copy that ReadLocOpts and WriteLocOpts
        ' pass to their conversions.
        gOrigLoginSettings = outLoginSettingsToChange
        gCurrentLoginSettings = Clone(Of ObsaTo.Core.LoginSettings)(gOrigLoginSettings)
    End Sub
    Public Sub ReadLocationSettings()
        Dim FromAppData As Boolean
        ' Reset before the call, so if ReadTheObject does not set it to True, the ReadAPIObject
        ' fallback below runs.
        FromAppData = False
        AppCredentials = WelroDex.Cloud.Session.modSession.ReadTheObject(Of clLocation)(False, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\", sLocationFile, New clLocation, True, True, FromAppData, False)
        If Not FromAppData Then
            AppCredentials = ReadAPIObject(Of clLocation)(False, Nothing, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\", sLocationFile, New clLocation, False, False, False, False, False)
        End If
        ' Only with no command-line arguments: if the file written by WriteLocationSettings is at
        ' this path, AppCredentials is replaced by the development location data and the file is deleted, so
        ' the swap happens once.
        If My.Application.CommandLineArgs.Count = 0 Then
            If My.Computer.FileSystem.FileExists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & sLocationFile) Then
                My.Computer.FileSystem.ReadAllText(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & sLocationFile)
                AppCredentials = ReadLocationDataInDevMode()
                My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & sLocationFile)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same two-step read as the other loaders, on DevelopmentLocationV2.xml in the
    ''' roaming ApplicationData folder. GotLoc is returned only when FromAppData comes back True;
    ''' otherwise the ReadAPIObject result is returned.
    ''' </summary>
    Public Function ReadLocationDataInDevMode() As clLocation
        Dim FromAppData As Boolean
        Dim GotLoc As clLocation
        GotLoc = WelroDex.Cloud.Session.modSession.ReadTheObject(Of clLocation)(False, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\", "DevelopmentLocationV2.xml", New clLocation, True, True, FromAppData, False)
        If FromAppData Then
            ReadLocationDataInDevMode = GotLoc
        Else
            ReadLocationDataInDevMode = ReadAPIObject(Of clLocation)(False, Nothing, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\", "DevelopmentLocationV2.xml", New clLocation, False, False, False, False, False)
        End If
    End Function
    ''' <summary>
    ''' With more than one command-line argument and a username other than sDebugMainSiteName,
    ''' creates a file at ApplicationData &amp; sLocationFile containing sDebugMainSiteName, but
    ''' only if none exists yet. ReadLocationSettings checks that file on a later start with no
    ''' arguments. AppCredentials is written in every case.
    ''' </summary>
    Public Sub WriteLocationSettings()
        If My.Application.CommandLineArgs.Count > 1 Then
            If AppCredentials.Username <> sDebugMainSiteName Then
                If Not My.Computer.FileSystem.FileExists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & sLocationFile) Then
                    My.Computer.FileSystem.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & sLocationFile, sDebugMainSiteName, False)
                End If
            End If
        End If
        WriteAPIObject(False, Nothing, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\", sLocationFile, AppCredentials, False, False, "", False)
    End Sub
    ''' <summary>
    ''' Return value by case: with RefreshFromServer False, the result is always True. With a
    ''' refresh, the result is the outcome of the server read, and a False comes back both when the
    ''' local fallback was used and when nothing could be read. For example, a refresh whose server
    ''' read fails while locally saved settings exist and GarviDex is set converts the local copy
    ''' and returns False.
    ''' </summary>
    Public Function ReadGlobalSettings(ByVal Form As System.Windows.Forms.Form, ByVal GetLock As Boolean, _
                              Optional ByVal ReEnableControlsOnSuccess As Boolean = True, _
                                  Optional ByVal RefreshFromServer As Boolean = True, _
                                      Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim Mappings As ObsaTo.Core.Mappings
        Dim origMappings As ObsaTo.Core.UserSettings
        Dim changedMappings As ObsaTo.Core.UserSettings
        Dim changedParallels As ObsaTo.Core.Parallel
        Dim GotMappings As Boolean

        ' With no GarviDex, no refresh and Rad enabled, a temporary GarviDex is set only for the
        ' local file read. Mappings come from an empty Mappings object.
        If GarviDex Is Nothing AndAlso Not RefreshFromServer AndAlso IsRadEnabled() Then
            GarviDex = New clGarviDexSettings
            origMappings = Nothing
            UserSettingsStorage.UserSettingsFile.Read(Form, origMappings)
            GlobalSettings = ConvertGlobalSettingsForPrinting(origMappings, New ObsaTo.Core.Mappings, _comodMain.UsingXero(False))
            Colours = ConvertColoursForPrinting(origMappings)
            GarviDex = Nothing
            Return True
        End If
        ' Without a refresh, and outside the local-file case above, GlobalSettings and Colours
        ' keep their previous values.
        If Not RefreshFromServer Then
            Return True
        End If
        changedMappings = Nothing
        Mappings = Nothing
        changedParallels = Nothing
        ' changedMappings and Mappings go in as Nothing and are filled by ReadWithMappings for the
        ' current session username; they are used only when it returns True.
        GotMappings = WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ReadWithMappings(Form, WelroDex.Cloud.Session.modSession.Username, Nothing, changedMappings, Mappings, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
        If GotMappings Then
            GlobalSettings = ConvertGlobalSettingsForPrinting(changedMappings, Mappings, _comodMain.UsingXero(False))
            Colours = ConvertColoursForPrinting(changedMappings)
        ElseIf IsRadEnabled() AndAlso GarviDex IsNot Nothing Then
            changedMappings = Nothing
            UserSettingsStorage.UserSettingsFile.Read(Form, changedMappings)
            GlobalSettings = ConvertGlobalSettingsForPrinting(changedMappings, New ObsaTo.Core.Mappings, _comodMain.UsingXero(False))
            Colours = ConvertColoursForPrinting(changedMappings)
            Return False
        End If
        ' Parallel data is read only when GarviDex is set.
        If GarviDex IsNot Nothing AndAlso GarviDex.RunningParallelPayrolls Then
            ' Parallels are merged into GlobalSettings only when their read succeeds. A failed
            ' parallel read does not change the result, which stays GotMappings. When the mappings
            ' read failed without a fallback, any parallel data is merged into the previous
            ' GlobalSettings.
            If WelroDex.ParallelUtilsv2_0.modAPIParallelsv2_0.Read(Form, WelroDex.Cloud.Session.modSession.Username, New ObsaTo.Core.Parallel, changedParallels, ReEnableControlsOnSuccess, SuppressAllErrorMessages) Then
                WelroDex.ParallelUtilsv2_0.modAPIParallelsv2_0.PopulateclGlobalSettings(GlobalSettings, changedParallels)
            End If
        End If
        Return GotMappings
    End Function
    ''' <summary>
    ''' The result of Read is returned, but PopulateclGlobalSettings runs either way, using whatever
    ''' outMappingsToChange holds after the call.
    ''' </summary>
    Public Function ReadMappingsAPI2_0(ByVal Form As System.Windows.Forms.Form, ByVal SiteName As String, ByRef outOrigMappings As ObsaTo.Core.Mappings, ByRef outMappingsToChange As ObsaTo.Core.Mappings, ByVal ReEnableControlsOnSuccess As Boolean) As Boolean

        ReadMappingsAPI2_0 = WelroDex.MappingUtilsv2_0.modAPIMappingsv2_0.Read(Form, SiteName, outOrigMappings, outMappingsToChange, ReEnableControlsOnSuccess, False)
        WelroDex.MappingUtilsv2_0.modAPIMappingsv2_0.PopulateclGlobalSettings(GlobalSettings, outMappingsToChange)
    End Function
    ''' <summary>
    ''' GlobalSettings takes the changed mappings before the server write is attempted, whatever the
    ''' outcome of that write.
    ''' </summary>
    Public Sub WriteMappingsAPI2_0(ByVal Form As System.Windows.Forms.Form, ByVal SiteName As String, ByRef OrigMappings As ObsaTo.Core.Mappings, ByRef ChangedMappings As ObsaTo.Core.Mappings, ByVal ReEnableControlsOnSuccess As Boolean)
        WelroDex.MappingUtilsv2_0.modAPIMappingsv2_0.PopulateclGlobalSettings(GlobalSettings, ChangedMappings)
        WelroDex.MappingUtilsv2_0.modAPIMappingsv2_0.Write(Form, SiteName, OrigMappings, ChangedMappings, ReEnableControlsOnSuccess)
    End Sub
    ''' <summary>
    ''' Works like ReadMappingsAPI2_0, but for parallels. GlobalSettings is populated whether or not
    ''' the read succeeded, and SuppressAllErrorMessages is passed through to Read.
    ''' </summary>
    Public Function ReadParallelsAPI2_0(ByVal Form As System.Windows.Forms.Form, ByVal SiteName As String, ByRef outOrigParallels As ObsaTo.Core.Parallel, ByRef outParallelsToChange As ObsaTo.Core.Parallel, ByVal ReEnableControlsOnSuccess As Boolean, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        ReadParallelsAPI2_0 = WelroDex.ParallelUtilsv2_0.modAPIParallelsv2_0.Read(Form, SiteName, outOrigParallels, outParallelsToChange, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
        WelroDex.ParallelUtilsv2_0.modAPIParallelsv2_0.PopulateclGlobalSettings(GlobalSettings, outParallelsToChange)
    End Function

    ''' <summary>
    ''' Looks up the message text for id in the shared StringTable and returns it as Object.
    ''' </summary>
    Friend Function GetStringResource(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Sub ApplyPastelColours()
        Global.App.RosterHelpers.ApplyPastelColours()
    End Sub

    ''' <summary>
    ''' Forwards to RosterHelpers. textCompare is passed through unchanged, and the Integer result
    ''' is the helper's comparison result.
    ''' </summary>
    Friend Function CompareStrings(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    Friend Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    ''' <summary>
    ''' Used by ReadGlobalSettings, which passes a new empty Mappings when settings come from the
    ''' local file.
    ''' </summary>
    Friend Function ConvertGlobalSettingsForPrinting(ByVal settings As Object, ByVal mappings As Object, ByVal UsingXero As Boolean) As Object
        Return Global.App.RosterHelpers.ConvertGlobalSettingsForPrinting(settings, mappings, UsingXero)
    End Function

    Friend Function ConvertPayLevelsForPrinting(ByVal payDetails As Object) As Object
        Return Global.App.RosterHelpers.ConvertPayLevelsForPrinting(payDetails)
    End Function

    Friend Function ConvertQualificationForPrinting(ByVal payDetails As Object) As Object
        Return Global.App.RosterHelpers.ConvertQualificationForPrinting(payDetails)
    End Function

    Friend Function ConvertQualificationsForPrinting(ByVal payDetails As Object) As Object
        Return Global.App.RosterHelpers.ConvertQualificationsForPrinting(payDetails)
    End Function

    ''' <summary>
    ''' Forwards the two keys, in order, to the form's shared GetPathByKeys.
    ''' </summary>
    Friend Function GetPathByKeys(ByVal paths As Object, ByVal firstKey As Object, ByVal secondKey As Object) As Object
        Return Global.WelroDex.frmMultiSiteTimeSheets.GetPathByKeys(paths, firstKey, secondKey)
    End Function

    Friend Function ToUpperText(ByVal text As Object) As Object
        Return Global.WelroDex.Xero.modXero.ToUpperText(text)
    End Function

    Friend Function TrimText(ByVal text As Object) As Object
        Return Global.WelroDex.Xero.modXero.TrimText(text)
    End Function

    ''' <summary>
    ''' DirectCast requires target to be a clAccess; UploadLocOptsToServer passes Access here.
    ''' </summary>
    Friend Function GetAccessPassword(ByVal target As Object) As Object
        Return DirectCast(target, clAccess).Password
    End Function

    Friend Function UseCustomisedAward(ByVal sheet As Object, ByVal award As Object) As Object
        Return Global.WelroDex._comodMain.UseCustomisedAwardFromTimesheetOrServer(sheet, award)
    End Function

    ''' <summary>
    ''' Casts days to a Timesheet DayList and indexes it by the date. What happens for a date not in
    ''' the list is decided by DayList.
    ''' </summary>
    Friend Function GetDayAt(ByVal days As Object, ByVal day As Date) As Object
        Return DirectCast(days, ObsaTo.Core.Timesheet.DayList)(day)
    End Function

    ''' <summary>
    ''' Both this wrapper and ConvertNotesForPrinting take Object and cast it to the ObsaTo type the
    ''' converter expects.
    ''' </summary>
    Friend Function ConvertColoursForPrinting(ByVal userSettings As Object) As Object
        Return Global.WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclColoursForPrinting(DirectCast(userSettings, ObsaTo.Core.UserSettings))
    End Function

    Friend Function ConvertNotesForPrinting(ByVal notes As Object) As Object
        Return Global.WelroDex.NoteUtilsv2_0.modAPINotesv2_0.ConvertToclNotesForPrinting(DirectCast(notes, ObsaTo.Core.Notes))
    End Function

    Friend Function ConvertNotesSeenForPrinting(ByVal notes As Object) As Object
        Return Global.WelroDex.NoteUtilsv2_0.modAPINotesv2_0.ConvertToclNotesSeenForPrinting(DirectCast(notes, ObsaTo.Core.Notes))
    End Function

    ''' <summary>
    ''' siteName goes through CStr before the lookup, so callers may pass any value convertible to
    ''' String.
    ''' </summary>
    Friend Function SiteIndexOf(ByVal sites As Object, ByVal siteName As Object) As Integer
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function

    Friend Function GetGroupForDate(ByVal groups As Object, ByVal periodStartDate As Date) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetGroupsAt(groups, periodStartDate)
    End Function

    ''' <summary>
    ''' A target that is Nothing passes the DirectCast but fails when Finalised is read.
    ''' </summary>
    Friend Function IsRosterFinalised(ByVal target As Object) As Boolean
        Return DirectCast(target, ObsaTo.Core.RosterDetail).Finalised
    End Function

    ''' <summary>The local location options converted to the program's older LocOpts form.</summary>
    Private Function ConvertLocationOptionsToOldFormat(ByVal locationOptions As ObsaTo.Core.LocationOptions, ByVal loginSettings As ObsaTo.Core.LoginSettings) As clLocOpts
        Return LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.ConvertToOldLocOptsFormat(locationOptions, loginSettings)
    End Function

    ''' <summary>Writes the location options to this machine's options file.</summary>
    Private Function WriteFormLocation(ByVal form As Form, ByVal locationOptions As ObsaTo.Core.LocationOptions) As Boolean
        ' Returns the Boolean from LocationOptionsFile.Write; WriteLocOpts does not look at it.
        Return Licensing.LocationOptionsFile.Write(form, locationOptions)
    End Function

    ''' <summary>A colour turned to its pastel (desaturated) version.</summary>
    Private Function NormaliseColour(ByVal colour As Color) As Color
        Return ColorImaging.UiHelpers.DesaturateColor(colour)
    End Function

    Private Function ConvertLeaveForPrinting(ByVal leave As ObsaTo.Core.LeaveList) As clLeave
        Return LeaveUtilsv2_0.modAPILeavev2_0.ConvertToclLeaveForPrinting(leave)
    End Function

    ''' <summary>
    ''' The typed counterpart of SiteIndexOf, with no conversion of siteName.
    ''' </summary>
    Private Function fIndexOf(ByVal sites As clGarviDexSettings.clSites, ByVal siteName As String) As Integer
        Return sites.IndexOf(siteName)
    End Function

    Private Function GetStackTraceText() As Object
        Return Environment.StackTrace
    End Function

    ''' <summary>
    ''' Formats as a four-digit year, month and day, each part zero-padded and separated by dashes,
    ''' so month 3 day 5 ends in -03-05.
    ''' </summary>
    Private Function DateToString(ByVal value As Date) As Object
        Return value.ToString("yyyy-MM-dd")
    End Function

    ''' <summary>The timesheet's day on the date.</summary>
    Private Function GetTimesheetForDate(ByVal timesheet As ObsaTo.Core.Timesheet, ByVal onDate As Date) As Object
        ' Indexes the Days collection of the timesheet by the date, as GetDayAt does for an
        ' untyped DayList.
        Return timesheet.Days(onDate)
    End Function

    ''' <summary>The pattern the server's message matches when the site has no settings yet.</summary>
    Private Const _KEY_NoExist As String = "*not exist*"

    ''' <summary>
    ''' Passes host and siteName, in that order, to the Timesheet member of clPaths.
    ''' </summary>
    Private Function GetTimesheetPath(ByVal paths As clPaths, ByVal host As String, ByVal siteName As String) As String
        Return paths.Timesheet(host, siteName)
    End Function

    Private Function HasPaidSplit(ByVal row As clSubmitted.clRow) As Boolean
        Return row.HasAtLeastOnePaidSplit()
    End Function

    ''' <summary>
    ''' This wrapper, StringListCount and ShiftListCount all require an object implementing
    ''' ICollection.
    ''' </summary>
    Private Function SubmittedRowCount(ByVal rows As Object) As Integer
        Return DirectCast(rows, System.Collections.ICollection).Count
    End Function

    Private Function StringListCount(ByVal list As Object) As Integer
        Return DirectCast(list, System.Collections.ICollection).Count
    End Function

    ''' <summary>Loads the pay groups of the batch into Groups.</summary>
    Private Sub ReadPayGroups(ByVal payGroupBatch As String)
        CentralisedReadPayGroups(payGroupBatch)
    End Sub

    Private Function ConvertFromLegacyPayGroup(ByVal payGroup As clGroups.clPayGroup) As Object
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(payGroup)
    End Function

    Private Function ShiftListCount(ByVal shifts As Object) As Integer
        Return DirectCast(shifts, System.Collections.ICollection).Count
    End Function

    ''' <summary>
    ''' index counts from zero and must be below the list's Count.
    ''' </summary>
    Private Sub RemoveShiftAt(ByVal shifts As Object, ByVal index As Integer)
        DirectCast(shifts, System.Collections.IList).RemoveAt(index)
    End Sub

    Private Sub RunStartupReset()
        _comodMain.InvokeStartupRoutine()
    End Sub

    Private Sub RemoveAllowanceAt(ByVal allowances As clSiteSettings.clAllowances, ByVal index As Integer)
        allowances.RemoveAt(index)
    End Sub

    Private Sub ClearDepartments(ByVal departments As clGarviDexSettings.clDepartments)
        departments.Clear()
    End Sub

    ''' <summary>
    ''' All arguments are forwarded in the same order to clDepartments.Add.
    ''' </summary>
    Private Sub AddDepartment(ByVal departments As clDepartments, ByVal name As String, ByVal payrollCode As String, ByVal parallelPayrollCode As String, ByVal gpsX As String, ByVal gpsY As String, ByVal ratio As Integer, ByVal maxHours As Single)
        departments.Add(name, payrollCode, parallelPayrollCode, gpsX, gpsY, ratio, maxHours)
    End Sub

    Private Function APIStaffToClStaff(ByVal staffList As ObsaTo.Core.StaffList) As clStaff
        Return StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(staffList)
    End Function

    ''' <summary>Drops the staff terminated more than a year ago from the converted list.</summary>
    Private Sub ProcessStaff(ByVal staff As clStaff)
        staff.RemoveNonPayrollAndExpiredStaff()
    End Sub

    ''' <summary>
    ''' Builds the extended staff for the site through RosterRules2.StaffRosterHelpers, passing the
    ''' API staff list as it is.
    ''' </summary>
    Private Function APIStaffWithStaffExt(ByVal siteName As String, ByVal staffList As ObsaTo.Core.StaffList) As clStaffExt
        Return RosterRules2.StaffRosterHelpers.BuildStaffExt(siteName, staffList)
    End Function

    ''' <summary>Whether the program's licence credentials are loaded.</summary>
    Private Function IsLicensed() As Boolean
        ' ReadLocOpts uses this to choose its temporary-GarviDex path, so it is True only once
        ' ReadLocationSettings (or other code) has assigned AppCredentials.
        Return _comodFiles.AppCredentials IsNot Nothing
    End Function

    ''' <summary>Whether settings saved on this computer can be read in place of the server's.</summary>
    Private Function IsRadEnabled() As Boolean
        ' Checked by ReadGlobalSettings both before its local-only read and before falling back to
        ' the local copy after a failed server read.
        Return UserSettingsStorage.UserSettingsFile.HasSavedSettings()
    End Function

    ''' <summary>
    ''' Shows the notes just written in any open message centre (they are already copied into
    ''' _comodFiles.Notes by the caller).
    ''' </summary>
    Private Sub WriteNotesForm(ByVal owner As Form, ByVal notes As ObsaTo.Core.Notes)
        ' Only open forms that are a frmNewLookMessageCentre and not disposed are refreshed; every
        ' other open form is passed over.
        For Each openForm As Form In Application.OpenForms
            Dim centre As frmNewLookMessageCentre = TryCast(openForm, frmNewLookMessageCentre)
            If centre IsNot Nothing AndAlso Not centre.IsDisposed Then centre.LoadNotesDeptOrStaff()
        Next
    End Sub
End Module
End Namespace
