' Sets up and fills a form for editing a site's leave request restrictions, and tracks which
' groups of settings have changed. When not in design mode, HandleLoad runs CallShown, which
' resets the grids and then loads roles, dates, site settings, count limits, department emails,
' visibility and pay groups. The four change flags are cleared last, so the form opens with no
' pending changes. SetInfoChanged keeps RestrictionsActive as the OR of those four flags.
' ApplyGridStyles adds the named row styles to the exclusions grid and colours the legend labels
' to match them.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmSportalLeaveRequestRestrictions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by LoadSiteInfo from the site's AllowLeaveRequests column, which counts as true only
    ''' when its text is "TRUE" in any letter case.
    ''' </summary>
    Private LeaveApplyEnabled As Boolean


    ''' <summary>
    ''' LeaveVisibility maps to AccrualChanged, and All sets all four flags at once. Example:
    ''' LeaveMaxCounts set True, then LeaveDateRestrictions set False, leaves RestrictionsActive
    ''' True because LeaveCountsChanged is still set.
    ''' </summary>
    Public Sub SetInfoChanged(WhichInfo As eWhatAcctivity, ToValue As Boolean)
        RestrictionsActive = ToValue
        Select Case WhichInfo
            Case eWhatAcctivity.LeaveDateRestrictions
                DateRestrictionChanged = ToValue
            Case eWhatAcctivity.LeaveMaxCounts
                LeaveCountsChanged = ToValue
            Case eWhatAcctivity.LeaveEmailAddress
                EmailAddressChanged = ToValue
            Case eWhatAcctivity.LeaveVisibility
                AccrualChanged = ToValue
            Case eWhatAcctivity.All
                DateRestrictionChanged = ToValue
                EmailAddressChanged = ToValue
                LeaveCountsChanged = ToValue
                AccrualChanged = ToValue
        End Select

        ' Recomputed from every flag, so clearing one group does not clear RestrictionsActive
        ' while another group is still marked.
        RestrictionsActive = (DateRestrictionChanged OrElse EmailAddressChanged OrElse LeaveCountsChanged OrElse AccrualChanged)

    End Sub

    Private Sub ApplyGridStyles(ByVal sender As Object, ByVal e As System.EventArgs)

        If DesignMode Then Exit Sub

        ' The labels use the same colours as the grid styles below, so they act as a colour key
        ' for the exclusions grid.
        lblClash.BackColor = NormalBackColor
        lblDeleted.BackColor = WarningColor
        Me.NewLabel.BackColor = HighlightColor

        Dim tgrd As C1FlexGrid
        tgrd = grdExclusions

        With tgrd
            ' A style is added only if its name is missing, so calling this again keeps the
            ' existing styles. Each new style copies Normal and then changes only its colour and
            ' font.
            If tgrd.Styles.Contains("NotSetRowChanged") = False Then
                With tgrd.Styles.Add("NotSetRowChanged", .Styles("Normal"))
                    .BackColor = NormalBackColor
                    .Font = New Font(.Font, FontStyle.Italic)
                End With
            End If
            If tgrd.Styles.Contains("InactiveRowDeleted") = False Then
                With tgrd.Styles.Add("InactiveRowDeleted", .Styles("Normal"))
                    .BackColor = WarningColor
                    .Font = New Font(.Font, FontStyle.Strikeout)
                End With
            End If
            If tgrd.Styles.Contains("ActiveRow") = False Then
                With tgrd.Styles.Add("ActiveRow", .Styles("Normal"))
                    .BackColor = HighlightColor
                    .Font = New Font(.Font, FontStyle.Regular)
                End With
            End If
            If tgrd.Styles.Contains("NewRow") = False Then
                With tgrd.Styles.Add("NewRow", .Styles("Normal"))
                    .BackColor = HighlightColor
                    .Font = New Font(.Font, FontStyle.Regular)
                End With
            End If
        End With
        tgrd = Nothing

        ' When the site does not use the combined leave form, the approval actions tab is removed.
        If _comodFiles.SiteSettings.UseCombinedLeaveForm Then
        Else
            tcRestrict.TabPages.Remove(tpLeaveApprovalActions)
        End If
        ckHideUnhideNtBookable.Checked = True

    End Sub

    Public Sub InitGrids()

        ' Each grid is reset to a single fixed, frozen header row and column, which leaves no data
        ' rows before the loaders fill it.
        With grdAccrualCodes
            .Rows.Count = 1
            .Cols.Count = 1
            .Rows.Fixed = 1
            .Cols.Fixed = 1
            .Cols.Frozen = 1
            ' Derived from Normal, with cell images hidden.
            .Styles.Add("LeaveDescriptionDisable", "Normal").ImageAlign = ImageAlignEnum.Hide
        End With

        With grdDeptLimits
            .Rows.Count = 1
            .Cols.Count = 1
            .Rows.Fixed = 1
            .Cols.Fixed = 1
            .Cols.Frozen = 1
        End With

        With grdEmailNotifications
            .Rows.Count = 1
            .Cols.Count = 1
            .Rows.Fixed = 1
            .Cols.Fixed = 1
            .Cols.Frozen = 1
        End With

        With grdLeaveCodes
            .Rows.Count = 1
            .Cols.Count = 1
            .Rows.Fixed = 1
            .Cols.Fixed = 1
            .Cols.Frozen = 1
            .Styles.Add("LeaveDescriptionDisable", "Normal").ImageAlign = ImageAlignEnum.Hide
        End With

        With grdCapExclusions
            .Rows.Count = 1
            .Cols.Count = 1
            .Rows.Fixed = 1
            .Cols.Fixed = 1
            .Cols.Frozen = 1
            .Styles.Add("LeaveDescriptionDisable", "Normal").ImageAlign = ImageAlignEnum.Hide
        End With

    End Sub

    Protected Overridable Sub CallShown()


        ' InitGrids comes first because it resets the grids to headers only. SetInfoChanged comes
        ' last, so the values just loaded are not counted as edits.
        InitGrids()
        LoadLeaveRoles()
        LoadDates()
        LoadSiteInfo()
        LoadLeaveCountRestrictions()
        LoadEmailDepts()
        LoadLeaveVisibility()
        LoadPayGroups()
        SetRestrictcountPanels()
        SetInfoChanged(eWhatAcctivity.All, False)

    End Sub

    Public Sub LoadPayGroups()
        Dim Grp As clGroups.clPayGroup
        Dim NoGroups As Integer
        Dim GName As String
        Dim count As Integer

        Me.cmbPayGroup.Items.Clear()
        ' "(All)" always sits at index 0, so the pay group at position n in the collection ends up
        ' at combo index n+1. With no groups, only "(All)" is listed.
        Me.cmbPayGroup.Items.Add("(All)")
        Grp = _comodFiles.Groups.Current
        NoGroups = Grp.Groups.Count - 1

        For count = 0 To NoGroups
            GName = Grp.Groups(count).Name
            Me.cmbPayGroup.Items.Add(GName)
        Next

        Grp = Nothing
        Me.cmbPayGroup.SelectedIndex = 0

    End Sub

    Private Sub HandleLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        If DesignMode Then Exit Sub
        CallShown()

    End Sub

    Public Sub LoadSiteInfo()
        Dim MaxPerDay As Integer
        Dim Leave_UnitTypeStr As String
        Dim dset As DataTable

        ' Reads the SiteLeaveInfo row for this site. If no row is found, the form shows a message,
        ' closes and stops loading site settings.
        dset = modSportal.Get_SportalTable("SELECT * FROM SiteLeaveInfo " & "WHERE SiteCode = " & DataUtils.SQuote(GetSiteCodeForSportal()))
        If dset.Rows.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Invalid access level. Cannot Save.", MsgBoxStyle.OkOnly, Nothing)
            Me.Close()
            Exit Sub
        End If

        LeaveApplyEnabled = (dset.Rows(0).Item("AllowLeaveRequests").ToString.ToUpper = "TRUE")
        SiteUsingLeave = (dset.Rows(0).Item("ApplyLeave").ToString.ToUpper = "TRUE")

        MaxPerDay = CInt(dset.Rows(0).Item("MaxRequestsPerDay"))
        ' A stored value of 0 means there is no daily limit. Example: a value of 3 ticks the limit
        ' option and sets the up-down control to 3.
        If MaxPerDay = 0 Then
            chkLimitPerDay(False) = False
        Else
            chkLimitPerDay(False) = True
            updMaxPerDay.Value = MaxPerDay
        End If

        txtLeaveEmail.Text = CStr(DataUtils.DBValue(dset.Rows(0).Item("LeaveRequestEmail")))
        chkUseDeptEmails(False) = (dset.Rows(0).Item("UseDeptEmails") = "TRUE")
        uchkSendAdminEmails(False) = (dset.Rows(0).Item("DoNotEmailRequest") = "TRUE")
        ChkdoNotAllowRequestsIntoFinalisedRoster.Checked = (DataUtils.DBValue(dset.Rows(0).Item("DoNotAllowRequestsIntoFinalisedRoster")) = "0")
        chkHideLeaveReqIfBooked.Checked = (DataUtils.DBValue(dset.Rows(0).Item("HideLeaveRequestIfBooked")) = "TRUE")
        OnEmailAddressToggled(Nothing, Nothing)

        ' The unit text is compared case-sensitively. "DAYS" and "HOURS" tick the calendar option.
        ' Any other value, empty included, shows "Days" with the option unticked.
        Leave_UnitTypeStr = dset.Rows(0).Item("LeaveRequest_UnitType").ToString
        If Leave_UnitTypeStr = "DAYS" Then
            cboShowOnCal.Text = "Days"
            chkShowOnCal(False) = True
        ElseIf Leave_UnitTypeStr = "HOURS" Then
            cboShowOnCal.Text = "Hours"
            chkShowOnCal(False) = True
        Else
            cboShowOnCal.Text = "Days"
            chkShowOnCal(False) = False
        End If

    End Sub

    Public Sub ShowDeptInfo(ByVal ShowIt As Boolean)
        ' Only recomputes the count panels from the current state.
        SetRestrictcountPanels()
    End Sub

End Class
End Namespace
