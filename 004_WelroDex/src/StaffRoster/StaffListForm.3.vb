' Fills one staff row of the lvwStaff list from a staff list item and supplies the user name used
' to look up that staff member's departments. The row shows the payroll code, names, a site or
' department text, pay group, age, pay level and hourly rate. The rate is resolved through the pay
' group batch of the store picked in cboStore, and the financial columns are filled only when the
' access permissions allow it. Terminated staff are greyed out.
Imports WelroDex

Namespace StaffRoster
Partial Friend Class StaffListForm
    Inherits Form
    Implements WelroDex.frmStaffEdit_API.iParent, ExternalHosting.DepartmentRosterForm.IStaffSelector

    Private Function CanViewFinancials() As Boolean

        If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then

            Return False

        End If

        Return True

    End Function

    Private Sub PopulateStaffRow(ByRef Line As ListViewItem, ByVal Staff As ObsaTo.Core.StaffListItem)

        Dim HideRates As Boolean
        Dim disallowedControls() As System.Windows.Forms.Control
        Dim thisStaff As ObsaTo.Core.StaffListItem
        Dim SiteName As String
        Dim HourlyRate As Single
        Dim StaffRate As Boolean
        Dim PayGroupBatch As String
        Dim PayLevelIndex As Integer
        Dim StaffSiteIndex As Integer
        Dim Departments As List(Of String)
        Dim LastDept As Integer
        Dim DeptIndex As Integer
        Dim SiteIndex As Integer
        Dim AMount As String

        HideRates = False

        If AppSettings.ControlHelpers.CaptureInProgress Then

            ' Searches child controls recursively for a control named by a resource text. Only a
            ' single match that is a CheckBox is used, and its Checked state then masks the rate
            ' column further down.
            disallowedControls = Me.Controls.Find(StringTable.StringTable.GetMessageText(439170), True)
            If disallowedControls IsNot Nothing Then

                If disallowedControls.Length = 1 Then

                    If TypeOf disallowedControls(0) Is CheckBox Then

                        HideRates = DirectCast(disallowedControls(0), CheckBox).Checked

                    End If

                End If

            End If

        End If

        '------------------------
        'START OF RECORD
        '------------------------
        thisStaff = Staff

        Line.Tag = thisStaff.Code

        ' Pads the sub-items to the column count so the column-constant indexes below cannot go
        ' out of range on a fresh item.
        Do While Line.SubItems.Count < lvwStaff.Columns.Count
            Line.SubItems.Add("")
        Loop

        Line.SubItems(ExternalPayrollCodeColumn).Text = Staff.ExternalPayrollCode
        Line.SubItems(FirstNameColumn).Text = thisStaff.FirstName
        Line.SubItems(_nameColumn).Text = thisStaff.Surname

        SiteName = ""

        ' If the site column header differs from the resource text, the cell lists the staff
        ' member's departments. Otherwise it shows the full name of their first site, which
        ' requires Sites to hold at least one entry.
        If lvwStaff.Columns(SiteColumn).Text <> StringTable.StringTable.GetMessageText(17910) Then

            Departments = RosterRules2.StaffRosterHelpers.GetStaffDepartments(GetUsernameForStore(), Staff.Code)

            If Departments.Count > 0 Then
                SiteName = Departments(0)
            End If

            LastDept = Departments.Count - 1
            ' For departments ["A","B","C"] the text becomes "A", then the separator and "B", then
            ' the separator and "C". With no departments LastDept is -1, so the loop never runs
            ' and SiteName stays empty.
            For DeptIndex = 1 To LastDept
                SiteName = SiteName & StringTable.StringTable.GetMessageText(21468) & Departments(DeptIndex)
            Next

        Else

            StaffSiteIndex = CInt(CallByName(_comodFiles.GarviDex.Sites, GetStringResource(16690), CallType.Get, thisStaff.Sites(0)))

            If StaffSiteIndex <> -1 Then
                SiteName = _comodFiles.GarviDex.Sites.Item(StaffSiteIndex).FullSiteName
            End If

        End If

        Line.SubItems(SiteColumn).Text = SiteName
        Line.SubItems(PayGroupColumn).Text = thisStaff.PayGroup

        ' The age cell defaults to a resource text and is replaced by the computed age only when a
        ' date of birth is set.
        AMount = GetStringResource(337990)

        If thisStaff.DOB.Set Then
            AMount = CStr(WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetAge(Staff, Now))
        End If

        HourlyRate = 0
        StaffRate = True
        PayGroupBatch = ""

        If cboStore.Text <> "" Then

            SiteIndex = _comodFiles.GarviDex.Sites.IndexOfFullSiteName(cboStore.Text)

            If SiteIndex <> -1 Then

                ' A site paid through a separate main site takes that main site's pay group batch.
                ' If either lookup fails, the batch stays empty.
                If _comodFiles.GarviDex.Sites.Item(SiteIndex).SeparatePayrollForMainSite <> "" Then
                    SiteIndex = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites.Item(SiteIndex).SeparatePayrollForMainSite)
                End If

                If SiteIndex <> -1 Then
                    PayGroupBatch = _comodFiles.GarviDex.Sites.Item(SiteIndex).PayGroupBatch
                End If

            End If

        End If

        ' The pay level is matched on the adjusted level, the pay group and the batch together.
        PayLevelIndex = _comodFiles.PayLevels.IndexOf _
            (_comodMain.GetPayLevel(thisStaff.PayLevelAdjust, thisStaff.PayLevelAdjustDate, thisStaff.PayLevel), thisStaff.PayGroup, PayGroupBatch)

        If PayLevelIndex <> -1 Then

            HourlyRate = _comodFiles.PayLevels(PayLevelIndex).GetHourlyRate _
                (WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetAge(Staff, Now), "", False, StaffRate, "")

        End If

        ' StaffRate starts as True, so when no pay level matches, the staff member's base hourly
        ' rate is shown.
        If StaffRate Then
            HourlyRate = thisStaff.BaseHourlyRate
        End If

        Line.SubItems(EffectiveDateColumn).Text = AMount

        ' Without SEE_FINANCIALS the pay level and rate cells stay blank. Admin financial users
        ' see every row, while other users see no figures for staff flagged as hidden from
        ' non-admin users.
        If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then

            If _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then

                Line.SubItems(PayLevelColumn).Text = thisStaff.PayLevel
                Line.SubItems(HourlyRateColumn).Text = Format(HourlyRate, GetStringResource(4932))

            ElseIf Not thisStaff.HideFromNonAdminUsers Then

                Line.SubItems(PayLevelColumn).Text = thisStaff.PayLevel
                Line.SubItems(HourlyRateColumn).Text = Format(HourlyRate, StringTable.StringTable.GetMessageText(4932))

            End If

            ' The masking text applies after either branch above, so it overrides even an admin's
            ' view of the rate.
            If HideRates Then
                Line.SubItems(HourlyRateColumn).Text = GetStringResource(84564)
            End If

        End If

        If thisStaff.TerminationDate.Set Then

            Line.BackColor = Color.LightGray

            ' The termination date is written only while a capture is in progress and chkShowTerm
            ' is checked. The grey background applies regardless.
            If AppSettings.ControlHelpers.CaptureInProgress Then

                If chkShowTerm.Checked Then
                    Line.SubItems(TerminationDateColumn).Text = Format(thisStaff.TerminationDate.Value, GetStringResource(131112))
                End If

            End If

        End If

        thisStaff = Nothing

    End Sub

    ''' <summary>
    ''' Supplies the user name for the department lookup used in building the site cell.
    ''' </summary>
    Protected Function GetUsernameForStore() As String

        If _comodFiles.GarviDex.CentralisedPayrollBureau Then

            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                ' At a centralised payroll bureau location the store selected in cboStore supplies
                ' the code. The cast expects the selected key to be a StoreItem.
                Return CType(cboStore.SelectedKey, StoreItem).Storecode
            End If

        End If

        Return WelroDex.Cloud.Session.modSession.Username

    End Function

End Class
End Namespace
