' Wraps the location-options calls of the API object in _comodMain.BridaToAPIv2_0 for use from
' forms, and converts between the API's LocationOptions and LoginSettings objects and the older
' clLocOpts class. Each public call builds a LocationOptionsRequest and passes it, with one of the
' private workers, to _comodLockForm.DoProcess. It then reads Success, ErrorMessage and any output
' fields from the request that comes back. The workers always build a fresh request for their
' result, so a call's inputs and outputs never share an object. The converters mirror each other:
' clLocOpts holds per-location and per-login settings together, so converting to the new format
' gives both a LocationOptions and a LoginSettings, and converting back merges them again.
Namespace WelroDex.LocationOptionsUtilsv2_0
Public Module modAPILocationOptionsv2_0

#Region "Process"

    ''' <summary>
    ''' Worker that DoProcess runs for Create. It leaves UpdatePercentage untouched and returns a
    ''' new request holding only Success, the new LocationId and ErrorMessage, which the API call
    ''' fills through its last two arguments.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function CreateLocationOptionsProcess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As LocationOptionsRequest) As LocationOptionsRequest
        Dim Result As LocationOptionsRequest
        Result = New LocationOptionsRequest
        ' A positive LocationId is the id to copy from, so the overload taking that id is used.
        ' Zero or any negative value, for example CopyFromLocationId = 0, picks the overload
        ' without a source id. Either way the new id comes back in Result.LocationId.
        If Params.LocationId > 0 Then
            Result.Success = Params.Api.CreateLocationOptions(Params.SiteName, Params.LocationName, Params.LocationId, Result.LocationId, Result.ErrorMessage)
        Else
            Result.Success = Params.Api.CreateLocationOptions(Params.SiteName, Params.LocationName, Result.LocationId, Result.ErrorMessage)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Worker for List. It asks GetLocationOptions for the site's options limited to
    ''' Params.FieldNames and returns them in LocationOptionsList of a fresh request.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function ListLocationOptionsProcess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As LocationOptionsRequest) As LocationOptionsRequest
        Dim Result As New LocationOptionsRequest
        Result.Success = Params.Api.GetLocationOptions(Params.SiteName, Params.FieldNames, Result.LocationOptionsList, Result.ErrorMessage)
        Return Result
    End Function

    ''' <summary>
    ''' Worker for GetNewIdFromOldId. Params.LocationId carries the old id in and Result.LocationId
    ''' carries the API id out. Because these are separate objects, the request the caller built
    ''' keeps the old id.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function GetNewIdFromOldIdProcess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As LocationOptionsRequest) As LocationOptionsRequest
        Dim Result As New LocationOptionsRequest
        Result.Success = Params.Api.GetNewLocationIdFromOldLocationId(Params.SiteName, Params.LocationId, Params.LocationName, Result.LocationId, Result.ErrorMessage)
        Return Result
    End Function

    ''' <summary>
    ''' Worker for GetUsernamesFromEmailAddresses. The API fills EmailAddressUsernameList of the
    ''' fresh request for the given site and location.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function GetUsernamesProcess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As LocationOptionsRequest) As LocationOptionsRequest
        Dim Result As New LocationOptionsRequest
        Result.Success = Params.Api.GetUsernamesForEmailAddresses(Params.SiteName, Params.LocationId, Result.EmailAddressUsernameList, Result.ErrorMessage)
        Return Result
    End Function

    ''' <summary>
    ''' Worker for Read. This GetLocationOptions overload takes a location id rather than a field
    ''' list and fills two objects, OrigLocationOptions and ChangedLocationOptions, which Read hands
    ''' back as a pair.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function ReadLocationOptionsProcess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As LocationOptionsRequest) As LocationOptionsRequest
        Dim Result As New LocationOptionsRequest
        Result.Success = Params.Api.GetLocationOptions(Params.SiteName, Params.LocationId, Result.OrigLocationOptions, Result.ChangedLocationOptions, Result.ErrorMessage)
        Return Result
    End Function

    ''' <summary>
    ''' Worker for GetFirstAvailable. It gives the same output pair as the Read worker, but no
    ''' location id is sent, so the API call alone decides which location's options come back.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function GetFirstAvailableProcess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As LocationOptionsRequest) As LocationOptionsRequest
        Dim Result As New LocationOptionsRequest
        Result.Success = Params.Api.GetFirstLocationOptionsAvailable(Params.SiteName, Result.OrigLocationOptions, Result.ChangedLocationOptions, Result.ErrorMessage)
        Return Result
    End Function

    ''' <summary>
    ''' Worker for Write. The audit description is fetched from _comodMain when the worker runs and
    ''' is passed first to UpdateLocationOptions, together with the caller's two option objects.
    ''' Only Success and ErrorMessage come back.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function WriteLocationOptionsProcess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As LocationOptionsRequest) As LocationOptionsRequest
        Dim Result As LocationOptionsRequest
        Result = New LocationOptionsRequest
        Result.Success = Params.Api.UpdateLocationOptions(_comodMain.GetAuditDescription(), Params.SiteName, Params.OrigLocationOptions, Params.ChangedLocationOptions, Result.ErrorMessage)
        Return Result
    End Function

#End Region

#Region "Converters"

    ''' <summary>
    ''' Copies the API login settings into the old locOpts class format
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Sub CopyLoginSettingsToOldLocOpts(ByRef LocOpts As clLocOpts, ByVal LoginSettings As ObsaTo.Core.LoginSettings)
        ' Copies the LoginSettings values, including its Control, Roster (with NewLook), Time and
        ' WebApp parts, onto LocOpts field by field. It is the reverse of the login half of
        ' ConvertToNewLocOptsFormat, and it writes only members of LocOpts.
        Dim LoginControl As ObsaTo.Core.LoginControlSettings
        Dim StaffImportColsCount, count As Integer
        Dim LoginRoster As ObsaTo.Core.LoginRosterSettings
        Dim RosterDeptsCount, RosterDeptsI As Integer
        Dim RosterNewLook As ObsaTo.Core.LoginRosterNewLookSettings
        Dim LoginTime As ObsaTo.Core.LoginTimeSettings
        Dim LoginWebApp As ObsaTo.Core.LoginWebAppSettings

        ' These top-level login values map one to one onto clLocOpts members that have different
        ' names, such as ClockCompTolMins to ClockComparisonToleranceMins.
        LocOpts.Award.LastSelectedExportDirectory = LoginSettings.Award.LastExportDir
        LocOpts.ClockComparisonHideNoClock = LoginSettings.ClockCompHideNoClock
        LocOpts.ClockComparisonToleranceMins = LoginSettings.ClockCompTolMins

        'Control
        LoginControl = LoginSettings.Control
        LocOpts.Control.HideEmptyTSCols = LoginControl.HideEmptyTSCols
        ' The Import settings are spread over flat Control fields on clLocOpts: ImportFormat,
        ' MatchImportsByPayrollCode, UpdateExistingOnImport and the StaffImportCols list.
        LocOpts.Control.ImportFormat = LoginControl.Import.Format
        LocOpts.Control.LastAwardTesterSiteName = LoginControl.LastSelected.AwardTesterSiteName
        LocOpts.Control.LastSelectedExportDirectory = LoginControl.LastSelected.ExportDir
        LocOpts.Control.LastSelectedMeridianDir = LoginControl.LastSelected.MeridianDir
        LocOpts.Control.LastSelectedPayrollDir = LoginControl.LastSelected.PayrollDir
        LocOpts.Control.LastSelectedStore = LoginControl.LastSelected.Store
        LocOpts.Control.LastSiteStaffMemberWasCreatedIn = LoginControl.LastSelected.SiteStaffMemberWasCreatedIn
        LocOpts.Control.MeridianContractorsPath = LoginControl.LastSelected.MeridianContractorsPath
        LocOpts.Control.MatchImportsByPayrollCode = LoginControl.Import.MatchByPayrollCode
        LocOpts.Control.PrintByPayrollCode = LoginControl.PrintByPayrollCode
        LocOpts.Control.ReverseAvailability = LoginControl.ReverseAvailability
        ' Using Count - 1 as the upper bound means an empty column list gives -1 and the loop body
        ' never runs; with 3 columns it runs for 0, 1 and 2. Columns are appended, so any already
        ' in LocOpts.Control.StaffImportCols stay in front.
        StaffImportColsCount = LoginControl.Import.Cols.Count - 1
        For count = 0 To StaffImportColsCount
            LocOpts.Control.StaffImportCols.Add(LoginControl.Import.Cols(count))
        Next 'count
        LocOpts.Control.TSOutputPath = LoginControl.TSOutputPath
        LocOpts.Control.UpdateExistingOnImport = LoginControl.Import.UpdateExisting
        ' Clearing the local alias only drops this reference; the values already written to
        ' LocOpts stay.
        LoginControl = Nothing

        LocOpts.LastInsertIntoShiftMinutes = LoginSettings.LastInsertIntoShiftMins
        LocOpts.MinShiftMinutes = LoginSettings.MinShiftMins
        LocOpts.MyEmailAddress = LoginSettings.MyEmail
        LocOpts.MYOBUser = LoginSettings.MYOBUser

        'Roster
        LoginRoster = LoginSettings.Roster
        LocOpts.Roster.AllDepartmentsSelected = LoginRoster.AllDeptsSelected
        LocOpts.Roster.CompactPrint = LoginRoster.Printing.Compact.Type
        LocOpts.Roster.CompactPrintingColour = LoginRoster.Printing.Compact.Colour
        LocOpts.Roster.ConsolidateShifts = LoginRoster.ConsolidateShifts
        LocOpts.Roster.DarkMode = LoginRoster.DarkMode
        LocOpts.Roster.AAAMode = LoginRoster.AAAMode
        LocOpts.Roster.DisableBGImage = LoginRoster.DisableBGImage
        LocOpts.Roster.EmailText = LoginRoster.EmailText.Value
        LocOpts.Roster.EmailWeekly = LoginRoster.EmailWeekly
        LocOpts.Roster.HideCosts = LoginRoster.HideCosts
        LocOpts.Roster.IncludeNonWorkedHoursInPays = LoginRoster.InclNonWorkedHoursInPays
        LocOpts.Roster.LastSelectedCreateRosterIndex = LoginRoster.LastSelected.CreateRosterIndex
        ' Departments are appended in the same order as LastSelected.Depts. An empty list gives an
        ' upper bound of -1 and no iterations.
        RosterDeptsCount = LoginRoster.LastSelected.Depts.Count - 1
        For RosterDeptsI = 0 To RosterDeptsCount
            LocOpts.Roster.LastSelectedDepartments.Add(LoginRoster.LastSelected.Depts(RosterDeptsI))
        Next 'RosterDeptsI
        LocOpts.Roster.LastSelectedDoNotCopyNames = LoginRoster.LastSelected.NoCopyNames
        LocOpts.Roster.LastSelectedExportDirectory = LoginRoster.LastSelected.ExportDir
        LocOpts.Roster.LastSelectedRosterByEmployee = LoginRoster.LastSelected.RosterByEmp
        LocOpts.Roster.LastSelectedTemplateIndex = LoginRoster.LastSelected.TemplateIndex
        LocOpts.Roster.LastSelectedViewtimesheetOnBudget = LoginRoster.LastSelected.ViewTSOnBudget
        LocOpts.Roster.LastSelectedViewtimesOnHoursTab = LoginRoster.LastSelected.ViewTimesOnHoursTab
        LocOpts.Roster.LastSelectedViewtimesOnPaysHoursTab = LoginRoster.LastSelected.ViewTimesOnPaysHoursTab
        LocOpts.Roster.HideBaseRate = LoginRoster.LastSelected.HideBaseRate
        LocOpts.Roster.PrintByDepartment = LoginRoster.Printing.ByDept
        LocOpts.Roster.PrintQualifications = LoginRoster.Printing.Qualifications
        ' Inverted flag: the login side stores NoRosterColours and clLocOpts stores
        ' PrintRosterColours, so NoRosterColours = True becomes PrintRosterColours = False.
        ' ConvertToNewLocOptsFormat applies Not again, so the value survives a round trip.
        LocOpts.Roster.PrintRosterColours = Not LoginRoster.Printing.NoRosterColours
        LocOpts.Roster.PrintTotalHours = LoginRoster.Printing.TotHrs
        LocOpts.Roster.ReadReceipt = LoginRoster.ReadReceipt
        LocOpts.Roster.SetRatio = LoginRoster.SetRatio
        LocOpts.Roster.UltraCompactRowsInCompactRoster = LoginRoster.Printing.Compact.UltraCompactRows
        LocOpts.Roster.UseDeptColors = LoginRoster.UseDeptColors
        LocOpts.Roster.UseEmailText = LoginRoster.EmailText.Set
        LocOpts.Roster.EmailText = LoginRoster.EmailText.Value
        LocOpts.Roster.UseShortRosterPrintout = LoginRoster.UseShortRosterPrintout
        LocOpts.Roster.RosterSortingOption = LoginRoster.Sorting

        'new look
        RosterNewLook = LoginRoster.NewLook
        ' The NewLook values land on the Roster part of clLocOpts under NL-prefixed names, because
        ' the old side has no separate new-look object.
        LocOpts.Roster.NLRosterTabsOverride = RosterNewLook.OverrideTabs
        LocOpts.Roster.NLRosterTabWidth = RosterNewLook.TabWidth
        LocOpts.Roster.NlRosterTabFontSize = RosterNewLook.TabFontSize
        RosterNewLook = Nothing
        LoginRoster = Nothing

        ' ShowSurnameLast is set here from the login settings. ConvertToOldLocOptsFormat uses the
        ' location's own value only when no LoginSettings are passed.
        LocOpts.ShowSurnameLast = LoginSettings.ShowSurnameLast
        LocOpts.SortTimesheetsbyFirst = LoginSettings.SortTSByFirstName

        'Time
        LoginTime = LoginSettings.Time
        ' Login-level time values go into the same LocOpts.Time object that
        ' ConvertToOldLocOptsFormat then fills with location-level time values, so both sources
        ' share one section on the old side.
        LocOpts.Time.TimeSortingOption = LoginTime.Sorting
        LocOpts.Time.FlipClockTimes = LoginTime.FlipClockTimes
        LocOpts.Time.HideCosts = LoginTime.HideCosts
        LocOpts.Time.HideRoleDept = LoginTime.HideRoleDept
        LocOpts.Time.ExportDirectory = LoginTime.ExportDirectory
        LocOpts.Time.LastExportToFileLocation = LoginTime.LastSelected.ExportToFile
        LocOpts.Time.LastImportExportLocation = LoginTime.LastSelected.ImportExportDir
        LocOpts.Time.LastSelectedEndOfDayDepartment = LoginTime.LastSelected.EndOfDayDept
        LocOpts.Time.LastSelectedEndOfDayDepartments = LoginTime.LastSelected.EndOfDayDepts
        LocOpts.Time.LastSelectedEndOfDayOption = LoginTime.LastSelected.EndOfDayOpt
        LocOpts.Time.LastSelectedPrintTSOpt = LoginTime.LastSelected.PrintTSOpt
        LocOpts.Time.HideEmptyRows = LoginTime.LastSelected.HideEmptyRows
        LocOpts.Time.HideEmptyCols = LoginTime.LastSelected.HideEmptyCols
        LocOpts.Time.HideManualCols = LoginTime.LastSelected.HideManualCols
        LocOpts.Time.ShowTerminated = LoginTime.ShowTerminated
        LoginTime = Nothing

        'Web App
        LoginWebApp = LoginSettings.WebApp
        ' Of the web app settings, only the session timeout is carried across.
        LocOpts.WebApp.SessionTimeout = LoginWebApp.SessionTimeout
        LoginWebApp = Nothing
    End Sub

    ''' <summary>
    ''' Converts API Location options object to the old locOpts class format
    ''' </summary>
    ''' <param name="LocationOptions">API Location Options object as returned by the API</param>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function ConvertToOldLocOptsFormat(ByVal LocationOptions As ObsaTo.Core.LocationOptions, ByVal LoginSettings As ObsaTo.Core.LoginSettings) As clLocOpts
        ' Builds a new clLocOpts from a LocationOptions and an optional LoginSettings. Login
        ' values are copied first so that the location pass can choose ShowSurnameLast depending
        ' on whether login settings were given. LocationOptions is read without a Nothing check,
        ' so it must be supplied, and its nested Time, Margins, TSAutoAuth, SubmitTS, ViewTS and
        ' APILogins members are read directly.
        Dim UsingLocationOptions As ObsaTo.Core.LocationOptions
        Dim newMargins As ObsaTo.Core.MarginSizes
        Dim newTime As ObsaTo.Core.LocationTimeSettings
        Dim ExternalDeviceCount, i As Integer
        Dim newExternalDevice As ObsaTo.Core.ExternalDevice
        Dim newExternalFace As clLocOpts.ExternalFaceScanner
        Dim EmailsCount, EmailsI As Integer, tmpEmailKey As String
        Dim tmpList As clLocOpts.EmailSent
        Dim tmpSubmitting As ObsaTo.Core.SubmittingSettings
        Dim APILoginsCount, APILoginsI As Integer
        Dim NewAPILogin As clLocOpts.clAPILoginEntry
        Dim NewLocOpts As New clLocOpts

        ' With LoginSettings = Nothing, the login half of clLocOpts keeps the values a new
        ' clLocOpts starts with.
        If LoginSettings IsNot Nothing Then
            CopyLoginSettingsToOldLocOpts(NewLocOpts, LoginSettings)
        End If

        UsingLocationOptions = LocationOptions
        ' TSAutoAuth.Use maps to ForceTSAutoAuth; the username and password of the same TSAutoAuth
        ' object are copied near the end.
        NewLocOpts.ForceTSAutoAuth = UsingLocationOptions.TSAutoAuth.Use
        NewLocOpts.LastPayrunNumber = UsingLocationOptions.LastPayrunNo
        NewLocOpts.LastUsername = UsingLocationOptions.LastUsername
        NewLocOpts.LocationName = UsingLocationOptions.LocationName

        'margins
        newMargins = UsingLocationOptions.Margins
        ' Each margin is copied one to one, with no unit conversion.
        NewLocOpts.Printing.BottomMargin = newMargins.Bottom
        NewLocOpts.Printing.LeftMargin = newMargins.Left
        NewLocOpts.Printing.RightMargin = newMargins.Right
        NewLocOpts.Printing.TopMargin = newMargins.Top
        newMargins = Nothing

        NewLocOpts.showEmptyColumnsOnBreakdowns = UsingLocationOptions.ShowEmptyColsOnBreakdowns
        ' The location's ShowSurnameLast decides only when there are no login settings; otherwise
        ' the value set by CopyLoginSettingsToOldLocOpts stays. Example: login True and location
        ' False gives True, while no login settings and location False gives False.
        If LoginSettings Is Nothing Then
            NewLocOpts.ShowSurnameLast = UsingLocationOptions.ShowSurnameLast
        End If
        ' The API stores SubmitTS as four separate numbers, which are rebuilt here as a RectangleF
        ' in X, Y, Width, Height order. ConvertToNewLocOptsFormat splits it back the same way.
        NewLocOpts.submitTimesheetPoint = New System.Drawing.RectangleF(UsingLocationOptions.SubmitTS.X, UsingLocationOptions.SubmitTS.Y, UsingLocationOptions.SubmitTS.Width, UsingLocationOptions.SubmitTS.Height)

        'time
        newTime = UsingLocationOptions.Time
        NewLocOpts.Time.AutoMinimiseAfterClock = newTime.AutoMinAfterClock
        NewLocOpts.Time.Camera = newTime.Camera
        NewLocOpts.Time.CameraIndex = newTime.CameraIndex
        ' Inverted flag: ClockWithoutNameClick = True gives ClickNameToClock = False, and the
        ' reverse converter applies Not again.
        NewLocOpts.Time.ClickNameToClock = Not newTime.ClockWithoutNameClick
        NewLocOpts.Time.ClockingMethod = newTime.ClockMethod
        NewLocOpts.Time.ClockWithPIN = newTime.ClockWithPIN
        NewLocOpts.Time.DarkMode = newTime.DarkMode
        NewLocOpts.Time.AAAMode = newTime.AAAMode
        NewLocOpts.Time.DPHighPriority = newTime.DPHighPriority
        NewLocOpts.Time.EmailPayDetailsCC = newTime.EmailPayDetails.CC
        NewLocOpts.Time.EmailPayDetailsMessage = newTime.EmailPayDetails.Message
        NewLocOpts.Time.EmailPayDetailsSubject = newTime.EmailPayDetails.Subject
        NewLocOpts.Time.EmailsForEmailSent = newTime.Emails.SendTo
        NewLocOpts.Time.EmailTolerance = newTime.Emails.Tolerance
        NewLocOpts.Time.EmailWagePercentages = newTime.Emails.WagePcnts.Set
        NewLocOpts.Time.TimeLastClosed = newTime.TimeLastClosed
        NewLocOpts.Time.HighlightNameForClockout = newTime.HighlightNameForClockout
        ' UseExternalDevices maps to ExternalFacial, the switch that goes with the device list
        ' built below.
        NewLocOpts.Time.ExternalFacial = newTime.UseExternalDevices
        NewLocOpts.Time.FaceScannerThreshold = newTime.FaceScannerThreshold
        NewLocOpts.Time.SendPushForLateClock = newTime.SendPushForLateClock

        ' The device list is always replaced with a new list, so zero API devices give an empty
        ' list rather than Nothing.
        NewLocOpts.Time.ExternalDeviceList = New List(Of clLocOpts.ExternalFaceScanner)
        ExternalDeviceCount = newTime.ExternalDevices.Count - 1
        ' For each API device a new ExternalFaceScanner is created, in API order. Use becomes
        ' Enabled, while IP, Location, Port and TimeOffset copy straight across.
        For i = 0 To ExternalDeviceCount Step 1
            newExternalDevice = newTime.ExternalDevices.Item(i)
            newExternalFace = New clLocOpts.ExternalFaceScanner
            newExternalFace.Enabled = newExternalDevice.Use
            newExternalFace.IP = newExternalDevice.IP
            newExternalFace.Location = newExternalDevice.Location
            newExternalFace.Port = newExternalDevice.Port
            newExternalFace.TimeOffset = newExternalDevice.TimeOffset
            NewLocOpts.Time.ExternalDeviceList.Add(newExternalFace)
            newExternalDevice = Nothing
        Next

        ' Initialised is the flag that FilterToClockInLocations tests on the API side.
        NewLocOpts.Time.FontSize = newTime.FontSize
        NewLocOpts.Time.Initialised = newTime.Initialised

        ' Emails.Sent maps staff codes to sent dates. It is flattened into a new list with one
        ' EmailSent per key: StaffCode is the key and DateSent is the value looked up by that key.
        ' With no sent emails the upper bound is -1 and the list stays empty.
        NewLocOpts.Time.lstEmailSent = New List(Of clLocOpts.EmailSent)
        EmailsCount = newTime.Emails.Sent.Count - 1
        For EmailsI = 0 To EmailsCount Step 1
            tmpEmailKey = newTime.Emails.Sent.Keys(EmailsI)
            tmpList = New clLocOpts.EmailSent
            tmpList.DateSent = newTime.Emails.Sent(tmpEmailKey)
            tmpList.StaffCode = tmpEmailKey
            NewLocOpts.Time.lstEmailSent.Add(tmpList)
        Next

        NewLocOpts.Time.lstStoredEmails = newTime.Emails.Stored
        NewLocOpts.Time.NoFPRequired = newTime.NoFPReqd
        NewLocOpts.Time.RunInSystemTray = newTime.RunInSystemTray
        NewLocOpts.Time.ScannerThreshold = newTime.ScannerThreshold
        ' Inverted flag: HideLastClockTime = True gives ShowLastClockTimeWithName = False.
        NewLocOpts.Time.ShowLastClockTimeWithName = Not newTime.HideLastClockTime
        NewLocOpts.Time.ShowRosteredTimes = newTime.ShowRosteredTimes
        NewLocOpts.Time.ScreensaverTimeoutMins = newTime.ScreensaverTimeoutMins

        'submitting
        tmpSubmitting = newTime.Submitting
        ' The Submitting fields are renamed on the way: ReadReceipt to RequestReadReceipt,
        ' ShowDollarsInTS to ShowDollarsIntimesheet, and ToFileLoc to SubmitToFileLocation.
        NewLocOpts.Time.Submitting.CreateClockTimesFile = tmpSubmitting.CreateClockTimesFile
        NewLocOpts.Time.Submitting.Method = tmpSubmitting.Method
        NewLocOpts.Time.Submitting.RequestReadReceipt = tmpSubmitting.ReadReceipt
        NewLocOpts.Time.Submitting.ShowDollarsIntimesheet = tmpSubmitting.ShowDollarsInTS
        NewLocOpts.Time.Submitting.SubmitToFileLocation = tmpSubmitting.ToFileLoc
        tmpSubmitting = Nothing

        ' WagePcnts is split into two flat fields: Set became EmailWagePercentages above, and
        ' Value becomes WagePercentageEmails here.
        NewLocOpts.Time.SyncTimeWithComputerTime = newTime.SyncTimeWithPC
        NewLocOpts.Time.UsingEmailSent = newTime.Emails.Use
        NewLocOpts.Time.WagePercentageEmails = newTime.Emails.WagePcnts.Value
        ' NLMainScreenFontSize and NLRoleSelectFontSize map to the NLListView-prefixed names, and
        ' the reverse converter maps them back.
        NewLocOpts.Time.NLScanPrints = newTime.NLScanPrints
        NewLocOpts.Time.NLListViewInOutFontSize = newTime.NLMainScreenFontSize
        NewLocOpts.Time.NLListViewRoleSelectFontSize = newTime.NLRoleSelectFontSize
        NewLocOpts.Time.NLClockRoleFormSize = newTime.NLClockRoleFormSize
        newTime = Nothing

        NewLocOpts.TSAutoAuthPassword = UsingLocationOptions.TSAutoAuth.Password
        NewLocOpts.TSAutoAuthUsername = UsingLocationOptions.TSAutoAuth.Username
        ' PollPOS maps to ProcessSalesOnThisPC.
        NewLocOpts.ProcessSalesOnThisPC = UsingLocationOptions.PollPOS
        ' ViewTS is rebuilt as a RectangleF in the same way as SubmitTS.
        NewLocOpts.viewTimesheetPoint = New System.Drawing.RectangleF(UsingLocationOptions.ViewTS.X, UsingLocationOptions.ViewTS.Y, UsingLocationOptions.ViewTS.Width, UsingLocationOptions.ViewTS.Height)

        ' Each API login entry becomes a clAPILoginEntry appended to NewLocOpts.APILogins in
        ' order, with Display mapped to DisplayName. The list is appended to, not replaced, so the
        ' new clLocOpts must already provide it.
        APILoginsCount = UsingLocationOptions.APILogins.Count - 1
        For APILoginsI = 0 To APILoginsCount Step 1
            NewAPILogin = New clLocOpts.clAPILoginEntry
            NewAPILogin.DisplayName = UsingLocationOptions.APILogins.Item(APILoginsI).Display
            NewAPILogin.Email = UsingLocationOptions.APILogins.Item(APILoginsI).Email
            NewLocOpts.APILogins.Add(NewAPILogin)
        Next APILoginsI

        UsingLocationOptions = Nothing
        Return NewLocOpts

    End Function
    ''' <summary>
    ''' Converts a clLocOpts class to the API LocationOptions class object. In addition, this also outputs the API's login settings, 
    ''' so that any changes can be updated in the API encrypted templates.
    ''' </summary>
    ''' <param name="OldLocOpts">The class that will be converted to the new API LocationOptions class object</param>
    ''' <param name="outNewLoginSettings">Ambiguous login settings. As the old location class contained location settings AND login settings,
    ''' this output will contain the updated login settings from OldLocOpts</param>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function ConvertToNewLocOptsFormat(ByVal OldLocOpts As clLocOpts, ByRef outNewLoginSettings As ObsaTo.Core.LoginSettings) As ObsaTo.Core.LocationOptions
        ' Splits one clLocOpts into a new LocationOptions, which is returned, and a new
        ' LoginSettings, which goes out through outNewLoginSettings. Both objects are created
        ' here, so whatever the caller passed in outNewLoginSettings is replaced. The lists
        ' ExternalDevices, Emails.Sent, APILogins, Import.Cols and LastSelected.Depts are added to
        ' starting from whatever the new API objects contain.
        Dim NewAPILocationOptions As ObsaTo.Core.LocationOptions
        Dim UsingLocationOptions As ObsaTo.Core.LocationOptions
        Dim NewTime As ObsaTo.Core.LocationTimeSettings
        Dim ExternalDeviceCount, i As Integer
        Dim newExternalFace As clLocOpts.ExternalFaceScanner
        Dim newExternalDevice As ObsaTo.Core.ExternalDevice
        Dim EmailSentListCount, EmailsI As Integer
        Dim APILoginsCount, APILoginsI As Integer
        Dim NewLoginSettings As ObsaTo.Core.LoginSettings
        Dim LoginControl As ObsaTo.Core.LoginControlSettings
        Dim StaffImportColsCount, count As Integer
        Dim LoginRoster As ObsaTo.Core.LoginRosterSettings
        Dim RosterDeptsCount, RosterDeptsI As Integer
        Dim APILogin As ObsaTo.Core.APILoginEntry

        ' outNewLoginSettings is assigned before any field is written, so it already holds the
        ' object that NewLoginSettings later fills. Setting NewLoginSettings to Nothing at the end
        ' leaves the output as it is.
        outNewLoginSettings = New ObsaTo.Core.LoginSettings
        NewAPILocationOptions = New ObsaTo.Core.LocationOptions
        ' UsingLocationOptions is a second name for the returned object. It is cleared before the
        ' login half starts, while NewAPILocationOptions keeps the result.
        UsingLocationOptions = NewAPILocationOptions

        UsingLocationOptions.TSAutoAuth.Use = OldLocOpts.ForceTSAutoAuth
        UsingLocationOptions.LastPayrunNo = OldLocOpts.LastPayrunNumber
        UsingLocationOptions.LastUsername = OldLocOpts.LastUsername
        UsingLocationOptions.LocationName = OldLocOpts.LocationName
        UsingLocationOptions.PollPOS = OldLocOpts.ProcessSalesOnThisPC
        With UsingLocationOptions.Margins
            .Bottom = OldLocOpts.Printing.BottomMargin
            .Left = OldLocOpts.Printing.LeftMargin
            .Right = OldLocOpts.Printing.RightMargin
            .Top = OldLocOpts.Printing.TopMargin
        End With
        UsingLocationOptions.ShowEmptyColsOnBreakdowns = OldLocOpts.showEmptyColumnsOnBreakdowns
        ' ShowSurnameLast is written to both the location options and, further down, the login
        ' settings, because the old class holds a single value for both.
        UsingLocationOptions.ShowSurnameLast = OldLocOpts.ShowSurnameLast
        ' The RectangleF is split back into the four SubmitTS numbers.
        UsingLocationOptions.SubmitTS.X = OldLocOpts.submitTimesheetPoint.X
        UsingLocationOptions.SubmitTS.Y = OldLocOpts.submitTimesheetPoint.Y
        UsingLocationOptions.SubmitTS.Width = OldLocOpts.submitTimesheetPoint.Width
        UsingLocationOptions.SubmitTS.Height = OldLocOpts.submitTimesheetPoint.Height

        'TimeSettings
        NewTime = UsingLocationOptions.Time
        ' The location's Time section is filled through NewTime in a With block, while the device
        ' loop inside writes through NewAPILocationOptions.Time directly.
        With NewTime
            .DarkMode = OldLocOpts.Time.DarkMode
            .AAAMode = OldLocOpts.Time.AAAMode
            .AutoMinAfterClock = OldLocOpts.Time.AutoMinimiseAfterClock
            .Camera = OldLocOpts.Time.Camera
            .CameraIndex = OldLocOpts.Time.CameraIndex
            ' Inverted flag: ClickNameToClock = True becomes ClockWithoutNameClick = False,
            ' undoing the Not in ConvertToOldLocOptsFormat.
            .ClockWithoutNameClick = Not OldLocOpts.Time.ClickNameToClock
            .ClockMethod = OldLocOpts.Time.ClockingMethod
            .ClockWithPIN = OldLocOpts.Time.ClockWithPIN
            .DPHighPriority = OldLocOpts.Time.DPHighPriority
            .EmailPayDetails.CC = OldLocOpts.Time.EmailPayDetailsCC
            .EmailPayDetails.Message = OldLocOpts.Time.EmailPayDetailsMessage
            .EmailPayDetails.Subject = OldLocOpts.Time.EmailPayDetailsSubject
            .Emails.SendTo = OldLocOpts.Time.EmailsForEmailSent
            .Emails.Tolerance = OldLocOpts.Time.EmailTolerance
            .Emails.WagePcnts.Set = OldLocOpts.Time.EmailWagePercentages
            .TimeLastClosed = OldLocOpts.Time.TimeLastClosed
            .UseExternalDevices = OldLocOpts.Time.ExternalFacial
            .FaceScannerThreshold = OldLocOpts.Time.FaceScannerThreshold
            .SendPushForLateClock = OldLocOpts.Time.SendPushForLateClock

            'ExternalFacialScanner
            If OldLocOpts.Time.ExternalDeviceList IsNot Nothing Then
                ' A Nothing device list is skipped, and an empty one gives an upper bound of -1
                ' and no iterations. Enabled maps back to Use, and devices are added in list
                ' order.
                ExternalDeviceCount = OldLocOpts.Time.ExternalDeviceList.Count - 1
                For i = 0 To ExternalDeviceCount Step 1
                    newExternalFace = OldLocOpts.Time.ExternalDeviceList.Item(i)
                    newExternalDevice = New ObsaTo.Core.ExternalDevice
                    newExternalDevice.IP = newExternalFace.IP
                    newExternalDevice.Location = newExternalFace.Location
                    newExternalDevice.Port = newExternalFace.Port
                    newExternalDevice.Use = newExternalFace.Enabled
                    newExternalDevice.TimeOffset = newExternalFace.TimeOffset
                    NewAPILocationOptions.Time.ExternalDevices.Add(newExternalDevice)
                    newExternalFace = Nothing
                Next i
            End If

            .FontSize = OldLocOpts.Time.FontSize
            .Initialised = OldLocOpts.Time.Initialised

            ' Unlike the device list, lstEmailSent is read without a Nothing check, so it must
            ' exist, though it may be empty.
            EmailSentListCount = OldLocOpts.Time.lstEmailSent.Count - 1
            For EmailsI = 0 To EmailSentListCount
                ' Each entry is written by key into Emails.Sent, so two entries with the same
                ' StaffCode end up as one key holding the later DateSent. For example, (A, date1)
                ' then (A, date2) leaves A mapped to date2.
                .Emails.Sent(OldLocOpts.Time.lstEmailSent(EmailsI).StaffCode) = OldLocOpts.Time.lstEmailSent(EmailsI).DateSent
            Next

            .Emails.Stored = OldLocOpts.Time.lstStoredEmails
            .NoFPReqd = OldLocOpts.Time.NoFPRequired
            .RunInSystemTray = OldLocOpts.Time.RunInSystemTray
            .ScannerThreshold = OldLocOpts.Time.ScannerThreshold
            ' Inverted flag: ShowLastClockTimeWithName = False becomes HideLastClockTime = True.
            .HideLastClockTime = Not OldLocOpts.Time.ShowLastClockTimeWithName
            .ShowRosteredTimes = OldLocOpts.Time.ShowRosteredTimes
            .ScreensaverTimeoutMins = OldLocOpts.Time.ScreensaverTimeoutMins

            ' The Submitting fields are mapped back to the API names used by the forward
            ' converter.
            With .Submitting
                .CreateClockTimesFile = OldLocOpts.Time.Submitting.CreateClockTimesFile
                .Method = OldLocOpts.Time.Submitting.Method
                .ReadReceipt = OldLocOpts.Time.Submitting.RequestReadReceipt
                .ShowDollarsInTS = OldLocOpts.Time.Submitting.ShowDollarsIntimesheet
                .ToFileLoc = OldLocOpts.Time.Submitting.SubmitToFileLocation
            End With

            .SyncTimeWithPC = OldLocOpts.Time.SyncTimeWithComputerTime
            .Emails.Use = OldLocOpts.Time.UsingEmailSent
            .Emails.WagePcnts.Value = OldLocOpts.Time.WagePercentageEmails
            .NLScanPrints = OldLocOpts.Time.NLScanPrints
            .NLMainScreenFontSize = OldLocOpts.Time.NLListViewInOutFontSize
            .NLRoleSelectFontSize = OldLocOpts.Time.NLListViewRoleSelectFontSize
            .NLClockRoleFormSize = OldLocOpts.Time.NLClockRoleFormSize
            .HighlightNameForClockout = OldLocOpts.Time.HighlightNameForClockout
        End With
        NewTime = Nothing

        ' The TSAutoAuth username and password come back from the flat fields on clLocOpts.
        UsingLocationOptions.TSAutoAuth.Password = OldLocOpts.TSAutoAuthPassword
        UsingLocationOptions.TSAutoAuth.Username = OldLocOpts.TSAutoAuthUsername
        UsingLocationOptions.ViewTS.X = OldLocOpts.viewTimesheetPoint.X
        UsingLocationOptions.ViewTS.Y = OldLocOpts.viewTimesheetPoint.Y
        UsingLocationOptions.ViewTS.Width = OldLocOpts.viewTimesheetPoint.Width
        UsingLocationOptions.ViewTS.Height = OldLocOpts.viewTimesheetPoint.Height

        ' APILogins is read without a Nothing check. Each entry becomes a new APILoginEntry,
        ' appended in order, with DisplayName mapped to Display.
        APILoginsCount = OldLocOpts.APILogins.Count - 1
        For APILoginsI = 0 To APILoginsCount Step 1
            APILogin = New ObsaTo.Core.APILoginEntry
            APILogin.Display = OldLocOpts.APILogins(APILoginsI).DisplayName
            APILogin.Email = OldLocOpts.APILogins(APILoginsI).Email
            UsingLocationOptions.APILogins.Add(APILogin)
        Next APILoginsI
        ' The location half is complete; from here only the login settings are written.
        UsingLocationOptions = Nothing

        'Login settings
        NewLoginSettings = outNewLoginSettings
        ' The login half mirrors CopyLoginSettingsToOldLocOpts and writes into the object already
        ' placed in outNewLoginSettings.
        NewLoginSettings.Award.LastExportDir = OldLocOpts.Award.LastSelectedExportDirectory
        NewLoginSettings.ClockCompHideNoClock = OldLocOpts.ClockComparisonHideNoClock
        NewLoginSettings.ClockCompTolMins = OldLocOpts.ClockComparisonToleranceMins

        'Control
        LoginControl = NewLoginSettings.Control
        With LoginControl
            .HideEmptyTSCols = OldLocOpts.Control.HideEmptyTSCols
            .Import.Format = OldLocOpts.Control.ImportFormat
            .LastSelected.AwardTesterSiteName = OldLocOpts.Control.LastAwardTesterSiteName
            .LastSelected.ExportDir = OldLocOpts.Control.LastSelectedExportDirectory
            .LastSelected.MeridianDir = OldLocOpts.Control.LastSelectedMeridianDir
            .LastSelected.PayrollDir = OldLocOpts.Control.LastSelectedPayrollDir
            .LastSelected.Store = OldLocOpts.Control.LastSelectedStore
            .LastSelected.SiteStaffMemberWasCreatedIn = OldLocOpts.Control.LastSiteStaffMemberWasCreatedIn
            .LastSelected.MeridianContractorsPath = OldLocOpts.Control.MeridianContractorsPath
            .Import.MatchByPayrollCode = OldLocOpts.Control.MatchImportsByPayrollCode
            .PrintByPayrollCode = OldLocOpts.Control.PrintByPayrollCode
            .ReverseAvailability = OldLocOpts.Control.ReverseAvailability

            ' Import columns are appended to Import.Cols in order. StaffImportCols is read without
            ' a Nothing check, so it must exist.
            StaffImportColsCount = OldLocOpts.Control.StaffImportCols.Count - 1
            For count = 0 To StaffImportColsCount
                .Import.Cols.Add(OldLocOpts.Control.StaffImportCols(count))
            Next 'count
            .TSOutputPath = OldLocOpts.Control.TSOutputPath
            .Import.UpdateExisting = OldLocOpts.Control.UpdateExistingOnImport
        End With
        LoginControl = Nothing

        NewLoginSettings.LastInsertIntoShiftMins = OldLocOpts.LastInsertIntoShiftMinutes
        NewLoginSettings.MinShiftMins = OldLocOpts.MinShiftMinutes
        NewLoginSettings.MyEmail = OldLocOpts.MyEmailAddress
        NewLoginSettings.MYOBUser = OldLocOpts.MYOBUser

        'Roster
        LoginRoster = NewLoginSettings.Roster
        With LoginRoster
            .AllDeptsSelected = OldLocOpts.Roster.AllDepartmentsSelected
            .Printing.Compact.Type = OldLocOpts.Roster.CompactPrint
            .Printing.Compact.Colour = OldLocOpts.Roster.CompactPrintingColour
            .ConsolidateShifts = OldLocOpts.Roster.ConsolidateShifts
            .DarkMode = OldLocOpts.Roster.DarkMode
            .AAAMode = OldLocOpts.Roster.AAAMode
            .DisableBGImage = OldLocOpts.Roster.DisableBGImage
            .EmailText.Value = OldLocOpts.Roster.EmailText
            .EmailWeekly = OldLocOpts.Roster.EmailWeekly       '(Old format)
            .HideCosts = OldLocOpts.Roster.HideCosts
            .InclNonWorkedHoursInPays = OldLocOpts.Roster.IncludeNonWorkedHoursInPays
            .LastSelected.CreateRosterIndex = OldLocOpts.Roster.LastSelectedCreateRosterIndex
            ' LastSelectedDepartments may be Nothing, in which case it is skipped and
            ' LastSelected.Depts keeps whatever the new object holds.
            If OldLocOpts.Roster.LastSelectedDepartments IsNot Nothing Then
                RosterDeptsCount = OldLocOpts.Roster.LastSelectedDepartments.Count - 1
                For RosterDeptsI = 0 To RosterDeptsCount
                    .LastSelected.Depts.Add(OldLocOpts.Roster.LastSelectedDepartments(RosterDeptsI))
                Next 'RosterDeptsI
            End If
            .LastSelected.NoCopyNames = OldLocOpts.Roster.LastSelectedDoNotCopyNames
            .LastSelected.ExportDir = OldLocOpts.Roster.LastSelectedExportDirectory
            .LastSelected.RosterByEmp = OldLocOpts.Roster.LastSelectedRosterByEmployee
            .LastSelected.TemplateIndex = OldLocOpts.Roster.LastSelectedTemplateIndex
            .LastSelected.ViewTSOnBudget = OldLocOpts.Roster.LastSelectedViewtimesheetOnBudget
            .LastSelected.ViewTimesOnHoursTab = OldLocOpts.Roster.LastSelectedViewtimesOnHoursTab
            .LastSelected.ViewTimesOnPaysHoursTab = OldLocOpts.Roster.LastSelectedViewtimesOnPaysHoursTab
            .LastSelected.HideBaseRate = OldLocOpts.Roster.HideBaseRate

            'Printing...
            .Printing.ByDept = OldLocOpts.Roster.PrintByDepartment
            .Printing.Qualifications = OldLocOpts.Roster.PrintQualifications
            ' Inverted flag: PrintRosterColours = True gives NoRosterColours = False.
            .Printing.NoRosterColours = Not OldLocOpts.Roster.PrintRosterColours
            .Printing.TotHrs = OldLocOpts.Roster.PrintTotalHours

            .ReadReceipt = OldLocOpts.Roster.ReadReceipt
            .SetRatio = OldLocOpts.Roster.SetRatio
            .Printing.Compact.UltraCompactRows = OldLocOpts.Roster.UltraCompactRowsInCompactRoster
            .UseDeptColors = OldLocOpts.Roster.UseDeptColors
            .EmailText.Set = OldLocOpts.Roster.UseEmailText
            .EmailText.Value = OldLocOpts.Roster.EmailText
            .UseShortRosterPrintout = OldLocOpts.Roster.UseShortRosterPrintout
            .Sorting = OldLocOpts.Roster.RosterSortingOption

            'new look
            With .NewLook
                ' The NL-prefixed Roster fields on clLocOpts go back into the separate NewLook
                ' object.
                .OverrideTabs = OldLocOpts.Roster.NLRosterTabsOverride
                .TabWidth = OldLocOpts.Roster.NLRosterTabWidth
                .TabFontSize = OldLocOpts.Roster.NlRosterTabFontSize
            End With
        End With
        LoginRoster = Nothing

        ' This is the same ShowSurnameLast value already written to the location options.
        NewLoginSettings.ShowSurnameLast = OldLocOpts.ShowSurnameLast
        NewLoginSettings.SortTSByFirstName = OldLocOpts.SortTimesheetsbyFirst

        'Time
        With NewLoginSettings.Time
            ' Login-level time values come from the same OldLocOpts.Time section that supplied the
            ' location-level time values above. Which side a field lands on is decided only by
            ' which object it is written to here.
            .ExportDirectory = OldLocOpts.Time.ExportDirectory
            .FlipClockTimes = OldLocOpts.Time.FlipClockTimes
            .HideCosts = OldLocOpts.Time.HideCosts
            .HideRoleDept = OldLocOpts.Time.HideRoleDept
            .LastSelected.ExportToFile = OldLocOpts.Time.LastExportToFileLocation
            .LastSelected.ImportExportDir = OldLocOpts.Time.LastImportExportLocation
            .LastSelected.EndOfDayDept = OldLocOpts.Time.LastSelectedEndOfDayDepartment
            .LastSelected.EndOfDayDepts = OldLocOpts.Time.LastSelectedEndOfDayDepartments
            .LastSelected.EndOfDayOpt = OldLocOpts.Time.LastSelectedEndOfDayOption
            .LastSelected.PrintTSOpt = OldLocOpts.Time.LastSelectedPrintTSOpt
            .LastSelected.HideEmptyRows = OldLocOpts.Time.HideEmptyRows
            .LastSelected.HideEmptyCols = OldLocOpts.Time.HideEmptyCols
            .LastSelected.HideManualCols = OldLocOpts.Time.HideManualCols
            .ShowTerminated = OldLocOpts.Time.ShowTerminated
            .Sorting = OldLocOpts.Time.TimeSortingOption
        End With

        'Web App
        NewLoginSettings.WebApp.SessionTimeout = OldLocOpts.WebApp.SessionTimeout
        NewLoginSettings = Nothing

        ' Only the location options are returned; the login settings reach the caller through
        ' outNewLoginSettings.
        Return NewAPILocationOptions
    End Function


    ''' <summary>
    ''' Filters the specified array of Location Options to those which can clock in (excluding listing those which have not
    ''' yet been initialised, and also clocking method=off)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function FilterToClockInLocations(ByVal UsingList As List(Of ObsaTo.Core.LocationOptions)) As List(Of ObsaTo.Core.LocationOptions)
        ' Returns a new list, in input order, of the options whose Time is Initialised and whose
        ' ClockMethod is anything except NO_CLOCKING; UsingList itself is unchanged. Example:
        ' [uninitialised, initialised with NO_CLOCKING, initialised with another method] gives a
        ' list holding only the third. An empty input gives an empty list.
        Dim tmp As New List(Of ObsaTo.Core.LocationOptions)
        For i As Integer = 0 To UsingList.Count - 1
            ' AndAlso stops at the first False, so ClockMethod is never read for an uninitialised
            ' entry.
            If UsingList(i).Time.Initialised AndAlso UsingList(i).Time.ClockMethod <> ObsaTo.Core.ClockMethod.NO_CLOCKING Then
                tmp.Add(UsingList(i))
            End If
        Next
        Return tmp
    End Function

#End Region

#Region "Create"

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function Create(ByVal Form As Form, ByVal SiteName As String, ByVal LocationName As String, _
                           ByVal CopyFromLocationId As Long, _
                           ByRef outLocationId As Long, _
                           Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        ' Creates a location, copying from CopyFromLocationId when it is greater than zero. On
        ' success the API id goes into outLocationId and the method returns True; on any failure
        ' outLocationId keeps its previous value.
        Dim Params As New LocationOptionsRequest
        Params.SiteName = SiteName
        Params.LocationName = LocationName
        Params.LocationId = CopyFromLocationId
        ' Each public call reads the API object from _comodMain.BridaToAPIv2_0 at call time and
        ' stores it in the request, which is how the worker reaches it.
        Params.Api = _comodMain.BridaToAPIv2_0

        ' The returned request replaces Params. It is the worker's fresh result, so input fields
        ' such as SiteName are no longer set on it. A Nothing return counts as failure, and this
        ' method shows no message for it.
        Params = _comodLockForm.DoProcess(Form, AddressOf CreateLocationOptionsProcess, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        If Params IsNot Nothing Then
            If Params.Success = True Then
                outLocationId = Params.LocationId
                Return True
            Else
                ' The API's error text is shown only when SuppressAllErrorMessages is False;
                ' either way the call returns False.
                If SuppressAllErrorMessages = False Then
                    MessageBox.modMessageBox.Show(Form, Params.ErrorMessage, My.Application.Info.AssemblyName)
                End If
            End If
        End If

        ' Reached on a Nothing result or after a failed call.
        Return False

    End Function

#End Region

#Region "Read"

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function List(ByVal Form As Form, ByVal SiteName As String, ByVal FieldNames As List(Of String), ByRef outLocationOptions As List(Of ObsaTo.Core.LocationOptions), _
                                Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        ' On success outLocationOptions receives the list the API filled; on failure it keeps its
        ' previous value.
        Dim Params As New LocationOptionsRequest
        Params.SiteName = SiteName
        ' FieldNames replaces the request's default empty list, so passing Nothing sends Nothing
        ' to the API.
        Params.FieldNames = FieldNames
        Params.Api = _comodMain.BridaToAPIv2_0

        Params = _comodLockForm.DoProcess(Form, AddressOf ListLocationOptionsProcess, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
        ' A Nothing result returns False without showing anything.
        If Params Is Nothing Then
            Return False

        Else

            If Params.Success = True Then
                outLocationOptions = Params.LocationOptionsList
                Return True

            Else
                If SuppressAllErrorMessages = False Then
                    MessageBox.modMessageBox.Show(Form, Params.ErrorMessage, My.Application.Info.AssemblyName)
                End If
                Return False

            End If

        End If

    End Function

#End Region

#Region "Utils"

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function GetNewIdFromOldId(ByVal Form As Form, ByVal SiteName As String, ByVal OldLocationId As Long, ByVal LocationName As String, _
                           ByRef outAPILocationId As Long, _
                           Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        ' Assigning to the function name sets the default return value, so the paths that fall
        ' through to End Function (a Nothing result or a failed call) return False.
        GetNewIdFromOldId = False

        Dim Params As New LocationOptionsRequest
        Params.SiteName = SiteName
        ' LocationId carries the old id in; the new id comes back in the LocationId field of the
        ' worker's result.
        Params.LocationId = OldLocationId
        Params.LocationName = LocationName
        Params.Api = _comodMain.BridaToAPIv2_0

        Params = _comodLockForm.DoProcess(Form, AddressOf GetNewIdFromOldIdProcess, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        If Params IsNot Nothing Then
            If Params.Success = True Then
                outAPILocationId = Params.LocationId
                Return True
            Else
                If SuppressAllErrorMessages = False Then
                    MessageBox.modMessageBox.Show(Form, Params.ErrorMessage, My.Application.Info.AssemblyName)
                End If
            End If
        End If
    End Function
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function GetUsernamesFromEmailAddresses(ByVal Form As Form, ByVal SiteName As String, ByVal LocationId As Long, _
                ByRef outEmailAddressUsernameList As List(Of ObsaTo.Core.EmailAddressUsername), _
                Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        ' Keeps the input request in Params and the worker's result in NewParams, where Create and
        ' Read overwrite Params instead; the outcome is otherwise handled the same way.
        Dim Params As New LocationOptionsRequest
        Dim NewParams As LocationOptionsRequest
        Params.SiteName = SiteName
        Params.LocationId = LocationId
        Params.Api = _comodMain.BridaToAPIv2_0

        NewParams = _comodLockForm.DoProcess(Form, AddressOf GetUsernamesProcess, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        ' No result means False and no message.
        If NewParams Is Nothing Then
            Return False
        End If

        If NewParams.Success = True Then
            outEmailAddressUsernameList = NewParams.EmailAddressUsernameList
            Return True
        End If

        ' Reached only when Success is False.
        If SuppressAllErrorMessages = False Then
            MessageBox.modMessageBox.Show(Form, NewParams.ErrorMessage, My.Application.Info.AssemblyName)
        End If

        Return False

    End Function

#End Region

#Region "LocationOptions"

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function Read(ByVal Form As Form, ByVal SiteName As String, ByVal LocationId As Long, _
                              ByRef outOrigLocationOptions As ObsaTo.Core.LocationOptions, _
                              ByRef outLocationOptionsToChange As ObsaTo.Core.LocationOptions, _
                              Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        ' Returns the two option objects the API supplies for one location. Both out parameters
        ' are set together and only on success.
        Dim Params As New LocationOptionsRequest
        Params.SiteName = SiteName
        Params.LocationId = LocationId
        Params.Api = _comodMain.BridaToAPIv2_0

        Params = _comodLockForm.DoProcess(Form, AddressOf ReadLocationOptionsProcess, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        If Params Is Nothing Then
            Return False
        End If

        If Params.Success = True Then
            outOrigLocationOptions = Params.OrigLocationOptions
            outLocationOptionsToChange = Params.ChangedLocationOptions
            Return True
        End If

        If SuppressAllErrorMessages = False Then
            MessageBox.modMessageBox.Show(Form, Params.ErrorMessage, My.Application.Info.AssemblyName)
        End If

        Return False

    End Function

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function GetFirstAvailable(ByVal Form As Form, ByVal SiteName As String, _
                                        ByRef outOrigLocationOptions As ObsaTo.Core.LocationOptions, _
                                        ByRef outLocationOptionsToChange As ObsaTo.Core.LocationOptions, _
                                        Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        ' This default covers the failed-call path, which reaches End Function without an explicit
        ' Return.
        GetFirstAvailable = False

        ' Gives the same pair as Read, but no location id is sent.
        Dim Params As New LocationOptionsRequest
        Dim NewParams As LocationOptionsRequest
        Params.SiteName = SiteName
        Params.Api = _comodMain.BridaToAPIv2_0

        NewParams = _comodLockForm.DoProcess(Form, AddressOf GetFirstAvailableProcess, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
        If NewParams Is Nothing Then
            Return False
        End If

        If NewParams.Success = True Then
            outOrigLocationOptions = NewParams.OrigLocationOptions
            outLocationOptionsToChange = NewParams.ChangedLocationOptions
            Return True
        End If

        ' After the message the function ends and returns the False assigned at the top.
        If SuppressAllErrorMessages = False Then
            MessageBox.modMessageBox.Show(Form, NewParams.ErrorMessage, My.Application.Info.AssemblyName)
        End If

    End Function

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function Write(ByVal Form As Form, ByVal SiteName As String, _
                                   ByVal OrigLocationOptions As ObsaTo.Core.LocationOptions, _
                                   ByVal ChangedLocationOptions As ObsaTo.Core.LocationOptions, _
                                   Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        ' Sends both option objects, the same two-object shape that Read and GetFirstAvailable
        ' hand out, to the API along with an audit description. Nothing comes back beyond success
        ' and error text.
        Dim Params As New LocationOptionsRequest
        Params.SiteName = SiteName
        Params.OrigLocationOptions = OrigLocationOptions
        Params.ChangedLocationOptions = ChangedLocationOptions
        Params.Api = _comodMain.BridaToAPIv2_0

        Params = _comodLockForm.DoProcess(Form, AddressOf WriteLocationOptionsProcess, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
        ' A Nothing result returns False with no message.
        If Params Is Nothing Then Return False

        If Params.Success = True Then
            Return True
        Else
            If SuppressAllErrorMessages = False Then
                MessageBox.modMessageBox.Show(Form, Params.ErrorMessage, My.Application.Info.AssemblyName)
            End If
            Return False
        End If

    End Function

#End Region

#Region "Classes"

    ''' <summary>
    ''' Holds a call's inputs and, in a separate instance that each worker creates, its outputs.
    ''' LocationId and the two option objects serve as inputs for some calls and outputs for others;
    ''' for example, GetNewIdFromOldId sends the old id in LocationId and receives the new id in the
    ''' result's LocationId.
    ''' </summary>
    Private Class LocationOptionsRequest
        Public SiteName As String
        ''' <summary>
        ''' Starts as an empty list, so a request whose FieldNames is never set still carries a
        ''' list, with no names in it.
        ''' </summary>
        Public FieldNames As New List(Of String)
        Public LocationId As Long
        Public LocationName As String
        Public EmailAddressUsernameList As List(Of ObsaTo.Core.EmailAddressUsername)
        Public OrigLocationOptions As ObsaTo.Core.LocationOptions
        Public ChangedLocationOptions As ObsaTo.Core.LocationOptions
        Public LocationOptionsList As List(Of ObsaTo.Core.LocationOptions)
        Public ErrorMessage As String
        Public Success As Boolean
        Public Api As ObsaTo.Core
    End Class

    Private Class LocationOptionsBuffer
        Public LocationOptions As New List(Of ObsaTo.Core.LocationOptions)
    End Class

#End Region

End Module
End Namespace
