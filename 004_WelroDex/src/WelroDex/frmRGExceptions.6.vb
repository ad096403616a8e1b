' Builds the exception report's title, keeps the site timesheet option consistent with the chosen
' comparison, and gathers each selected site's leave roles and groups. The title joins the base
' report name, a suffix for each checked exception option, and the start and end dates.
' LoadLeaveRolesForSites clears GroupsByName and GroupMembers and refills them keyed by site name.
' It loads each site through cloned settings and access objects and writes those clones back to
' the shared file module only after the loop.
Namespace WelroDex
Partial Public Class frmRGExceptions
    Inherits WelroDex.frmRGBaseReport


    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As EventArgs)

        Dim s, st, et As String
        s = BaseReportName
        Dim d As Date
        d = DateRangeOrPeriodSelection.dtpStart.Value
        st = d.ToString("d-MMM-yy")
        d = DateRangeOrPeriodSelection.dtpEnd.Value
        et = d.ToString("d-MMM-yy")
        ' Each check is independent, so if more than one option were checked, every matching
        ' suffix would be appended in this order.
        If rdClockVPaid.Checked Then s += " - All clocked on staff that were not paid"
        If rdRosterVClock.Checked Then s += " - All rostered staff where at least one start or end time is missing"
        If rdRosterVPaid.Checked Then s += " - All rostered staff missing a start or end time and therefore unpaid"
        If rdall.Checked Then s += " - All exceptions"
        ReportTitle = s & " from " & st & " to " & et

    End Sub

    Private Sub WireEvents(ByVal Sender As Object, ByVal e As EventArgs)

        AddHandler SiteListSelection.GridLoaded, AddressOf LoadPeriods
        AddHandler rdClockVPaid.CheckedChanged, AddressOf LoadPeriods
        AddHandler rdRosterVClock.CheckedChanged, AddressOf LoadPeriods
        AddHandler rdRosterVPaid.CheckedChanged, AddressOf LoadPeriods
        AddHandler SiteListSelection.GridSelectionChanged, AddressOf LoadPeriods

        ' The checkbox shows only when payroll is centralised and this location is the bureau.
        ' Unchecking it when hidden stops an invisible option from affecting the report.
        chkUseSitetimeSheets.Visible = _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau

        If Not chkUseSitetimeSheets.Visible Then chkUseSitetimeSheets.Checked = False

    End Sub

    Private Sub UpdateSitetimeSheetsState(ByVal Sender As Object, ByVal e As EventArgs)

        ' A hidden checkbox stays unchecked from WireEvents, so there is nothing to enable or
        ' clear.
        If Not chkUseSitetimeSheets.Visible Then Exit Sub

        If Not rdRosterVClock.Checked Then
            chkUseSitetimeSheets.Enabled = True
        Else
            chkUseSitetimeSheets.Checked = False
            chkUseSitetimeSheets.Enabled = False
        End If

    End Sub
    Public Sub LoadLeaveRolesForSites()
        ' Find the LeaveRoles used by each site

        GroupsByName.Clear()
        GroupMembers.Clear()

        Dim UserName As String = Cloud.Session.modSession.Username
        Dim GarviDex As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        Dim Access As clAccess = _comodMain.Clone(Of clAccess)(_comodFiles.Access)
        ' An empty staff selection includes every site. Otherwise only sites present as keys are
        ' processed.
        Dim loc As SortedList(Of String, List(Of String)) = StaffSelection.SelectedStaff

        Dim Grp As clGroups
        Dim HowMany As Integer = SiteListSelection(False)
        For x As Integer = 0 To HowMany - 1
            ' The site is picked by index from the selected sites' keys, so HowMany must not
            ' exceed that list's count.
            Dim SiteName As String = SiteListSelection.SelectedSitesList(True).Keys(x)

            ShowProgress(x + 1, HowMany, "Loading Groups")

            If loc.Count = 0 OrElse loc.ContainsKey(SiteName) Then

                Dim syl As clsSiteFiles
                syl = CompilerShims.RosterHelpers.GetSiteFiles(Me, SiteName, GarviDex, Access)

                If TryLoadAccount(SiteName) Then

                    Dim kl As List(Of String)
                    kl = syl.Site_LeaveRoles(Me)

                    Grp = syl.Site_Groups_V1(Me)

                    GetSitePayGroups(syl, Me)

                    ' Only the first entry per site is kept, because Add would throw on a
                    ' duplicate key.
                    If GroupMembers.ContainsKey(SiteName) = False Then
                        GroupMembers.Add(SiteName, kl)
                    End If

                    If GroupsByName.ContainsKey(SiteName) = False Then
                        GroupsByName.Add(SiteName, Grp)
                    End If

                End If

                ' This runs for every included site, even one that TryLoadAccount rejects.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, UserName, True, False)

            End If
        Next

        ' The clones replace the shared objects, carrying any changes made while the sites loaded.
        _comodFiles.Access = Access
        _comodFiles.GarviDex = GarviDex

    End Sub

End Class
End Namespace
