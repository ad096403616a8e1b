' Provides the roster form's delete action, dialog launchers, first-load option handling, header
' text and window-position saving. The delete handler first chooses between a partial delete,
' which removes only the splits for `_selectedDepartments`, and a full delete. A full delete
' confirms with the user, removes matching files and the finalised-roster entry, deletes through
' the roster or template API, and republishes when the roster is still valid. Both paths can send
' a change email and then either flag reloading or reset the form. All members share
' `_comodFiles`, `_currentRoster2` and the `_isLoading` flag.
Imports WelroDex
Imports ObsaTo.Core

Namespace RosterForms
    Partial Friend Class RosterForm
        Inherits Form

        Private Sub OnDeleteClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
            Dim message As String
            Dim filePattern As String
            Dim index As Integer
            Dim departments As List(Of String)
            Dim deptIndex As Integer
            Dim deptName As String
            Dim i As Integer
            Dim publishedDept As String
            Dim isValid As Boolean
            Dim partialSelection As Boolean

            ' A partial delete happens only when the checklist is visible. Its item count must
            ' differ from the department count plus one, or some items are checked but the checked
            ' count minus one differs from the department count. With 5 departments, 6 items and 3
            ' checked, 2 is not 5, so the delete is partial; with all 6 checked it is full, and
            ' with none checked it is full.
            partialSelection = False
            If IsControlVisible(UctComboboxChecklist1) Then
                If GetListItemCount(UctComboboxChecklist1.Items) <> _comodFiles.Depts.Items.Count + 1 Then
                    partialSelection = True
                ElseIf GetCheckedItems(GetDepartmentChecklist(Me)).Count <> 0 AndAlso GetCheckedItemCount(GetDepartmentChecklist(Me).CheckedItems) - 1 <> GetDepartmentCount(_comodFiles.Depts.Items) Then
                    partialSelection = True
                End If
            End If

            message = ""
            filePattern = ""

            If partialSelection Then
                ' The text depends on whether the roster is fortnightly and includes the formatted
                ' roster date. For non-normal roster types it is replaced by text built around the
                ' department filter.
                message = ConvertToString(ConcatObjects(LoadResourceString(779716) & SelectByCondition(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(125882), LoadResourceString(125904)), StringTable.StringTable.GetMessageText(237334)) & FormatValue(App.RosterHelpers.RosterDate, LoadResourceString(22826)))
                If App.RosterHelpers.RosterType <> modEnums.enumRosterType.NORMAL_ROSTER Then
                    message = ConcatThreeStrings(StringTable.StringTable.GetMessageText(779904), App.RosterHelpers.DepartmentFilter, LoadResourceString(780096))
                End If
                ' With the second button as default, a stray Enter answers No, and No returns
                ' before anything is changed.
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, message, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, LoadResourceString(780122)) = System.Windows.Forms.DialogResult.No Then
                    Return
                End If
            Else
                If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                    ' The pattern is the formatted roster date plus a suffix. Matching files in
                    ' this user's roster folder are removed, and any exception is swallowed so the
                    ' delete still continues.
                    filePattern = ConcatTwoStrings(FormatValue(App.RosterHelpers.RosterDate, LoadResourceString(12760)), StringTable.StringTable.GetMessageText(779704))
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, ConvertToString(ConcatObjects(ConcatObjects(ConcatObjects(StringTable.StringTable.GetMessageText(780142), SelectByCondition(_comodFiles.GarviDex.FortnightlyRoster, LoadResourceString(125882), StringTable.StringTable.GetMessageText(125904))) & StringTable.StringTable.GetMessageText(237334), FormatValue(App.RosterHelpers.RosterDate, LoadResourceString(22826))), LoadResourceString(17374))), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = System.Windows.Forms.DialogResult.No Then
                        Return
                    End If
                    Try
                        DeleteFilesMatching(_comodFiles.Paths.Roster(GetSessionHost(), WelroDex.Cloud.Session.modSession.Username), filePattern)
                    Catch ex As Exception
                    End Try
                Else
                    ' Template deletes match files by the department filter instead of the date.
                    filePattern = ConcatTwoStrings(App.RosterHelpers.DepartmentFilter, LoadResourceString(764628))
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, ConcatThreeStrings(LoadResourceString(780320), App.RosterHelpers.DepartmentFilter, LoadResourceString(780096)), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = System.Windows.Forms.DialogResult.No Then
                        Return
                    End If
                    Try
                        _comodMain.DeleteFiles(GetRosterPath(_comodFiles.Paths, GetSessionHost(), WelroDex.Cloud.Session.modSession.Username), filePattern)
                    Catch ex As Exception
                    End Try
                End If

                ' The loop walks backwards so `RemoveAt` cannot shift an unvisited entry. Exit For
                ' removes at most one match, the last one in the list.
                For index = _comodFiles.FinalisedRosters.Count - 1 To 0 Step -1
                    If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                        If CompareDates(_comodFiles.FinalisedRosters(index).RosterStartDate, App.RosterHelpers.RosterDate) = 0 Then
                            RemoveDateAt(_comodFiles.FinalisedRosters, index)
                            Exit For
                        End If
                    Else
                        If _comodFiles.FinalisedRosters(index).TemplateName = App.RosterHelpers.DepartmentFilter Then
                            _comodFiles.FinalisedRosters.RemoveAt(index)
                            Exit For
                        End If
                    End If
                Next
            End If

            If partialSelection Then
                ' Only the selected departments' splits are removed; files, APIs, publishing and
                ' unlocking are all skipped.
                GetRosterControl().ExtDeleteSplitsForDepartment(_selectedDepartments)
            Else
                ' Only the normal-roster branch can set this, so template deletes never republish.
                isValid = False
                If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                    RosterUtilsv2_0.modAPIRosterv2_0.Delete(Me, WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate, True)
                    _currentRoster2.Days = New Roster.DayList()
                    ' Validity is checked after the days are cleared, against `StaffRoster`.
                    isValid = IsRosterValid(StaffRoster)
                Else
                    RosterUtilsv2_0._Template.modAPITemplate.Delete(Me, WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.DepartmentFilter, True)
                    _currentRoster2.Days = New Roster.DayList()
                End If

                If isValid Then
                    departments = _comodFiles.Access.AccessibleDepartments()
                    ' When no departments are accessible, the list is filled with every department
                    ' name in `Depts`, skipping duplicates, so publishing covers them all.
                    If GetStringListCount(departments) = 0 Then
                        For deptIndex = 0 To _comodFiles.Depts.Items.Count - 1
                            deptName = _comodFiles.Depts.Items(deptIndex).Name
                            If Not departments.Contains(deptName) Then
                                departments.Add(deptName)
                            End If
                        Next
                    End If

                    ' Each department is added to `PublishedDepts` if absent; existing entries are
                    ' left in place.
                    For i = 0 To departments.Count - 1
                        publishedDept = departments(i)
                        If Not _currentRoster2.PublishedDepts.Contains(publishedDept) Then
                            AddUniqueItem(_currentRoster2.PublishedDepts, publishedDept)
                        End If
                    Next

                    ' The cleared roster is published for these departments before the stored
                    ' published snapshot for the date is deleted.
                    App.RosterHelpers.PublishRosterChanges(_currentRoster2, Nothing, departments)
                    DeletePublishedSnapshot(WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate)
                End If

                ' The roster file is deleted on both normal and template paths, and the roster is
                ' unlocked.
                DeleteRosterFile(False)
                App.RosterHelpers.IsLocked = False
            End If

            ' The change email is sent for partial and full deletes alike, whenever the global
            ' setting is on.
            If _comodFiles.GlobalSettings.Roster.EmailOnRosterChanges Then
                SendRosterChangeEmail(StaffRoster, _currentRoster2, _comodFiles.StaffAPI, True)
            End If

            If partialSelection Then
                ' After a partial delete the form is flagged as loading. A full delete instead
                ' resets the title, status text and layout and clears the flag.
                _isLoading = True
            Else
                Me.Text = BuildVersionInfo()
                GetStatusLink(Me).Text = ""
                SetControlText(GetStatusLabel(Me), "")
                ApplyThemeAndLayout()
                _isLoading = False
            End If
        End Sub

        Private Sub OpenUserSetup()
            ShowDialogOwned(New frmUserSetup(), Me)
            ' Site options are reloaded after the modal setup dialog closes, so changes made there
            ' take effect.
            LoadSiteOptions()
        End Sub

        Private Sub OpenAdmin()
            ShowDialogOwned(New frmAdmin(), Me)
        End Sub

        Private Sub ShowAlerts()
            ' Alert details are recomputed for a normal roster on every call and kept in
            ' `_alertDetails`. The dialog is disposed once its modal session ends.
            _alertDetails = modAlert.Alert(True, Nothing, modEnums.enumRosterType.NORMAL_ROSTER, Nothing, Nothing, Nothing)
            Dim objAlert As New frmAlerts(_alertDetails)
            ShowDialogOwned(objAlert, Me)
            objAlert.Dispose()
        End Sub

        Private Sub OnFormLoad(ByVal sender As Object, ByVal e As EventArgs)
            ' This runs only until `_isLoaded2` is set. It reads location options, records the
            ' by-employee checkbox, saves the layout, passes the checkbox state to the leave and
            ' pays views, and hides the date panel when rostering by employee.
            If Not _isLoaded2 Then
                _comodSerialise.ReadLocOpts(Me, "", "")
                _comodFiles.LocOpts.Roster.LastSelectedRosterByEmployee = IsCheckBoxChecked(chkRosterByEmployee)
                SaveFormLayout(Me)
                CType(GetFormInstance(Me), ILeaveView).ExtSetRosterByEmployee(GetRosterByEmployeeCheckBox(Me).Checked)
                SetPaysRosterByEmployee(GetPaysView(Me), GetRosterByEmployeeCheckBox(Me).Checked)
                SetControlVisible(pnlRosterDate, Not GetRosterByEmployeeCheckBox(Me).Checked)
            End If
        End Sub

        Private Sub SetHeaderText(ByVal headerText As String, ByVal dateText As String)
            GetHeaderLabel(Me).Text = headerText
            SetControlText(lblDate, dateText)
        End Sub

        Private Sub SaveWindowPosition(ByVal sender As Object, ByVal e As EventArgs)
            ' The position is saved only when the form is visible and `_accrualsVisible` is set,
            ' and the right edge must be past zero. With Left -1200 and width 1000 the sum is
            ' -200, so nothing is saved.
            If Me.Visible AndAlso _accrualsVisible Then
                If GetControlLeft(Me) + GetControlWidth(Me) > 0 Then
                    ' Machine settings are reloaded before the new rectangle is set and written
                    ' back.
                    LoadMachineSettings()
                    _comodFiles.Machine.LastRosterWindowSize = New Rectangle(Me.Left, GetControlTop(Me), GetControlWidth(Me), GetControlHeight(Me))
                    _comodSerialise.WriteMachineSettings()
                End If
            End If
        End Sub

    End Class
End Namespace
