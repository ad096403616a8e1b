' Builds a printable staff pay report and reloads the staff list for the selected store.
' BuildPayReport walks AllStaff and drops staff who are terminated (unless chkShowTerm is ticked),
' outside the requested site or outside the requested department. It adds one row per remaining
' member to a new section and appends that section to the caller's report. LoadForm fills
' ActiveStaff and AllStaff through ReadStaffAPI2_0, taking one of two paths depending on the
' payroll bureau settings. It then refreshes the export display and the list, which the
' chkShowTerm handler also repopulates.
Imports WelroDex.frmStaffEdit_API
Imports ObsaTo.Core

Namespace StaffRoster
Partial Friend Class StaffListForm
    Inherits System.Windows.Forms.Form
    Implements iParent
    Implements ExternalHosting.DepartmentRosterForm.IStaffSelector

#Region "    GLOBAL DECLARATIONS"

#End Region

    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------
    '   REPORT
    Private Sub BuildPayReport(ByVal vstrDepartment As String, ByVal vdteDate As Date, ByRef mclsReport As WelroDex.clPrintData, ByVal vclsSiteSettings As WelroDex.clSiteSettings, Optional ByVal strSite As String = "")
        Dim strHeading As String
        Dim sctMain As WelroDex.clPrintData.SectionDetail
        Dim hdrHead As WelroDex.clPrintData.HeadingRowDetail
        Dim booShowFinancials As Boolean
        Dim intLastStaffIndex As Integer, intStaff As Integer
        Dim rowDetail As WelroDex.clPrintData.RowDetail

        ' The site check runs last, so a site heading built from cboStore.Text replaces a
        ' department heading; with both a department and a site given, only the store text is
        ' used.
        strHeading = "" & Format(vdteDate, "")
        If vstrDepartment <> "" Then
            strHeading = vstrDepartment & "" & Format(vdteDate, "")
        End If
        If strSite <> "" Then
            strHeading = cboStore.Text & "" & Format(vdteDate, "")
        End If

        sctMain = New WelroDex.clPrintData.SectionDetail(strHeading, 33, 28, 100)
        hdrHead = New WelroDex.clPrintData.HeadingRowDetail(40, WelroDex.modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold)
        ' The two name columns swap order on ShowSurnameLast, and the row cells further down swap
        ' on the same flag, so headings and data stay aligned.
        If WelroDex._comodFiles.LocOpts.ShowSurnameLast Then
            hdrHead.Cells.AddText("First Name", WelroDex.modPrint.enumTextAlignment.MiddleLeft, WelroDex.clPrintData.enumBorders.BOTTOM)
        Else
            hdrHead.Cells.AddText("Surname", WelroDex.modPrint.enumTextAlignment.MiddleLeft, WelroDex.clPrintData.enumBorders.BOTTOM)
        End If
        If WelroDex._comodFiles.LocOpts.ShowSurnameLast Then
            hdrHead.Cells.AddText("Surname", WelroDex.modPrint.enumTextAlignment.MiddleLeft, WelroDex.clPrintData.enumBorders.BOTTOM)
        Else
            hdrHead.Cells.AddText("First Name", WelroDex.modPrint.enumTextAlignment.MiddleLeft, WelroDex.clPrintData.enumBorders.BOTTOM)
        End If
        hdrHead.Cells.AddText("Email", WelroDex.modPrint.enumTextAlignment.MiddleLeft, WelroDex.clPrintData.enumBorders.BOTTOM)
        hdrHead.Cells.AddText("Pay Group", WelroDex.modPrint.enumTextAlignment.MiddleLeft, WelroDex.clPrintData.enumBorders.BOTTOM)
        ' This one flag controls the rate heading, the rate cell in each row and the rate column
        ' style, so all three must change together to keep the column counts equal.
        booShowFinancials = WelroDex._comodFiles.Access.Allowed(WelroDex.enumUserPerm.SEE_FINANCIALS)
        If WelroDex._comodFiles.Access.Allowed(WelroDex.enumUserPerm.SEE_ADMIN_FINANCIALS) Then
            'used to show rates from admin program
        End If
        If booShowFinancials Then
            hdrHead.Cells.AddText("Hourly Rate", WelroDex.modPrint.enumTextAlignment.MiddleRight, WelroDex.clPrintData.enumBorders.BOTTOM)
        End If
        sctMain.HeadingRows.Add(hdrHead)

        'Need to enumerate all staff to see if they are in the department
        'skip any not in the department
        intLastStaffIndex = AllStaff.Items.Count - 1
        ' Each exclusion test jumps to SkipUser, which sits just before Next, so a skipped member
        ' adds no row and the loop moves on to the next index.
        For intStaff = 0 To intLastStaffIndex
            If Not chkShowTerm.Checked Then
                If WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsTerminated(AllStaff.Items(intStaff)) Then 'Work out if the employee has been terminated
                    GoTo SkipUser
                End If
            End If

            'check if we're in the selected site only
            If strSite = "" OrElse AllStaff.Items(intStaff).Sites.Contains(strSite) Then
                'staff member matches
            Else
                GoTo SkipUser
            End If
            If vstrDepartment <> "" Then
                ' Department membership is looked up against the current store's username, so the
                ' same member can pass for one store and fail for another.
                If WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDepartments(AllStaff.Items(intStaff), GetUsernameForStore()).Contains(vstrDepartment) = False Then GoTo SkipUser
            End If
            rowDetail = New WelroDex.clPrintData.RowDetail(20, WelroDex.modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            With rowDetail.Cells
                .AddText(If(WelroDex._comodFiles.LocOpts.ShowSurnameLast, AllStaff.Items(intStaff).FirstName, AllStaff.Items(intStaff).Surname))
                .AddText(If(WelroDex._comodFiles.LocOpts.ShowSurnameLast, AllStaff.Items(intStaff).Surname, AllStaff.Items(intStaff).FirstName))
                .AddText(AllStaff.Items(intStaff).Email)
                .AddText(AllStaff.Items(intStaff).PayGroup)
                If booShowFinancials Then
                    ' The rate is calculated as at the moment the report runs, not at vdteDate,
                    ' and is shown with two decimals, so 12.5 prints as "12.50".
                    .AddText(Format(WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetBaseHourlyRate(AllStaff.Items(intStaff), Now, WelroDex._comodFiles.PayLevels, WelroDex._comodFiles.GarviDex, WelroDex._comodFiles.PayLevelAutoAdjust, False, ""), "0.00"))
                End If
            End With
            sctMain.Rows.Add(rowDetail)
SkipUser:
        Next
        ' If no member passes the filters, the section is never added and the caller's report is
        ' left unchanged.
        If sctMain.Rows.Count <= 0 Then Exit Sub
        sctMain.Rows.Sort(New RowBodyComparer)

        sctMain.ApplyColumnStyle(0, WelroDex.modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
        sctMain.ApplyColumnStyle(1, WelroDex.modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
        sctMain.ApplyColumnStyle(2, WelroDex.modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
        ' Index 4 is the rate column when it exists: names at 0 and 1, email at 2, pay group at 3;
        ' the pay group column gets no style here.
        If booShowFinancials Then
            sctMain.ApplyColumnStyle(4, WelroDex.modPrint.enumTextAlignment.MiddleRight, 12, FontStyle.Regular)
        End If

        mclsReport.Sections.Add(sctMain)
    End Sub

    Private Sub UpdateExportState(sender As Object, e As EventArgs) Handles chkShowTerm.CheckedChanged
        ' Rebuilds the list so that terminated staff appear or disappear, passing the onboarding
        ' flag whenever cbOnboard is past its first entry.
        PopulateStaffList("", "", cbOnboard.SelectedIndex > 0)
    End Sub
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------
    '   EVENTS
    Private Sub StaffSelectionChanged(sender As Object, e As EventArgs)
        ' Setting a single member needs exactly one selection; with none or several selected, the
        ' button stays off.
        btnSetSelected.Enabled = (lvwStaff.SelectedItems.Count = 1)
    End Sub

    'Reinitialise screen with staff data
    Private Sub LoadForm(sender As Object)
        Dim strStaffGroup As String

        If WelroDex._comodFiles.GarviDex.CentralisedPayrollBureau AndAlso WelroDex._comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            ' Location options are read and the chosen store recorded before staff are loaded for
            ' that store's username below.
            WelroDex._comodSerialise.ReadLocOpts(Me, "", "")
            WelroDex._comodFiles.LocOpts.Control.LastSelectedStore = cboStore.Text
            SaveWindowLocation(Me)

            If WelroDex._comodFiles.GarviDex.UsePayGroupBatches Then
                ' With pay group batches, multi-select follows the button's enabled state, so
                ' several staff can be picked only when the button is available.
                btnSetSelected.Enabled = (Not cboStore.Item(False) = -1)
                lvwStaff.MultiSelect = btnSetSelected.Enabled
            End If

            WelroDex._comodSerialise.ReadStaffAPI2_0(Me, CType(GetSelectedKey(cboStore), StoreItem).GetUsername(), GetUsernameForStore(), ActiveStaff, AllStaff, True)
        Else
            Dim cboSender As WelroDex.uctSortedCombo = CType(sender, WelroDex.uctSortedCombo)
            strStaffGroup = App.RosterHelpers.DefaultSiteName

            ' The access copy is made once and then reused on every later store change.
            If _accessControl Is Nothing Then
                _accessControl = CType(CloneAccess(WelroDex._comodFiles.Access), WelroDex.clAccess)
            End If

            ' If access is refused, the handler is removed first so that resetting the selected
            ' key to the default site does not call LoadForm again. Access is then checked for the
            ' reset store, and the method exits without reloading staff.
            If Not CheckFormAccess(Me, GetSourceValue(CType(GetSelectedKey(cboStore), StoreItem)), _accessControl) Then
                RemoveHandler cboStore.SelectedIndexChanged, AddressOf LoadForm
                GetSelectedKey(cboStore)(0) = strStaffGroup
                CheckFormAccess(Me, CType(GetSelectedKey(cboStore), StoreItem).GetUsername(), _accessControl)
                AddHandler cboStore.SelectedIndexChanged, AddressOf LoadForm
                Exit Sub
            End If

            ' Outside the bureau path, staff are read under the signed-in session's username
            ' rather than the selected store's.
            WelroDex._comodSerialise.ReadStaffAPI2_0(Me, WelroDex.Cloud.Session.modSession.Username, GetUsernameForStore(), ActiveStaff, AllStaff, True)
        End If

        ' Both successful paths end here, so the export display and the list always reflect the
        ' staff just read.
        ShowPayrollExport(Me)
        PopulateStaffList("", "", cbOnboard.SelectedIndex > 0)
    End Sub

End Class
End Namespace
