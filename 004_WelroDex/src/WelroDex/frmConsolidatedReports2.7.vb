' Builds and drives a report menu form: it collects report cards and link labels by walking its
' control tree, and opens report windows from menu handlers. LoadControls fills the shared
' ReportPanels and _linkLabels lists, and gives one named card, and every control inside it, the
' cmFav context menu. Most handlers create a report form and pass it to LoadForm, which loads
' wizard steps for report generator forms before showing them. FavouritesMouseDown removes a saved
' custom report and rebuilds the menus. CopyReportsToClipboard turns the bracketed codes in
' _menuItems into a sorted, tab-separated list for pasting into a spreadsheet.
Namespace WelroDex
Partial Public Class frmConsolidatedReports2
    Inherits Form

    ''' <summary>
    ''' Recursive, depth-first walk of a control tree, fetching children and a flag through
    ''' late-bound property reads by name. Children are visited before the control itself, so a card
    ''' nested inside another card is added to ReportPanels before its outer card.
    ''' </summary>
    Public Sub LoadControls(ByVal FromObject As Object)

        ' The child collection is read by a property name taken from the string table. The object
        ' passed in must expose that property, or CallByName throws.
        For Each child As Control In CallByName(FromObject, StringTable.StringTable.GetMessageText(27286), CallType.Get)
            LoadControls(child)
        Next

        ' A card is kept only when the flag property, also named through the string table,
        ' converts to True. Cards with a False flag are skipped, but their children were already
        ' walked above.
        If TypeOf (FromObject) Is ImageCardControl AndAlso CBool(CallByName(FromObject, StringTable.StringTable.GetMessageText(27324), CallType.Get)) Then
            ReportPanels.Add(FromObject)
            ' Only the card whose Name matches this string table entry gets the cmFav menu. The
            ' menu is set on the card and on each control in the list from
            ' _utilities.GetAllControls, so a right click on any part of it shows the same menu.
            If CType(FromObject, ImageCardControl).Name = StringTable.StringTable.GetMessageText(508462) Then
                CType(FromObject, ImageCardControl).ContextMenuStrip = cmFav

                Dim contr As List(Of Control) = _utilities.GetAllControls(FromObject)

                For Each cntr As Control In contr
                    Try
                        ' A control that rejects the assignment is passed over, and the loop goes
                        ' on to the rest.
                        cntr.ContextMenuStrip = cmFav
                    Catch ex As Exception
                    End Try
                Next
            End If
        End If

        ' Link labels use the same flag check as cards. A LinkLabel is never an ImageCardControl
        ' here, so the two lists do not overlap.
        If TypeOf (FromObject) Is LinkLabel AndAlso CBool(CallByName(FromObject, StringTable.StringTable.GetMessageText(27324), CallType.Get)) Then
            _linkLabels.Add(FromObject)
        End If

    End Sub

    ''' <summary>
    ''' Opens a report chosen from the menus: a report generator form gets its wizard steps before
    ''' it is shown. Forms open modeless, so the menu stays usable.
    ''' </summary>
    Public Sub LoadForm(ByVal frm As Form)
        If TypeOf frm Is frmRGBaseReport Then
            CType(frm, frmRGBaseReport).LoadSteps()
        End If
        frm.Show()
    End Sub

    Private Sub OpenStaffList(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGStaffList()
        LoadForm(obj)
    End Sub

    Private Sub OpenLeaveReport(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGLeaveReport()
        LoadForm(obj)
    End Sub

    Private Sub OpenExportStaffToExcel(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmExportStaffToXL()
        LoadForm(obj)
    End Sub

    Private Sub OpenAccruals(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGAccruals()
        LoadForm(obj)
    End Sub

    ''' <summary>
    ''' Rebuilds the view by handing this form to ShowBudgetSheetReport.
    ''' </summary>
    Private Sub RefreshForm(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowBudgetSheetReport(Me)
    End Sub

    Private Sub ShowUnavailability(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Opened with Show directly rather than through LoadForm, so LoadForm's step loading is
        ' not run for it.
        Dim x As New frmRGUnavailability
        x.Show()
    End Sub

    Private Sub OpenWhosHere(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGWhosHere()
        LoadForm(obj)
    End Sub

    ''' <summary>
    ''' Wired through its Handles clause to the menu item's Click event.
    ''' </summary>
    Private Sub OpenClockTimes(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintClockTimesT002ToolStripMenuItem.Click
        Dim obj As New frmRGClockTimes()
        LoadForm(obj)
    End Sub

    Private Sub OpenSales(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGSales
        LoadForm(obj)
    End Sub

    Private Sub OpenTimeSheetColumns(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGTimeSheetColumns()
        LoadForm(obj)
    End Sub

    Private Sub ShowStaffList(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim x As New frmRGStaffList
        x.Show()
    End Sub

    ''' <summary>
    ''' Removes the custom report held in the sender's Tag from the user's saved list. The list is
    ''' read using _comodFiles.Access.UserName as the path, but saved under the session user name.
    ''' </summary>
    Public Sub FavouritesMouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim clList As New clCustomReportsList

        Dim reportPath As String = _comodFiles.Access.UserName

        clList.ReadCustomReportsForUser(reportPath)

        Dim tagValue As Object = sender.Tag

        ' An empty list ends the method without refreshing the menus. A missing Tag, or a Tag of
        ' the wrong type, also exits before the refresh.
        If clList.Count > 0 Then
            If tagValue Is Nothing Then Exit Sub
            If Not TypeOf tagValue Is clCustomReportsList.clCustomReport Then Exit Sub

            Dim username As String = Cloud.Session.modSession.Username

            ' The report is matched by CustomReportId, not by object identity. A negative index
            ' means it is no longer in the list, so nothing is saved, but the menus are still
            ' rebuilt.
            Dim resp As Integer = clList.indexofCustomId(CType(tagValue, clCustomReportsList.clCustomReport).CustomReportId)

            If resp >= 0 Then
                ' The report is taken out before RemoveAt so it can be passed on to
                ' SaveCustomReports.
                Dim cust As clCustomReportsList.clCustomReport = clList(resp)
                clList.RemoveAt(resp)
                clList.SaveCustomReports(username, reportPath, cust, "")
            End If
            Me.RefreshMenus()
        End If

    End Sub

    Private Sub OpenHrStatistics(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New hrstatistics()
        LoadForm(obj)
    End Sub

    Private Sub OpenTurnover(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGTurnover()
        LoadForm(obj)
    End Sub

    Private Sub OpenRosteredHours(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Dim obj As New frmRGRosteredHours()
        LoadForm(obj)
    End Sub

    Private Sub OpenLongServiceLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGLSL()
        LoadForm(obj)
    End Sub

    Private Sub ShowExcessiveLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim x As New frmRGExcessiveLeave
        x.Show()
    End Sub

    Private Sub OpenMultiSiteTimeSheet(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGMultiSiteTimeSheet()
        LoadForm(obj)
    End Sub

    Private Sub OpenPaysManagementReport(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New clsFormWrappers.frmRGPaysManagementReport()
        LoadForm(obj)
    End Sub

    Private Sub OpenSalesAndWages(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGSalesAndWages()
        LoadForm(obj)
    End Sub

    Private Sub OpenSalesAndWagesGraphs(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGSalesAndWagesGraphs()
        LoadForm(obj)
    End Sub

    ''' <summary>
    ''' ReportType is set before LoadForm, so the mode is in place before steps are loaded and the
    ''' form is shown.
    ''' </summary>
    Private Sub OpenClockVsPaysExceptions(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frm As New clsFormWrappers.frmRGExceptionsClockVPays()
        frm.ReportType = frmRGExceptions.eReportType.ClockvsPays
        LoadForm(frm)
    End Sub

    Private Sub ShowPaidHours(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim x As New frmRGPaidHours
        x.Show()
    End Sub

    Private Sub OpenRosterVsClockExceptions(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Sets the same property as the handler above, but through an object initializer.
        Dim frm As New clsFormWrappers.frmRGExceptionsRosterVClock() With {.ReportType = frmRGExceptions.eReportType.RostervsClock}
        LoadForm(frm)
    End Sub

    Private Sub ShowRosterVsClockExceptions(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim x As New clsFormWrappers.frmRGExceptionsRosterVClock
        x.ReportType = frmRGExceptions.eReportType.RostervsClock
        LoadForm(x)
    End Sub

    Private Sub ShowTimesheetCalculationExceptions(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim x As New clsFormWrappers.frmRGExceptionsClockVPays
        x.ReportType = frmRGExceptions.eReportType.ClockvsPays
        LoadForm(x)
    End Sub

    Private Sub OpenRosterVsPaysExceptions(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The Roster vs Pays form gets its report type here. OpenRosterVsPaysReport below opens
        ' the same form class without setting it, so that form keeps its default.
        Dim frm As New clsFormWrappers.frmRGExceptionsRosterVPays() With {.ReportType = frmRGExceptions.eReportType.RosterVsPays}
        LoadForm(frm)
    End Sub

    Private Sub ShowPaysSummary(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim x As New frmRGPaysSummary
        x.Show()
    End Sub

    Private Sub OpenRosterBudgetReport(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGRosterBudgetReport()
        LoadForm(obj)
    End Sub

    Private Sub OpenRosterBudgetByPayCategory(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frm As New clsFormWrappers.frmRGRosterBudgetByPayCategory()
        ' The view mode comes from frmRGMultiSiteTimeSheet's enum and is set before LoadForm.
        frm.Viewmode = frmRGMultiSiteTimeSheet.eViewMode.BudgetSummary
        LoadForm(frm)
    End Sub

    Private Sub OpenRosterVsPaysReport(ByVal sender As Object, ByVal e As System.EventArgs)
        LoadForm(New clsFormWrappers.frmRGExceptionsRosterVPays())
    End Sub

    Private Sub OpenJobCosting(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGJobCosting()
        LoadForm(obj)
    End Sub

    Private Sub ShowBudgetManagementReport(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Shown directly, so LoadForm's step loading does not run for this form.
        Dim x As New clsFormWrappers.frmRGBudgetManagementReport()
        x.ReportType = frmRGManagementReport.eReportType.Budget
        x.Show()
    End Sub

    Private Sub OpenReallocatedHours(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGReallocatedHours()
        LoadForm(obj)


    End Sub

    Private Sub OpenStaffWithClockonPassword(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New clsFormWrappers.frmRGStaffWithClockonPassword()
        LoadForm(obj)
    End Sub

    ''' <summary>
    ''' Builds a code-to-title list from every menu item whose text ends in a bracketed code. For
    ''' example, "Staff List [A01]" gives s = 12 and em = 15, so Mid(itemText, 13, 3) = "A01" and
    ''' the title becomes "Staff List".
    ''' </summary>
    Private Sub CopyReportsToClipboard(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTreeToCBToolStripMenuItem.Click
        Dim strCopy As String = ""
        Dim sl As New SortedList(Of String, String)
        For itemIndex As Integer = 0 To _menuItems.Count - 1
            Dim itemText As String = _menuItems(itemIndex).Text
            Dim str2 As String = ""

            If itemText.Contains(" [") AndAlso itemText.Contains("]") Then
                ' InStrRev gives the 1-based position of the space before the last " [". Adding 1
                ' points s at the bracket, and em points at the character before the last "]".
                Dim s As Integer = InStrRev(itemText, " [") + 1
                Dim em As Integer = InStrRev(itemText, "]") - 1
                str2 = Trim(Mid(itemText, s + 1, em - s))

                ' Mid(itemText, 1, s - 2) keeps the text before the space, and Trim removes any
                ' padding.
                itemText = Trim(Mid(itemText, 1, s - 2))
            End If

            strCopy = strCopy & str2 & vbTab & itemText & vbNewLine

            ' Codes containing a dot, and items with no code, are left out. When two items share a
            ' code, only the first one found is kept.
            If str2 <> "" And Not str2.Contains(".") Then
                If Not sl.ContainsKey(str2) Then
                    sl.Add(str2, itemText)
                End If
            End If
        Next

        ' The text built in the first loop is discarded. Only the sorted list is written to the
        ' clipboard.
        strCopy = ""
        Dim firstChar As String = ""

        For x As Integer = 0 To sl.Count - 1
            ' A blank line is inserted when the first character of the code changes. For example,
            ' A01, A02, B01 gives a gap before B01.
            If firstChar <> "" AndAlso Strings.Left(sl.Keys(x), 1) <> firstChar Then
                strCopy = strCopy & vbNewLine
            End If
            strCopy = strCopy & sl.Keys(x) & vbTab & sl.Values(x) & vbNewLine
            firstChar = Strings.Left(sl.Keys(x), 1)
        Next

        ' Any existing clipboard content is cleared before the new text is placed.
        Clipboard.Clear()
        Clipboard.SetText(strCopy)

        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "the Report Menu items have been copied to the Clipboard and can be pasted into Excel. ", MsgBoxStyle.OkOnly, Nothing)

    End Sub

    Private Sub ShowTimesheetCalcSummary(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New clsFormWrappers.frmRGViewTimesheetCalcSummary()
        obj.Show()
    End Sub

    Private Sub OpenLeaveRequestReport(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New frmRGLeaveRequestReport()
        LoadForm(obj)
    End Sub

    Private Sub OpenUnavailabilityRequests(ByVal sender As Object, ByVal e As System.EventArgs) Handles UnavailabilityRequestReportToolStripMenuItem.Click
        LoadForm(New clsFormWrappers.frmRGUnavailabilityRequests())
    End Sub

    Private Sub ShowDismissedNotifications(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim rep As New frmRGDismissedNotificationsReport
        rep.Show()
    End Sub

    Private Sub OpenStaffWithQualifications(ByVal sender As Object, ByVal e As System.EventArgs)
        LoadForm(New clsFormWrappers.frmRGStaffWithQualifications())
    End Sub

    Private Sub OpenStaffWithLeaveTemplate(ByVal sender As Object, ByVal e As System.EventArgs)
        LoadForm(New clsFormWrappers.frmRGStaffWithLeaveTemplate())
    End Sub

    ''' <summary>
    ''' Takes no parameters, unlike the other openers, and always goes through LoadForm.
    ''' </summary>
    Private Sub OpenClockOnDeptAndRole()
        LoadForm(New frmRGClockOnDeptandRole)
    End Sub

#Region "change context (right click) menu inthis form"

    Private Sub OpenRosterPrint(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New frmRGRosterPrint()
        LoadForm(frm)

    End Sub

#End Region


End Class
End Namespace
