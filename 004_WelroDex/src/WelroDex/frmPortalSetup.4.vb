Namespace WelroDex
Partial Public Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Public ReadOnly Property Okey As Object
        Get
            Return _okeyValue
        End Get
    End Property

    Public ReadOnly Property Key As Object
        Get
            Return _keyValue
        End Get
    End Property

    Public Property ChkDeptEmails As CheckBox
        Get
            Return Me.chkMultipleAuth
        End Get
        Set(ByVal value As CheckBox)
            Me.chkMultipleAuth = value
            divgrid.Visible = chkMultipleAuth.Checked
        End Set
    End Property
#Region "Visibility Control"

    ''' <summary>
    ''' Must run once with InitialLoad True before any other call, since the tab lists are only
    ''' built on that pass.
    ''' </summary>
    Sub SetTabView(InitialLoad As Boolean)

        'remove all tabs
        Me.tbsPortalSetup.TabPages.Clear()

        ' Both lists hold the same TabPage objects, so the list chosen later decides which tabs
        ' appear and in what order.
        If InitialLoad = True Then
            'Build the Staff Setup Tabs
            _staffTabs = New System.Collections.Generic.List(Of TabPage)

            'Build the Manager and Admin Setup Tabs
            _adminTabs = New System.Collections.Generic.List(Of TabPage)

            With _staffTabs
                .Add(Me.tabEmployeeSetup)
                .Add(Me.tabManagementSetup)
                .Add(Me.tabExpressSelection)
                .Add(Me.tabEmailDetails)
                .Add(Me.tabMobileApp)
                .Add(Me.TAbStaff)
                .Add(Me.tabRestore)
                .Add(Me.Tabconnection)
            End With

            With _adminTabs
                .Add(Me.tabWelcome)
                .Add(Me.tabManagementSetup)
                .Add(Me.tabRosters)
                .Add(Me.tabLeave)
                .Add(Me.tabDailyStaffNotes)
                .Add(Me.tabEmailDetails)
                .Add(Me.tabProcessingtypes)
                .Add(Me.tabMobileApp)
                .Add(Me.TAbStaff)
                .Add(Me.tabRestore)
                .Add(Me.Tabconnection)
            End With

            'Add Welcome Tab
            Me.tbsPortalSetup.TabPages.Add(Me.tabWelcome)
        Else
            'Add the Staff or the Manager and Admin Tabs
            Dim tabs As System.Collections.Generic.List(Of TabPage) = _staffTabs
            If Me.rdAdvanced.Checked Then
                tabs = _adminTabs
            End If

            ' Tabs are added in list order, which is the order they show; the Clear above stops
            ' tabs from a previous mode staying on screen.
            For Each lp In tabs
                Me.tbsPortalSetup.TabPages.Add(lp)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Each panel's visibility mirrors one control's checked state, so call this after any of those
    ''' controls change.
    ''' </summary>
    Sub HideShowElement()

        'Show and Hide Element Based on check
        MultipleListenerList_Div.Visible = Me.chkMultipleAuth.Checked
        Email_Admin_For_Requests_Div.Visible = chkEmailAdminLeave.Checked
        Roster_Div.Visible = rd_Yes_Roster.Checked
        LeaveInfo_Div.Visible = rd_Yes_Allowleave.Checked
        staffnotesemail_div.Visible = rdYesStaffNotes.Checked
        StaffNotesEmailList_Div.Visible = chkEmailStaffNotes.Checked
        DailyStfListenerList_Div.Visible = chkMultipleAuthDailyStf.Checked

    End Sub

    Public Function CurrentAdminsList(SiteCode As String, NonStaff As Boolean) As DataTable
        'build a sql statement based on whether we want staff or nonstaff
        Dim ebutils As New ebutils
        Dim sql As String = ""
        Dim dtrCurrentRoster As DataTable
        'because we want the field name to be staff name and the email address
        sql = "SELECT staffname, thereassistuserid, STAFFEMAIL FROM ("
        ' UNION matches columns by position, so the non-staff columns take these names; a name "A"
        ' with ID "X1" becomes "A (X1)". UNION also drops exact duplicate rows.
        sql &= "SELECT ThereAssistName + ' (' + thereassistuserid + ')' as staffname, thereassistuserid, STAFFEMAIL, thereassistLocation as sitecode, ADMIN as isadmin FROM Set_ThereAssist"
        sql &= " UNION "
        sql &= "SELECT SetSiteNon_Staff.SSNNSFullName + ' (' + SetSiteNon_Staff.SSNNSID + ')' as staffname, SetSiteNon_Staff.SSNNSID, SetSiteNon_Staff.SSNNSEmailaddress, SetSiteNon_Staff.SSNNSSite, SetSiteNon_Staff.SSNNSAdmin FROM SetSiteNon_Staff"
        ' The site and e-mail filters below apply to both branches of the UNION.
        sql &= ") AS siteadmins"
        sql &= " WHERE sitecode = '" & (New ebutils).EscapeSql(Trim(SiteCode))
        sql &= "'"
        ' Excludes NULL and empty addresses.
        sql &= " AND len(STAFFEMAIL) > 0"
        If NonStaff = False Then
            ' Leaves out administrators; a NULL admin flag counts as non-admin.
            sql &= " AND (isadmin = 0 OR isadmin IS NULL)"
        Else
            ' No admin filter, so administrators are included.
            sql &= " AND 1 = 1"
        End If
        sql &= " ORDER BY staffname"
        ' The user ID gives a fixed order between rows with the same display name.
        sql &= ", thereassistuserid"

        dtrCurrentRoster = Nothing
        Try
            dtrCurrentRoster = Get_SportalTable(sql)

        Catch ex As Exception

        End Try

        ' Nothing is returned when LoadData throws.
        Return dtrCurrentRoster

    End Function

#End Region


    ''' <summary>
    ''' The email details tab is offered while leave (in either setup mode) or unavailability is
    ''' switched on, the same test that shows the approval panel; it keeps its place among the
    ''' tabs of the current mode. Before a mode is chosen only the welcome tab shows, and nothing
    ''' changes.
    ''' </summary>
    Private Sub HideShowTabEmailDetails()
        Dim tabs As System.Collections.Generic.List(Of TabPage) = If(Me.rdAdvanced.Checked, _adminTabs, _staffTabs)
        If tabs Is Nothing OrElse Not Me.tbsPortalSetup.TabPages.Contains(Me.tabManagementSetup) Then Exit Sub

        Dim wanted As Boolean = rdExp_YesLeave.Checked OrElse rd_Yes_Allowleave.Checked OrElse rd_Yes_Unavailability.Checked
        If Not wanted Then
            If Me.tbsPortalSetup.TabPages.Contains(Me.tabEmailDetails) Then Me.tbsPortalSetup.TabPages.Remove(Me.tabEmailDetails)
            Exit Sub
        End If
        If Me.tbsPortalSetup.TabPages.Contains(Me.tabEmailDetails) Then Exit Sub

        Dim position As Integer = 0
        For Each page As TabPage In tabs
            If page Is Me.tabEmailDetails Then Exit For
            If Me.tbsPortalSetup.TabPages.Contains(page) Then position += 1
        Next
        Me.tbsPortalSetup.TabPages.Insert(position, Me.tabEmailDetails)
    End Sub
End Class
End Namespace
