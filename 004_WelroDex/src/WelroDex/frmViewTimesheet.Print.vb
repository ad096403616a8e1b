' Print and report handlers for the timesheet view. Each report method fills clPrintData through a
' helper module, then, unless it exits early, opens a DepartmentPrinting.PrintOptionsForm as a
' modal dialog and disposes it. OnPrintClick chooses a path from miCurrentStep: select a store and
' refresh, build a consolidated report for the checked names, or print one staff member's clock
' times and roster. GetSelectedStaffCodes supplies the staff list that the report builders share.
' While _hasChanges is false, the dialog's PrintRequested event is bound to
' _comodMain.RosterPrintDepartments only for as long as the dialog is open.
Imports ObsaTo.Core
Imports SolriNia

Namespace WelroDex
Partial Public Class frmViewTimesheet
    Inherits System.Windows.Forms.Form

    Protected WithEvents btnPrint As Button

    Private Sub OnPrintClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim rowIndex As Integer
        Dim printData As clPrintData
        Dim extraData As clPrintData
        Dim summaryData As clPrintData
        Dim sPeriod As String
        Dim customerMark As CustomisedAward
        Dim frmPrint As DepartmentPrinting.PrintOptionsForm

        ' At step 0 with consolidation reports allowed, this click prints nothing. It marks the
        ' form initialised, selects the first store and refreshes the view. lvwStores must hold at
        ' least one item, or the index fails.
        If mbAllowConsolidationReport AndAlso miCurrentStep = 0 Then
            _initialised = True
            lvwStores.Items(0).Selected = True
            RefreshTimesheetView()
            Exit Sub
        End If

        ' Step 2 is the multi-select step. With no names checked, a message box is shown and
        ' nothing is built.
        If miCurrentStep = 2 Then
            If lvwNames.CheckedItems.Count <> 0 Then
                BuildConsolidatedReport()
            Else
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            End If
            Exit Sub
        End If

        ' A result of -1 means msStaffCode was not found among the rows, and the click ends
        ' without printing.
        rowIndex = FindRowIndex(msubUse.Rows, msStaffCode)
        If rowIndex = -1 Then
            Exit Sub
        End If

        If tbcUse.SelectedTab.Tag = "" Then
            BuildConsolidatedReport()
            Exit Sub
        End If

        printData = New clPrintData
        modConvertToPrintableData.Process_Print_Clock_Times(Me, mStaff, printData, mtStartDate, rowIndex, IsFortnightly, msubUse, ClockTimesWeek1, ClockTimesWeek2, mbPreview)

        extraData = New clPrintData
        summaryData = New clPrintData
        ' When there are unsaved changes, the extra and summary data are dropped, so the dialog
        ' receives Nothing for both.
        If _hasChanges Then
            extraData = Nothing
            summaryData = Nothing
        End If

        ' The same printData object is passed as both print data arguments, so the roster output
        ' goes into the clock-times data built above.
        PrintRoster(msubUse, mtStartDate, mStaff, mpayUse, printData, printData)

        sPeriod = "" & Format(mtStartDate, "")

        customerMark = UseCustomisedAward(msubUse, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        frmPrint = New DepartmentPrinting.PrintOptionsForm()
        frmPrint = New DepartmentPrinting.PrintOptionsForm("", "", sPeriod, printData, customerMark, True, False, "", Nothing, extraData, False, CStr(True), False, False, False, summaryData, "", False)

        ' The handler is added and removed under the same _hasChanges test. The two calls only
        ' pair up if _hasChanges keeps its value while the modal dialog is open.
        If Not _hasChanges Then
            AddHandler frmPrint.PrintRequested, AddressOf _comodMain.RosterPrintDepartments
        End If
        frmPrint.ShowDialog(Me)
        If Not _hasChanges Then
            RemoveHandler frmPrint.PrintRequested, AddressOf _comodMain.RosterPrintDepartments
        End If
        frmPrint.Dispose()
    End Sub

    Private Sub BuildConsolidatedReport()
        Dim printData As clPrintData
        Dim extraData As clPrintData
        Dim summaryData As clPrintData
        Dim sPeriod As String
        Dim customerMark As CustomisedAward
        Dim frmPrint As DepartmentPrinting.PrintOptionsForm

        ' The selected dates are sorted in place before they are handed to the detail-shift
        ' helper.
        _selectedDates.Sort()

        printData = New clPrintData
        extraData = New clPrintData
        summaryData = New clPrintData

        ''Process data
        TimesheetHelpers.TimesheetPrinter.PrintDetailShifts(Me, printData, extraData, summaryData, GetSelectedStaffCodes(), msubUse, mtStartDate, _mtEndDate, _
                                    mbViewingAtCentral, mStaff, msSiteName, msFullSiteName, RoleNames, _
                                    _hasChanges, _selectedDates, mpayUse, mbPreview, _reportFlags, _isLoadingData)

        ' When not viewing at central, the data is built but no dialog is shown from this method.
        If Not mbViewingAtCentral Then
            Exit Sub
        End If

        sPeriod = "" & Format(mtStartDate, "")

        frmPrint = New DepartmentPrinting.PrintOptionsForm()

        customerMark = UseCustomisedAward(msubUse, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        frmPrint = New DepartmentPrinting.PrintOptionsForm("", "", sPeriod, printData, customerMark, True, False, "", Nothing, extraData, False, CStr(True), False, False, False, summaryData, "", False)
        ' For the consolidated report, the dialog's chkOpt option is forced off and hidden, so the
        ' user cannot turn it on.
        frmPrint.chkOpt.Checked = False
        frmPrint.chkOpt.Visible = False

        If Not _hasChanges Then
            AddHandler frmPrint.PrintRequested, AddressOf _comodMain.RosterPrintDepartments
        End If
        ' Unlike OnPrintClick, which passes Me, this dialog's owner is ParentForm.
        frmPrint.ShowDialog(Me.ParentForm)
        If Not _hasChanges Then
            RemoveHandler frmPrint.PrintRequested, AddressOf _comodMain.RosterPrintDepartments
        End If
        frmPrint.Dispose()
    End Sub

    Private Sub ShowStaffReport(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim printData As clPrintData
        Dim sPeriod As String
        Dim frmPrint As DepartmentPrinting.PrintOptionsForm
        Dim customerMark As CustomisedAward

        ' Step 3 skips this check. Every other step needs at least one checked name, although
        ' GetSelectedStaffCodes only reads the checks at step 2.
        If miCurrentStep <> 3 Then
            If lvwNames.CheckedItems.Count = 0 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select a staff member from the list", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        End If

        _selectedDates.Sort()

        printData = New clPrintData
        TimesheetHelpers.TimesheetPrinter.PrintDetailTimesheets(Me, printData, GetSelectedStaffCodes(), msubUse, mtStartDate, _mtEndDate, _hasChanges, _
                                 _selectedDates, mbViewingAtCentral, mStaff, msSiteName, msFullSiteName, mbPreview, _
                                 RoleNames, _reportFlags, _isLoadingData)

        sPeriod = "" & Format(mtStartDate, "")

        frmPrint = New DepartmentPrinting.PrintOptionsForm()

        customerMark = UseCustomisedAward(msubUse, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        ' This report passes Nothing for the header, extra and summary data and attaches no
        ' PrintRequested handler, so the dialog only works with printData.
        frmPrint = New DepartmentPrinting.PrintOptionsForm("", "", sPeriod, printData, customerMark, True, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
        frmPrint.ShowDialog(Me.ParentForm)
        frmPrint.Dispose()
    End Sub

    ''' <summary>
    ''' At step 2, returns the Tag of each checked name as a string, in checked-items order; with
    ''' nothing checked, the list is empty. At any other step, returns a single-element list holding
    ''' msStaffCode.
    ''' </summary>
    Private Function GetSelectedStaffCodes() As List(Of String)
        Dim staffCodes As New List(Of String)

        If miCurrentStep = 2 Then
            For i As Integer = 0 To lvwNames.CheckedItems.Count - 1
                staffCodes.Add(CStr(lvwNames.CheckedItems(i).Tag))
            Next
        Else
            staffCodes.Add(msStaffCode)
        End If

        Return staffCodes
    End Function

    Private Sub ApplyReportStyling(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim printData As clPrintData
        Dim headerData As clPrintData
        Dim summaryData As clPrintData
        Dim submitted As clSubmitted
        Dim staffCodes As List(Of String)
        Dim sPeriod As String
        Dim frmPrint As DepartmentPrinting.PrintOptionsForm
        Dim rowIndex As Integer
        Dim lastSection As Integer
        Dim sectionIndex As Integer
        Dim lastColumn As Integer
        Dim columnIndex As Integer
        Dim customerMark As CustomisedAward

        printData = New clPrintData
        headerData = New clPrintData
        summaryData = New clPrintData

        ' The report works on a clone, so removing rows below leaves msubUse unchanged.
        submitted = _comodMain.Clone(Of clSubmitted)(msubUse)
        staffCodes = GetSelectedStaffCodes()

        ' Rows are filtered only when the selection is a strict subset of the names. For example,
        ' with 3 of 5 checked, rows whose StaffCode is not among the 3 are removed; with all 5
        ' checked, or an empty list, every row is kept. The loop runs backwards so each RemoveAt
        ' does not shift rows that are still to be visited.
        If staffCodes.Count > 0 AndAlso staffCodes.Count <> lvwNames.Items.Count Then
            For rowIndex = submitted.Rows.Count - 1 To 0 Step -1
                If Not staffCodes.Contains(submitted.Rows(rowIndex).StaffCode) Then
                    submitted.Rows.RemoveAt(rowIndex)
                End If
            Next
        End If

        TimesheetHelpers.TimesheetPrinter.PrintTimesheetSummary(Me, printData, headerData, summaryData, _reportFlags, msFullSiteName, mtStartDate, mbPreview, submitted, mStaff)

        ' Wide reports, with more than 15 columns in any section, are restyled. In each section,
        ' columns 1 up to one less than GetSectionDetailValue's result are set to centred 8pt
        ' regular text with all borders; column 0 is left as it was. Heading row 0 is set to bold.
        ' For example, a value of 20 styles columns 1 to 19.
        If printData.MaxColumnsInASection() > 15 Then
            lastSection = printData.Sections.Count - 1
            For sectionIndex = 0 To lastSection
                lastColumn = GetSectionDetailValue(printData.Sections(sectionIndex), False) - 1
                For columnIndex = 1 To lastColumn
                    printData.Sections(sectionIndex).ApplyColumnStyle(columnIndex, modPrint.enumTextAlignment.MiddleCentre, 8, System.Drawing.FontStyle.Regular, clPrintData.enumBorders.All)
                Next
                printData.Sections(sectionIndex).ApplyHeadingRowStyle(0, modPrint.enumTextAlignment.MiddleCentre, 8, System.Drawing.FontStyle.Bold, clPrintData.enumBorders.All)
            Next
        End If

        sPeriod = "" & Format(mtStartDate, "")

        frmPrint = New DepartmentPrinting.PrintOptionsForm()

        customerMark = UseCustomisedAward(msubUse, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        ' The seventh argument is True only when some section has more than 35 columns.
        frmPrint = New DepartmentPrinting.PrintOptionsForm("", "", sPeriod, printData, customerMark, True, (printData.MaxColumnsInASection() > 35), "", headerData, Nothing, False, "", False, False, False, summaryData, "", False)
        frmPrint.ShowDialog(Me.ParentForm)
        frmPrint.Dispose()
    End Sub

    Private Sub CheckAllItems(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lastItem As Integer
        Dim i As Integer

        ' With an empty list, lastItem is -1 and the loop does not run.
        lastItem = lvwNames.Items.Count - 1
        For i = 0 To lastItem
            lvwNames.Items(i).Checked = True
        Next
    End Sub

    Private Sub UncheckAllItems(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lastItem As Integer
        Dim i As Integer

        lastItem = lvwNames.Items.Count - 1
        For i = 0 To lastItem
            lvwNames.Items(i).Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Converts staffCode with CStr and delegates the lookup to uctPays.FindRowIndex.
    ''' </summary>
    Friend Shared Function FindRowIndex(ByVal rows As Object, ByVal staffCode As Object) As Integer
        Return Global.WelroDex.uctPays.FindRowIndex(rows, CStr(staffCode))
    End Function

    ''' <summary>
    ''' Passes all arguments unchanged to frmNewLookTimesheet_API_Faster.PrintRoster.
    ''' </summary>
    Friend Shared Sub PrintRoster(ByVal submitted As Object, ByVal startDate As Date, ByVal staff As Object, ByVal payGroup As Object, ByVal printData As Object, ByVal secondPrintData As Object)
        Global.WelroDex.frmNewLookTimesheet_API_Faster.PrintRoster(submitted, startDate, staff, payGroup, printData, secondPrintData)
    End Sub
End Class
End Namespace
