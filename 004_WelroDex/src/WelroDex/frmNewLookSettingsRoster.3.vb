' Loads the roster pub-change settings page by reading the user's customer site flags into
' checkboxes, filling site-wide and per-department email fields from a locations query, and
' rebuilding the pay group checklist from a departments query. The department grid gets one row
' for each configured department, joined by name to the location rows and then sorted by name. A
' pay group is checked when its name appears in the departments query, and the select-all state is
' set only when every group is checked. OnPayGroupItemChecked is detached while the list is
' refilled.
Imports ALRETRA.AppThemes.Roster
Imports ObsaTo
Imports ObsaTo.Core


Namespace WelroDex
Partial Public Class frmNewLookSettingsRoster

    Public Sub PubRosterChangeLoad()

        Dim Utils As New Utils

        nchkPubChangesEnabled.Enabled = True

        Dim arrLoadedDepartments As New List(Of String)

        Dim l_strUsername As String = Cloud.Session.modSession.Username

        Dim dtLocations As DataTable
        Dim dtGroups As DataTable
        Dim dtDepartments As DataTable
        Dim drGroups As DataRow()
        Dim drDepartment As DataRow()

        Dim i As Integer

        Dim dr As DataRow
        Dim lvItem As ListViewItem
        Dim strGroup As String
        Dim strDept As String
        Dim blnSelectAll As Boolean


        ' Any failure while reading the site settings is swallowed, so the affected checkboxes
        ' keep their previous state and the rest of the load still runs.
        Try
            Dim site As cls_WlCustomerSitesList = CType(GetCustomerSitesList(l_strUsername), cls_WlCustomerSitesList)

            nchkPubChangesEnabled(False) = modSportal_SharedClasses.YNToBool(CStr(site.EnablePubchange))
            nchkFirstPubasChange.Checked = modSportal_SharedClasses.YNToBool(CStr(site.TreatFirstPubAsPubchange))
            nchkCompareLveTpl.Checked = _portalSettings.Portal.CompareLveTplOnFirstPub
            nchkRequireConfirm(False) = modSportal_SharedClasses.YNToBool(CStr(site.RequirePubChangeConfirm))
            nchkSendEmailOrPush(False) = modSportal_SharedClasses.YNToBool(CStr(site.SendEmailOnPubchange))
            nchkSCUseDeptsEmail(False) = modSportal_SharedClasses.YNToBool(CStr(site.SendEmailOnPubchangebyDept))
            ' The by-department email option is shown only when departments are in use.
            nchkSCUseDeptsEmail.Visible = _comodFiles.Depts.Use
            nchkUseFooter(False) = modSportal_SharedClasses.YNToBool(CStr(site.UsePubChangeFooter))
            txtPubChangeFoot.Text = CStr(site.PubChangeFooter)

        Catch

        End Try

        dtLocations = CType(GetSportalTable(CStr(ResolveResourceText(948854)) & CStr(ResolveResourceText(949590)) & Utils.Squote(l_strUsername) & CStr(ResolveResourceText(949630)) & CStr(ResolveResourceText(949690))), DataTable)

        ' Cleared first, so a missing location row leaves both boxes empty instead of keeping
        ' values from an earlier load.
        ntxtSCSiteEmail.Text = ""
        ntxtSCSiteEmailPush.Text = ""

        If dtLocations IsNot Nothing AndAlso dtLocations.Rows.Count > 0 Then

            ' If several rows match, only the first one is used.
            drGroups = dtLocations.Select(CStr(ResolveResourceText(800674)) & Utils.Squote(CStr(ResolveResourceText(16318))))

            If drGroups.Length > 0 Then
                ntxtSCSiteEmail.Text = CStr(Utils.DBValue(drGroups(0)("SendOrgSchTo")))
                ntxtSCSiteEmailPush.Text = CStr(Utils.DBValue(drGroups(0)("Email")))
            End If

        End If

        dtGroups = New DataTable

        With dtGroups
            .Columns.Add().ColumnName = "Group"
            .Columns.Add().ColumnName = "Use"
            .Columns.Add().ColumnName = "Email"
        End With

        ' Use and Email stay empty for a department when dtLocations is Nothing or has no row with
        ' that department's name.
        For y = 0 To _comodFiles.Depts.Items.Count - 1
            dr = dtGroups.NewRow
            Dim l_strDepts As String = _comodFiles.Depts.Items(y).Name
            dr("Group") = l_strDepts
            dr("Use") = ""
            dr("Email") = ""

            If dtLocations IsNot Nothing Then
                drDepartment = dtLocations.Select(CStr(ResolveResourceText(800674)) & Utils.Squote(l_strDepts))
            Else
                ' An empty array lets the Length check below handle the missing-table case the
                ' same way as no match.
                drDepartment = New DataRow() {}
            End If

            If drDepartment.Length > 0 Then
                dr("Use") = Utils.DBValue(drDepartment(0)("SendOrgSchTo"))
                dr("Email") = Utils.DBValue(drDepartment(0)("Email"))
            End If

            dtGroups.Rows.Add(dr)
        Next

        'MAINTAIN ORDER
        If dtGroups.Rows.Count > 0 Then
            ' An empty filter with a "Group" sort returns every row ordered by name. The row-count
            ' guard is needed because CopyToDataTable throws on an empty row set.
            dtGroups = dtGroups.Select("", "Group").CopyToDataTable()
        End If

        ' Fixed columns are set to zero while the data source is bound and back to one afterwards,
        ' so the first column, Group, is the fixed one.
        grdSCDeptEmails.Cols.Fixed = 0
        grdSCDeptEmails.DataSource = dtGroups
        grdSCDeptEmails.Cols.Fixed = 1
        grdSCDeptEmails.AutoSizeCols()

        dtDepartments = CType(GetSportalTable(CStr(ResolveResourceText(948136)) & CStr(ResolveResourceText(73304)) & Utils.Squote(l_strUsername)), DataTable)

        If dtDepartments IsNot Nothing AndAlso dtDepartments.Rows.Count > 0 Then
            ' Builds a distinct list of names, so a name returned more than once is added only
            ' once.
            For Each drPaygroup As Object In dtDepartments.Rows
                strDept = CStr(drPaygroup(ResolveResourceText(441094)))
                If Not arrLoadedDepartments.Contains(strDept) Then
                    arrLoadedDepartments.Add(strDept)
                End If
            Next
        End If

        ' Starts true and turns false as soon as any pay group has no match, so an empty group
        ' list still gives true.
        blnSelectAll = True

        lvPaygroups.Items.Clear()

        ' Detached so that checking items during the fill does not raise OnPayGroupItemChecked. It
        ' is attached again once the list is complete.
        RemoveHandler lvPaygroups.ItemChecked, AddressOf OnPayGroupItemChecked

        For i = 0 To _comodFiles.Groups.Current.Groups.Count - 1
            strGroup = _comodFiles.Groups.Current.Groups(i).Name
            lvItem = New ListViewItem
            lvItem.Text = strGroup

            If arrLoadedDepartments.Contains(strGroup) Then
                lvItem.Checked = True
            Else
                blnSelectAll = False
            End If

            lvPaygroups.Items.Add(lvItem)
        Next

        AddHandler lvPaygroups.ItemChecked, AddressOf OnPayGroupItemChecked

        SetSelectAllPayGroups(blnSelectAll)

    End Sub
End Class
End Namespace
