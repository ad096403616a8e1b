' Sets up the roster form's option controls and clears the current user's saved roster files.
' LoadSiteOptions shows or hides the sort, filter, department and sales controls based on the
' selected report radio, the site settings and the user's permissions. It also refills the sort
' list and builds the site filter from _sites. DeleteRosterFile records whether an auto-save is
' pending while holding the _pageState lock. When no save is pending, it removes up to three
' roster files kept under the session host and username.
Imports Microsoft.VisualBasic.FileIO

Namespace RosterForms
    Partial Friend Class RosterForm
        Inherits Form

        ''' <summary>
        ''' Can run more than once, because the sort and filter lists are cleared before they are
        ''' refilled.
        ''' </summary>
        Private Sub LoadSiteOptions()
            CType(GetSortComboBox(Me), Control).Visible = IsRadioChecked(GetDetailRadio(Me))
            btnPrint.Visible = True
            CType(GetRosterByEmployeeCheckBox(Me), Control).Visible = IsRadioChecked(GetDetailRadio(Me)) OrElse IsRadioChecked(radPays)
            CType(GetUndoButton(Me), Control).Visible = IsRadioChecked(radRoster)
            CType(GetRedoButton(Me), Control).Visible = IsRadioChecked(GetDetailRadio(Me))
            ' The coverage button needs three things: departments in use, at least one department
            ' item, and the ShowCoverage setting.
            CType(GetCoverageButton(Me), Control).Visible = WelroDex._comodFiles.Depts.Use AndAlso GetDepartmentCount(WelroDex._comodFiles.Depts.Items) > 0 AndAlso WelroDex._comodFiles.GarviDex.ShowCoverage

            ' With the sales radio checked, the department controls change only when sales are
            ' split by department at site level; otherwise they keep their earlier visibility.
            If IsRadioChecked(radSales) Then
                If WelroDex._comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                    CType(GetDeptLabel(Me), Control).Visible = GetDepartmentCount(WelroDex._comodFiles.GarviDex.Departments) > 0
                    CType(GetDepartmentComboBox(Me), Control).Visible = GetDepartmentCount(WelroDex._comodFiles.GarviDex.Departments) > 0
                End If
            Else
                CType(GetDeptLabel(Me), Control).Visible = GetDepartmentCount(WelroDex._comodFiles.GarviDex.Departments) > 0
                CType(GetDepartmentComboBox(Me), Control).Visible = GetDepartmentCount(WelroDex._comodFiles.GarviDex.Departments) > 0
            End If

            ' Two sort entries are added only when departments exist, so later entries move. The
            ' entry added right after that pair is at index 4 without departments and at index 6
            ' with them, giving 9 or 11 entries in all.
            CType(GetSortComboBox(Me), ComboBox).Items.Clear()
            cboSort.Items.Add(StringTable.StringTable.GetMessageText(619076))
            CType(GetSortComboBox(Me), ComboBox).Items.Add(StringTable.StringTable.GetMessageText(25432))
            CType(GetSortComboBox(Me), ComboBox).Items.Add(StringTable.StringTable.GetMessageText(245464))
            CType(GetSortComboBox(Me), ComboBox).Items.Add(LoadResourceString(257944))
            If GetDepartmentCount(WelroDex._comodFiles.GarviDex.Departments) > 0 Then
                cboSort.Items.Add(StringTable.StringTable.GetMessageText(776910))
                CType(GetSortComboBox(Me), ComboBox).Items.Add(StringTable.StringTable.GetMessageText(776950))
            End If
            CType(GetSortComboBox(Me), ComboBox).Items.Add(LoadResourceString(619120))
            CType(GetSortComboBox(Me), ComboBox).Items.Add(StringTable.StringTable.GetMessageText(619144))
            cboSort.Items.Add(StringTable.StringTable.GetMessageText(775768))
            CType(GetSortComboBox(Me), ComboBox).Items.Add(StringTable.StringTable.GetMessageText(304398))
            CType(GetSortComboBox(Me), ComboBox).Items.Add(LoadResourceString(776992))
            CType(GetSortComboBox(Me), ComboBox).SelectedIndex = 0

            ' The filter starts hidden and is shown later only when there is something to choose.
            CType(GetFilterComboBox(Me), Control).Visible = False
            ComboBox1.Items.Clear()

            ' Contains stops duplicates, so two sites with the same full name give one filter
            ' entry.
            For nIndex As Integer = 0 To _sites.Count - 1
                If Not CType(GetFilterComboBox(Me), ComboBox).Items.Contains(_sites(nIndex).FullSiteName) Then
                    CType(GetFilterComboBox(Me), ComboBox).Items.Add(_sites(nIndex).FullSiteName)
                End If
            Next

            ' The filter is shown only for two or more distinct site names. OnPeriodChanged is
            ' attached to the filter only after the default site name has been selected.
            If CType(GetFilterComboBox(Me), ComboBox).Items.Count > 1 Then
                CType(GetFilterComboBox(Me), Control).Visible = True
                DetachSelectedIndexChanged(ComboBox1, New EventHandler(AddressOf OnPeriodChanged))
                CType(GetFilterComboBox(Me), ComboBox).SelectedItem = App.RosterHelpers.DefaultSiteName
                AddHandler CType(GetFilterComboBox(Me), ComboBox).SelectedIndexChanged, AddressOf OnPeriodChanged
            End If

            ' The sales radio can appear when sales are shown, or when cost centres are used and
            ' sales are forced by cost centre. Even then, it needs the SHOW_SALES_PERCENTAGE
            ' permission.
            If WelroDex._comodFiles.SiteSettings.ShowSales OrElse (WelroDex._comodFiles.GarviDex.UseCostCentres AndAlso WelroDex._comodFiles.GarviDex.ForceSalesByCostCentre) Then
                radSales.Visible = IsActionAllowed(WelroDex._comodFiles.Access, WelroDex.enumUserPerm.SHOW_SALES_PERCENTAGE)
            Else
                CType(GetSalesOptionControl(Me), Control).Visible = False
            End If

            ' Uses the raw site count, not the number of distinct names, so two sites with the
            ' same name still get the taller panel.
            If _sites.Count > 1 Then
                pnlDepartment.Height = 55
            Else
                CType(GetDepartmentPanel(Me), Control).Height = 30
            End If
        End Sub

        ''' <summary>
        ''' The lock on _pageState keeps the flag update and any deletions together, so they do not
        ''' interleave with other code that locks the same object.
        ''' </summary>
        Private Sub DeleteRosterFile(pending As Boolean)
            SyncLock _pageState
                _autoSavePending = pending
                ' Passing True only sets the flag and leaves every file in place.
                If Not _autoSavePending Then
                    ' Each file is checked before it is deleted. A failed delete is caught and
                    ' ignored, so the remaining files are still tried.
                    If My.Computer.FileSystem.FileExists(WelroDex._comodFiles.Paths.Roster(CStr(GetSessionHost()), WelroDex.Cloud.Session.modSession.Username) & LoadResourceString(777048)) Then
                        Try
                            ' Files go to the Recycle Bin, and with OnlyErrorDialogs the file
                            ' system may still show an error dialog.
                            My.Computer.FileSystem.DeleteFile(WelroDex._comodFiles.Paths.Roster(CStr(GetSessionHost()), WelroDex.Cloud.Session.modSession.Username) & CStr(LoadResourceString(777048)), UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin)
                        Catch ex As Exception
                        End Try
                    End If

                    If My.Computer.FileSystem.FileExists(WelroDex._comodFiles.Paths.Roster(CStr(GetSessionHost()), WelroDex.Cloud.Session.modSession.Username) & LoadResourceString(777078)) Then
                        Try
                            My.Computer.FileSystem.DeleteFile(WelroDex._comodFiles.Paths.Roster(CStr(GetSessionHost()), WelroDex.Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(777078), UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin)
                        Catch ex As Exception
                        End Try
                    End If

                    If My.Computer.FileSystem.FileExists(WelroDex._comodFiles.Paths.Roster(CStr(GetSessionHost()), WelroDex.Cloud.Session.modSession.Username) & LoadResourceString(777108)) Then
                        Try
                            My.Computer.FileSystem.DeleteFile(WelroDex._comodFiles.Paths.Roster(CStr(GetSessionHost()), WelroDex.Cloud.Session.modSession.Username) & LoadResourceString(777108), UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End SyncLock
        End Sub
    End Class
End Namespace
