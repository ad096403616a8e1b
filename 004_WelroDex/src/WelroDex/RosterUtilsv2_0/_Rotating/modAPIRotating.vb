Imports ObsaTo.Core
Imports WelroDex.LogonDetailsv2_0
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.MessageBox.modMessageBox

Namespace WelroDex.RosterUtilsv2_0._Rotating
Module modAPIRotating

    ''' <summary>
    ''' Holds the result of reading a rotating roster on the background thread
    ''' </summary>
    Private Class RotationOutcome
        ''' <summary>
        ''' Set by GetRotations on the background thread and only meaningful when Success is True.
        ''' </summary>
        Public OrigRotating As Roster
        Public ChangedRotating As Roster
        ''' <summary>
        ''' Server error text, used only when Success is False.
        ''' </summary>
        Public [Error] As String
        Public Success As Boolean
    End Class

    ''' <summary>
    ''' Holds the information passed to and from the background thread
    ''' </summary>
    Private Class RotationRequest
        Public SiteName As String
        Public StartDate As Date
        Public EndDate As Date
        Public WeekNo As Integer
        Public OrigRoster As Roster
        Public UpdatedRoster As Roster
        ''' <summary>
        ''' Defaults to no refresh; a caller replaces it with a new instance to request one.
        ''' </summary>
        Public RefreshStatus As New LocalCopyRefresh(False)
        Public ErrorMessage As String
        ''' <summary>
        ''' Created here so callers can read Count without a null check.
        ''' </summary>
        Public ValidationMessages As New List(Of String)
        Public UpdateSucceeded As Boolean
        Public BridaToApi As ObsaTo.Core
    End Class

    ''' <summary>
    ''' BACKGROUND THREAD - Gets the Rota from the Database
    ''' </summary>
    Private Function ActRead_rot(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Store As RotationRequest) As RotationOutcome
        Dim result As New RotationOutcome
        ' The call fills both rosters and the error text through the result's fields; Success is
        ' its return value.
        result.Success = Store.BridaToApi.GetRotations(Store.SiteName, Store.StartDate, Store.EndDate, Store.WeekNo, result.OrigRotating, result.ChangedRotating, result.Error)
        Return result
    End Function

    ''' <summary>
    ''' BACKGROUND THREAD - Updates The Database
    ''' </summary>
    Private Function ActWrite_rot(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Store As RotationRequest) As RotationRequest
        ' A new request is returned rather than Store, so the validation messages and error text
        ' come only from this update call.
        Dim result As New RotationRequest
        result.UpdateSucceeded = Store.BridaToApi.UpdateRotation(_comodMain.GetAuditDescription(), Store.SiteName, Store.WeekNo, Store.OrigRoster, Store.UpdatedRoster, Store.RefreshStatus, result.ValidationMessages, result.ErrorMessage)
        ' The returned request starts empty with no refresh. Rosters and refresh results are
        ' copied back only when a refresh was asked for, so callers must read them only in that
        ' case.
        If Store.RefreshStatus.DoRefresh Then
            result.OrigRoster = Store.OrigRoster
            result.UpdatedRoster = Store.UpdatedRoster
            result.RefreshStatus.RefreshFailed = Store.RefreshStatus.RefreshFailed
            result.RefreshStatus.FailReason = Store.RefreshStatus.FailReason
        End If
        Return result
    End Function

    ''' <summary>
    ''' Reads the rotaing roster for the site
    ''' </summary>
    ''' <param name="Form" >The form calling this routine</param>
    ''' <param name="SiteName">Name of site to get roster for</param>
    ''' <param name="StartDate">Start Date of this roster</param>
    ''' <param name="EndDate">End Date of this roster</param>
    ''' <param name="WeekNo">Week no of this Rotating Roster</param>
    ''' <param name="stfUse">Staff List to validate the roster with</param>
    ''' <param name="outOrigRotating">On successful completion it will contain the Original data</param>
    ''' <param name="outRotatingToChange">On successful completion it will contain the Working Rotating copy</param>
    ''' <param name="ReEnableControlsOnSuccess">If TRUE (default) the controls on the form are re-enabled if successful</param>
    ''' <returns>TRUE if successfully Successful</returns>
    Public Function Read(ByVal Form As Form,
                          ByVal SiteName As String,
                          ByVal StartDate As Date,
                          ByVal EndDate As Date,
                          ByVal WeekNo As Integer,
                          ByVal stfUse As StaffList,
                          ByRef outOrigRotating As Roster,
                          ByRef outRotatingToChange As Roster,
                           Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        '-----------------------------------------------------------------
        'BACKGROUND THREAD HAS THE FOLLOWING JOBS:
        ' . Get the Rota from the Database
        '-----------------------------------------------------------------
        Dim bSaved As Boolean

        ' Only the fields used by the read worker are set.
        Dim locGetRot As New RotationRequest
        With locGetRot
            .SiteName = SiteName
            .StartDate = StartDate
            .EndDate = EndDate
            .WeekNo = WeekNo

            .BridaToApi = _comodMain.BridaToAPIv2_0
        End With

        'Start the Lock Form and Pass in the object to be updated
        Dim store As RotationOutcome = DirectCast(_comodLockForm.DoProcess(Form, AddressOf ActRead_rot, locGetRot, "", "", False, ReEnableControlsOnSuccess, False), RotationOutcome)

        'Check if Roster was created OK
        If store IsNot Nothing Then
            If store.Success Then
                outOrigRotating = store.OrigRotating
                outRotatingToChange = store.ChangedRotating

                'Ensure Staff On Roster are valid
                ConsolidateValidateRoster(outRotatingToChange, SiteName, stfUse, _comodFiles.GarviDex.GetAllDepartmentNames(), StartDate, True)

                bSaved = True
            Else
                'REPORT FAILURE
                Show(Form, store.Error, My.Application.Info.AssemblyName)
            End If
        End If


        ' False covers both a server failure and a Nothing result from the lock form.
        Return bSaved
    End Function

    ''' <summary>
    ''' Writes the Rotaing Roster to the database
    ''' </summary>
    ''' <param name="Form" >The form calling this routine</param>
    ''' <param name="SiteName">Name of site to update roster for</param>
    ''' <param name="WeekNo">Week no of this Rotating Roster</param>
    ''' <param name="RefreshLocalCopies">If TRUE the ORIG roster and WORKING COPY roster are refreshed from the server after writing</param>
    ''' <param name="stfUse">Staff List to update roster with</param>
    ''' <param name="OrigRotating">Original read roster data</param>
    ''' <param name="ChangedRotating">Roster data with changes to write to database</param>
    ''' <param name="ReEnableControlsOnSuccess">If TRUE (default) the controls on the form are re-enabled if successful</param>
    ''' <returns>TRUE if successfully Successful</returns>
    Public Function Write(ByVal Form As Form,
                           ByVal SiteName As String,
                           ByVal WeekNo As Integer,
                           ByVal RefreshLocalCopies As Boolean,
                           ByVal stfUse As StaffList,
                           ByRef OrigRotating As Roster,
                           ByRef ChangedRotating As Roster,
                           Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        '-----------------------------------------------------------------
        'BACKGROUND THREAD HAS THE FOLLOWING JOBS:
        ' . Update The Database
        '-----------------------------------------------------------------
        Dim bSaved As Boolean


        'Ensure the Week start dates are correct
        CheckForWrite(ChangedRotating, ChangedRotating.StartDate)

        If _comodFiles.Access IsNot Nothing AndAlso Not _comodFiles.Access.IsSystemEngineer Then
            Dim sUserName As String = _comodFiles.Access.UserName
        End If


        'Create an object to store information in passing on variables
        Dim store As New RotationRequest
        With store
            .SiteName = SiteName
            .WeekNo = WeekNo
            .OrigRoster = OrigRotating
            .UpdatedRoster = ChangedRotating
            .BridaToApi = _comodMain.BridaToAPIv2_0
        End With

        'Assign the PayGroups to the staff members in the roster and the inbudget status
        StoreStaffPayGroupsAndInBudgetColumns(store.UpdatedRoster, stfUse, _comodFiles.Groups.GetPayGroupAt(ChangedRotating.StartDate))

        ' Without this the request keeps its default of no refresh, and the worker hands back no
        ' rosters.
        If RefreshLocalCopies Then store.RefreshStatus = New LocalCopyRefresh(True)

        'Start the Lock Form and Pass in the object to be updated
        store = DirectCast(_comodLockForm.DoProcess(Form, AddressOf ActWrite_rot, store, "", "", False, ReEnableControlsOnSuccess, False), RotationRequest)

        'Check if Roster was written OK
        If store IsNot Nothing Then
            If store.UpdateSucceeded Then

                If RefreshLocalCopies Then
                    ' The write itself has already succeeded here; only the fetch of the refreshed
                    ' copies failed.
                    If store.RefreshStatus.RefreshFailed Then

                        'REPORT FAILURE
                        If _comodLockForm.PromptForRetry(Form, store.RefreshStatus.FailReason) Then

                            'Try to read the Rota again
                            Do Until Read(Form, SiteName, ChangedRotating.StartDate, ChangedRotating.EndDate, WeekNo, stfUse, OrigRotating, ChangedRotating, ReEnableControlsOnSuccess)
                                If Not _comodLockForm.PromptForRetry(Form, Global.StringTable.StringTable.GetMessageText(13072)) Then Exit Do
                            Loop
                        Else
                            'THE USER HAS GIVEN UP
                        End If
                    Else
                        'Get the updates from the object returned above
                        OrigRotating = store.OrigRoster
                        ChangedRotating = store.UpdatedRoster
                    End If
                End If

                ' Messages from a successful update are shown as one newline-joined box, for
                ' example "A" and "B" shown as "A" then "B" on the next line.
                If store.ValidationMessages.Count > 0 Then

                    Dim output As String = ""
                    For n As Integer = 0 To store.ValidationMessages.Count - 1
                        output = output & If(output = "", "", vbNewLine) & store.ValidationMessages(n)
                    Next
                    Show(Form, output, My.Application.Info.AssemblyName)
                End If

                ' This is still reported as saved when the refresh was abandoned, leaving the
                ' caller's rosters as they were before the write.
                bSaved = True

            Else

                'REPORT FAILURE
                Show(Form, store.ErrorMessage, My.Application.Info.AssemblyName)
            End If
        End If

        Return bSaved
    End Function

    ''' <summary>
    ''' Reads the rotaing roster for the site using the supplied core BridaTo Application
    ''' </summary>
    ''' <param name="WL" >The core BridaTo Application to use</param>
    ''' <param name="SiteName">Name of site to read roster for</param>
    ''' <param name="StartDate">Start date of this roster</param>
    ''' <param name="EndDate">End date of this roster</param>
    ''' <param name="WeekNo">Week no of roster</param>
    ''' <param name="SiteGarviDex">Default Site GarviDex settings to use - can be Nothing</param>
    ''' <param name="SiteUserSettings">Default Site user settings to use - can be Nothing</param>
    ''' <param name="SiteStaffList">Default Site Stafflist to use - can be Nothing</param>
    ''' <param name="SitePayGroups">Default Site Paygroups to use - can be Nothing</param>
    ''' <param name="SitePubHols">Default Site Pub Hols to use - can be Nothing</param>
    ''' <param name="SiteLocHols">Default Site Site Locks to use - can be Nothing</param>
    ''' <param name="outOrigRoster">Reference to receive Roster variable containing ORIGINAL read roster data</param>
    ''' <param name="outRosterToChange">Reference to receive Roster variable to MADE changes to</param>
    ''' <param name="outError">If the read fails this parameter will contain the error message</param>
    ''' <returns>True if Successful</returns>
    Public Function Read(ByVal WL As ObsaTo.Core,
                      ByVal SiteName As String,
                      ByVal StartDate As DateTime,
                      ByVal EndDate As Date,
                      ByVal WeekNo As Integer,
                      ByVal SiteGarviDex As GarviDexSettings,
                      ByVal SiteUserSettings As UserSettings,
                      ByVal SiteStaffList As StaffList,
                      ByVal SitePayGroups As PayGroups,
                      ByVal SitePubHols As PubHols,
                      ByVal SiteLocHols As PubHols,
                      ByRef outOrigRoster As Roster,
                      ByRef outRosterToChange As Roster, ByRef outError As String) As Boolean

        '-----------------------------------------------------------------
        'BACKGROUND THREAD HAS THE FOLLOWING JOBS:
        ' . Get the Rota from the Database
        '-----------------------------------------------------------------
        Dim bSaved As Boolean


        'Create an object to store information in passing on variables
        Dim store As New RotationRequest
        With store
            .SiteName = SiteName
            .StartDate = StartDate
            .EndDate = EndDate
            .WeekNo = WeekNo

            .BridaToApi = WL
        End With

        ' No form is passed, so there is no owner window for the lock form, and controls are
        ' always re-enabled.
        Dim result As RotationOutcome = DirectCast(_comodLockForm.DoProcess(Nothing, AddressOf ActRead_rot, store, "", "", False, True, False), RotationOutcome)

        'Check if Roster was created OK
        If result IsNot Nothing Then
            If result.Success Then
                ' Both outputs are assigned only on success; on failure only outError is set.
                outOrigRoster = result.OrigRotating
                outRosterToChange = result.ChangedRotating

                'Ensure Staff On Roster are valid
                ConsolidateValidateRoster(
                    outRosterToChange,
                    SiteName,
                    SiteGarviDex,
                    SiteUserSettings,
                    SiteStaffList,
                    SitePayGroups,
                    SitePubHols,
                    SiteLocHols,
                    StartDate, True)


                bSaved = True
            Else

                'REPORT FAILURE
                outError = result.Error

            End If
        End If


        Return bSaved
    End Function

    ''' <summary>
    ''' Writes the Rotaing Roster to the database
    ''' </summary>
    ''' <param name="WL" >The core BridaTo Application to use</param>
    ''' <param name="SiteName">Name of site to update roster for</param>
    ''' <param name="WeekNo">Week no of this Rotating Roster</param>
    ''' <param name="SiteLochsSoft">Default Site GarviDex settings to use</param>
    ''' <param name="SiteUserSettings">Default Site user settings to use</param>
    ''' <param name="SiteStaffList">Default Site Stafflist to use</param>
    ''' <param name="SitePayGroups">Default Site Paygroups to use</param>
    ''' <param name="AuditDescription">Audit description (not used)</param>
    ''' <param name="inoutOrigRoster">Original roster which was read earlier (can be Nothing); on success it receives the refreshed original roster</param>
    ''' <param name="inoutUpdatedRoster">Roster containing the changes to be written to the database</param>
    ''' <param name="outError">If the write fails this parameter will contain the error message, otherwise any messages returned by the update</param>
    ''' <returns>True if Successful</returns>
    Public Function Write(ByVal WL As ObsaTo.Core,
                        ByVal SiteLochsSoft As GarviDexSettings,
                        ByVal SiteUserSettings As UserSettings,
                        ByVal SiteStaffList As StaffList,
                        ByVal SitePayGroups As PayGroups,
                        ByVal AuditDescription As String,
                        ByVal SiteName As String,
                        ByVal WeekNo As Integer,
                        ByRef inoutOrigRoster As Roster,
                        ByRef inoutUpdatedRoster As Roster,
                        ByRef outError As String) As Boolean

        '-----------------------------------------------------------------
        'BACKGROUND THREAD HAS THE FOLLOWING JOBS:
        ' . Update The Database
        '-----------------------------------------------------------------
        Dim bSaved As Boolean

        ' The start date is taken once and used for the trimming window and for choosing the
        ' active pay group.
        Dim RosterStart As Date = inoutUpdatedRoster.StartDate

        'Ensure the Week start dates are correct
        CheckForWrite(inoutUpdatedRoster, SiteLochsSoft, SiteUserSettings, RosterStart)

        'Remove the days outside of this roster's period
        Dim k As Integer = inoutUpdatedRoster.Days.Count - 1
        ' Walks the keys from last to first so that removing a day never shifts an index that is
        ' still to be visited.
        While k >= 0

            Dim DT As Date = inoutUpdatedRoster.Days.Items.Keys(k).Date

            ' Trims the working copy to the roster's own period: from RosterStart to the original
            ' roster's EndDate, or, with no original, 6 days on for a weekly roster and 13 for a
            ' fortnightly one. For example, a start on the 1st keeps the 1st to the 7th, or the
            ' 1st to the 14th. SiteLochsSoft is only read when inoutOrigRoster is Nothing, so it
            ' must be set in that case.
            If DT < RosterStart OrElse DT > If(inoutOrigRoster Is Nothing, RosterStart.AddDays(If(SiteLochsSoft.FortnightlyRoster, 13, 6)), inoutOrigRoster.EndDate) Then
                inoutUpdatedRoster.Days.Items.Remove(DT)
            End If

            k -= 1

        End While

        ' The pay group is chosen as active at the roster's start date.
        Dim ActiveGroup As PayGroup = ActiveAt(SitePayGroups, RosterStart)

        'Create an object to store information in passing on variables
        Dim store As New RotationRequest
        With store
            .SiteName = SiteName
            .WeekNo = WeekNo

            .OrigRoster = inoutOrigRoster
            .UpdatedRoster = inoutUpdatedRoster
            ' A refresh is always requested here so that the worker copies both rosters back for
            ' the assignments below.
            .RefreshStatus = New LocalCopyRefresh(True)
            .BridaToApi = WL
        End With

        StoreStaffPayGroupsAndInBudgetColumns(inoutUpdatedRoster, SiteStaffList, ActiveGroup)

        'Start the Lock Form and Pass in the object to be updated
        Dim locRoster As RotationRequest = DirectCast(_comodLockForm.DoProcess(Nothing, AddressOf ActWrite_rot, store, "", "", False, True, False), RotationRequest)


        'Check if Roster was written OK
        If locRoster IsNot Nothing Then
            If locRoster.UpdateSucceeded Then

                If Not locRoster.RefreshStatus.RefreshFailed Then
                    'Get the updates from the object returned above
                    inoutOrigRoster = locRoster.OrigRoster
                    inoutUpdatedRoster = locRoster.UpdatedRoster
                End If

                If locRoster.ValidationMessages.Count > 0 Then

                    Dim output As String = ""
                    For n As Integer = 0 To locRoster.ValidationMessages.Count - 1
                        output = output & If(output = "", "", vbNewLine) & locRoster.ValidationMessages(n)
                    Next
                    ' On success outError holds any validation messages, so callers must test the
                    ' return value, not outError, to detect failure.
                    outError = output
                End If

                If locRoster.RefreshStatus.RefreshFailed Then outError = locRoster.RefreshStatus.FailReason
                bSaved = True

            Else
                ' Failure leaves both rosters unchanged.
                outError = locRoster.ErrorMessage
            End If
        End If

        Return bSaved
    End Function

End Module
End Namespace
