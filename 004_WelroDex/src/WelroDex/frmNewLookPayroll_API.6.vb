' Code-behind for a payroll form that turns the sites checked in its list views into printed
' reports and bulk actions. The click handlers first call GetActiveListView to choose the list
' matching the status bar text. They then read each checked item's Tag as an integer and hand
' those values to the report builders or to the reallocation routine. Generated reports are
' collected into a clPrintData and shown in a PrintOptionsForm; a message box is shown when
' nothing was produced. The form's settings object GarviDex is shared by every method, and one
' handler works on a clone so that it can change the payroll format.
Imports ObsaTo.Core

Imports C1.Win.C1FlexGrid
Imports System.ServiceModel
Imports C1.Win.C1SuperTooltip
Imports System.Collections.Concurrent
Imports WelroDex.clPrintData


Namespace WelroDex
Partial Public Class frmNewLookPayroll_API
    Inherits frmPayroll_API


    Private Sub PrintPayrollReport(ByVal aStoreNos As List(Of Integer))

        '20160706.4616.1.0rc5
        Dim objMultiplePayslips As New clPrintData
        Dim FilesCreated As New List(Of String)
        ' Each checked processed item is matched by its full site name, and the site's short name
        ' is collected. Items whose text matches no site (index -1) are skipped instead of failing
        ' the report.
        For s As Integer = 0 To nlvProcessed.CheckedItems.Count - 1
            Dim index As Integer = GarviDex.Sites.IndexOfFullSiteName(nlvProcessed.CheckedItems(s).Text)
            If index <> -1 Then FilesCreated.Add(GarviDex.Sites(index).SiteName)
        Next
        If FilesCreated.Count > 0 Then

            Dim fldr As String = FilesCreated(0)
            Dim Error_Message As String = ""
            ' BuildAccrualReport fills objMultiplePayslips for the collected sites up to the
            ' chosen ending date. A False result is reported to the user as "no staff found".
            If Global.AccrualReports.AccrualComparers.BuildAccrualReport(Me, objMultiplePayslips, dtpEndingOn.Value.ToShortDateString, Error_Message, FilesCreated) = False Then
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, ResStrings.strLoadDataNoStaffFound, MsgBoxStyle.OkOnly, Nothing)
            Else
                ' The build can succeed yet add no sections, so the count is checked again before
                ' the print dialog is opened.
                If objMultiplePayslips.Sections.Count > 0 Then
                    Dim dlgTitle As String = ResStrings.strNewMultiplePayslips & Format(dtpEndingOn.Value, ResStrings.strMultiPayslipTitleFormat)
                    Dim dlg As New Global.DepartmentPrinting.PrintOptionsForm(Global.StringTable.StringTable.GetMessageText(310908), _
                        Global.StringTable.StringTable.GetMessageText(310908), dlgTitle, objMultiplePayslips, New CustomisedAward(), _
                        False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
                    dlg.ShowDialog(Me)
                Else
                    Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, ResStrings.strLoadDataNoStaffFound, MsgBoxStyle.OkOnly, Nothing)
                End If
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads one site's timesheet and staff for printing through the ByRef arguments. staffCodes is
    ''' appended to and never cleared, so a caller can reuse one list across several sites, but it
    ''' must pass a list that already exists.
    ''' </summary>
    Private Sub ReadSiteTimesheets(ByVal timesheetDate As DateTime, ByVal siteIndex As Integer, ByRef staffCodes As List(Of String), _
        ByRef submitted As clSubmitted, ByRef staff As clStaff, ByRef siteName As String, ByRef fullSiteName As String)

        Dim apiTimesheet As ObsaTo.Core.Timesheet
        Dim apiStaff As ObsaTo.Core.StaffList
        Dim lastRow As Integer

        siteName = GarviDex.Sites(siteIndex).SiteName
        fullSiteName = GarviDex.Sites(siteIndex).FullSiteName
        apiTimesheet = Nothing
        ' The raw timesheet lands in apiTimesheet. The clSubmitted passed in is overwritten on the
        ' next line, so its earlier contents are not kept.
        _comodSerialise.CentralisedReadTimesheet(Me, False, False, siteName, timesheetDate, Nothing, Nothing, submitted, Nothing, apiTimesheet, False, True, True, False)
        submitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(timesheetDate, apiTimesheet, True, Nothing)

        lastRow = submitted.Rows.Count - 1
        ' Staff codes are added in the converted timesheet's row order. An empty timesheet gives
        ' lastRow -1, and the loop then adds nothing.
        For rowIdx As Integer = 0 To lastRow
            staffCodes.Add(submitted.Rows(rowIdx).StaffCode)
        Next

        apiStaff = New ObsaTo.Core.StaffList()
        ' The site's staff list is read into a fresh StaffList and then converted to the clStaff
        ' form used by printing.
        _comodSerialise.ReadStaff(Me, False, False, siteName, Nothing, apiStaff, Nothing, False, False, False, True, True, False, False, Nothing, False)
        staff = ConvertStaffListForPrinting(apiStaff)

    End Sub

    Private Function GetActiveListView() As NewListView

        Dim activeList As NewListView

        ' The list is chosen by the prefix of the status text, and the first match wins. Text
        ' starting with the 908094 message selects the not-submitted list, and text starting with
        ' the 908124 message selects nlvProcessed. Any other text falls back to nlvReady.
        If nssMain(False).StartsWith(Global.StringTable.StringTable.GetMessageText(908094)) Then
            activeList = GetNotSubmittedListView(Me)
        ElseIf nssMain(False).StartsWith(Global.StringTable.StringTable.GetMessageText(908124)) Then
            activeList = nlvProcessed
        Else
            activeList = nlvReady
        End If

        Return activeList

    End Function

    Private Sub ExportMyobClick(sender As Object, e As EventArgs)

        Export(False, False, GarviDex, GlobalSettings.MYOB)
        Exit Sub

    End Sub

    Private Sub ExportPayRateDifferencesClick(ByVal sender As Object, ByVal e As EventArgs)

    '20161012.4708.1.0rc5
    Dim useParallelPayroll As Boolean
        Dim differences As SortedList(Of String, List(Of PayRateDifferences))

    Dim objPrintData As clPrintData
    Dim idx As Integer
        Dim localGlobalSettings As clGarviDexSettings
    Dim payrollFormat As enmPayrollFormat
    Dim formatDescription As String
    Dim groupKey As String
    Dim section As clPrintData.SectionDetail
    Dim headingRow As clPrintData.HeadingRowDetail
    Dim detailRow As clPrintData.RowDetail
    Dim dateText As String
    Dim reportTitle As String

    Dim xeroMainGlobalSettings As clGlobalSettings
    Dim staffCodes As List(Of Integer)

    Dim nLVStoreNos As NewListView = GetActiveListView()

        ' This flag stays False unless the parallel-format switch below happens. It is then passed
        ' to UsingXero, so the Xero check tests the format the report actually uses.
        useParallelPayroll = False
    ' GarviDex is cloned so the parallel-format swap below changes only this report and never the
    ' shared settings.
    localGlobalSettings = _comodMain.Clone(GarviDex)
        ' Global settings are re-read before they are cloned, so the copy used here reflects the
        ' freshly loaded values.
        _comodSerialise.ReadGlobalSettings(Me, False, True, True, False)
        xeroMainGlobalSettings = _comodMain.Clone(GlobalSettings)

        If GarviDex.RunningParallelPayrolls Then
            payrollFormat = GarviDex.PayrollFormat
            ' The eight listed formats keep the primary settings. Any other primary format
            ' switches the cloned settings to the parallel format and converts the global settings
            ' to their parallel form.
            Select Case payrollFormat
                Case enmPayrollFormat.MYOB, enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.XERO_API, enmPayrollFormat.MYOB_CLOUD, _
                    enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.XERO_WEB_AUTH_ONCE, enmPayrollFormat.MYOB_WEB_AUTH_ONCE, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                Case Else
                    useParallelPayroll = True
                    localGlobalSettings.PayrollFormat = localGlobalSettings.ParallelPayrollFormat
                    xeroMainGlobalSettings = ConvertGlobalToParallelSettings(GlobalSettings)
            End Select
        End If

        formatDescription = Global.StringTable.StringTable.GetMessageText(149172)
        ' The description starts with the 149172 text. It is replaced for the QuickBooks and
        ' Reckon formats, and the Xero check after that overrides both.
        Select Case localGlobalSettings.PayrollFormat
            Case enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                formatDescription = Global.StringTable.StringTable.GetMessageText(129706)
        End Select
        If _comodMain.UsingXero(useParallelPayroll) Then
            formatDescription = Global.StringTable.StringTable.GetMessageText(333072)
        End If

        ' With nothing checked, the user is told to select sites, with the format description
        ' placed in the message, and the handler stops.
        If nLVStoreNos.CheckedItems.Count = 0 Then
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(365110) & formatDescription & _
                Global.StringTable.StringTable.GetMessageText(909052), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        staffCodes = New List(Of Integer)
        For idx = 0 To nLVStoreNos.CheckedItems.Count - 1
            staffCodes.Add(CInt(nLVStoreNos.CheckedItems(idx).Tag))
        Next

        ' Non-Xero formats are compared by DoCompare, which returns straight away. The printed
        ' differences report below is only built on the Xero path.
        If _comodMain.UsingXero(useParallelPayroll) = False Then
            DoCompare(staffCodes, localGlobalSettings, xeroMainGlobalSettings.MYOB)
            Exit Sub
        End If

        differences = ReadDifferencesFromXero(staffCodes, localGlobalSettings.PayrollFormat, xeroMainGlobalSettings.MYOB)
        objPrintData = New clPrintData

        ' Each key of the SortedList becomes one section, so sections come out in key order. Every
        ' section repeats the same four headings.
        For groupIdx As Integer = 0 To differences.Count - 1
            groupKey = differences.Keys(groupIdx)
            section = New clPrintData.SectionDetail("", 10, 28, 100, False)
            headingRow = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
            headingRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(320602), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            headingRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(25432), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            headingRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(365430), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            headingRow.Cells.AddText(Global.StringTable.StringTable.GetMessageText(365484), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            section.HeadingRows.Add(headingRow)

            ' Each difference becomes one row: first name, surname, the local base hourly rate and
            ' the Xero base hourly rate, with both rates turned into text by CStr.
            For rowIdx As Integer = 0 To differences(groupKey).Count - 1
                detailRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                detailRow.Cells.AddText(differences(groupKey)(rowIdx).FirstName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                detailRow.Cells.AddText(differences(groupKey)(rowIdx).Surname, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                detailRow.Cells.AddText(CStr(differences(groupKey)(rowIdx).BaseHourlyRate), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                detailRow.Cells.AddText(CStr(differences(groupKey)(rowIdx).XeroBaseHourlyRate), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                section.Rows.Add(detailRow)
            Next

            ' Groups with no rows are dropped. The kept rows are sorted on column 0, the first
            ' name, before the section is added.
            If section.Rows.Count > 0 Then
                section.SortByColumn(0)
                objPrintData.Sections.Add(section)
            End If
        Next

        ' The print dialog opens only when at least one group had differences; otherwise a message
        ' is shown instead of an empty report.
        If objPrintData.Sections.Count > 0 Then
            dateText = Format(dtpEndingOn.Value, ResStrings.strMultiPayslipTitleFormat)
            reportTitle = Global.StringTable.StringTable.GetMessageText(365530) & dateText
            Dim dlg As New Global.DepartmentPrinting.PrintOptionsForm(Global.StringTable.StringTable.GetMessageText(365620), _
                Global.StringTable.StringTable.GetMessageText(365620), reportTitle, objPrintData, New CustomisedAward(), _
                True, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
            dlg.ShowDialog(Me)
        Else
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(365676), MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub

    Private Sub ReallocateHoursClick(ByVal sender As Object, ByVal e As EventArgs)

        '20161014.1714.1.0rc5
        Dim storeCheckedIdxs As List(Of Integer)
        Dim wait As Global.AppSettings.ControlHelpers.WaitingOverlay
        Dim nLVStoreNos As NewListView = GetActiveListView()
        Dim idx As Integer

        Dim numsitesselected As Integer = nLVStoreNos.CheckedItems.Count

        ' Hours are moved between sites, so with one site or none checked there is no target site
        ' and the handler stops with a message.
        If numsitesselected < 2 Then

            'this is for the movement of Cross store hours from one site to another
            'only allow it when more than one site is selected
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, ResStrings.strLoadDataNoSitesSelectedCorrectly, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        storeCheckedIdxs = New List(Of Integer)
        ' Each checked item's Tag is read as an integer; CInt will throw if a Tag cannot be
        ' converted.
        For idx = 0 To nLVStoreNos.CheckedItems.Count - 1
            storeCheckedIdxs.Add(CInt(nLVStoreNos.CheckedItems(idx).Tag))
        Next

        ' The overlay covers the parent form while the hours are reallocated.
        wait = New Global.AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
        Try
            ' A False result leaves without the success message, but the Finally block still
            ' disposes the overlay, as it also does when an exception is thrown.
            If DoReallocateCrossStoreHours(storeCheckedIdxs) = False Then Exit Sub

        Finally
            If wait IsNot Nothing Then
                wait.Dispose()
            End If
        End Try

        ' This is reached only after DoReallocateCrossStoreHours returned True and the overlay has
        ' been removed.
        Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(364520), MsgBoxStyle.OkOnly, Nothing)

    End Sub

End Class
End Namespace
