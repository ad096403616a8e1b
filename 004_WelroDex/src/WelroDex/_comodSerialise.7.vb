' Reads settings and reads or writes timesheets by passing the work to the v2_0 API modules and
' converting what comes back. LoadSettingsForSite may first connect to a site, using either the
' stored application credentials (which command-line arguments can replace) or the given Site. It
' then reads settings into _comodFiles.GarviDex through ReadGarviDexSettings. That call goes on to
' the session-user overload of ReadGarviDexSettingsFromAPI. Both API overloads read settings
' together with departments, convert them to clGarviDexSettings, and report whether a failure
' meant the settings do not exist.
Imports WelroDex.Cloud.Session.modSession
Imports WelroDex.modReadXMLSettings

Namespace WelroDex
Partial Public Module _comodSerialise

#Region "Read/Write"

    ''' <summary>
    ''' Returns False as soon as a connection attempt fails, so no settings are read in that case.
    ''' Site is read only when SwitchSite is True and UseLocalCredentials is False.
    ''' </summary>
    Private Function LoadSettingsForSite(Form As Form, SwitchSite As Boolean, Site As clAccess.Site, SiteName As String, UseLocalCredentials As Boolean, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        If SwitchSite Then
            If UseLocalCredentials Then
                Dim ServerName As String = _comodFiles.AppCredentials.Server
                Dim SiteUsername As String = _comodFiles.AppCredentials.Username
                Dim SiteInstallCode As String = _comodFiles.AppCredentials.InstallCode

                ' When at least five command-line arguments are given, the server comes from
                ' index 0, the username from index 3 and the install code from index 4. Indices 1
                ' and 2 are not read here. With fewer than five arguments the stored credentials
                ' are used.
                If My.Application.CommandLineArgs.Count >= 5 Then
                    ServerName = My.Application.CommandLineArgs(0)
                    SiteUsername = My.Application.CommandLineArgs(3)
                    SiteInstallCode = My.Application.CommandLineArgs(4)
                End If

                ' The connection key is the server name followed by string resource 210402. The
                ' same key and the username also look up the path in _comodFiles.Paths, and CStr
                ' turns that result into a string.
                If Not StartupHelpers.StartupTasks.ConnectToSite(Form, ServerName & GetStringResource(210402), CStr(GetPathByKeys(_comodFiles.Paths, ServerName & GetStringResource(210402), SiteUsername)), SiteUsername, SiteInstallCode, False) Then
                    Return False
                End If
            Else
                ' Builds the same key and path lookup as the local-credentials branch, but takes
                ' every value from the supplied Site.
                If Not StartupHelpers.StartupTasks.ConnectToSite(Form, Site.Server & GetStringResource(210402), CStr(GetPathByKeys(_comodFiles.Paths, Site.Server & GetStringResource(210402), Site.Username)), Site.Username, Site.InstallCode, False) Then
                    Return False
                End If
            End If
        End If

        ' This runs whether or not credentials were switched. The result is read into
        ' _comodFiles.GarviDex.
        Return ReadGarviDexSettings(True, Form, _comodFiles.GarviDex, False, enumStatus.OK, ReEnableControlsOnSuccess)
    End Function

    ''' <summary>
    ''' This overload reads for the Username value in scope, not for a site name given by the
    ''' caller.
    ''' </summary>
    Public Function ReadGarviDexSettingsFromAPI(Form As Form, ByRef outGarviDexSettings As clGarviDexSettings, ByVal ReEnableControlsOnSuccess As Boolean, Optional SuppressAllErrorMessages As Boolean = False, Optional ByRef outGarviDexSettingsDoNoExist As Boolean = Nothing) As Boolean

        Dim tmpgarviDexSettings As ObsaTo.Core.GarviDexSettings = Nothing
        Dim tmpDepts As ObsaTo.Core.Departments = Nothing

        ' The flag is cleared before the read, so it stays False on success and on any failure
        ' that is not recognised.
        outGarviDexSettingsDoNoExist = False

        Dim ErrorMessage As String = ""
        If Not WelroDex.GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.ReadWithDepartments(Form, Username, tmpgarviDexSettings, tmpDepts, ReEnableControlsOnSuccess, SuppressAllErrorMessages, ErrorMessage) Then
            ' Like is a pattern match here, so the flag becomes True only when the error text fits
            ' the _KEY_NoExist pattern. For example, a connection error that does not match leaves
            ' it False.
            outGarviDexSettingsDoNoExist = ErrorMessage Like _KEY_NoExist
            Return False
        End If

        ' The conversion runs only after a successful read. On failure outGarviDexSettings keeps
        ' whatever the caller passed in.
        outGarviDexSettings = WelroDex.GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.ConvertToOldGarviDexFormat(tmpgarviDexSettings, tmpDepts)

        Return True
    End Function
    ''' <summary>
    ''' Read the garviDex settings
    ''' </summary>
    Public Function ReadGarviDexSettingsFromAPI(Form As Form, SiteName As String, ByRef outGarviDexSettings As clGarviDexSettings, ByVal ReEnableControlsOnSuccess As Boolean, Optional SuppressAllErrorMessages As Boolean = False, Optional ByRef outGarviDexSettingsDoNoExist As Boolean = Nothing) As Boolean

        Dim tmpgarviDexSettings As ObsaTo.Core.GarviDexSettings = Nothing
        Dim tmpDepts As ObsaTo.Core.Departments = Nothing

        outGarviDexSettingsDoNoExist = False

        Dim ErrorMessage As String = ""
        ' Behaves the same as the other overload, except that SiteName chooses whose settings are
        ' read. On failure outGarviDexSettings is left untouched.
        If Not WelroDex.GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.ReadWithDepartments(Form, SiteName, tmpgarviDexSettings, tmpDepts, ReEnableControlsOnSuccess, SuppressAllErrorMessages, ErrorMessage) Then
            outGarviDexSettingsDoNoExist = ErrorMessage Like _KEY_NoExist
            Return False
        End If

        ' Merges the settings and departments into one object in the older clGarviDexSettings
        ' shape.
        outGarviDexSettings = WelroDex.GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.ConvertToOldGarviDexFormat(tmpgarviDexSettings, tmpDepts)

        Return True
    End Function
    Public Function ReadGarviDexSettings(ByVal CyclingThroughAccessSites As Boolean, Form As Form, ByRef outGarviDexSettings As clGarviDexSettings, ByVal SwitchAPICredentials As Boolean, Optional ErrorsToSuppress As enumStatus = enumStatus.OK, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        ' Only Form, outGarviDexSettings, ReEnableControlsOnSuccess and one Boolean are passed on.
        ' That Boolean is True only when ErrorsToSuppress equals enumStatus.ALL. With the default
        ' enumStatus.OK, or any other value, error messages can still be shown.
        Return ReadGarviDexSettingsFromAPI(Form, outGarviDexSettings, ReEnableControlsOnSuccess, ErrorsToSuppress = enumStatus.ALL)

    End Function


    ''' <summary>
    ''' Reads the timesheet
    ''' </summary>
    ''' <param name="Form">Parent Form</param>
    ''' <param name="StartDate">Start Date. Typically should be the FirstDayOfWeek</param>
    Public Function StandAloneReadTimesheet(ByVal Form As Form,
                                            ByVal SiteName As String,
                                            ByVal StartDate As DateTime,
                                            ByRef outOrigSubmittedv2_0 As ObsaTo.Core.Timesheet,
                                            ByRef outSubmittedToChangev2_0 As ObsaTo.Core.Timesheet,
                                            ByRef outSubmitted As clSubmitted,
                                            ByVal GetLock As Boolean,
                                            Optional ReEnableControlsOnSuccess As Boolean = True,
                                            Optional RefreshFromServer As Boolean = True) As Boolean


        ' Passes the timesheet type as value 0 of TimesheetType, together with the start date.
        ' ReadExisting fills both out timesheets, and its result is returned directly.
        Return  _
            WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.ReadExisting _
            (Form,
             SiteName,
             CType(0, ObsaTo.Core.TimesheetType),
             StartDate,
             outOrigSubmittedv2_0,
             outSubmittedToChangev2_0,
             False, ReEnableControlsOnSuccess)

    End Function


    ''' <summary>
    ''' Writes the timesheet
    ''' </summary>
    ''' <param name="Form">Parent Form</param>
    ''' <param name="SiteName">Site Name</param>
    ''' <param name="StartDate">Start Date. Typically should be the FirstDayOfWeek</param>
    ''' <param name="RefreshLocalAPICopies">Update the modSession Objects with data from the server</param>
    ''' <returns>True on success</returns>
    Public Function StandAloneWriteTimesheet(ByVal Form As Form,
                                             ByVal SiteName As String,
                                             ByVal StartDate As DateTime,
                                             ByVal stfUse As clStaff,
                                             ByVal useSubmitted As clSubmitted,
                                             ByVal RefreshLocalAPICopies As Boolean,
                                             ByRef OrigSubmittedv2_0 As ObsaTo.Core.Timesheet,
                                             ByRef ChangedSubmittedv2_0 As ObsaTo.Core.Timesheet,
                                             ByVal CopyBackToServer As Boolean,
                                             ByVal ReleaseLock As Boolean,
                                             Optional ReEnableControlsOnSuccess As Boolean = True,
                                             Optional DoNotWriteSQL As Boolean = False) As Boolean

        ' Stamps the running application's version on the changed timesheet before it is written.
        ' ChangedSubmittedv2_0 must therefore not be Nothing, or this line throws before any write
        ' is attempted.
        ChangedSubmittedv2_0.SoftwareVersion = My.Application.Info.Version.ToString


        ' Writes with type ORIGINAL. OrigSubmittedv2_0 and ChangedSubmittedv2_0 are passed by
        ' reference, so Write may replace them. True or False comes straight from Write.
        Return _
        WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.Write(Form,
                                                                           SiteName,
                                                                           ObsaTo.Core.TimesheetType.ORIGINAL,
                                                                           StartDate,
                                                                           RefreshLocalAPICopies,
                                                                           OrigSubmittedv2_0,
                                                                           ChangedSubmittedv2_0,
                                                                           ReEnableControlsOnSuccess)

    End Function
#End Region


End Module
End Namespace
