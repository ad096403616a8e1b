' Decides which report menu items and report panels the consolidated reports form shows, using the
' payroll bureau settings in _comodFiles.GarviDex and the logged-in user's permissions in
' _comodFiles.Access. ConfigureReportVisibility works out a set of flags, passes each with a
' report ID to SetReportVisiblility, then loads the menu options, skins the form and its panels,
' loads controls and finally calls the overridable RefreshReports hook. Report IDs for the bureau
' come from a text resource split on line breaks and tabs. FindMenuItem walks a menu tree by Tag
' to locate a single item.
Namespace WelroDex
Partial Public Class frmConsolidatedReports2
    Inherits Form

    ''' <summary>
    ''' The menu reports, one per line ("id name", a tab, then the rest), kept with the report
    ''' numbers in the program's resources; without the list, no line.
    ''' </summary>
    Private ReadOnly Property MenuOptions As String
        Get
            ' The If coalesces a missing resource to an empty string, so the Split with
            ' RemoveEmptyEntries yields an empty list instead of failing on Nothing.
            Return If(AppResources.ImageResources.ResourceManager.GetString("MenuOptions"), "")
        End Get
    End Property

    ''' <summary>
    ''' Exits at design time so the designer never touches access or resource data; the order
    ''' matters, since visibility flags must be set before LoadMenuOptions, skinning and
    ''' RefreshReports run.
    ''' </summary>
    Private Sub ConfigureReportVisibility(sender As Object, e As EventArgs)
        If Me.DesignMode Then Exit Sub

        mnuPayroll.Visible = _comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau Or _comodFiles.Access.IsSystemEngineer

        _menuItems.Clear()

        Dim ReportsList As List(Of String) = MenuOptions.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries).ToList

        Dim AllowFullAccess As Boolean = False
        AllowFullAccess = _comodFiles.GarviDex.AllowFullAccessToAllSites

        ' Outside the bureau location this is always True; at the bureau it is True only when the
        ' bureau is centralised and full access to all sites is allowed.
        Dim ShowGeneratedReports As Boolean = Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Or (_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau AndAlso AllowFullAccess)

        'generated reports
        Dim ReportsGENIDS As String() = AppResources.ImageResources.ReportGenNumbers.Replace(vbCrLf, vbTab).Split(New String() {vbTab}, StringSplitOptions.RemoveEmptyEntries)
        Dim ReportONLY As String

        For GenIdsIdx As Integer = 0 To ReportsGENIDS.Count - 1
            If ReportsGENIDS(GenIdsIdx).Split(vbTab).Length = 2 Then
                ReportONLY = ReportsGENIDS(GenIdsIdx).Split(vbTab)(0)
                SetReportVisiblility(ShowGeneratedReports, ReportONLY)
            End If
        Next

        'menu reports are always shown at the payroll bureau
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            Dim SubMenuOptions As String
            Dim ReportID As String
            For iii As Integer = 0 To ReportsList.Count - 1
                SubMenuOptions = ReportsList(iii)
                If SubMenuOptions.Split(vbTab).Length > 0 Then
                    ' Keeps the text before the first tab, then before the first space, trimmed;
                    ' for example "1201 Sales" followed by a tab and more text gives "1201".
                    ReportID = SubMenuOptions.Split(vbTab)(0).Split(" "c)(0).Trim
                    SetReportVisiblility(True, ReportID)
                End If
            Next
        End If

        ' If the bureau is not centralised the If gives True; if centralised, the result is True
        ' away from the bureau location and equals AllowFullAccess at it.
        Dim ShowSalesReports As Boolean = (_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso (Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Or AllowFullAccess)) OrElse If(_comodFiles.GarviDex.CentralisedPayrollBureau, Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau, True)

        mnuPayroll.Visible = _comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau Or _comodFiles.Access.IsSystemEngineer

        Dim AllowTimesheets As Boolean = False
        ' Users is indexed with LoggedInUserIndex only when the index is not negative.
        AllowTimesheets = _comodFiles.Access.IsSystemEngineer OrElse (_comodFiles.Access.LoggedInUserIndex >= 0 AndAlso (HasUserPermission(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex), enumUserPerm.SEE_FINANCIALS) OrElse IsUserAdmin(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex))))

        ' Runs only for a logged-in user who is neither admin nor system engineer, adding three
        ' more permissions that can grant timesheet access.
        If Not (_comodFiles.Access.LoggedInUserIndex < 0 OrElse IsUserAdmin(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex)) OrElse _comodFiles.Access.IsSystemEngineer) Then
            AllowTimesheets = AllowTimesheets OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex)(enumUserPerm.PROCESS_PAYROLLS)
            AllowTimesheets = AllowTimesheets OrElse HasUserPermission(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex), enumUserPerm.COMPLETE_END_OF_DAY)
            AllowTimesheets = AllowTimesheets OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex)(enumUserPerm.SUBMIT_TIMESHEETS)
        End If

        If Not AllowTimesheets Then
            TimesheetHoursToolStripMenuItem.DropDownItems.Clear()
        End If
        TimesheetHoursToolStripMenuItem.Visible = AllowTimesheets

        SetReportVisiblility(True, "507826")
        SetReportVisiblility(ShowSalesReports AndAlso CheckUserAllowed(_comodFiles.Access, enumUserPerm.SHOW_SALES_PERCENTAGE), "1°")
        SetReportVisiblility(AllowTimesheets, "1539")
        ' When no user is logged in (index below zero) the OrElse short-circuits, so the report is
        ' shown and Users is never indexed.
        SetReportVisiblility(_comodFiles.Access.LoggedInUserIndex < 0 OrElse HasUserPermission(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex), enumUserPerm.MODIFY_STAFF_LIST), "1538")
        SetReportVisiblility(_comodFiles.Access.LoggedInUserIndex < 0 OrElse CheckUserAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS), "1537")
        SetReportVisiblility(_comodFiles.Access.LoggedInUserIndex < 0 OrElse IsUserAdmin2(_comodFiles.Access), "1530") 'create a pay rise

        LoadMenuOptions(Me.MainMenuStrip)

        ' The print rosters item appears only while a debugger is attached.
        GetPrintRostersMenuItem(Me).Visible = Debugger.IsAttached

        Dim CurrentPayGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(Now)

        ' This last assignment decides the payroll menu's final visibility, and unlike the earlier
        ' ones it does not include the system engineer case.
        mnuPayroll.Visible = _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau
        GetAccrualsMenuItem(Me).Visible = PayGroupUsesAccruals(CurrentPayGroup)

        AddSearchFromMenuItems()

        If Helpers2.SkinModule.IsSkinReady AndAlso Not AppSettings.ControlHelpers.CaptureInProgress Then
            Helpers2.SkinModule.SkinReportsForm(Me)

            For Each panel As ImageCardControl In ReportPanels
                panel.Visible = True
                ' Each panel is first made visible; with an empty form caption all stay visible,
                ' otherwise OptionsVisible decides which are hidden.
                If Me.Text = "" Then
                    panel.Visible = True
                ElseIf Not OptionsVisible(panel) Then
                    panel.Visible = False
                End If
            Next
        End If

        LoadControls(Me)

        ' Places the form at the top-left corner after its controls are loaded.
        Me.Top = 0
        Me.Left = 0

        RefreshReports()
    End Sub

    ''' <summary>
    ''' Empty hook called last by ConfigureReportVisibility so derived forms can refresh their
    ''' reports once visibility is settled.
    ''' </summary>
    Protected Overridable Sub RefreshReports()

    End Sub

    ''' <summary>
    ''' Depth-first search that compares each item's Tag text with the upper-cased search text, so
    ''' tags must be stored in upper case to match.
    ''' </summary>
    Public Function FindMenuItem(FromObject As Object, TxtToFind As String) As Object
        Dim FoundItem As Object = Nothing
        Dim SubMenuItemIDX As Integer
        Dim MenuItemSubItemsIDX As Integer
        Dim MaxSubMenuIDX As Integer
        Dim MaxMenuItemSubItemsIDX As Integer

        ' The starting object is checked first, so passing a matching item returns that same item.
        If FromObject.Tag.ToString = TxtToFind.ToUpper Then
            Return FromObject
        End If

        If TypeOf FromObject Is MenuStrip Then
            MaxSubMenuIDX = CType(FromObject, MenuStrip).Items.Count - 1
            For SubMenuItemIDX = 0 To MaxSubMenuIDX
                FoundItem = FindMenuItem(CType(FromObject, MenuStrip).Items(SubMenuItemIDX), TxtToFind)
                ' Stops at the first hit, so with duplicate tags the earliest item in menu order
                ' wins.
                If Not FoundItem Is Nothing Then
                    Exit For
                End If
            Next
        ElseIf TypeOf FromObject Is ToolStripMenuItem Then
            MaxMenuItemSubItemsIDX = CType(FromObject, ToolStripMenuItem).DropDownItems.Count - 1
            For MenuItemSubItemsIDX = 0 To MaxMenuItemSubItemsIDX
                FoundItem = FindMenuItem(CType(FromObject, ToolStripMenuItem).DropDownItems(MenuItemSubItemsIDX), TxtToFind)
                If Not FoundItem Is Nothing Then
                    Exit For
                End If
            Next
        End If

        ' Nothing when no item in the tree matches; only MenuStrip and ToolStripMenuItem objects
        ' are searched below themselves.
        Return FoundItem
    End Function

End Class
End Namespace
