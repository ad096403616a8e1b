' Drives the department print options dialog: preview, print and export each gather the selected
' departments, run the optional preview, layout and print callbacks in that order against a print
' data object, then hand the result to a preview window, the printer or a file. RefreshPrintData
' picks the source data and builds the shared _printJob and orientation that these paths and
' HandlePrintPage rely on. HandlePrintPage renders each page through _printJob using margins read
' from the location options.
Imports System.Drawing.Printing
Imports WelroDex

Namespace DepartmentPrinting
Partial Friend Class PrintOptionsForm
    Inherits Form

    Private Sub HandlePreviewClick(sender As Object, e As EventArgs)
        Dim landscape As Boolean
        Dim previewDialog As GoodPrintPreviewDialog
        Dim printData As clPrintData

        ' printData starts as Nothing, so ApplyPrintData below runs only if one of the callbacks
        ' has supplied data; landscape is a local copy written back to _isLandscape after the
        ' callbacks.
        _copyCount = 0
        printData = Nothing
        landscape = _isLandscape
        CollectSelectedDepartments()
        previewDialog = New GoodPrintPreviewDialog()
        If _previewAction IsNot Nothing Then
            _previewAction.Invoke(chkOpt.Checked, chkOpt2.Checked, _selectedDepartments, printData, chkPrintNames.Checked, chkDepartmentPerPage.Checked, landscape)
        End If
        If _layoutChoice IsNot Nothing Then
            _layoutChoice.Invoke(printData, chkDepartmentPerPage.Checked, _selectedDepartments)
        End If
        If _printAction IsNot Nothing Then
            _printAction.Invoke(Me, printData, _selectedDepartments, DirectCast(GetPrintShiftsRadio(Me), RadioButton).Checked, radPrintHourlyBreakdown.Checked, chkOpt.Checked, chkOpt2.Checked, _customisedAward)
        End If
        _isLandscape = landscape
        ' The orientation goes on the form state document, while the preview shows GetDocument();
        ' both are set before the dialog opens.
        DirectCast(GetFormState(Me), PrintDocument).DefaultPageSettings.Landscape = landscape
        If printData IsNot Nothing Then
            ApplyPrintData(_printJob, printData)
        End If
        previewDialog.Document = DirectCast(GetDocument(), PrintDocument)
        previewDialog.WindowState = FormWindowState.Maximized
        ' The printer check comes after the callbacks, so _isLandscape, the page orientation and
        ' _printJob are already updated even when the preview is abandoned here.
        If PrinterSettings.InstalledPrinters.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupPrintValue(224988)), MsgBoxStyle.OkOnly, Nothing)
            previewDialog.Dispose()
            Return
        End If
        previewDialog.ShowDialog(Me)
        previewDialog.Dispose()
    End Sub

    Private Sub btnPageSetup_Click(sender As Object, e As EventArgs) Handles btnPageSetup.Click
        ' A new _previewDialog is created after the margins dialog closes; HandlePrintPage reads
        ' the margins again on every page.
        Call New ExportLibrary.PrintMarginsForm().ShowDialog(Me)
        _previewDialog = New GoodPrintPreviewDialog()
    End Sub

    Private Sub HandlePrintClick(sender As Object, e As EventArgs)
        Dim dialog As PrintDialog
        Dim printData As clPrintData
        Dim landscape As Boolean

        _copyCount = 0
        ' Unlike preview, the printer check runs before any callback or state change, so nothing
        ' is altered when no printer is installed.
        If PrinterSettings.InstalledPrinters.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(225124), MsgBoxStyle.OkOnly, Nothing)
            Return
        End If
        dialog = GetPrintDialog()
        dialog.Document = DirectCast(GetFormState(Me), PrintDocument)
        ' Callbacks and data changes happen only after the user accepts the dialog; cancelling
        ' leaves _isLandscape and _printJob as they were.
        If dialog.ShowDialog(Me) = DialogResult.OK Then
            printData = Nothing
            landscape = _isLandscape
            CollectSelectedDepartments()
            If _previewAction IsNot Nothing Then
                ' The second flag is always False here, whereas preview passes chkOpt2.Checked, so
                ' printed output may differ from the preview when that box is ticked.
                _previewAction.Invoke(chkOpt.Checked, False, _selectedDepartments, printData, chkPrintNames.Checked, chkDepartmentPerPage.Checked, landscape)
            End If
            If _layoutChoice IsNot Nothing Then
                _layoutChoice.Invoke(printData, chkDepartmentPerPage.Checked, _selectedDepartments)
            End If
            If _printAction IsNot Nothing Then
                _printAction.Invoke(Me, printData, _selectedDepartments, DirectCast(GetPrintShiftsRadio(Me), RadioButton).Checked, radPrintHourlyBreakdown.Checked, chkOpt.Checked, chkOpt2.Checked, _customisedAward)
            End If
            _isLandscape = landscape
            DirectCast(GetFormState(Me), PrintDocument).DefaultPageSettings.Landscape = landscape
            If printData IsNot Nothing Then
                ApplyPrintData(_printJob, printData)
            End If
            ' Print raises the PrintPage event once per page, which is handled by HandlePrintPage.
            dialog.Document.Print()
        End If
        dialog = Nothing
    End Sub

    Private Sub HandleExportClick(sender As Object, e As EventArgs)
        CollectSelectedDepartments()
        ' The export source depends on chkOpt: ticked uses _exportData with the first flag True,
        ' otherwise _currentPrintData with both flags False. Each branch runs the same three
        ' callbacks before writing the file.
        If chkOpt.Checked Then
            If _previewAction IsNot Nothing Then
                _previewAction.Invoke(True, False, _selectedDepartments, _exportData, chkPrintNames.Checked, chkDepartmentPerPage.Checked, _isLandscape)
            End If
            If _layoutChoice IsNot Nothing Then
                _layoutChoice.Invoke(_exportData, chkDepartmentPerPage.Checked, _selectedDepartments)
            End If
            If _printAction IsNot Nothing Then
                _printAction.Invoke(Me, _exportData, _selectedDepartments, DirectCast(GetPrintShiftsRadio(Me), RadioButton).Checked, radPrintHourlyBreakdown.Checked, chkOpt.Checked, chkOpt2.Checked, _customisedAward)
            End If
            _exportData.ExportToFile(Me, _reportTitle, _exportFileName, "", False, True)
        Else
            If _previewAction IsNot Nothing Then
                _previewAction.Invoke(False, False, _selectedDepartments, _currentPrintData, chkPrintNames.Checked, chkDepartmentPerPage.Checked, _isLandscape)
            End If
            If _layoutChoice IsNot Nothing Then
                _layoutChoice.Invoke(_currentPrintData, chkDepartmentPerPage.Checked, _selectedDepartments)
            End If
            If _printAction IsNot Nothing Then
                _printAction.Invoke(Me, _currentPrintData, _selectedDepartments, DirectCast(GetPrintShiftsRadio(Me), RadioButton).Checked, radPrintHourlyBreakdown.Checked, chkOpt.Checked, chkOpt2.Checked, _customisedAward)
            End If
            _currentPrintData.ExportToFile(Me, _reportTitle, _exportFileName, "", False, True)
        End If
    End Sub

    Public Sub HandlePrintPage(sender As Object, e As PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim margins As _comodMain.clMargins

        margins = New _comodMain.clMargins()
        ' Each stored margin is multiplied by 39.37 and narrowed to Single; for example a stored
        ' margin of 2.5 becomes 98.425.
        margins.Left = CSng(_comodFiles.LocOpts.Printing.LeftMargin * 39.37)
        margins.Top = CSng(_comodFiles.LocOpts.Printing.TopMargin * 39.37)
        margins.Right = CSng(_comodFiles.LocOpts.Printing.RightMargin * 39.37)
        margins.Bottom = CSng(_comodFiles.LocOpts.Printing.BottomMargin * 39.37)
        _printJob.PrintPage(e, App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, margins, _isLandscape, _keepPageBreaks, _isAlternateRow, chkOpt2.Checked, 0)
        ' When page breaks are kept, _isAlternateRow flips after every page, so consecutive pages
        ' receive opposite values on the next call.
        If _keepPageBreaks Then
            _isAlternateRow = Not _isAlternateRow
        End If
    End Sub

    Private Sub HandleHelpKeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.F1 Then
            ' Marking the key handled stops F1 from being processed further once the help video
            ' starts.
            e.Handled = True
            _comodMain.StartVideoAssist()
        End If
    End Sub

    Private Sub RefreshPrintData(sender As Object, e As EventArgs)
        CollectSelectedDepartments()
        ' Orientation and page break flags are reset from their defaults first, so options applied
        ' by an earlier refresh do not carry over.
        _isLandscape = _defaultLandscape
        _keepPageBreaks = _defaultUseMargins
        If chkOpt.Checked Then
            ' With chkOpt ticked, its caption is tested against looked-up texts: two of them force
            ' portrait and one turns off page breaks.
            If chkOpt.Text.Contains(CStr(LookupPrintValue(225224))) Then
                _isLandscape = False
            End If
            If chkOpt.Text.Contains(CStr(LookupPrintValue(225254))) Then
                _keepPageBreaks = False
            End If
            If chkOpt.Text.Contains(StringTable.StringTable.GetMessageText(225290)) Then
                _isLandscape = False
            End If
            ' Branch precedence is chkOpt, then the shifts radio, then _altPrintData, then the
            ' default data; under the shifts radio the hourly breakdown takes _detailPrintData and
            ' both remaining cases take _defaultPrintData.
            If _exportData Is Nothing Then
                _currentPrintData = _comodMain.Clone(Of clPrintData)(_defaultPrintData)
            Else
                _currentPrintData = _comodMain.Clone(Of clPrintData)(_exportData)
            End If
        ElseIf DirectCast(GetPrintShiftsRadio(Me), RadioButton).Checked Then
            If radPrintHourlyBreakdown.Checked Then
                _currentPrintData = _comodMain.Clone(Of clPrintData)(_detailPrintData)
            ElseIf chkOpt2.Checked Then
                _currentPrintData = _comodMain.Clone(Of clPrintData)(_defaultPrintData)
            Else
                _currentPrintData = _comodMain.Clone(Of clPrintData)(_defaultPrintData)
            End If
        ElseIf _altPrintData IsNot Nothing Then
            _currentPrintData = _comodMain.Clone(Of clPrintData)(_altPrintData)
        Else
            _currentPrintData = _comodMain.Clone(Of clPrintData)(_defaultPrintData)
        End If
        ' _printJob is rebuilt from the chosen data, and the preview, print and page handlers all
        ' use it, so this refresh must run before they do to reflect the current options.
        _printJob = New clPrint(_currentPrintData)
        DirectCast(GetFormState(Me), PrintDocument).DefaultPageSettings.Landscape = _isLandscape
        _previewDialog = New GoodPrintPreviewDialog()
    End Sub

End Class
End Namespace
