' Runs the main form's startup once it is first shown, then sets which navigation buttons are
' visible for bureau or normal mode. On the main site, the shown handler may first copy Ralderex
' settings from local options into the global POS interface settings. If a configuration file is
' then written and saved, it shows a message and closes the form, and the rest of startup is
' skipped. Otherwise it loads rosters, qualifications and site info behind a waiting overlay, and
' ApplyButtonPermissions sets button visibility. EnsureButtonCreated handles the button clicks and
' is also called directly to open a tab.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits Form

    Private Sub OnFormShown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Setting Normal first means the change to Maximized is a real state change, so it takes
        ' effect even if the window was already maximized.
        Me.WindowState = FormWindowState.Normal
        Me.WindowState = FormWindowState.Maximized

        Me.Invalidate()

        Dim PrevServerNm As String = ""
        Dim defPDfFN As String = ""
        Dim fn As String
        Dim rewriteFile As Boolean

        ' The POS and Ralderex setup below runs only when the default site is the main site; other
        ' sites go straight to loading data.
        If App.RosterHelpers.DefaultSiteName = _comodFiles.Access.MainSiteName Then
            _comodSerialise.ReadLocOpts(Me, "", "")

            PrevServerNm = ""

            If _comodFiles.LocOpts.UsingRalderex = True Then
                ' When the POS interface is already on, only the local flag is switched;
                ' UsingRalderex is True here, so ProcessSalesOnThisPC becomes True.
                If _comodFiles.LocOpts.ProcessSalesOnThisPC = False Then
                    If _comodFiles.GlobalSettings.UsingPOSInterface = True Then
                        _comodFiles.LocOpts.ProcessSalesOnThisPC = _comodFiles.LocOpts.UsingRalderex
                        SaveLocalOptions(Me)
                    ElseIf _comodFiles.GlobalSettings.POSInterfaceSettings.ServerName = "" Then
                        ' Global settings are read again before they are changed, so that values
                        ' already on file are kept apart from the fields set below.
                        _comodSerialise.ReadGlobalSettings(Me, True, True, True, False)

                        'This is a store, set the sales location so it begins reading data in realtime
                        _comodFiles.GlobalSettings.UsingPOSInterface = True
                        _comodFiles.GlobalSettings.POSInterfaceSettings.ServerName = _
                            _comodFiles.LocOpts.RalderexServerName
                        _comodFiles.GlobalSettings.POSInterfaceSettings.StoreCode = _
                            _comodFiles.LocOpts.RalderexStoreCode
                        _comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType = _
                            _comodFiles.LocOpts.SalesType

                        _comodFiles.LocOpts.ProcessSalesOnThisPC = _comodFiles.LocOpts.UsingRalderex
                        SaveLocalOptions(Me)
                    End If
                End If
            End If

            ' The server name is taken after the possible update above, so a store set up just now
            ' also goes on to the configuration step.
            PrevServerNm = _comodFiles.GlobalSettings.POSInterfaceSettings.ServerName

            If _comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType = modEnums.enmSalesType.RALDEREX Then
                If _comodFiles.GarviDex.UsingRalderex = True Then
                    If _comodFiles.LocOpts.ProcessSalesOnThisPC = True Then
                        If PrevServerNm <> "" Then

                            ' The path is built from a resource format string and the location of
                            ' the entry assembly.
                            defPDfFN = String.Format(CStr(GetResourceByIndex(781750)), System.Reflection.Assembly.GetEntryAssembly().Location)

                            rewriteFile = False

                            Try
                                ' Same path plus a suffix; this marker file is created with the
                                ' current time when it is missing, and a missing marker forces the
                                ' default file to be rewritten.
                                fn = String.Format(CStr(GetResourceByIndex(781750)), System.Reflection.Assembly.GetEntryAssembly().Location) & StringTable.GetMessageText(781774)

                                If My.Computer.FileSystem.GetFileInfo(fn).Exists = False Then
                                    rewriteFile = True
                                    My.Computer.FileSystem.WriteAllText(fn, Now.ToString(), False)
                                End If
                            Catch ex As Exception
                                ' Any failure while checking or writing the marker also forces a
                                ' rewrite, so the default file is rebuilt rather than left out of
                                ' date.
                                rewriteFile = True
                            End Try

                            If System.IO.File.Exists(defPDfFN) = False OrElse rewriteFile = True Then
                                ' CreateText overwrites any existing file with the text from
                                ' WriteText.
                                Using sw As System.IO.StreamWriter = System.IO.File.CreateText(defPDfFN)
                                    WriteText(sw, GetSharedInstance())
                                    sw.Close()
                                End Using
                            End If

                            ' When the save succeeds, the user is told and the form closes, and
                            ' none of the loading below runs.
                            If SaveConfiguration(defPDfFN) Then
                                ShowMessage(Me, GetResourceByIndex(781794), GetResourceByIndex(143256))
                                Me.Close()
                                Exit Sub
                            End If

                        End If
                    End If
                End If
            End If
        End If

        ' The overlay stays up while the data below loads and is removed when the Using block
        ' ends.
        Using _PB As New AppSettings.ControlHelpers.WaitingOverlay(Me)

            _comodSerialise.ReadFinalisedRosters(Nothing, False, True, True)

            If _comodFiles.GarviDex.AllowFinalisingRosters = False Then
                ' If finalising rosters is not allowed, the data just read is replaced by an empty
                ' collection.
                _comodFiles.FinalisedRosters = New clFinalisedRosters()
            End If

            _comodSerialise.ReadQualifications(Nothing, False, True, True)

            If _comodFiles.GarviDex.CentralisedPayrollBureau = False Then
                ' Only a payroll bureau location in a non-centralised setup also loads site info
                ' for the current roster user; site info for the session user is loaded next in
                ' every case.
                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then
                    modSportal.LoadSiteInfo(App.RosterHelpers.CurrentUsername, Nothing)
                End If
            End If

            modSportal.LoadSiteInfo(modSession.Username, Nothing)

            modSportal.Send_BridaToAudit(modSession.Username, CStr(ToText(GetUserName(_comodFiles.Access))), "", StringTable.GetMessageText(880350), StringTable.GetMessageText(779646), False)

            Dim isBureau As Boolean = _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau

            ' The two arguments are always opposites here, so ApplyButtonPermissions always takes
            ' its mode-switching branch from this call.
            ApplyButtonPermissions(Not isBureau, isBureau)

        End Using

        ' The auto-save check is skipped while an alert load is in progress.
        If _alertLoadState = AlertLoadState.None Then
            CheckAutoSaveRosterStatus()
        End If

        Dim pubHolMsg As String = ""

        ' The public holiday refresh prompt is offered only when a debugger is attached.
        If System.Diagnostics.Debugger.IsAttached Then
            If App.RosterHelpers.ShouldRefreshPubHols(pubHolMsg) Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, pubHolMsg & StringTable.GetMessageText(880392), MsgBoxStyle.YesNo, StringTable.GetMessageText(876862)) = DialogResult.Yes Then
                    ' The editor opened depends on whether public holidays are kept separately for
                    ' each area.
                    If _comodFiles.GarviDex.SeparatePubHolsByArea = True Then
                        Using f As New frmNewLookPubHolsArea()
                            f.ShowDialog(Me)
                        End Using
                    Else
                        Using f As New frmNewLookSettingsPublicHolidays("")
                            f.ShowDialog(Me)
                        End Using
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' When the two flags differ, it shows the bureau set of buttons or the normal set and opens
    ''' Payroll or Rosters. When they are equal, it only refreshes Payroll if that button is
    ''' selected. In both cases the buttons are laid out again at the end.
    ''' </summary>
    Private Sub ApplyButtonPermissions(ByVal normalMode As Boolean, ByVal bureauMode As Boolean)

        If normalMode <> bureauMode Then
            ' The bureau flags are checked again here, so the branch depends on the settings and
            ' not on which argument is True.
            If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then

                CType(GetCalendarNotify(Me), Control).Visible = False
                CType(GetNotifyIcon(Me), Control).Visible = False
                nfIconMesageCentre.Visible = False
                CType(GetRostersButton(Me), Control).Visible = False
                CType(GetTimesheetsButton(Me), Control).Visible = False
                CType(GetClockTimesLine(Me), Control).Visible = False
                CType(GetPayrollButton2(Me), Control).Visible = True

                ' Reports are shown unless access is denied, and admins and system engineers
                ' always see them.
                CType(GetReportsButton(Me), Control).Visible = Not _comodFiles.Access.Allowed(enumUserPerm.DENY_ACCESS_REPORT) _
                    OrElse _comodFiles.Access.IsAdmin() _
                    OrElse _comodFiles.Access.IsSystemEngineer

                nlbStaff.Visible = _comodFiles.Access.Allowed(enumUserPerm.MODIFY_STAFF_LIST)

                SetSelected(nlbPayroll)
                EnsureButtonCreated(nlbPayroll, New EventArgs())
            Else

                nnoCalendar.Visible = True
                nnoNotify.Visible = True
                nfIconMesageCentre.Visible = True
                CType(GetPayrollButton2(Me), Control).Visible = False
                CType(GetRostersButton(Me), Control).Visible = True
                CType(GetTimesheetsButton(Me), Control).Visible = True

                ' The clock times line needs the roster setting to be on and also the same
                ' permission rule used for reports.
                CType(GetClockTimesLine(Me), Control).Visible = _comodFiles.GarviDex.ShowClocktimesInRoster _
                    AndAlso (Not _comodFiles.Access.Allowed(enumUserPerm.DENY_MODIFY_CLOCK_TIMES) _
                    OrElse _comodFiles.Access.IsAdmin() _
                    OrElse _comodFiles.Access.IsSystemEngineer)

                nlbReports.Visible = Not _comodFiles.Access.Allowed(enumUserPerm.DENY_ACCESS_REPORT) _
                    OrElse _comodFiles.Access.IsAdmin() _
                    OrElse _comodFiles.Access.IsSystemEngineer

                nlbStaff.Visible = _comodFiles.Access.Allowed(enumUserPerm.MODIFY_STAFF_LIST)

                ' Undo and redo for rosters are set up only in normal mode, using a roster path
                ' built from the host and user name.
                _comodMain.rstUndoRedo = New clsUndoRedo(CStr(GetResourceByIndex(781730)), True, True, CStr(GetRosterPath(_comodFiles.Paths, GetSessionHost(), modSession.Username) & GetResourceByIndex(626416)))

                SetSelected(nlbRosters)
                ' Calling the click handler directly makes sure the selected tab's content is
                ' built.
                EnsureButtonCreated(nlbRosters, New EventArgs())
            End If
        ElseIf IsSelected(GetPayrollButton2(Me)) Then
            ' Nothing is passed as the previous button, so the Payroll button is matched again as
            ' if it were opened for the first time.
            FindMatchingButton(CType(GetPayrollButton2(Me), NewLineButton), Nothing)
        End If

        LayOutButtons()

    End Sub

    Private Sub EnsureButtonCreated(sender As Object, e As EventArgs) Handles nlbClockTimes.Click, nlbRosters.Click, nlbTimesheets.Click, nlbStaff.Click, nlbReports.Click, nlbDashboard.Click, nlbPayroll.Click
        ' A Static local keeps its value between calls to this handler. FindMatchingButton is
        ' called only when this value is Nothing or is not the clicked button.
        Static lastButton As NewLineButton = Nothing

        If lastButton Is Nothing OrElse Not lastButton.Equals(sender) Then
            FindMatchingButton(CType(sender, NewLineButton), lastButton)
        End If

    End Sub

End Class
End Namespace
