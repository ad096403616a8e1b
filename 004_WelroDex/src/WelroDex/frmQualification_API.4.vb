' Lets a form edit staff qualifications per site. Changing the site combo can first save the
' employee grid into per-site qualification collections and write the staff file, then reloads
' staff for the new site and rebuilds the grid. The grid holds triplets of columns starting at
' column 1: a tick box, an attained date and an expiry date. The qualification key sits in the
' tick column's Tag and the staff key in each row's Tag. When central control is checked, edits
' are mirrored to every other site the staff member belongs to. _previousSiteIndex lets the
' selection handler restore the combo on cancel or failure, and _isInitialized tells it whether to
' prompt about unsaved changes.
Imports WelroDex.Cloud.Session
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmQualification_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True both after saving and when the location and central-control rules say this
    ''' location must not save, and False only when validation fails, so the caller can treat True
    ''' as "safe to move on".
    ''' </summary>
    Private Function ImportQualifications(siteName As String) As Boolean

        Dim path As String
        Dim x As Integer
        Dim rowIndex As Integer
        Dim lastRowIndex As Integer
        Dim staffIndex As Integer
        Dim sites As APIUnorderedUniqueList(Of String)
        Dim siteIndex As Integer
        Dim lastSiteIndex As Integer
        Dim columnIndex As Integer
        Dim lastColumnIndex As Integer

        Dim Qualification As Qualification
        Dim SiteQualification As Qualification


        ' -----------------------------------------------------------------------------------------------------------------
        ' Central control
        ' -----------------------------------------------------------------------------------------------------------------

        If _comodFiles.GarviDex.CentralisedPayrollBureau Then

            ' Under a centralised bureau, a non-bureau location with central control checked skips
            ' saving. With the box unchecked it falls through and saves.
            If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then

                If chkCentralControl.Checked Then

                    Return True

                End If

            End If

        End If

        ' The bureau location saves only when central control is checked; otherwise it reports
        ' success without writing anything.
        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then

            If Not chkCentralControl.Checked Then

                Return True

            End If

        End If


        ' -----------------------------------------------------------------------------------------------------------------
        ' Validate
        ' -----------------------------------------------------------------------------------------------------------------

        If Not ValidateQualifications(False) Then

            ' False makes OnSiteSelectionChanged put the combo back on the previous site.
            Return False

        End If


        ' -----------------------------------------------------------------------------------------------------------------
        ' Read the grid
        ' -----------------------------------------------------------------------------------------------------------------

        lastRowIndex = grdEmployee.usrRows.Count - 1

        For rowIndex = 0 To lastRowIndex

            ' Emptying this site's collection first means qualifications unticked in the grid are
            ' not carried over from before.
            RosterRules2.StaffRosterHelpers.GetQualifications(siteName, CStr(grdEmployee.usrRows(rowIndex).Tag)).Clear()

            ' When the staff key is not found, sites stays an empty list, so neither the clearing
            ' nor the copying loop below runs for this row.
            staffIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_comodFiles.StaffAPI, CStr(grdEmployee.usrRows(rowIndex).Tag), False)
            sites = New APIUnorderedUniqueList(Of String)

            If staffIndex <> -1 Then

                sites = _comodFiles.StaffAPI.Items(staffIndex).Sites

            End If

            ' clear the qualifications at the other sites

            If chkCentralControl.Checked Then

                ' With central control on, the member's collections at every other site are
                ' emptied too, so those sites end up matching this grid.
                For siteIndex = 0 To sites.Count - 1

                    If Not sites(siteIndex) = siteName Then

                        RosterRules2.StaffRosterHelpers.GetQualifications(CStr(sites(siteIndex)), CStr(grdEmployee.usrRows(rowIndex).Tag)).Clear()

                    End If

                Next

            End If

            lastColumnIndex = grdEmployee.usrColumns.Count - 1

            ' Steps through the triplets. With 7 columns, lastColumnIndex is 6 and columnIndex
            ' takes 1 then 4, reading attained from 2 and 5 and expiry from 3 and 6. Column 0 is
            ' never read.
            For columnIndex = 1 To lastColumnIndex Step 3

                If grdEmployee(columnIndex, rowIndex).Value = True Then

                    Qualification = RosterRules2.StaffRosterHelpers.GetQualifications(siteName, CStr(grdEmployee.usrRows(rowIndex).Tag))(CStr(grdEmployee.usrColumns(columnIndex).Tag))

                    ' Attained

                    If IsDate(grdEmployee(columnIndex + 1, rowIndex).Value) Then

                        ' A cell that is not a date leaves Attained as it was.
                        Qualification.Attained.Set = True
                        Qualification.Attained.Value = CDate(grdEmployee(columnIndex + 1, rowIndex).Value)

                    End If

                    ' Expiry

                    If IsDate(grdEmployee(columnIndex + 2, rowIndex).Value) Then

                        Qualification.Expiry.Set = True
                        Qualification.Expiry.Value = CDate(grdEmployee(columnIndex + 2, rowIndex).Value)

                    End If

                    ' Only drops the local reference; the object stays in the site's collection.
                    Qualification = Nothing

                    ' copy to the other sites

                    If chkCentralControl.Checked Then

                        lastSiteIndex = sites.Count - 1

                        For siteIndex = 0 To lastSiteIndex

                            If Not sites(siteIndex) = siteName Then

                                ' Looks up the same qualification key in the other site's
                                ' collection and gives it the dates from this row, so both sites
                                ' carry identical values.
                                SiteQualification = RosterRules2.StaffRosterHelpers.GetQualifications(CStr(sites(siteIndex)), CStr(grdEmployee.usrRows(rowIndex).Tag))(CStr(grdEmployee.usrColumns(columnIndex).Tag))

                                If IsDate(grdEmployee(columnIndex + 1, rowIndex).Value) Then

                                    SiteQualification.Attained.Set = True
                                    SiteQualification.Attained.Value = CDate(grdEmployee(columnIndex + 1, rowIndex).Value)

                                End If

                                If IsDate(grdEmployee(columnIndex + 2, rowIndex).Value) Then

                                    SiteQualification.Expiry.Set = True
                                    SiteQualification.Expiry.Value = CDate(grdEmployee(columnIndex + 2, rowIndex).Value)

                                End If

                                SiteQualification = Nothing

                            End If

                        Next

                    End If

                End If

            Next

        Next


        ' -----------------------------------------------------------------------------------------------------------------
        ' Save
        ' -----------------------------------------------------------------------------------------------------------------

        path = siteName

        ' At the bureau, a site with a non-empty SeparatePayrollForMainSite is written under that
        ' value instead of its own name. A site name not found in Sites keeps path as siteName.
        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then

            x = _comodFiles.GarviDex.Sites.IndexOf(siteName)

            If x <> -1 Then

                If _comodFiles.GarviDex.Sites(x).SeparatePayrollForMainSite <> "" Then

                    path = _comodFiles.GarviDex.Sites(x).SeparatePayrollForMainSite

                End If

            End If

        End If

        ' Writes _staffList and the whole StaffAPI, including any other-site collections changed
        ' above.
        _comodSerialise.WriteStaffAPI2_0(Me, path, False, _staffList, _comodFiles.StaffAPI, True, False)


        Return True


    End Function

    ''' <summary>
    ''' Makes every column from 1 onward visible; column 0 is left as it is.
    ''' </summary>
    Private Sub ShowEmployeeColumns(ByVal sender As Object, ByVal e As EventArgs)

        Dim Index As Integer
        Dim LastColumnIndex As Integer


        LastColumnIndex = grdEmployee.usrColumns.Count - 1

        For Index = 1 To LastColumnIndex

            grdEmployee.usrColumns(Index).Visible = True

        Next

    End Sub

    ''' <summary>
    ''' Opens the editor only when the qualifications grid has a selected row; the row and column
    ''' arguments are not used.
    ''' </summary>
    Private Sub RefreshStaffGrid(sender As Object, row As Integer, col As Integer)

        If GetQualificationsGrid(Me).usrSelectedRows.Count > 0 Then

            EditSelectedQualification()

        End If

    End Sub

    ''' <summary>
    ''' Skinning and screen fitting run only at runtime, not in the designer.
    ''' </summary>
    Private Sub ActivateFormOnce(sender As Object, e As EventArgs)

        Dim frm As Form

        If Not Me.DesignMode Then

            frm = Me

            Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)

        End If

    End Sub

    ''' <summary>
    ''' The save step always writes the site that was showing before the change, found through
    ''' _previousSiteIndex, before loading the newly chosen site.
    ''' </summary>
    Private Sub OnSiteSelectionChanged(sender As Object, e As EventArgs)

        Dim Rsp As DialogResult
        Dim ReadSite As String
        Dim SiteIndex As Integer
        Dim PreviousSiteIndex As Integer

        Dim staffMember As clStaff


        ' -----------------------------------------------------------------------------------------------------------------
        ' Valid index?
        ' -----------------------------------------------------------------------------------------------------------------

        If cboSite.SelectedIndex = -1 Then Exit Sub


        ' -----------------------------------------------------------------------------------------------------------------
        ' Save changes?
        ' -----------------------------------------------------------------------------------------------------------------

        If _isInitialized Then

            ' Yes saves and continues, No discards and continues, Cancel restores the previous
            ' selection.
            Rsp = MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You have made changes to the current site, do you want to save those changes first.", MsgBoxStyle.YesNoCancel, Nothing)

            If Rsp = DialogResult.Cancel Then

                ' The handler is detached while the index is reset, so the reset does not re-enter
                ' this method and prompt again.
                RemoveHandler cboSite.SelectedIndexChanged, AddressOf OnSiteSelectionChanged

                cboSite.SelectedIndex = _previousSiteIndex

                AddHandler cboSite.SelectedIndexChanged, AddressOf OnSiteSelectionChanged

                Exit Sub

            End If

            If Rsp = DialogResult.No Then

                _isInitialized = False

            Else

                ' At the bureau, the site to save is found by the full name of the combo item at
                ' _previousSiteIndex. Elsewhere the session Username serves as the site name.
                ReadSite = ""

                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then

                    If cboSite.SelectedIndex = -1 Then Exit Sub

                    PreviousSiteIndex = _comodFiles.GarviDex.Sites.IndexOfFullSiteName(CStr(cboSite.Items(_previousSiteIndex)))

                    ' If the previous site is not found, nothing is saved or loaded, and
                    ' _previousSiteIndex keeps its old value.
                    If PreviousSiteIndex = -1 Then Exit Sub

                    ReadSite = _comodFiles.GarviDex.Sites(PreviousSiteIndex).SiteName

                Else

                    ReadSite = modSession.Username

                End If

                ' A failed save reverts the combo and leaves _isInitialized set, so the unsaved
                ' changes still prompt next time.
                If ImportQualifications(ReadSite) Then

                    _isInitialized = False

                Else

                    RemoveHandler cboSite.SelectedIndexChanged, AddressOf OnSiteSelectionChanged

                    cboSite.SelectedIndex = _previousSiteIndex

                    AddHandler cboSite.SelectedIndexChanged, AddressOf OnSiteSelectionChanged

                    Exit Sub

                End If

            End If

        End If


        ' -----------------------------------------------------------------------------------------------------------------
        ' Get APISite
        ' -----------------------------------------------------------------------------------------------------------------

        SiteIndex = _comodFiles.GarviDex.Sites.IndexOfFullSiteName(CStr(cboSite.SelectedItem))

        ' An unmatched full site name stops before reading, leaving the grid showing the old site
        ' while the combo shows the new one.
        If SiteIndex = -1 Then Exit Sub


        ' -----------------------------------------------------------------------------------------------------------------
        ' Read staff for the site
        ' -----------------------------------------------------------------------------------------------------------------

        _comodSerialise.ReadStaff(Me,
                  _comodMain.gbUsingSiteLevelDepartments,
                  False,
                  _comodFiles.GarviDex.Sites(SiteIndex).SiteName,
                  staffMember,
                  _staffList,
                  _comodFiles.StaffAPI,
                  False,
                  False,
                  False,
                  True,
                  True,
                  False,
                  True,
                  Nothing,
                  False)

        ' Access rules for the loaded site are applied before the grid is rebuilt. The selected
        ' index is then stored for the next change or cancel.
        ApplySiteAccess(_comodFiles.GarviDex.Sites(SiteIndex).SiteName)

        RefreshEmployeeGrid()


        ' -----------------------------------------------------------------------------------------------------------------
        ' Remember the index
        ' -----------------------------------------------------------------------------------------------------------------

        _previousSiteIndex = cboSite.SelectedIndex

    End Sub

End Class
End Namespace
