Imports ObsaTo.Core

Namespace WelroDex.UserSettingsUtilsv2_0
    Partial Public Module modAPIUserSettingsv2_0

#Region "User Settings"

#Region "WL Customer Sites List"
        ''' <summary>
        ''' Load Bridato customer sites list stored settings into application's shiftswapSettings object.
        ''' </summary>
        ''' <param name="swapSettings">Refrence to application's shiftswapSettings object</param>
        ''' <param name="wlSettings">Retrieved WLCSL</param>
        Private Sub CopyShiftSwapSettings(ByRef swapSettings As ShiftSwapSettings, ByVal wlSettings As cls_WlCustomerSitesList)
            ' Each flag is True only when the stored value's text is "true", in any case. Any
            ' other text, such as "1" or "yes", gives False. A stored value of Nothing makes
            ' ToString throw.
            With swapSettings
                .Enabled = (wlSettings.EnableShiftSwapForStaff.ToString.ToUpper = "TRUE")
                .UseDisplayName = (wlSettings.UseDisplayNameOnly.ToString.ToUpper = "TRUE")
                .UpdateRoster = (wlSettings.UpdateRosterOnShiftSwap.ToString.ToUpper = "TRUE")
                ' The email and push targets are copied as text, with no trimming or checking.
                .EmailRequestTo = wlSettings.EmailSwapRequestTo.ToString
                .PushRequestTo = wlSettings.PushSwapRequestsTo.ToString
            End With
        End Sub
#End Region


#Region "Core API User Settings"
        ''' <summary>
        ''' Read this application's stored settings from BridaTo.
        ''' </summary>
        ''' <param name="Form">Form that initiated this read (used to lock this form while request is processing)</param>
        ''' <param name="SiteName">Name of site for which to read settings.</param>
        ''' <param name="outOrigUserSettings">Populated with retrieved settings from BridaTo.</param>
        ''' <param name="outUserSettingsToChange">Populated with retrieved settings from BridaTo also. This setings object should be used for possible changes this and only this application will write to BridaTo when calling "UserSettingsUtils.Write()", changes to all other settings will be ignored. This is done because you may have older settings that do not have all settings other applications are storing in User Setings. If you send DB an older settings object, then by default all other settings you are not interested in changing will be set equal to null, which may delete newer settings stored by other applications. So, to avoid this, only make changes to UserSettings in "outUserSettingsToChange".</param>
        ''' <param name="SuppressAllErrorMessages">Suppresses error message box.</param>
        ''' <returns>Boolean. True=No errors. False=Error</returns>
        Public Function Read(ByVal Form As Form, ByVal SiteName As String, ByRef outOrigUserSettings As UserSettings, ByRef outUserSettingsToChange As UserSettings, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            'Populate and ByRef return variables
            Dim cslArgs As New SettingsExportState
            cslArgs.Name = SiteName
            cslArgs.Core = BridaToAPIv2_0

            ' This is the same API call that ReadWithMappings uses. The mappings it returns are
            ' ignored here.
            Dim retval As ProcessResult = DoProcess(Form, AddressOf LoadUserSettingsAndMappings, cslArgs, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

            If retval Is Nothing Then
                'Invalid Inputs
                Return False

            ElseIf retval.IsEnabled Then
                'Success
                outOrigUserSettings = retval.CurrentSettings

            Else
                ' The service reports a site that has no stored settings as a failed call. Its
                ' Title is exactly this text, built from the same SiteName. The comparison is
                ' exact string equality, so a Title that differs in case or spacing goes to the
                ' error branch.
                If retval.Title = "Core_Settings instance for SiteName='" & SiteName & "'" Then
                    'Successful call, but blank user settings (i.e. customer hasn't initialized this product yet.
                    outUserSettingsToChange = New ObsaTo.Core.UserSettings

                    ' The caller gets a new, empty UserSettings to fill and write as the site's
                    ' first settings. This path skips the local settings file, and
                    ' outOrigUserSettings keeps whatever value the caller passed in.
                    Return True 'this is not an error, so return true

                ElseIf Not SuppressAllErrorMessages Then
                    'Actual error
                    WelroDex.MessageBox.modMessageBox.Show(Form, retval.Title, My.Application.Info.AssemblyName)

                End If

                Return False

            End If

            'Success
            outUserSettingsToChange = retval.PreviousSettings
            ' The local copy is written only after a successful read, using the object meant for
            ' changes. Failures and the blank-settings path leave the file untouched.
            UserSettingsStorage.UserSettingsFile.Write(Form, outUserSettingsToChange)

            Return True
        End Function

        ''' <summary>
        ''' Write this application's user settings to BridaTo.
        ''' </summary>
        ''' <param name="Form">Form that initiated this read (used to lock this form while request is processing)</param>
        ''' <param name="SiteName">Name of site for which to write settings.</param>
        ''' <param name="OrigUserSettings">Most recently retrieved usersettings. </param>
        ''' <param name="ChangedUserSettings">Changed usersettings. </param>
        ''' <returns>Boolean. True=Success, False=Error</returns>
        Public Function Write(ByVal Form As Form, ByVal SiteName As String, ByVal OrigUserSettings As UserSettings, ByVal ChangedUserSettings As UserSettings, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

            Dim cslArgs As New SettingsExportState
            cslArgs.Name = SiteName
            ' Both the original and the changed settings are sent. Only ChangedUserSettings should
            ' carry edits, as the Read remarks explain, so settings stored by other applications
            ' are not nulled.
            cslArgs.Settings = OrigUserSettings
            cslArgs.OtherSettings = ChangedUserSettings
            cslArgs.Core = BridaToAPIv2_0


            ' The last argument is fixed at False, so writes have no option to suppress error
            ' messages.
            Dim retval As SettingsExportState = DoProcess(Form, AddressOf SaveUserSettings, cslArgs, "", "", False, ReEnableControlsOnSuccess, False)

            If retval Is Nothing Then
                'Invalid Inputs
                Return False

            ElseIf retval.IsActive Then
                'Success
                UserSettingsStorage.UserSettingsFile.Write(Form, ChangedUserSettings)

                ' The local file has already been written with ChangedUserSettings at this point.
                ' Server warnings therefore never block the local update, and the call still
                ' returns True.
                If retval.Values.Count > 0 Then
                    Dim warnings As String = ""
                    For i As Integer = 0 To retval.Values.Count - 1
                        ' vbCr goes only between items. For example, warnings "A" and "B" give
                        ' "A" & vbCr & "B", with no leading or trailing separator.
                        warnings &= If(warnings = "", "", vbCr) & retval.Values(i)
                    Next
                    WelroDex.MessageBox.modMessageBox.Show(Form, warnings, My.Application.Info.AssemblyName)
                End If
            Else
                ' On failure the local settings file is not written.
                WelroDex.MessageBox.modMessageBox.Show(Form, retval.Path, My.Application.Info.AssemblyName)

                Return False

            End If

            Return True
        End Function


        ''' <summary>
        ''' Read all site's stored settings from BridaTo.
        ''' </summary>
        ''' <param name="Form">Form instance that is calling this function (used to lock it until the process completes)</param>
        ''' <param name="SiteNames">List(of String). If provided, the function will NOT retrieve a full list of customer site instances, i.e. you must use the GetCustomerSitesList() function.</param>
        ''' <param name="FieldNames">List(of String). This allows you to specify only settings you need.</param>
        ''' <param name="outUserSettings">List(Of UserSettings)</param>
        ''' <param name="SuppressAllErrorMessages">Suppresses error and warning message boxes.</param>
        ''' <returns>Boolean. True=No errors. If true, this function also populates the ByRef paramter provided.</returns>
        Public Function List(ByVal Form As Form, ByVal SiteNames As List(Of String), ByVal FieldNames As List(Of String), ByRef outUserSettings As List(Of UserSettings), Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            'instantiate arguments object
            Dim args As New ProcessResult
            ' Per the parameter remarks, supplying SiteNames skips fetching the full site list.
            ' FieldNames limits which settings are returned.
            args.Names = SiteNames
            args.Lines = FieldNames
            args.Core = BridaToAPIv2_0

            'Do process
            Dim cslArgs As ProcessResult = DoProcess(Form, AddressOf LoadUserSettingsByKey, args, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

            If cslArgs Is Nothing Then
                Return False
            End If

            'Success
            If cslArgs.IsEnabled Then
                ' outUserSettings is assigned only on success. On failure or a Nothing result it
                ' keeps the caller's value.
                outUserSettings = cslArgs.UserSettingsList

                If cslArgs.Notes.Count > 0 Then
                    Dim warnings As String = ""
                    For i As Integer = 0 To cslArgs.Notes.Count - 1
                        warnings &= If(warnings = "", "", vbCr) & cslArgs.Notes(i)
                    Next
                    ' Warnings never make the call fail. True is returned whether they are shown
                    ' or suppressed.
                    If Not SuppressAllErrorMessages Then
                        WelroDex.MessageBox.modMessageBox.Show(Form, warnings, My.Application.Info.AssemblyName)
                    End If
                End If

                Return True
            Else
                'Errors
                If Not SuppressAllErrorMessages Then
                    WelroDex.MessageBox.modMessageBox.Show(Form, cslArgs.Title, My.Application.Info.AssemblyName)
                End If

                Return False
            End If

        End Function


        ''' <summary>
        ''' Read this application's stored settings and mappings from BridaTo.
        ''' </summary>
        ''' <param name="Form">Form that initiated this read (used to lock this form while request is processing)</param>
        ''' <param name="SiteName">Name of site for which to read settings.</param>
        ''' <param name="outOrigUserSettings">Populated with retrieved settings from BridaTo.</param>
        ''' <param name="outUserSettingsToChange">Populated with retrieved settings from BridaTo also. Only make changes to UserSettings in "outUserSettingsToChange".</param>
        ''' <param name="outMappings">Populated with retrieved mappings from BridaTo.</param>
        ''' <param name="SuppressAllErrorMessages">Suppresses error message box.</param>
        ''' <returns>Boolean. True=No errors. False=Error</returns>
        Public Function ReadWithMappings(ByVal Form As Form, ByVal SiteName As String, ByRef outOrigUserSettings As ObsaTo.Core.UserSettings, ByRef outUserSettingsToChange As ObsaTo.Core.UserSettings, ByRef outMappings As Mappings, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            'Populate and ByRef return variables
            Dim cslArgs As New SettingsExportState
            cslArgs.Name = SiteName
            cslArgs.Core = BridaToAPIv2_0

            Dim retval As ProcessResult = DoProcess(Form, AddressOf LoadUserSettingsAndMappings, cslArgs, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

            If retval Is Nothing Then
                'Invalid Inputs
                Return False

            ElseIf retval.IsEnabled Then
                'Success
                outOrigUserSettings = retval.CurrentSettings

            Else
                ' Unlike Read, there is no blank-settings case here. A site with no stored
                ' settings is treated as an error and returns False.
                If Not SuppressAllErrorMessages Then
                    WelroDex.MessageBox.modMessageBox.Show(Form, retval.Title, My.Application.Info.AssemblyName)
                End If

                Return False

            End If

            'Success
            outUserSettingsToChange = retval.PreviousSettings
            outMappings = retval.Mappings
            ' Only the settings are written to the local file. The mappings are returned to the
            ' caller and not stored.
            UserSettingsStorage.UserSettingsFile.Write(Form, outUserSettingsToChange)

            Return True
        End Function


#Region "Read Variants Not Recommended for GUI Applications (acquire own locking, i.e. periods of inactivity while you create progress bar (for example) during process"

#Region "Core Versions"
        ''' <summary>
        ''' Read this application's stored settings from BridaTo.
        ''' </summary>
        ''' <param name="WL">Instance of BridaTo API</param>
        ''' <param name="SiteName">Name of site for which to read settings.</param>
        ''' <param name="outOrigUserSettings">Populated with retrieved settings from BridaTo.</param>
        ''' <param name="outUserSettingsToChange">Populated with retrieved settings from BridaTo also. This setings object should be used for possible changes this and only this application will write to BridaTo when calling "UserSettingsUtils.Write()", changes to all other settings will be ignored. This is done because you may have older settings that do not have all settings other applications are storing in User Setings. If you send DB an older settings object, then by default all other settings you are not interested in changing will be set equal to null, which may delete newer settings stored by other applications. So, to avoid this, only make changes to UserSettings in "outUserSettingsToChange".</param>
        ''' <param name="outError">Error message returned</param>
        ''' <returns>Boolean. True=No errors. False=Error</returns>
        Public Function Read(ByVal WL As ObsaTo.Core, ByVal SiteName As String, ByRef outOrigUserSettings As ObsaTo.Core.UserSettings, ByRef outUserSettingsToChange As ObsaTo.Core.UserSettings, ByRef outError As String) As Boolean

            'Populate and ByRef return variables
            Dim cslArgs As New SettingsExportState
            cslArgs.Name = SiteName
            cslArgs.Core = WL

            ' Passing Nothing as the form means no form is locked, so callers handle their own
            ' locking. This method shows no message itself, and errors come back through outError.
            Dim retval As ProcessResult = DoProcess(Nothing, AddressOf LoadUserSettingsAndMappings, cslArgs, "", "", False, True, False)

            If retval Is Nothing Then
                'Invalid Inputs
                Return False

            ElseIf retval.IsEnabled Then
                'Success
                outOrigUserSettings = retval.CurrentSettings

            Else
                ' The blank-settings rule matches the form-based Read. Unlike that Read, this
                ' variant never writes the local settings file, on any path.
                If retval.Title = "Core_Settings instance for SiteName='" & SiteName & "'" Then

                    outUserSettingsToChange = New ObsaTo.Core.UserSettings
                    Return True 'this is not an error, so return true

                Else
                    ' outError is set only here. On success or a Nothing result it keeps the
                    ' caller's value.
                    outError = retval.Title
                    Return False
                End If

            End If

            'Success
            outUserSettingsToChange = retval.PreviousSettings

            Return True
        End Function


        ''' <summary>
        ''' Read all site's stored settings from BridaTo.
        ''' </summary>
        ''' <param name="SiteNames">List(of String). If provided, the function will NOT retrieve a full list of customer site instances, i.e. you must use the GetCustomerSitesList() function.</param>
        ''' <param name="FieldNames">List(of String). This allows you to specify only settings you need.</param>
        ''' <param name="outUserSettings">List(Of UserSettings)</param>
        ''' <param name="outWarnings">Returns any BridaTo warnings generated during the process.</param>
        ''' <param name="outError">Returns any BridaTo errors generated during the process.</param>
        ''' <returns>Boolean. True=No errors. If true, this function also populates the two ByRef paramters provided.</returns>
        Public Function List(ByVal WL As ObsaTo.Core, ByVal SiteNames As List(Of String), ByVal FieldNames As List(Of String), ByRef outUserSettings As List(Of UserSettings), ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
            'instantiate arguments object
            Dim args As New ProcessResult
            args.Names = SiteNames
            args.Lines = FieldNames
            args.Core = WL

            'Do process
            Dim cslArgs As ProcessResult = DoProcess(Nothing, AddressOf LoadUserSettingsByKey, args, "", "", False, True, False)

            If cslArgs Is Nothing Then
                Return False
            End If

            'Success
            If cslArgs.IsEnabled Then
                outUserSettings = cslArgs.UserSettingsList
                ' Warnings are passed back unjoined and never make the call fail.
                outWarnings = cslArgs.Notes

                Return True
            Else
                'Errors
                outError = cslArgs.Title

                Return False
            End If

        End Function


        ''' <summary>
        ''' Read this application's stored settings from BridaTo.
        ''' </summary>
        ''' <param name="WL">Instance of BridaTo API</param>
        ''' <param name="SiteName">Name of site for which to read settings.</param>
        ''' <param name="outOrigUserSettings">Populated with retrieved settings from BridaTo.</param>
        ''' <param name="outUserSettingsToChange">Populated with retrieved settings from BridaTo also. This setings object should be used for possible changes this and only this application will write to BridaTo when calling "UserSettingsUtils.Write()", changes to all other settings will be ignored. This is done because you may have older settings that do not have all settings other applications are storing in User Setings. If you send DB an older settings object, then by default all other settings you are not interested in changing will be set equal to null, which may delete newer settings stored by other applications. So, to avoid this, only make changes to UserSettings in "outUserSettingsToChange".</param>
        ''' <returns>Boolean. True=No errors. False=Error</returns>
        Public Function ReadWithMappings(ByVal WL As ObsaTo.Core, ByVal SiteName As String, ByRef outOrigUserSettings As ObsaTo.Core.UserSettings, ByRef outUserSettingsToChange As ObsaTo.Core.UserSettings, ByRef outMappings As Mappings, ByRef outError As String) As Boolean
            'Populate and ByRef return variables
            Dim cslArgs As New SettingsExportState
            cslArgs.Name = SiteName
            cslArgs.Core = WL

            Dim retval As ProcessResult = DoProcess(Nothing, AddressOf LoadUserSettingsAndMappings, cslArgs, "", "", False, True, False)

            If retval Is Nothing Then
                'Invalid Inputs
                Return False

            ElseIf retval.IsEnabled Then
                'Success
                outOrigUserSettings = retval.CurrentSettings

            Else
                ' There is no blank-settings case here either. A site with no stored settings
                ' returns False and its Title goes to outError, unlike the Core Read.
                outError = retval.Title
                Return False

            End If

            'Success
            outUserSettingsToChange = retval.PreviousSettings
            outMappings = retval.Mappings

            Return True
        End Function
#End Region

#End Region

#End Region

#End Region

    End Module
End Namespace
