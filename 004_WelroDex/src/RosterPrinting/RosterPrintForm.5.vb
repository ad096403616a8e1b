' Drives a roster print-options dialog: it sizes the form to the department and pays panels it
' shows, keeps the print-style radio buttons mutually exclusive, and persists each choice by
' reading the location options, changing one roster field and writing them back. Each style change
' clones print data from a kept source, wraps it in a new clPrint, sets page orientation and
' creates a fresh preview dialog, so these handlers share _landscape, _compactMode, PrintData and
' _rosterPrinter. RunPrintJob raises PageLayout with an empty data variable and previews only if
' it then holds sections.
Imports System.Drawing.Printing
Imports WelroDex

Namespace RosterPrinting
Partial Friend Class RosterPrintForm
    Inherits Form

    Private _compactMode As Boolean
    Public Event PageLayout As PrintRequestHandler

    ''' <summary>
    ''' Sizing is skipped in the designer and while a capture is in progress; panel cleanup and
    ''' skinning run afterwards in either case.
    ''' </summary>
    Private Sub InitPrintForm(sender As Object, e As EventArgs)
        If Me.DesignMode Then
            Return
        End If

        ' The screen-print button appears only when the form sits inside a parent form.
        If ParentForm IsNot Nothing Then
            butScrnPrint.Visible = True
        Else
            butScrnPrint.Visible = False
        End If

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            ' Departments shown give 621x328; otherwise a visible pays panel gives 410x328, else
            ' 410x249.
            If (_comodFiles.GarviDex.Departments IsNot Nothing) AndAlso (_comodFiles.GarviDex.Departments.Count > 0) AndAlso ShowAllDepartments Then
                pnlDepts.Visible = True
                Width = 621
                Height = 328
            ElseIf pnlPays.Visible Then
                pnlDepts.Visible = False
                Width = 410
                Height = 328
            Else
                pnlDepts.Visible = False
                Width = 410
                Height = 249
            End If
        End If

        HidePanelControls()
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    ''' <summary>
    ''' Sets every department entry to match chkSelectAll; an empty list changes nothing.
    ''' </summary>
    Private Sub ApplySelectAll(sender As Object, e As EventArgs)
        For i As Integer = 0 To chkDepartmentsList.Items.Count - 1
            chkDepartmentsList.SetItemChecked(i, chkSelectAll.Checked)
        Next
    End Sub

    Private Sub CreatePrintPreview(sender As Object, e As EventArgs)
        ' Reading first means only PrintByDepartment changes when the options are written back.
        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.Roster.PrintByDepartment = chkDepartmentPerPage.Checked
        _comodSerialise.WriteLocOpts(Me)
        _rosterPrinter = New clPrint(PrintData)
        _previewDialog = New GoodPrintPreviewDialog()
    End Sub

    Private Sub LoadPrintSettings(sender As Object, e As EventArgs)
        ' The pays-tab time choice is stored only while the pays panel is visible.
        If pnlPays.Visible Then
            _comodFiles.LocOpts.Roster.LastSelectedViewtimesOnPaysHoursTab = radShowTimes.Checked
        End If

        ' Once loaded, the printer is rebuilt over a fresh clone of _originalPrintData, so earlier
        ' edits to PrintData are dropped.
        If IsLoaded Then
            _landscape = IsColourPrint
            _compactMode = IsCompact
            PrintData = _comodMain.Clone(_originalPrintData)
            _rosterPrinter = New clPrint(PrintData)
            GetPrintDocument().DefaultPageSettings.Landscape = _landscape
            _previewDialog = New GoodPrintPreviewDialog()
        End If

        If radStandard.Checked Then
            radCompact.Checked = False
            radManagement.Checked = False
        End If

        pnlPays.Visible = IsRefreshing
    End Sub

    ''' <summary>
    ''' Runs on both check and uncheck; the compact flag is stored either way, but PrintData is
    ''' replaced only when checked, preferring PrintDataNext over the original data.
    ''' </summary>
    Private Sub ResetPrintOptions(sender As Object, e As EventArgs) Handles radCompact.CheckedChanged
        LoadEmployeeNames()
        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.Roster.UseShortRosterPrintout = radCompact.Checked
        _comodSerialise.WriteLocOpts(Me)

        If radCompact.Checked Then
            radStandard.Checked = False
            radManagement.Checked = False
            _landscape = False
            _compactMode = False
            If PrintDataNext IsNot Nothing Then
                PrintData = _comodMain.Clone(PrintDataNext)
            Else
                PrintData = _comodMain.Clone(_originalPrintData)
            End If
        End If

        ' Printer, orientation and preview are rebuilt even when unchecked, using whatever
        ' PrintData holds.
        _rosterPrinter = New clPrint(PrintData)
        PrintDocument1.DefaultPageSettings.Landscape = _landscape
        _previewDialog = New GoodPrintPreviewDialog()
        pnlPays.Visible = False
    End Sub

    ''' <summary>
    ''' Management style defaults to landscape and prefers PrintDataPrevious over the original data.
    ''' </summary>
    Private Sub ApplyPrintOptions(sender As Object, e As EventArgs)
        LoadEmployeeNames()

        If radManagement.Checked Then
            radStandard.Checked = False
            radCompact.Checked = False
            _landscape = True
            _compactMode = False
            If radManagement.Text = "" Then
                _landscape = False
            End If
            If PrintDataPrevious IsNot Nothing Then
                PrintData = _comodMain.Clone(PrintDataPrevious)
            Else
                PrintData = _comodMain.Clone(_originalPrintData)
            End If
        End If

        ' As with the compact handler, this rebuild happens whether or not management is checked.
        _rosterPrinter = New clPrint(PrintData)
        GetPrintDocument().DefaultPageSettings.Landscape = _landscape
        _previewDialog = New GoodPrintPreviewDialog()
        pnlPays.Visible = False
    End Sub

    Private Sub RestoreViewOptions(sender As Object, e As EventArgs)
        ' These three handlers persist only when both IsRefreshing and IsCancelled hold; this one
        ' stores False, the next stores True.
        If IsRefreshing AndAlso IsCancelled Then
            _comodSerialise.ReadLocOpts(Me, "", "")
            _comodFiles.LocOpts.Roster.LastSelectedViewtimesOnPaysHoursTab = False
            _comodSerialise.WriteLocOpts(Me)
        End If
    End Sub

    Private Sub SaveViewOptions(sender As Object, e As EventArgs)
        If IsRefreshing AndAlso IsCancelled Then
            _comodSerialise.ReadLocOpts(Me, "", "")
            _comodFiles.LocOpts.Roster.LastSelectedViewtimesOnPaysHoursTab = True
            _comodSerialise.WriteLocOpts(Me)
        End If
    End Sub

    Private Sub SaveNonWorkedHoursOption(sender As Object, e As EventArgs)
        If IsRefreshing AndAlso IsCancelled Then
            _comodSerialise.ReadLocOpts(Me, "", "")
            ' Inverted: ticking the box stores that non-worked hours are excluded.
            _comodFiles.LocOpts.Roster.IncludeNonWorkedHoursInPays = Not chkOnlyInclude.Checked
            _comodSerialise.WriteLocOpts(Me)
        End If
    End Sub

    ''' <summary>
    ''' Walks two levels of nested panels under pnlFilters and hides the container of any child that
    ''' is already hidden.
    ''' </summary>
    Private Sub HidePanelControls()
        For Each ctl As Control In pnlFilters.Controls
            If TypeOf ctl Is Panel Then
                For Each inner As Object In ctl.Controls
                    If TypeOf inner Is Panel Then
                        For Each child As Control In CallByName(inner, "", CallType.Get)
                            If Not child.Visible Then
                                child.Parent.Visible = False
                            End If
                        Next
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub RunPrintJob(sender As Object, e As EventArgs)
        Dim data As clPrintData
        Dim preview As GoodPrintPreviewDialog

        ' Each job restarts at page zero and forces portrait before the layout event runs.
        _currentPage = 0
        data = Nothing
        LoadEmployeeNames()
        PrintDocument1.DefaultPageSettings.Landscape = False
        _landscape = False

        RaiseEvent PageLayout(data, _selectedDepartments, Me, HeaderText)

        ' Proceeds only with at least one section; a Nothing result short-circuits before Sections
        ' is read.
        If data IsNot Nothing AndAlso data.Sections.Count > 0 Then
            preview = New GoodPrintPreviewDialog()
            If data IsNot Nothing Then
                _rosterPrinter.ReplacePrintData(data)
            End If
            preview.Document = PrintDocument1
            preview.WindowState = FormWindowState.Maximized
            ' With no installed printer a message replaces the preview; the dialog is disposed in
            ' both cases.
            If PrinterSettings.InstalledPrinters.Count <> 0 Then
                preview.ShowDialog(Me)
            Else
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            End If
            preview.Dispose()
        End If
    End Sub

End Class
End Namespace
