' Rebuilds the options drop-down on the main form to suit the current view mode, then shows or
' hides it. Mode 2 lists fixed resource-text choices and selects one according to _alertLoadState.
' Mode 3 lists the departments the logged-in user may see and restores the remembered end-of-day
' selection, as ticks or as a single choice. Mode 4 lists payroll sites or two fixed entries, and
' every other mode hides the combo. All of these read site, access and location settings from
' _comodFiles, and mode 3 loads location options before it reads the remembered departments.
Namespace WelroDex
    Partial Public Class frmNewLookMain
        Inherits Form

#Region "Departments"
        ''' <summary>
        ''' The other flag matters only in mode 3, where it lets the department list appear when the
        ''' departments feature is configured even though end of day is not by department.
        ''' </summary>
        Private Sub RefreshOptionsView(Optional other As Boolean = False)
            ' Checkboxes are switched off first, so only the multi-department branch of mode 3
            ' turns them back on.
            DirectCast(GetOptionsCombo(Me), NewCombo).CheckBoxes = False

            Select Case _viewMode
                Case 2
                    DirectCast(GetItems(cboOptions), ComboBox.ObjectCollection).Clear()

                    ' Only states 0, 1, 2 and 13 get this base list, whose last two entries depend
                    ' on site settings; states 3 to 12 rely on PopulateSalesOptions below to fill
                    ' the items.
                    Select Case _alertLoadState
                        Case 0, 1, 2, 13
                            AddItem(DirectCast(GetOptionsCombo(Me), ComboBox).Items, GetResourceByIndex(880620))
                            AddItem(GetItems(GetOptionsCombo(Me)), GetResourceByIndex(880638))
                            If _comodFiles.SiteSettings.RotatingRosters.Use Then
                                AddItem(DirectCast(GetOptionsCombo(Me), ComboBox).Items, GetResourceByIndex(880660))
                            End If
                            If _comodFiles.SiteSettings.LeaveTemplate.Use Then
                                AddItem(GetItems(GetOptionsCombo(Me)), GetResourceByIndex(880682))
                            End If
                    End Select

                    ' States 3 to 6 call PopulateSalesOptions(False, False), 7 to 9 set the first
                    ' flag, and 10 to 12 set the second. For example, state 8 fills with (True,
                    ' False) and then shows resource 880528. Any state outside 0 to 13 leaves the
                    ' text unchanged.
                    Select Case _alertLoadState
                        Case 0
                            DirectCast(GetOptionsCombo(Me), NewCombo).Text = StringTable.StringTable.GetMessageText(880620)
                        Case 1
                            SetComboText(GetOptionsCombo(Me), GetResourceByIndex(880638))
                        Case 2
                            cboOptions.Text = CStr(GetResourceByIndex(880660))
                        Case 3
                            PopulateSalesOptions(False, False)
                            SetComboText(cboOptions, StringTable.StringTable.GetMessageText(880472))
                        Case 4
                            PopulateSalesOptions(False, False)
                            SetComboText(GetOptionsCombo(Me), GetResourceByIndex(880528))
                        Case 5
                            PopulateSalesOptions(False, False)
                            cboOptions.Text = CStr(GetResourceByIndex(880544))
                        Case 6
                            PopulateSalesOptions(False, False)
                            DirectCast(GetOptionsCombo(Me), NewCombo).Text = CStr(GetResourceByIndex(880556))
                        Case 7
                            PopulateSalesOptions(True, False)
                            SetComboText(GetOptionsCombo(Me), GetResourceByIndex(880488))
                        Case 8
                            PopulateSalesOptions(True, False)
                            SetComboText(GetOptionsCombo(Me), GetResourceByIndex(880528))
                        Case 9
                            PopulateSalesOptions(True, False)
                            SetComboText(GetOptionsCombo(Me), GetResourceByIndex(880556))
                        Case 10
                            PopulateSalesOptions(False, True)
                            SetComboText(GetOptionsCombo(Me), GetResourceByIndex(880508))
                        Case 11
                            PopulateSalesOptions(False, True)
                            SetComboText(GetOptionsCombo(Me), GetResourceByIndex(880528))
                        Case 12
                            PopulateSalesOptions(False, True)
                            SetComboText(GetOptionsCombo(Me), GetResourceByIndex(880556))
                        Case 13
                            SetComboText(cboOptions, GetResourceByIndex(880682))
                    End Select

                    ' In mode 2 the combo is shown whatever the state.
                    SetControlVisible(cboOptions, True)

                Case 3
                    ' In Normal display the combo is hidden and the method returns before
                    ' clearing, so the old items stay in it.
                    If _currentState = DisplayState.Normal Then
                        SetControlVisible(GetOptionsCombo(Me), False)
                        Return
                    End If

                    ClearItems(GetItems(GetOptionsCombo(Me)))

                    ' Departments are listed when end of day is by department, or when the caller
                    ' passes other and the departments feature is in use with at least one item.
                    If _comodFiles.GarviDex.EndOfDayByDepartment OrElse (other AndAlso _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0) Then
                        ' Location options are read here because the remembered department values
                        ' used below come from them.
                        _comodSerialise.ReadLocOpts(Me, "", "")

                        ' Ticking is enabled only for multi-department rosters when sites do not
                        ' want single select. At-least-one is not enforced by the combo; the code
                        ' below ticks the first item itself.
                        If _comodFiles.GlobalSettings.Roster.MultiDepts AndAlso Not SitesWantSingleSelect() Then
                            SetComboCheckBoxes(GetOptionsCombo(Me), True)
                            SetComboForceAtLeastOneCheck(GetOptionsCombo(Me), False)
                        End If

                        ' The all-departments entry goes in only when multi-department rosters are
                        ' off, _addAllDepartments is set and the access flag allows it.
                        If Not _comodFiles.GlobalSettings.Roster.MultiDepts AndAlso _addAllDepartments AndAlso GetAllDepartmentsFlag(_comodFiles.Access) Then
                            AddItem(GetItems(cboOptions), GetResourceByIndex(211430))
                        End If

                        For m As Integer = 0 To GetDepartmentCount(_comodFiles.GarviDex.Departments) - 1
                            ' A department is listed if restriction is off, the user is a system
                            ' engineer, the user's accessible list is empty, or that list holds
                            ' its name. For example, a restricted user whose list holds only "Bar"
                            ' sees just Bar, plus any all-departments entry.
                            If Not GetRestrictDepartments(_comodFiles.Access) _
                                OrElse GetSystemEngineerFlag(_comodFiles.Access) _
                                OrElse GetStringCount(_comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments) = 0 _
                                OrElse _comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments.Contains(_comodFiles.GarviDex.Departments(m).Name) Then
                                AddItem(GetItems(cboOptions), _comodFiles.GarviDex.Departments(m).Name)
                            End If
                        Next

                        ' The combo is visible only if at least one item was added.
                        SetControlVisible(cboOptions, GetItemCount(GetItems(cboOptions)) > 0)

                        ' When the remembered list is empty, a non-empty single remembered
                        ' department is copied into it, so the code below only has to read the
                        ' list.
                        If GetStringCount(_comodFiles.LocOpts.Time.LastSelectedEndOfDayDepartments) = 0 Then
                            If _comodFiles.LocOpts.Time.LastSelectedEndOfDayDepartment <> "" Then
                                _comodFiles.LocOpts.Time.LastSelectedEndOfDayDepartments.Add(_comodFiles.LocOpts.Time.LastSelectedEndOfDayDepartment)
                            End If
                        End If

                        If _comodFiles.GlobalSettings.Roster.MultiDepts AndAlso Not SitesWantSingleSelect() Then
                            ' _isDirty stays True while the remembered items are ticked and is
                            ' cleared before SwitchSelectedDepartments, so that call runs with it
                            ' False.
                            _isDirty = True

                            ' Every remembered department found in the list is ticked.
                            For q As Integer = 0 To GetItemCount(GetItems(GetOptionsCombo(Me))) - 1
                                If _comodFiles.LocOpts.Time.LastSelectedEndOfDayDepartments.Contains(CStr(GetItemAt(DirectCast(GetOptionsCombo(Me), ComboBox).Items, q))) Then
                                    SetComboItemChecked(GetOptionsCombo(Me), q, True)
                                End If
                            Next

                            ' If no remembered department matched, the first item is ticked so the
                            ' selection is never empty while items exist.
                            If GetStringCount(cboOptions.CheckedItems) = 0 Then
                                If GetItemCount(cboOptions.Items) > 0 Then
                                    SetComboItemChecked(GetOptionsCombo(Me), 0, True)
                                End If
                            End If

                            _isDirty = False
                            SwitchSelectedDepartments()
                        Else
                            ' Single-select uses the first remembered department if it is in the
                            ' list, otherwise it selects the first item, which may be the
                            ' all-departments entry.
                            If GetStringCount(_comodFiles.LocOpts.Time.LastSelectedEndOfDayDepartments) > 0 AndAlso DirectCast(GetOptionsCombo(Me), ComboBox).Items.Contains(_comodFiles.LocOpts.Time.LastSelectedEndOfDayDepartments(0)) Then
                                cboOptions.Text = _comodFiles.LocOpts.Time.LastSelectedEndOfDayDepartments(0)
                            ElseIf GetItemCount(DirectCast(GetOptionsCombo(Me), ComboBox).Items) > 0 Then
                                SetSelectedIndex(GetOptionsCombo(Me), 0)
                            End If
                        End If
                    Else
                        ' With no department list, a single blank item is selected and the combo
                        ' is hidden.
                        AddItem(GetItems(GetOptionsCombo(Me)), "")
                        SetSelectedIndex(cboOptions, 0)
                        DirectCast(GetOptionsCombo(Me), Control).Visible = False
                    End If

                Case 4
                    ' Mode 4 applies only to a centralised payroll bureau; otherwise the combo is
                    ' hidden.
                    If Not _comodFiles.GarviDex.CentralisedPayrollBureau Then
                        SetControlVisible(GetOptionsCombo(Me), False)
                        Return
                    End If

                    DirectCast(GetOptionsCombo(Me), ComboBox).Items.Clear()

                    If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                        ' Each site becomes an OptionItem of its name, full name and
                        ' separate-payroll flag. The sites are sorted by display name before being
                        ' added.
                        Dim Items As New List(Of OptionItem)

                        For CurI As Integer = 0 To GetSiteCount2(_comodFiles.GarviDex.Sites) - 1
                            With _comodFiles.GarviDex.Sites(CurI)
                                Items.Add(New OptionItem(.SiteName, .FullSiteName, .SeparatePayrollForMainSite))
                            End With
                        Next

                        Items.Sort(AddressOf DisplayNameComparer.Default.CompareByDisplayName)

                        For idx As Integer = 0 To GetEntryCount(Items) - 1
                            AddItem(cboOptions.Items, Items(idx))
                        Next

                        ' Any exception from applying the remembered store is ignored; if nothing
                        ' got selected, the check below falls back to the first site.
                        Try
                            SetComboText(GetOptionsCombo(Me), _comodFiles.LocOpts.Control.LastSelectedStore)
                        Catch ex As Exception
                        End Try

                        If GetSelectedIndex(cboOptions) = -1 Then
                            SetSelectedIndex(GetOptionsCombo(Me), 0)
                        End If
                    Else
                        ' Locations that are not the bureau get two fixed entries, and the first
                        ' one is shown.
                        cboOptions.Items.Add(StringTable.StringTable.GetMessageText(880714))
                        cboOptions.Items.Add(GetResourceByIndex(880728))
                        SetComboText(GetOptionsCombo(Me), GetResourceByIndex(880714))
                    End If

                    DirectCast(GetOptionsCombo(Me), Control).Visible = True

                Case Else
                    ' Every other view mode simply hides the combo.
                    SetControlVisible(cboOptions, False)
            End Select
        End Sub
#End Region

    End Class
End Namespace
