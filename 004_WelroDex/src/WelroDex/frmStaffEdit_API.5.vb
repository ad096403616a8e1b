' Fills the staff editor's document list, department grid and centrally overridden fields, and
' reads pay level choices back out. LoadDocuments asks the API for the current site's documents
' and adds one list row per title not already listed. LoadDepartments clears the grid, then fills
' it from site-level or global departments, chosen by a main-module flag, and sorts by name.
' ApplyCentralOverrides copies central values from mOrig into the edit controls unless a
' centralised payroll bureau is set. These steps read mOrig and _siteKey, so both must be set
' before they run.
Imports ObsaTo.Core
Imports ObsaTo.Enums
Imports System.ServiceModel
Imports WelroDex.comodTimesheets_v3_4
Imports WelroDex.frmAlerts.clsAlerts
Imports WelroDex.comodAPI_2_1_7

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents grdDepts As WelroDex.uctGrid
    Protected WithEvents chkOverrideLimitHoursSet As WelroDex.uctGroupCheck

    Private Sub LoadDocuments()

        lvwDocuments.Items.Clear()

        Dim flag As Boolean = False
        Dim err As String = ""
        Dim docs As List(Of FlareDocumentDetails) = Nothing

        ' The same flag variable is passed for both boolean arguments. When the call returns False
        ' the method exits with the list already cleared, so a failed fetch leaves an empty list.
        If _comodMain.BridaToAPIv2_0.GetFlareDocuments(_comodMain.UseFlareSandbox, _
                                                        _siteKey, _
                                                        mOrig.SiteInfo(_siteKey).FlareId, _
                                                        flag, flag, docs, err) = False Then
            Exit Sub
        End If

        For di As Integer = 0 To docs.Count - 1
            With docs(di)
                ' A document whose title is already listed is skipped even if its folder differs,
                ' and each check scans every row added so far.
                If DocumentTitleExists(.title) = True Then Continue For
                Dim lvi As ListViewItem = lvwDocuments.Items.Add("")
                lvi.SubItems.Add(.title)
                ' Only the last path segment is shown, so "HR/Contracts" shows as "Contracts"; a
                ' folder with no slash shows whole.
                Dim slibs() As String = .libraryFolder.Split("/")
                lvi.SubItems.Add(slibs(slibs.Length - 1))
                ' The Tag keeps the full document details for the row.
                lvi.Tag = docs(di)
            End With
        Next

    End Sub

    Private Function DocumentTitleExists(ByVal stitle As String) As Boolean
        DocumentTitleExists = False
        For Each it As ListViewItem In lvwDocuments.Items
            ' Sub-item 1 is the title column, because the first column is added blank.
            If it.SubItems(1).Text = stitle Then Return True
        Next
    End Function

    Protected Overridable Sub DisableAccrualEditing()
        Dim c As Control = tabAccruals
        ' The tab is passed as c and then assigned back, so any change the call makes to c reaches
        ' tabAccruals.
        SelectiveDisable(c, New Control() {dteAccrueAsAt, btnPrintAccruals})
        Me.tabAccruals = c
    End Sub

    Private Sub ApplyCentralOverrides()

        ' With a centralised payroll bureau, local values stay as loaded.
        If _comodFiles.GarviDex.CentralisedPayrollBureau = True Then Exit Sub

        If mOrig.CentralOverrides.ExcludeFromBudget = True Then
            ' For each centrally set field the override box is cleared and the control shows the
            ' central value.
            chkOverrideExcludeFromBudgetsSet.Checked(False) = False
            ' Site-level values come from the first key of SiteInfo only.
            chkExcludeFromBudgets.Checked = mOrig.SiteInfo(mOrig.SiteInfo.Keys(0)).ExcludeFromBudget
        End If

        If mOrig.CentralOverrides.MaxHours = True Then
            chkOverrideLimitHoursSet.Checked(False) = False
            chkLimitHours.Checked(False) = mOrig.MaxHours.Set
            updLimitHours.Value = mOrig.MaxHours.Value
        End If

        If mOrig.CentralOverrides.MinHours = True Then
            chkOverrideMinHoursSet.Checked(False) = False
            chkMinRosteredHrs.Checked(False) = mOrig.MinHours.Set
            updMinHrs.Value = mOrig.MinHours.Value
        End If

        If mOrig.CentralOverrides.HideFromNonAdminUsers = True Then
            chkOverrideHideFromNonAdminSet.Checked(False) = False
            HideFromNonAdminCheck.Checked = mOrig.HideFromNonAdminUsers
        End If

        If mOrig.CentralOverrides.HideOnClockList = True Then
            chkOverrideHideOnClockListSet.Checked(False) = False
            chkHideOnClockList.Checked = mOrig.SiteInfo(mOrig.SiteInfo.Keys(0)).HideOnClockList
        End If

        If mOrig.CentralOverrides.Mobile = True Then
            chkOverrideMobileSet.Checked(False) = False
            txtMobile.Text = FormatMobile(mOrig.MobileNo)
        End If

        If mOrig.CentralOverrides.Email = True Then
            chkOverrideEmailSet.Checked(False) = False
            txtEmail.Text = mOrig.Email
        End If

    End Sub

    Private Function CanShowAccruals() As Boolean

        ' Staff hidden from non-admin users are refused while being edited by anyone without admin
        ' financial rights, even if they hold SEE_FINANCIALS.
        If IsAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS) = False _
                AndAlso mbForEdit = True _
                AndAlso mOrig.HideFromNonAdminUsers = True Then
            Return False
        End If

        If IsAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS) Then
            Return True
        End If

        Return False

    End Function

    Private Sub LoadDepartments()

        grdDepts.usrRows.Clear()

        If _comodMain.gbUsingSiteLevelDepartments = True Then
            AddDepartmentRows(DepartmentList)
        Else
            AddDepartmentRows(_comodFiles.GarviDex.Departments)
        End If

        'Order by column 0, i.e. department name
        grdDepts.usrSort(0, SortOrder.Ascending, -1)

    End Sub

    Private Sub AddDepartmentRows(ByVal db As clGarviDexSettings.clDepartments)

        Dim n As String
        Dim fc As System.Drawing.Color, bc As System.Drawing.Color
        Dim cnt As Integer

        ' With no department chosen, no rows are added and the grid stays empty.
        If cboDepartment.SelectedIndex = -1 Then Exit Sub

        For cnt = 0 To db.Count - 1

            n = db.Item(cnt).Name

            ' The chosen department is left out. Each other row holds the name and a membership
            ' flag, coloured with that department's colours.
            If n <> cboDepartment.Text Then
                _comodFiles.Colours.GetDeptColours(n, fc, bc)

                grdDepts.usrRows.Add(Nothing, New Object() {n,
                                                             StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsInDepartment(mOrig, msSiteName, n, _comodFiles.GarviDex)})
                ' Count - 1 addresses the row just added.
                grdDepts.rows(grdDepts.usrRows.Count - 1).DefaultCellStyle.BackColor = bc
                grdDepts.rows(grdDepts.usrRows.Count - 1).DefaultCellStyle.ForeColor = fc
            End If

        Next

    End Sub

    Private Sub CloseFormHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Function GetSelectedPayLevel() As String
        ' Index 0 stands for no pay level and gives an empty string; index -1 returns the combo's
        ' Text.
        If cboPayLevel.SelectedIndex <> 0 Then
            Return cboPayLevel.Text
        Else
            Return ""
        End If
    End Function

    Private Function GetSelectedAutoAdjustCode() As String
        If cboPayLevelAutoAdjust.SelectedIndex <> 0 Then
            ' The item's QCode is returned rather than its shown text.
            Return DirectCast(cboPayLevelAutoAdjust.SelectedItem, CustomComboBoxItem).QCode
        End If
        Return ""
    End Function

End Class
End Namespace
