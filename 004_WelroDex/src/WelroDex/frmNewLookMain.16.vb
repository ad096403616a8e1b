' Handles the main form's new-look toolbar clicks and list-form events: the leave dialog, the
' options menu, the alerts dialog, and loading rosters from templates, rotations or leave
' templates. Most toolbar handlers call InitPayrollFormat first. It may step the alert or
' roster-edit state back and reload the main view, then rebuild either the payroll menu or the
' main menu. LoadRosterView swaps the main panel's content for a new roster editor under a waiting
' overlay. IsPayrollFormatSupported decides whether the menu builders enable payroll controls.
Imports WelroDex.Cloud
Imports WelroDex.Cloud.Session
Imports WelroDex.BackOffice
Imports WelroDex.BackOffice.SharpEvent.EventArgs
Imports WelroDex.MessageBox
Imports WelroDex.Transfer
Imports WelroDex.XMLFileTransfer

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits Form

#Region "Fields"

#End Region


#Region "Methods"

    Private Sub OpenLeaveForm(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nnoCalendar.Click
        ' Users with the leave-deny permission see a message and stop here unless they are admins,
        ' so admins get through despite the deny flag.
        If IsPermitted(_comodFiles.Access, enumUserPerm.DENY_ACCESS_LEAVE) Then
            If Not IsAdminUser(_comodFiles.Access) Then
                modMessageBox.Show(Me, Global.StringTable.StringTable.GetMessageText(777164), CStr(GetResourceByIndex(681770)), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If
        End If
        ' InitPayrollFormat runs before the modal leave dialog, and the menu is reconfigured only
        ' after that dialog closes.
        If Not IsNewLookEnabled() Then Exit Sub
        InitPayrollFormat()
        ShowDialogWithOwner(New frmNewLookLeave(), Me)
        ConfigureSportalMenu()
    End Sub

    Private Sub ShowContextMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nnoOptions.Click
        If Not IsNewLookEnabled() Then Exit Sub
        InitPayrollFormat()
        ' The menu opens at the options button's right edge, 5 pixels below the top of the options
        ' notify control.
        ShowContextMenu(GetRosterTag(Me), Me, New Point(GetRight(nnoOptions), GetTop(GetOptionsNotify(Me)) + 5), LeftRightAlignment.Left)
    End Sub

    Private Sub LoadSelectedLeaveTemplate(ByVal intNumber As Integer) Handles mfrmNewLookLeaveTemplateList.SelectedLeaveTemplate
        Dim strPrefix As String = Global.StringTable.StringTable.GetMessageText(837146)
        ' The file name joins a message-text prefix, a suffix that depends on whether rosters are
        ' fortnightly, and the template number as text.
        Dim objSuffix As Object = If(_comodFiles.GarviDex.FortnightlyRoster, GetResourceByIndex(246902), GetResourceByIndex(246926))
        LoadRosterFile(CStr(ConcatThreeStrings(strPrefix, objSuffix, ConvertIntToText(intNumber))), False)
    End Sub

    Private Sub ShowAlertsDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nnoNotify.Click
        ' The dialog shows the list last stored by RefreshAlerts. It is disposed explicitly
        ' because a form shown with ShowDialog is not disposed when it closes.
        Dim frmA As New frmNewLookAlerts(_alerts)
        frmA.ShowDialog(Me)
        frmA.Dispose()
    End Sub

    Private Sub LoadRosterView(ByVal blnOption1 As Boolean, ByVal blnOption2 As Boolean, ByVal blnOption3 As Boolean, ByVal blnOption4 As Boolean) Handles TemplateListForm.CreateClicked
        Dim lstFiles As List(Of String) = Nothing
        Dim frmDates As New Global.Models.RosterCopyForm(GetRosterFileDates(Me, Global.App.RosterHelpers.RosterDate, Global.App.RosterHelpers.IsLocked, , , , , True, , lstFiles),
                                                         Global.App.RosterHelpers.GetTemplateNames(Me, True), True, blnOption1, blnOption2, blnOption3, blnOption4, False)
        frmDates.ShowDialog(Me)
        ' When this flag is set after the dialog closes, the handler stops before touching the
        ' main panel.
        If frmDates._proceedWithSave Then Exit Sub

        ' The Using block disposes the overlay on every path out, including the early Exit Sub on
        ' a failed load.
        Using tx As New Global.AppSettings.ControlHelpers.WaitingOverlay(Me)
            If GetOpenRosterForm() IsNot Nothing Then
                CloseForm(GetRosterList(Me))
            End If
            OpenTemplateList(Me, Nothing)
            ' The panel is cleared and the old editor disposed before a new one is created, so the
            ' panel holds only the fresh roster view.
            CType(GetControls(GetMainPanel(Me)), Control.ControlCollection).Clear()
            DisposeOldUCTRosterControl()
            GetUCTRosterControl()
            ' Refreshes of the leave template list stay blocked while the template roster loads,
            ' and are unblocked only after a successful load.
            BlockRefresh(GetLeaveTemplateList(Me))
            AddControl(GetControls(GetMainPanel(Me)), GetRosterView())
            SetDock(GetRosterView(), DockStyle.Fill)

            Dim ctlEditor As Global.RosterForms2.RosterEditor = CType(GetRosterView(), Global.RosterForms2.RosterEditor)
            RefreshView(ctlEditor)
            ' If the load fails, the main view reloads and the handler exits, skipping the undo
            ' reset, the API send and making the view visible.
            If Not ctlEditor.LoadTemplateRoster(frmDates.TemplateName, frmDates._resetNames, frmDates.PreviousRosterDate, frmDates.CopyNames, frmDates._templateRadioSelected, frmDates.SelectedProfile) Then
                LoadMainView(Date.MinValue, Date.MinValue)
                Exit Sub
            End If

            ' Undo history is cleared only after a successful load, so it starts from the loaded
            ' template.
            ResetUndoRedo(_comodMain.rstUndoRedo)
            SendRosterToApi()
            CType(GetLeaveTemplateList(Me), Global.RosterForms.RosterForm.ILeaveView).UnblockCallsToRefreshMe(True)
            SetVisible(GetRosterView(), True)
        End Using

        ' This is set after the overlay is gone so the reload shows roster detail. A later
        ' InitPayrollFormat call moves this state on to the manager or roster menu.
        _alertLoadState = AlertLoadState.RosterDetail1
        LoadMainView(Date.MinValue, Date.MinValue)
    End Sub

    Private Sub LoadSelectedTemplate(ByVal strFile As String) Handles TemplateListForm.SelectedTemplate
        LoadRosterFile(strFile, False)
    End Sub

    Private Sub ShowSelectedRotation(ByVal intMonth As Integer) Handles RotationListForm.SelectedRotation
        ShowRosterMonth(intMonth, False)
    End Sub

    Private Sub RefreshAlerts(ByVal blnRefresh As Boolean, ByVal dtDate As Date, ByVal enmRosterType As modEnums.enumRosterType, ByVal rosterCl As clRoster, ByVal apiRoster1 As SolriNia.Core.Roster, ByVal apiRoster2 As ObsaTo.Core.Roster)
        ' The alert list is rebuilt from the roster helpers' current date and type plus the given
        ' rosters. The notify icon then shows the detail count.
        _alerts = modAlert.Alert(False, Global.App.RosterHelpers.RosterDate, Global.App.RosterHelpers.RosterType, rosterCl, apiRoster1, apiRoster2)
        SetCount(GetNotifyIcon(Me), GetAlertDetailCount(_alerts))
    End Sub

    Private Sub InitPayrollFormat()
        Dim blnClearControls As Boolean

        ' Only the alerts and roster-edit views trigger a reload. Each state is reset before LoadMainView so the
        ' reload sees the new value.
        Select Case _viewMode
            Case ViewMode.Alerts
                Select Case _alertLoadState
                    ' Any home detail state returns to Home.
                    Case AlertLoadState.HomeDetail1 To AlertLoadState.HomeDetail4
                        Using tx As New Global.AppSettings.ControlHelpers.WaitingOverlay(Me)
                            _alertLoadState = AlertLoadState.Home
                            LoadMainView(Date.MinValue, Date.MinValue)
                        End Using
                    ' Roster details move to the manager menu when the logged-in user contains the resource text,
                    ' otherwise to the roster menu.
                    Case AlertLoadState.RosterDetail1 To AlertLoadState.RosterDetail3
                        Using tx As New Global.AppSettings.ControlHelpers.WaitingOverlay(Me)
                            If ContainsText(_loggedInUser, GetResourceByIndex(837146)) Then
                                _alertLoadState = AlertLoadState.ManagerMenu
                            Else
                                _alertLoadState = AlertLoadState.RosterMenu
                            End If
                            LoadMainView(Date.MinValue, Date.MinValue)
                        End Using
                    Case AlertLoadState.StaffDetail1 To AlertLoadState.StaffDetail3
                        Using tx As New Global.AppSettings.ControlHelpers.WaitingOverlay(Me)
                            _alertLoadState = AlertLoadState.StaffMenu
                            LoadMainView(Date.MinValue, Date.MinValue)
                        End Using
                End Select
            Case ViewMode.RosterEdit
                ' In roster edit, a reload happens only while the display is still Loading, which
                ' moves it to Normal.
                If _currentState = DisplayState.Loading Then
                    Using tx As New Global.AppSettings.ControlHelpers.WaitingOverlay(Me)
                        _currentState = DisplayState.Normal
                        LoadMainView(Date.MinValue, Date.MinValue)
                    End Using
                End If
        End Select

        ' Payroll controls are enabled if the primary format is supported. With parallel payrolls,
        ' the parallel format is checked only when the primary fails, so either one is enough.
        blnClearControls = IsPayrollFormatSupported(_comodFiles.GarviDex.PayrollFormat)
        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            If Not blnClearControls Then
                blnClearControls = IsPayrollFormatSupported(_comodFiles.GarviDex.ParallelPayrollFormat)
            End If
        End If

        ' Only the bureau location of a centralised payroll bureau gets the payroll menu. Every
        ' other case builds the main menu.
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                BuildPayrollMenu(blnClearControls)
                Exit Sub
            End If
        End If
        BuildMainMenu(blnClearControls)
    End Sub

    Private Function IsPayrollFormatSupported(ByVal enmF As modEnums.enmPayrollFormat) As Boolean
        ' The result is decided in stages, and each later stage can override an earlier one.
        Dim blnResult As Boolean = True

        Select Case enmF
            Case modEnums.enmPayrollFormat.ATTACHE, modEnums.enmPayrollFormat.ATTACHE_BI
                blnResult = True
            Case Else
                ' For formats not listed above, the format's app info decides. If no app info is
                ' returned, the result is False.
                Dim _siteexchangeMB As PayrollExporter.IAppInfo = CType(ShowPayrollFormat(Me, enmF), PayrollExporter.IAppInfo)
                If _siteexchangeMB IsNot Nothing Then
                    blnResult = ShowDbSettingsButton(_siteexchangeMB)
                Else
                    blnResult = False
                End If
        End Select

        ' WAGEEASY is forced True, except at a non-bureau location under a centralised bureau.
        If Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            If enmF = modEnums.enmPayrollFormat.WAGEEASY Then blnResult = True
        End If

        Select Case enmF
            ' These three formats pass this stage whatever the earlier stages gave.
            Case modEnums.enmPayrollFormat.ACCRIVIA, modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS, modEnums.enmPayrollFormat.SYMPAC
                blnResult = True
        End Select

        ' This is the final override. Under a centralised bureau, a non-bureau location always
        ' gets False; for example, ATTACHE is set True above but False is returned.
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then Return False
        End If

        Return blnResult
    End Function

#End Region

End Class
End Namespace
