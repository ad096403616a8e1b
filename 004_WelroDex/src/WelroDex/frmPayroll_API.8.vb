' Exports payroll items for the chosen period and then writes timesheet notes and contractor lines
' as text files. ExportPayrollItems asks for a save file and hands the converted items to a
' clDalsaLio object, which writes the export and fills an exception report. That object raises
' GetStaffFile, which is handled by ReadStaffMember. The handler is attached just before Process
' and detached at each early return and at the end. BuildTimesheetNotes and BuildContractorNotes
' build the two text outputs, and two list-view handlers set check states from each store row's
' back colour.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' items is changed in place: at the end, Success is set on the caller's PayrollItem objects
    ''' whose site has a successful result.
    ''' </summary>
    Private Sub ExportPayrollItems(ByRef items As List(Of PayrollItem))
        Dim oAlsatia As clDalsaLio
        Dim dtProcess As Date
        Dim oProcessResults As List(Of clSubmittedItem)
        Dim strOutputLoc As String
        Dim strContractorOutput As String
        Dim strNotesOutput As String
        Dim oStaff As clStaff
        Dim oStaffList As StaffList
        Dim oCPt As clPrintData.SectionDetail
        Dim strHeadings As String
        Dim strSiteName As String
        Dim frmPrint As DepartmentPrinting.PrintOptionsForm
        Dim i As Integer
        Dim iResult As Integer
        Dim iItem As Integer

        sfdMain.Title = StringTable.StringTable.GetMessageText(362432)
        sfdMain.FileName = StringTable.StringTable.GetMessageText(147958) & Format(dtpEndingOn.Value, StringTable.StringTable.GetMessageText(12760))
        oAlsatia = New clDalsaLio(dtpEndingOn.Value)

        ' Cancelling the save dialog returns before any handler is attached or anything is
        ' written.
        If sfdMain.ShowDialog(Me) <> DialogResult.OK Then
            Exit Sub
        End If

        ' Formats the ending date and parses it back with CDate, so the processing date keeps only
        ' the parts that format string emits.
        dtProcess = CDate(Format(dtpEndingOn.Value, StringTable.StringTable.GetMessageText(17108)))
        ' Attached before Process so that staff-file requests raised during processing reach
        ' ReadStaffMember.
        AddHandler oAlsatia.GetStaffFile, AddressOf ReadStaffMember
        oProcessResults = App.RosterHelpers.ConvertPayrollItems(items)

        ' If Process fails, no report, note file or Success flag is produced.
        If Not oAlsatia.Process(Me, dtProcess, oProcessResults, sfdMain.FileName) Then
            RemoveHandler oAlsatia.GetStaffFile, AddressOf ReadStaffMember
            Exit Sub
        End If

        ' For each site, reads its staff into a StaffList, converts them for printing and adds
        ' their rows to the exception report held by oAlsatia.
        For i = 0 To _comodFiles.GarviDex.Sites.Count - 1
            oStaff = New clStaff
            oStaffList = New StaffList
            _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, _comodFiles.GarviDex.Sites(i).SiteName, oStaff, Nothing, oStaffList, False, False, False, False, True, False, True, Nothing, False)
            oStaff = ConvertStaffForPrinting(oStaffList)
            AddStaffRowsToReport(oStaff, oAlsatia)
        Next i

        ' Only the first section of the exception report is styled, and the print dialog is shown
        ' only when that section has rows.
        oCPt = oAlsatia.ExceptionReport.Sections(0)
        If oCPt.Rows.Count > 0 Then
            oCPt.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, clPrintData.enumBorders.All)
            oCPt.ApplyColumnStyle(1, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, clPrintData.enumBorders.All)
            oCPt.ApplyColumnStyle(2, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, clPrintData.enumBorders.All)
            oCPt.ApplyColumnStyle(3, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, clPrintData.enumBorders.All)
            oCPt.Rows.Sort(2, False, 1, True)

            strHeadings = StringTable.StringTable.GetMessageText(362542) & Format(dtpEndingOn.Value, StringTable.StringTable.GetMessageText(12760))
            frmPrint = New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(362568), StringTable.StringTable.GetMessageText(362592), strHeadings, oAlsatia.ExceptionReport, New CustomisedAward(), False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
            frmPrint.ShowDialog(Me)
            frmPrint.Dispose()
        End If
        oCPt = Nothing

        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(362616) & sfdMain.FileName & StringTable.StringTable.GetMessageText(34868), MsgBoxStyle.OkOnly, Nothing)

        ' The notes file goes in the same folder as the chosen export file, and its name is built
        ' from the ending date.
        strOutputLoc = My.Computer.FileSystem.GetParentPath(sfdMain.FileName) & StringTable.StringTable.GetMessageText(362680) & Format(dtpEndingOn.Value, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(26154)
        strNotesOutput = BuildTimesheetNotes(items)

        If strNotesOutput <> "" Then
            Try
                ' WriteAllText appends to the file here, so an existing file first gets a
                ' separator text ahead of the new block.
                If My.Computer.FileSystem.FileExists(strOutputLoc) Then
                    strNotesOutput = StringTable.StringTable.GetMessageText(72780) & strNotesOutput
                End If
                ' ASCII encoding replaces any non-ASCII characters with '?'.
                My.Computer.FileSystem.WriteAllText(strOutputLoc, strNotesOutput, True, System.Text.Encoding.ASCII)
            Catch oErr As Exception
                ' A failed notes write stops the method, so the contractor export and the Success
                ' flags are skipped.
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(362698) & oErr.Message, MsgBoxStyle.OkOnly, Nothing)
                RemoveHandler oAlsatia.GetStaffFile, AddressOf ReadStaffMember
                Exit Sub
            End Try
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(362774) & strOutputLoc & StringTable.StringTable.GetMessageText(34868), MsgBoxStyle.OkOnly, Nothing)
        End If

        ' The period start is the ending date minus 13 days when timesheets are fortnightly,
        ' otherwise minus 6. For example, a fortnightly period ending on the 14th starts on the
        ' 1st, giving 14 inclusive days.
        strContractorOutput = BuildContractorNotes(oAlsatia, dtProcess.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, -13, -6)), items)

        If strContractorOutput <> "" Then
            ' Asks for a folder when the contractors path is blank or no longer exists.
            If _comodFiles.LocOpts.Control.MeridianContractorsPath = "" OrElse _
                Not My.Computer.FileSystem.DirectoryExists(_comodFiles.LocOpts.Control.MeridianContractorsPath) Then
                Me.fbdMain.Description = StringTable.StringTable.GetMessageText(362848)
                ' Any result other than Cancel is accepted. Local options are re-read before the
                ' new path is set, so the write keeps the other stored values.
                If Me.fbdMain.ShowDialog(Me) <> DialogResult.Cancel Then
                    _comodSerialise.ReadLocOpts(Me, "", "")
                    _comodFiles.LocOpts.Control.MeridianContractorsPath = Me.fbdMain.SelectedPath
                    _comodSerialise.WriteLocOpts(Me)
                Else
                    ' Cancelling the folder choice abandons the contractor file and the Success
                    ' flags, although the export and notes are already written.
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(362984), MsgBoxStyle.OkOnly, Nothing)
                    RemoveHandler oAlsatia.GetStaffFile, AddressOf ReadStaffMember
                    Exit Sub
                End If
            End If

            strOutputLoc = _comodFiles.LocOpts.Control.MeridianContractorsPath & StringTable.StringTable.GetMessageText(363054) & Format(dtpEndingOn.Value, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(26342)

            Try
                ' Appends in the same way as the notes file, with a separator before new content
                ' when the file exists.
                If My.Computer.FileSystem.FileExists(strOutputLoc) Then
                    strContractorOutput = StringTable.StringTable.GetMessageText(72780) & strContractorOutput
                End If
                My.Computer.FileSystem.WriteAllText(strOutputLoc, strContractorOutput, True, System.Text.Encoding.ASCII)
            Catch oErr As Exception
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(363084) & oErr.Message, MsgBoxStyle.OkOnly, Nothing)
                RemoveHandler oAlsatia.GetStaffFile, AddressOf ReadStaffMember
                Exit Sub
            End Try
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(363156) & strOutputLoc & StringTable.StringTable.GetMessageText(34868), MsgBoxStyle.OkOnly, Nothing)
        End If

        ' Matches results to items by SiteName, and only the first item with that site name is
        ' marked successful.
        For iResult = 0 To oProcessResults.Count - 1
            If oProcessResults(iResult).Success Then
                strSiteName = oProcessResults(iResult).SiteName
                For iItem = 0 To items.Count - 1
                    If items(iItem).SiteName = strSiteName Then
                        items(iItem).Success = True
                        Exit For
                    End If
                Next iItem
            End If
        Next iResult

        RemoveHandler oAlsatia.GetStaffFile, AddressOf ReadStaffMember
    End Sub

    ''' <summary>
    ''' For each item, reads that site's staff and collates its timesheet rows by key. A CSV line is
    ''' produced only for rows whose staff code is found, is not hidden on timesheets and belongs to
    ''' a contractor. Lines are joined with a separator text, and a heading is added only when at
    ''' least one line exists.
    ''' </summary>
    Private Function BuildContractorNotes(ByVal oAlsatia As clDalsaLio, ByVal dtStart As Date, ByVal items As List(Of PayrollItem)) As String
        Dim strOutput As String = ""
        Dim oStaffList As StaffList = Nothing
        Dim i As Integer
        Dim j As Integer

        For i = 0 To items.Count - 1
            Dim oRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
            _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, items(i).SiteName, Nothing, Nothing, oStaffList, False, False, False, False, True, False, True, Nothing, False)
            oRows = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(items(i).TimesheetToUpdate)

            For j = 0 To oRows.Keys.Count - 1
                ' Takes the j-th key in the dictionary's enumeration order and then fetches its
                ' row.
                Dim oRow As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = oRows(oRows.Keys.ElementAtOrDefault(j))
                Dim iStaff As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(oStaffList, oRow.StaffCode, False)
                ' IndexOf returns -1 when the staff code is not in the list, and such rows are
                ' skipped.
                If iStaff <> -1 AndAlso Not oStaffList.Items(iStaff).HideOnTimesheet AndAlso oStaffList.Items(iStaff).IsContractor Then
                    Dim strName As String = oStaffList.Items(iStaff).Surname & StringTable.StringTable.GetMessageText(21468) & oStaffList.Items(iStaff).FirstName
                    Dim strLine As String = oAlsatia.ProcessContractor(dtStart, strName, items(i).TimesheetToUpdate, oRow)
                    ' ProcessContractor can return an empty string, and empty lines are left out
                    ' so no blank separators appear.
                    If strLine <> "" Then
                        If strOutput <> "" Then
                            strOutput &= StringTable.StringTable.GetMessageText(4824)
                        End If
                        strOutput &= strLine
                    End If
                End If
            Next j
        Next i

        If strOutput <> "" Then
            ' The heading shows the period from dtStart to dtStart plus 13 or 6 days, followed by
            ' the CSV column headings from oAlsatia. With no lines, an empty string is returned,
            ' and the caller writes no contractor file.
            strOutput = StringTable.StringTable.GetMessageText(363226) & Format(dtStart, StringTable.StringTable.GetMessageText(217818)) & StringTable.StringTable.GetMessageText(363284) & Format(dtStart.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), StringTable.StringTable.GetMessageText(217818)) & StringTable.StringTable.GetMessageText(72780) & oAlsatia.GetCSVHeadings() & StringTable.StringTable.GetMessageText(4824) & strOutput
        End If

        Return strOutput
    End Function

    ''' <summary>
    ''' Checks every store row whose back colour is green and unchecks all the others.
    ''' </summary>
    Private Sub LoadStoreCheckStates(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer

        For i = 0 To lvwStores.Items.Count - 1
            lvwStores.Items(i).Checked = (lvwStores.Items(i).BackColor = System.Drawing.Color.Green)
        Next i
    End Sub

    ''' <summary>
    ''' Checks every store row whose back colour is red and unchecks all the others, replacing any
    ''' earlier selection.
    ''' </summary>
    Private Sub CopyStoreBackColors(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelRed.Click
        Dim i As Integer

        For i = 0 To lvwStores.Items.Count - 1
            lvwStores.Items(i).Checked = (lvwStores.Items(i).BackColor = System.Drawing.Color.Red)
        Next i
    End Sub

    ''' <summary>
    ''' Collects each item's timesheet notes over 13 or 6 days past its start. Each non-empty block
    ''' is prefixed with the site's full name and separated by a separator text. An empty result
    ''' means no item had notes, and the caller then writes nothing.
    ''' </summary>
    Private Function BuildTimesheetNotes(ByVal items As List(Of PayrollItem)) As String
        Dim strOutput As String = ""
        Dim i As Integer

        For i = 0 To items.Count - 1
            Dim strNotes As String = TimesheetUtilsv2_0.modAPITimesheetv2_0.CollatedNotes(items(i).TimesheetToUpdate, If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))
            If strNotes <> "" Then
                strNotes = items(i).FullSiteName & StringTable.StringTable.GetMessageText(4824) & strNotes
                If strOutput = "" Then
                    ' The title's date range comes from the first item that has notes, so items
                    ' with other start dates are not reflected in it.
                    strOutput = StringTable.StringTable.GetMessageText(363296) & Format(items(i).StartDate, StringTable.StringTable.GetMessageText(217818)) & StringTable.StringTable.GetMessageText(363284) & Format(items(i).StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), StringTable.StringTable.GetMessageText(217818)) & StringTable.StringTable.GetMessageText(4824)
                End If
                strOutput = strOutput & StringTable.StringTable.GetMessageText(4824) & strNotes
            End If
        Next i

        Return strOutput
    End Function
End Class
End Namespace
