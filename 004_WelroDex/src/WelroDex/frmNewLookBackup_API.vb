' A modal form that either backs up the signed-in account's data or restores it from a named
' backup set, using the credentials passed to the constructor. Once the form is shown it fills the
' list view with backup set names fetched from the API. The Done button then runs the selected set
' through seven data collections in a fixed order, advancing the progress bar after each and
' stopping at the first failed call. A restore also refreshes the stored user type and, for the
' demo user type, prepares a demo account before closing. The bRunning flag blocks both buttons
' while work runs, and retCloseApp tells the caller what to do afterwards.
Namespace WelroDex
Public Class frmNewLookBackup_API

    ''' <summary>
    ''' Credentials and masquerade target, passed unchanged to every API call the form makes.
    ''' </summary>
    Private str_Email As String
    Private str_Password As String
    Private str_MasqueradeAs As String

    ''' <summary>
    ''' Fixed by the constructor: True runs the backup sequence, False runs the restore sequence and
    ''' changes the title.
    ''' </summary>
    Private bIsBackup As Boolean
    ''' <summary>
    ''' Guard flag for both buttons. SetProgress calls Application.DoEvents, so queued clicks can
    ''' run in the middle of an operation; this flag makes them return at once.
    ''' </summary>
    Private bRunning As Boolean

    ''' <summary>
    ''' Read by the caller after the form closes. It becomes True only when a restore reaches its
    ''' end, in either user-type branch, and stays False after a backup, a cancel or any failed
    ''' step.
    ''' </summary>
    Public retCloseApp As Boolean

    ''' <summary>
    ''' Keeps the four arguments for later calls; retCloseApp is reset first so a form that is
    ''' closed without work reports False.
    ''' </summary>
    Public Sub New(IsBackup As Boolean, Email As String, Password As String, MasqueradeAs As String)

        retCloseApp = False

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        bIsBackup = IsBackup

        ' Only restore mode retitles the form; backup mode keeps the designer title.
        If Not bIsBackup Then
            NewTitleBar1.Text = "Choose a Backup Set to Restore"
        End If

        str_Email = Email
        str_Password = Password
        str_MasqueradeAs = MasqueradeAs
    End Sub

    Private Sub nbtCancel_Click(sender As Object, e As EventArgs) Handles nbtCancel.Click
        ' Closing is refused while a backup or restore is running.
        If bRunning Then Exit Sub
        Me.Close()
    End Sub


    Private Sub nbtDone_Click(sender As Object, e As EventArgs) Handles nbtDone.Click
        Dim str_SelectedDate As String

        If bRunning Then Exit Sub

        ' Only the first selected item is used. Its text is the backup set name added in the Shown
        ' handler, and it is passed to the API as the set identifier.
        If lvwMain.SelectedItems.Count <> 0 Then
            str_SelectedDate = lvwMain.SelectedItems(0).Text
        Else
            ' With nothing selected, either mode shows a message and returns before any API call.
            If bIsBackup Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Else
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            End If
            Exit Sub
        End If

        ' Set just before the Try, so the Finally clears it on every exit, including each early
        ' Exit Sub and the cancelled restore confirmation.
        bRunning = True
        Try
            If bIsBackup Then

                pbrMain.Visible = True

                ' The seven calls must stay in this order: the first collection's name says it
                ' must begin the set and the last one's says it must end it. Only the final call
                ' passes True as the first flag. When a call fails, the bar is hidden and the
                ' method exits, but collections already sent are not undone.
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Backup(Me, str_Email, str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.MUST_BEGIN_WITH_GARVIDEX_LOCOPTS_USERSETTINGS_LEAVE_MAPPINGS_NOTES, False, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If
                ' Backup progress rises in steps of 14 (14, 28, ... 84) between the seven calls,
                ' then jumps to 100 after the last one.
                SetProgress(14)
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Backup(Me, str_Email, _
                            str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.STAFF, _
                            False, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If
                SetProgress(28)
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Backup(Me, str_Email, _
                            str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.ACCRUALS_AVAILABILITY_SMS_RECEIVED, _
                            False, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If
                SetProgress(42)
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Backup(Me, str_Email, _
                            str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.CLOCKTIMES, _
                            False, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If
                SetProgress(56)
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Backup(Me, str_Email, _
                            str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.PAYDETAILS_PAYGROUPS_PUBHOLS_LOCHOLS, _
                            False, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If
                SetProgress(70)
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Backup(Me, str_Email, _
                            str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.TIMESHEETS_PAYSHEETS, _
                            False, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If
                SetProgress(84)
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Backup(Me, str_Email, _
                            str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.MUST_END_WITH_ROSTERS_ROTATIONS_TEMPLATES_PUBLISHED, _
                            True, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If
                pbrMain.Value = 100

                ' The success message is modal, so the form closes only after the user
                ' acknowledges it.
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Backup Successful!", MsgBoxStyle.OkOnly, Nothing)
                Me.Close()
                pbrMain.Visible = False

            Else
                ' DefaultButton2 makes Cancel the default. Any answer other than OK returns before
                ' the first restore call.
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Are you use you want to restore" & vbNewLine & _
                                "all non-rostering data for " & _
                                str_SelectedDate & " ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) _
                                <> System.Windows.Forms.DialogResult.OK Then Exit Sub

                pbrMain.Visible = True

                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Restore(Me, str_Email, _
                            str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.MUST_BEGIN_WITH_GARVIDEX_LOCOPTS_USERSETTINGS_LEAVE_MAPPINGS_NOTES, _
                            False, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If
                ' Restore progress rises in steps of 13 (13, 26, ... 78), then stops at 90 after
                ' the seventh call, leaving room for the user-type refresh that follows.
                SetProgress(13)
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Restore(Me, str_Email, _
                                str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.STAFF, _
                                False, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If
                SetProgress(26)
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Restore(Me, str_Email, _
                            str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.ACCRUALS_AVAILABILITY_SMS_RECEIVED, _
                            False, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If
                SetProgress(39)
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Restore(Me, str_Email, str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.CLOCKTIMES, _
                                False, False) Then

                    pbrMain.Visible = False
                    Exit Sub
                End If
                SetProgress(52)
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Restore(Me, str_Email, _
                            str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.PAYDETAILS_PAYGROUPS_PUBHOLS_LOCHOLS, _
                            False, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If
                SetProgress(65)
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Restore(Me, str_Email, _
                            str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.TIMESHEETS_PAYSHEETS, _
                            False, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If
                SetProgress(78)
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.Restore(Me, str_Email, _
                                str_Password, str_MasqueradeAs, str_SelectedDate, ObsaTo.Core.BackupCollection.MUST_END_WITH_ROSTERS_ROTATIONS_TEMPLATES_PUBLISHED, _
                                True, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If
                pbrMain.Value = 90

                Dim tmpAuth As SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails = Nothing

                ' Fetches the auth details again after the restore. Only the first item's UserType
                ' is read below, so the call is expected to return at least one item.
                If Not SecurityUtilsv2_0.modAPISecurityv2_0.GetAPIKeysAndSecrets(Me, str_Email, str_Password, str_MasqueradeAs, "", tmpAuth, True, False) Then
                    pbrMain.Visible = False
                    Exit Sub
                End If

                ' The restored user type is stored between a read and a write of the location
                ' settings.
                _comodSerialise.ReadLocationSettings()
                _comodFiles.AppCredentials.UserType = tmpAuth.Items(0).UserType
                _comodSerialise.WriteLocationSettings()

                ' A non-demo user type finishes here. The demo type goes through SetupDemoAccount,
                ' and the form closes with retCloseApp set whether or not that setup succeeds.
                If tmpAuth.Items(0).UserType <> SecurityUtilsv2_0.UserType.DEMO_BRIDATO Then
                    pbrMain.Value = 100
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Restore Successful!", MsgBoxStyle.OkOnly, Nothing)
                    retCloseApp = True
                    Me.Close()
                Else
                    Dim strError As String = ""
                    ' On success SetupDemoAccount shows its own message, so only the failure path
                    ' shows one here. The error text is included when it is not empty.
                    If Not SetupDemoAccount(strError) Then
                        pbrMain.Value = 100
                        If strError = "" Then
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
                        Else
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & strError & "", MsgBoxStyle.OkOnly, Nothing)
                        End If
                    End If
                    retCloseApp = True
                    Me.Close()
                End If
                pbrMain.Visible = False

            End If
        Finally
            bRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Finds or assigns an active staff record for the signed-in email in one of the account's
    ''' locations, then sends that location, the site and the staff id through the Sportal commands.
    ''' It returns False early, with strError from the failing call, when any API call fails or no
    ''' location yields a record. Otherwise it returns True only if the Sportal staff update
    ''' reported success.
    ''' </summary>
    Private Function SetupDemoAccount(ByRef strError As String) As Boolean
        Dim strSiteName As String = ""
        Dim strLocationName As String = ""
        Dim strDemoPassword As String = ""
        Dim lMongoId As Long = -1
        Dim tmpAuth As SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails = Nothing

        ' Same request as in the Done handler, except that the first of the two trailing flags is
        ' False here.
        If Not SecurityUtilsv2_0.modAPISecurityv2_0.GetAPIKeysAndSecrets(Me, str_Email, str_Password, str_MasqueradeAs, "", tmpAuth, False, False) Then
            Return False
        End If

        ' The outer loop does not stop after a match. When several locations produce a staff
        ' record, the values from the last of them are kept.
        For iLoc As Integer = 0 To tmpAuth.Items.Count - 1
            With tmpAuth.Items(iLoc)
                ' Each location gets its own API client built from its key and secret. It is
                ' routed to the testing server when testing mode is on, and the routing server is
                ' then set from the configured address.
                Dim oAPI As New ObsaTo.Core(False, .APIKey, .APISecret, 0, False, "")
                If _comodMain.gbTestingMode Then
                    oAPI.RouteToTestingServer()
                End If
                oAPI.SetRoutingServer(False, _comodMain.gsApiServer)

                Dim tmpSettings As ObsaTo.Core.GarviDexSettings = Nothing
                If Not oAPI.GetGarviDexSettings(.Name, tmpSettings, strError) Then
                    Return False
                End If

                ' A location is skipped only when both flags are True: payroll is centralised and
                ' this location is the payroll bureau.
                If Not (tmpSettings.CentralisedPayrollBureau AndAlso tmpSettings.ThisLocationIsPayrollBureau) Then
                    Dim tmpOldStaff As ObsaTo.Core.StaffList = Nothing
                    Dim tmpNewStaff As ObsaTo.Core.StaffList = Nothing
                    If Not oAPI.GetStaff(.Name, tmpOldStaff, tmpNewStaff, strError) Then
                        Return False
                    End If

                    Dim bFound As Boolean = False
                    ' First pass: pick the first staff member with no termination date whose email
                    ' equals the login email exactly.
                    For iStaff As Integer = 0 To tmpNewStaff.Items.Count - 1
                        If Not tmpNewStaff.Items(iStaff).TerminationDate.[Set] Then
                            If tmpNewStaff.Items(iStaff).Email = str_Email Then
                                lMongoId = tmpNewStaff.Items(iStaff).Mongo_Id
                                ' Takes the first site's full name, so the settings must list at
                                ' least one site.
                                strSiteName = tmpSettings.Sites(0).FullSiteName
                                strLocationName = .Name
                                bFound = True
                                Exit For
                            End If
                        End If
                    Next

                    ' Second pass, used when no match was found. It turns each active staff member
                    ' in turn into the login user and sends the whole list. Example: if the update
                    ' with item 0 fails, item 0's six fields are put back and item 1 is tried, so
                    ' each attempt changes only one record.
                    If Not bFound Then
                        For iNew As Integer = 0 To tmpNewStaff.Items.Count - 1
                            If Not tmpNewStaff.Items(iNew).TerminationDate.[Set] Then
                                Dim bOldAllowMobileClock = tmpNewStaff.Items(iNew).AllowMobileClock
                                Dim strOldMobileClockUsername = tmpNewStaff.Items(iNew).MobileClockUsername
                                Dim strOldEmail = tmpNewStaff.Items(iNew).Email
                                Dim strOldFirstName = tmpNewStaff.Items(iNew).FirstName
                                Dim strOldSurname = tmpNewStaff.Items(iNew).Surname
                                Dim bOldUseLogBook = tmpNewStaff.Items(iNew).UseLogBook
                                tmpNewStaff.Items(iNew).AllowMobileClock = True
                                tmpNewStaff.Items(iNew).MobileClockUsername = str_Email
                                tmpNewStaff.Items(iNew).Email = str_Email
                                tmpNewStaff.Items(iNew).FirstName = ""
                                tmpNewStaff.Items(iNew).Surname = ""
                                tmpNewStaff.Items(iNew).UseLogBook = True
                                ' The list as fetched and the edited list are both sent, along
                                ' with a refresh object built with False and an empty string list.
                                ' The loop stops at the first accepted update.
                                If oAPI.UpdateStaff("", .Name, tmpOldStaff, tmpNewStaff, New ObsaTo.Core.LocalCopyRefresh(False), New List(Of String), strError) Then
                                    lMongoId = tmpNewStaff.Items(iNew).Mongo_Id
                                    strSiteName = tmpSettings.Sites(0).FullSiteName
                                    strLocationName = .Name
                                    Exit For
                                End If
                                tmpNewStaff.Items(iNew).AllowMobileClock = bOldAllowMobileClock
                                tmpNewStaff.Items(iNew).MobileClockUsername = strOldMobileClockUsername
                                tmpNewStaff.Items(iNew).Email = strOldEmail
                                tmpNewStaff.Items(iNew).FirstName = strOldFirstName
                                tmpNewStaff.Items(iNew).Surname = strOldSurname
                                tmpNewStaff.Items(iNew).UseLogBook = bOldUseLogBook
                            End If
                        Next
                    End If
                End If
            End With
        Next

        ' No location produced a staff record, so there is nothing to set up; strError is cleared
        ' before returning False.
        If strLocationName = "" Then
            strError = ""
            Return False
        End If

        Dim oUtils As New Utils()

        ' Every value placed in these command strings goes through EscapeSql first, and the code
        ' and id values below are also wrapped with Squote.
        modSportal.Run_SportalSqlCmd("".Replace("", oUtils.EscapeSql(strLocationName)))

        modSportal.Run_SportalSqlCmd("" & _
                                     "" & _
                                     "" & _
                                     "" & _
                                     "" & _
                                     "" & _
                                     "" & _
                                     "" & _
                                     "" & _
                                     "" & oUtils.EscapeSql(strSiteName) & "" & _
                                     "" & oUtils.EscapeSql(strSiteName) & "" & _
                                     "" & oUtils.EscapeSql(modSportal.SiteCodeForSportal()) & "" & _
                                     "" & _
                                     "" & _
                                     "" & oUtils.EscapeSql(modSportal.SiteCodeForSportal()) & "")

        ' The site settings are sent under the same site code that the commands use.
        modSportal.SendSiteSettings(modSportal.SiteCodeForSportal(), _comodFiles.SiteSettings)

        Dim bUpdateOK As Boolean = False
        Dim strUpdateError As String = ""
        ' The staff update runs as the ProgressDlg's work delegate. Its result reaches this method
        ' through the two captured locals, which are read only after ShowDialog returns.
        Dim tsUpdate As Threading.ThreadStart = Sub()
                                                     bUpdateOK = modSportal.Send_UpdateStaffForSportal(modSportal.SiteCodeForSportal(), strUpdateError)
                                                 End Sub
        Dim frmProgress As Form = New ProgressDlg("", tsUpdate, True)
        Helpers2.SkinModule.SkinFormAndFitScreen(frmProgress, True)
        frmProgress.ShowDialog()
        ' strError is overwritten only when the update failed; otherwise it keeps whatever the
        ' earlier API calls left in it.
        If Not bUpdateOK Then strError = strUpdateError

        ' These three commands run whether or not the staff update succeeded. They are keyed by
        ' the login email, the site code and the chosen staff record's id.
        modSportal.Run_SportalSqlCmd("" & "" & oUtils.EscapeSql(str_Email) & "")

        modSportal.Run_SportalSqlCmd("" & "" & oUtils.EscapeSql(str_Email) & "" & _
                                     "" & oUtils.Squote(oUtils.EscapeSql(modSportal.SiteCodeForSportal())) & _
                                     "" & oUtils.Squote(oUtils.EscapeSql(CStr(lMongoId))))

        modSportal.Run_SportalSqlCmd("" & "" & _
                                     "" & oUtils.Squote(oUtils.EscapeSql(modSportal.SiteCodeForSportal())) & _
                                     "" & oUtils.Squote(oUtils.EscapeSql(CStr(lMongoId))))

        ' Only a successful Sportal staff update leads to the success message and a True result.
        If bUpdateOK Then
            pbrMain.Value = 100
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & str_Email & "" & strDemoPassword & "", MsgBoxStyle.OkOnly, Nothing)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Sets, repaints and pumps messages so the bar visibly moves between long calls on the UI
    ''' thread. This pumping is also why bRunning is needed.
    ''' </summary>
    Private Sub SetProgress(iValue As Integer)
        pbrMain.Value = iValue
        pbrMain.Refresh()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Loads the list after the form is visible, so API dialogs opened with this form as owner have
    ''' a shown parent. If the call fails, the list stays empty and Done only shows its message.
    ''' </summary>
    Private Sub frmNewLookBackup_API_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim tmpList As SecurityUtilsv2_0.modAPISecurityv2_0.BackupList = Nothing
        If SecurityUtilsv2_0.modAPISecurityv2_0.GetBackupList(Me, str_Email, str_Password, str_MasqueradeAs, tmpList, True, False) Then
            ' For an empty list maxidx is -1, so the loop body never runs; names are added in the
            ' order the API returns them.
            Dim maxidx As Integer = tmpList.Items.Count - 1

            Dim idx As Integer = 0
            While idx <= maxidx

                lvwMain.Items.Add(tmpList.Items(idx).BackupSetName)

                idx = idx + 1
            End While
        End If
    End Sub

End Class
End Namespace
