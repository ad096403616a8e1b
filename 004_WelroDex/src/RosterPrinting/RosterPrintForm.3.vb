' Drives a roster print form that prints, previews or exports one of three data sets: the standard
' roster, the compact (next) roster or the management (previous) roster. InitializeForm has to run
' first, because it clones the caller's data, builds the clPrint object over PrintData and fills
' the controls from the arguments and the location options. Preview, Print and Export share one
' sequence: LoadEmployeeNames, then the optional PrintSettings and PreviewState delegates with the
' current control choices, then the data reaches the printer or the export. OnPrintPage draws each
' page through _rosterPrinter, using the _landscape value that the preview and print paths may
' update.
Option Strict Off

#Region " Namespaces "

Imports WelroDex
Imports System.Drawing.Printing

#End Region 'Namespaces

Namespace RosterPrinting
Partial Friend Class RosterPrintForm
    Inherits System.Windows.Forms.Form

#Region " Private Declarations "

    ''' <summary>
    ''' Holds the compact argument given to InitializeForm; IsCompact receives the same value.
    ''' </summary>
    Private _compactLayout As Boolean

#End Region

    ''' <summary>
    ''' Sets up data, controls and location-driven defaults; IsLoaded becomes True only at the end,
    ''' after every control has its state.
    ''' </summary>
    Protected Sub InitializeForm(ByVal exportFolder As String,
                             ByVal subTitle As String,
                             ByVal documentName As String,
                             ByVal reportTitle As String,
                             ByVal baseFileName As String,
                             ByVal sourceData As clPrintData,
                             Optional ByVal landscape As Boolean = False,
                             Optional ByVal compact As Boolean = False,
                             Optional ByVal nextData As clPrintData = Nothing,
                             Optional ByVal previousData As clPrintData = Nothing,
                             Optional ByVal compactCaption As String = "",
                             Optional ByVal ownerForm As Form = Nothing,
                             Optional ByVal allDepartments As Boolean = False,
                             Optional ByVal showNames As Boolean = False,
                             Optional ByVal managementCaption As String = "",
                             Optional ByVal allowDepartmentPerPage As Boolean = True,
                             Optional ByVal showColourOption As Boolean = True,
                             Optional ByVal showPays As Boolean = False,
                             Optional ByVal usePaysDefaults As Boolean = False,
                             Optional ByVal checkedDepartments As List(Of String) = Nothing,
                             Optional ByVal showPrintByEmployee As Boolean = False,
                             Optional ByVal header As String = "",
                             Optional ByVal footer As String = "",
                             Optional ByVal landscapeAlt As Boolean = False,
                             Optional ByVal rosterType As modEnums.enumRosterType = modEnums.enumRosterType.NORMAL_ROSTER)

        Me.ExportPath = exportFolder
        Me._subTitle = subTitle

        ' The compact and management choices only appear when their data sets were supplied,
        ' because export reads PrintDataNext and PrintDataPrevious for those choices and they stay
        ' unset otherwise.
        Me.radCompact.Visible = (nextData IsNot Nothing)

        If compactCaption <> "" Then Me.radCompact.Text = compactCaption

        Me.radManagement.Visible = (previousData IsNot Nothing)

        Me.chkPrintColours.Visible = showColourOption

        ' Two independent clones: PrintData is the copy that is refreshed and printed, while
        ' _originalPrintData keeps the state as it was on entry, so the caller's sourceData is
        ' never handed to the printer.
        Me.PrintData = _comodMain.Clone(Of clPrintData)(sourceData)
        Me._originalPrintData = _comodMain.Clone(Of clPrintData)(sourceData)

        If previousData IsNot Nothing Then
            Me.PrintDataPrevious = _comodMain.Clone(Of clPrintData)(previousData)
        End If
        If nextData IsNot Nothing Then
            Me.PrintDataNext = _comodMain.Clone(Of clPrintData)(nextData)
        End If

        Me.TitleText = reportTitle
        ' The saved file name is the caller's base name followed by a suffix from the message
        ' table.
        Me.FileName = baseFileName & StringTable.StringTable.GetMessageText(26342)

        ' The printer is built over the cloned PrintData; later refreshes either change that
        ' object or swap it through ReplacePrintData.
        Me._rosterPrinter = New clPrint(Me.PrintData)

        Me.Text = StringTable.StringTable.GetMessageText(224962) & documentName & StringTable.StringTable.GetMessageText(224978)

        Me.GetPrintDocument().DefaultPageSettings.Landscape = landscape
        Me.GetPrintDocument().DocumentName = documentName

        ' _landscape is the orientation used when drawing pages, and the preview and print
        ' handlers may overwrite it.
        Me._landscape = landscape
        Me.IsColourPrint = landscape

        Me._compactLayout = compact
        Me.IsCompact = compact

        Me._rosterType = rosterType

        '-- READ IN LOCOPTS
        _comodSerialise.ReadLocOpts(Me, "", "")

        ' This runs after ReadLocOpts so the stored options are current; the saved short-printout
        ' preference applies only when next data exists and no custom compact caption was given.
        If compactCaption = "" AndAlso nextData IsNot Nothing Then Me.radCompact.Checked = _comodFiles.LocOpts.Roster.UseShortRosterPrintout
        Me.chkPrintColours.Checked = _comodFiles.LocOpts.Roster.PrintRosterColours

        Me.ParentForm = ownerForm
        Me.ShowAllDepartments = allDepartments

        Me.chkPrintNames.Visible = showNames

        ' The checkbox is ticked only when it is also visible, so a hidden per-department option
        ' always passes False to the handlers.
        Me.chkDepartmentPerPage.Visible = _comodFiles.GarviDex.Departments.Count > 0 AndAlso allowDepartmentPerPage
        Me.chkDepartmentPerPage.Checked = _comodFiles.LocOpts.Roster.PrintByDepartment AndAlso Me.chkDepartmentPerPage.Visible

        If managementCaption <> "" Then Me.radManagement.Text = managementCaption

        Me.IsRefreshing = showPays
        Me.IsCancelled = usePaysDefaults

        Me.pnlPays.Visible = showPays
        ' With pays defaults on, the include box is the inverse of the stored non-worked-hours
        ' option, and a stored False for the last view-times tab selects hours rather than times.
        If showPays Then
            If usePaysDefaults Then
                Me.chkOnlyInclude.Checked = Not _comodFiles.LocOpts.Roster.IncludeNonWorkedHoursInPays
                If _comodFiles.LocOpts.Roster.LastSelectedViewtimesOnPaysHoursTab = False Then
                    Me.radShowHours.Checked = True
                Else
                    Me.radShowTimes.Checked = True
                End If
            End If
        End If

        ' A department is listed when restrictions are off, when every department is accessible,
        ' or when the logged-in user's accessible list contains its name.
        For Each dept As clGarviDexSettings.clDepartment In _comodFiles.GarviDex.Departments
            If Not _comodFiles.Access.RestrictDepartments OrElse
                    _comodFiles.Access.AllDepartmentsAccessible() OrElse
                    (_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(dept.Name)) Then
                Me.chkDepartmentsList.Items.Add(dept.Name)
            End If
        Next

        ' A supplied list ticks only the matching listed names and ignores the rest, Nothing ticks
        ' every listed department, and when per-page is not allowed nothing is ticked.
        If allowDepartmentPerPage Then
            If checkedDepartments IsNot Nothing Then
                For ICode = 0 To Me.chkDepartmentsList.Items.Count - 1
                    If checkedDepartments.Contains(CStr(Me.chkDepartmentsList.Items(ICode))) Then
                        Me.chkDepartmentsList.SetItemChecked(ICode, True)
                    End If
                Next

            Else
                For ICode = 0 To Me.chkDepartmentsList.Items.Count - 1
                    Me.chkDepartmentsList.SetItemChecked(ICode, True)
                Next
            End If
        End If

        Me.btnPrintByEmployee.Visible = showPrintByEmployee
        Me.HeaderText = header
        Me.FooterText = footer
        Me.IsLandscape2 = landscapeAlt

        Me.IsLoaded = True

    End Sub

    Private Sub OnCloseClick(ByVal sender As Object, ByVal e As EventArgs)

        Me.Close()

    End Sub


    Private Sub OnPrintPreviewClick(ByVal sender As Object, ByVal e As EventArgs)

        ' Resets the page counter so each preview starts from the first page.
        Me._currentPage = 0

        ' Starts as Nothing; after the handlers run, the printer's data is replaced only if this
        ' is no longer Nothing.
        Dim previewData As clPrintData = Nothing

        Call LoadEmployeeNames()

        ' The export handler receives a local copy of the orientation, and the result is written
        ' back to _landscape and then to the document.
        Dim landscape As Boolean = Me._landscape

        Dim previewDialog As GoodPrintPreviewDialog = New GoodPrintPreviewDialog

        Dim exportHandler As ExportHandler = Me.PrintSettings

        '-- REFRESH DATA
        If exportHandler IsNot Nothing Then
            exportHandler(Me.radCompact.Checked, Me.radManagement.Checked, Me._selectedDepartments, previewData, Me.chkPrintNames.Checked, Me.chkDepartmentPerPage.Checked, landscape)
        End If

        Me._landscape = landscape

        ' The second handler takes the management and compact flags in the opposite order to the
        ' export handler, plus the hours view and include choices.
        Dim pageHandler As PageChangedHandler = Me.PreviewState
        If pageHandler IsNot Nothing Then
            pageHandler(Me.radManagement.Checked, Me.radCompact.Checked, previewData, Me._selectedDepartments, Me.chkDepartmentPerPage.Checked, Me.radShowHours.Checked, Me.chkOnlyInclude.Checked)
        End If

        If previewData IsNot Nothing Then Me._rosterPrinter.ReplacePrintData(previewData)

        ' The print range is reset to all pages, so a page selection from an earlier print dialog
        ' does not narrow the preview.
        CType(GetPrintOptions(Me), PrintDocument).DefaultPageSettings.Landscape = landscape
        CType(GetPrintOptions(Me), PrintDocument).PrinterSettings.PrintRange = PrintRange.AllPages

        previewDialog.Document = Me.GetPrintDocument()
        previewDialog.WindowState = FormWindowState.Maximized

        ' The preview opens only when at least one printer is installed, otherwise a message is
        ' shown; the dialog is disposed on both paths.
        If PrinterSettings.InstalledPrinters.Count <> 0 Then
            previewDialog.ShowDialog(Me)
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(224988)), MsgBoxStyle.OkOnly, Nothing)
        End If

        previewDialog.Dispose()

    End Sub

    ''' <summary>
    ''' Shows the margins form modally, then creates the preview dialog held in _previewDialog.
    ''' </summary>
    Private Sub OnFormLoad2(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim marginsForm As New ExportLibrary.PrintMarginsForm
        marginsForm.ShowDialog(Me)
        marginsForm.Dispose()

        Me._previewDialog = New GoodPrintPreviewDialog

    End Sub


    ''' <summary>
    ''' Draws the next page of the print data on the print document, which the preview and print
    ''' buttons hand on. Margins are the location's, read for every page as the other print forms do.
    ''' </summary>
    Private Sub OnPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Each stored location margin is multiplied by 39.37 and stored as a Single; for example,
        ' a stored 2.5 becomes 98.425.
        Dim margins As New _comodMain.clMargins
        margins.Left = CSng(_comodFiles.LocOpts.Printing.LeftMargin * 39.37)
        margins.Top = CSng(_comodFiles.LocOpts.Printing.TopMargin * 39.37)
        margins.Right = CSng(_comodFiles.LocOpts.Printing.RightMargin * 39.37)
        margins.Bottom = CSng(_comodFiles.LocOpts.Printing.BottomMargin * 39.37)
        ' Passes the shared header title and subtitle, the current _landscape value and the colour
        ' checkbox to the roster printer for this page.
        _rosterPrinter.PrintPage(e, App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, margins, _landscape, False, False, chkPrintColours.Checked, 0)
    End Sub

    ''' <summary>
    ''' Print needs an installed printer, and the page counter is reset before any dialog appears.
    ''' </summary>
    Private Sub OnPrintClick(ByVal sender As Object, ByVal e As EventArgs)

        Me._currentPage = 0

        If PrinterSettings.InstalledPrinters.Count <> 0 Then

            ' The dialog comes from GetLoadedRoster and is given the same document that
            ' GetPrintOptions returns.
            Dim printerDialog As System.Windows.Forms.PrintDialog = CType(GetLoadedRoster(Me), System.Windows.Forms.PrintDialog)
            printerDialog.Document = CType(GetPrintOptions(Me), PrintDocument)

            ' Data is refreshed only after OK, so cancelling leaves the data and the orientation
            ' as they were.
            If printerDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                Dim refreshedData As clPrintData = Nothing
                Dim landscape As Boolean = Me._landscape

                Call LoadEmployeeNames()

                Dim exportHandler As ExportHandler = Me.PrintSettings

                '-- REFRESH DATA
                If exportHandler IsNot Nothing Then
                    exportHandler(Me.radCompact.Checked, Me.radManagement.Checked, Me._selectedDepartments, refreshedData, Me.chkPrintNames.Checked, Me.chkDepartmentPerPage.Checked, landscape)
                End If

                Dim pageHandler As PageChangedHandler = Me.PreviewState
                If pageHandler IsNot Nothing Then
                    pageHandler(Me.radManagement.Checked, Me.radCompact.Checked, refreshedData, Me._selectedDepartments, Me.chkDepartmentPerPage.Checked, Me.radShowHours.Checked, Me.chkOnlyInclude.Checked)
                End If

                If refreshedData IsNot Nothing Then Me._rosterPrinter.ReplacePrintData(refreshedData)

                Me._landscape = landscape
                ' The orientation from the handler is applied to the dialog's document before
                ' Print starts the page events.
                printerDialog.Document.DefaultPageSettings.Landscape = landscape

                printerDialog.Document.Print()
            End If

            printerDialog = Nothing

        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(225124)), MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Export chooses the data set from the radio buttons and passes the form's own clone straight
    ''' to both handlers with fixed flags, without checking for a printer or writing the orientation
    ''' back.
    ''' </summary>
    Private Sub OnExportClick(ByVal sender As Object, ByVal e As EventArgs)

        Call LoadEmployeeNames()

        If Me.radCompact.Checked Then
            Dim exportHandler As ExportHandler = Me.PrintSettings

            '-- REFRESH DATA
            If exportHandler IsNot Nothing Then
                exportHandler(True, False, Me._selectedDepartments, Me.PrintDataNext, Me.chkPrintNames.Checked, Me.chkDepartmentPerPage.Checked, Me._landscape)
            End If

            Dim pageHandler As PageChangedHandler = Me.PreviewState
            If pageHandler IsNot Nothing Then
                pageHandler(False, True, Me.PrintDataNext, Me._selectedDepartments, Me.chkDepartmentPerPage.Checked, Me.radShowHours.Checked, Me.chkOnlyInclude.Checked)
            End If

            ' Compact export writes PrintDataNext under the shared title and file name.
            Me.PrintDataNext.ExportToFile(Me, Me.TitleText, Me.FileName, "", False, True)

        ElseIf Me.radManagement.Checked Then
            Dim exportHandler As ExportHandler = Me.PrintSettings

            '-- REFRESH DATA
            If exportHandler IsNot Nothing Then
                exportHandler(False, True, Me._selectedDepartments, Me.PrintDataPrevious, Me.chkPrintNames.Checked, Me.chkDepartmentPerPage.Checked, Me._landscape)
            End If

            Dim pageHandler As PageChangedHandler = Me.PreviewState
            If pageHandler IsNot Nothing Then
                pageHandler(True, False, Me.PrintDataPrevious, Me._selectedDepartments, Me.chkDepartmentPerPage.Checked, Me.radShowHours.Checked, Me.chkOnlyInclude.Checked)
            End If

            ' Management export writes PrintDataPrevious.
            Me.PrintDataPrevious.ExportToFile(Me, Me.TitleText, Me.FileName, "", False, True)

        Else
            ' When neither alternative is selected, the standard PrintData is refreshed and
            ' exported.
            Dim exportHandler As ExportHandler = Me.PrintSettings

            '-- REFRESH DATA
            If exportHandler IsNot Nothing Then
                exportHandler(False, False, Me._selectedDepartments, Me.PrintData, Me.chkPrintNames.Checked, Me.chkDepartmentPerPage.Checked, Me._landscape)
            End If

            Dim pageHandler As PageChangedHandler = Me.PreviewState
            If pageHandler IsNot Nothing Then
                pageHandler(False, False, Me.PrintData, Me._selectedDepartments, Me.chkDepartmentPerPage.Checked, Me.radShowHours.Checked, Me.chkOnlyInclude.Checked)
            End If

            Me.PrintData.ExportToFile(Me, Me.TitleText, Me.FileName, "", False, True)
        End If

    End Sub

End Class
End Namespace
