' Runs whichever report the user picked in the combo box attached to the print button on this
' payroll form. It reads that combo's text and matches it against looked-up command strings. Most
' branches check that at least one site is ticked in the active list view and read each ticked
' item's text and integer Tag. They then work out a date window that ends on the date picker's
' value and build the print data behind a waiting overlay. The finished data goes into a print
' options dialog, while some branches hand the work to other methods of the form.
Imports WelroDex.modPrint

Namespace WelroDex
Partial Public Class frmNewLookPayroll_API
    Inherits frmPayroll_API

    ''' <summary>
    ''' Click handler for the print button. Each branch either returns early with a message or
    ''' builds one report and shows it modally, so at most one dialog opens per click.
    ''' </summary>
    Private Sub OnPrintRosterClick(sender As Object, e As EventArgs)
        Dim command As String = CStr(GetComboText(GetPrintButton(Me)))
        ' Cleared on every click before any branch runs, including when the command matches no
        ' case.
        ncoPrint.Text = ""
        ' The one list view read by every branch below. Its ticked items decide which sites are
        ' included.
        Dim lvwSites As NewListView = GetActiveListView()

        ' The cases are strings fetched at run time, so the first one equal to the combo text
        ' wins. Text matching none of them does nothing.
        Select Case command

            Case StringTable.StringTable.GetMessageText(907028)

                If lvwSites.CheckedItems().Count = 0 Then MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(364080), MsgBoxStyle.OkOnly, Nothing) : Exit Sub

                Dim ReportTitle As String = ""
                Dim PrintData As New clPrintData()
                Dim SiteNames As New List(Of String)
                Dim SiteIndices As New List(Of Integer)

                ' Names and indices are added in step, so position k in both lists refers to the
                ' same ticked item. Each Tag must convert to Integer or CInt throws.
                For i As Integer = 0 To lvwSites.CheckedItems().Count - 1
                    SiteNames.Add(lvwSites.CheckedItems()(i).Text)
                    SiteIndices.Add(CInt(lvwSites.CheckedItems()(i).Tag))
                Next

                ' The picker value goes through Format with a looked-up pattern and back through
                ' CDate, so the end date keeps only what that pattern keeps.
                Dim ToEndDate As Date = CDate(Format(Me.dtpEndingOn.Value, StringTable.StringTable.GetMessageText(17108)))
                ' A fixed 14-day window: an end date of the 14th gives a start of the 1st,
                ' counting both days.
                Dim FromStartDate As Date = ToEndDate.AddDays(-13)
                Dim Success As Boolean

                ' The Using block removes the overlay even if the builder throws.
                Using Waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
                    ' ReportTitle starts empty and goes to the builder. The dialog shows whatever
                    ' title it holds once the builder returns.
                    Success = AccrualReports.AccrualComparers.BuildSitePrintData(Me, PrintData, Now, ReportTitle, SiteNames, SiteIndices, FromStartDate)
                End Using

                If Success Then
                    ' Declared as Form, which is why it is cast back to PrintOptionsForm before
                    ' ShowDialog.
                    Dim PrintForm As Form = New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(186530), StringTable.StringTable.GetMessageText(245450), ReportTitle, PrintData, New ObsaTo.Core.CustomisedAward(), True, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
                    ' Only this branch skins and resizes its dialog before showing it.
                    Helpers2.SkinModule.SkinFormAndFitScreen(PrintForm, True)
                    CType(PrintForm, DepartmentPrinting.PrintOptionsForm).ShowDialog()
                End If

            ' No ticked-site check here. The whole list view is passed, so the builder decides
            ' which rows to use.
            Case StringTable.StringTable.GetMessageText(907042)

                Dim PrintData As New clPrintData()
                Dim ReportTitle As String = ""
                Dim EndingOn As Date = Me.dtpEndingOn.Value
                Dim ToEndDate As Date = CDate(Format(EndingOn, StringTable.StringTable.GetMessageText(17108)))
                Dim FromStartDate As Date = ToEndDate.AddDays(-13)
                Dim FormCaption As String = ""
                Dim FormHeading As String = ""
                Dim Success As Boolean

                Using Waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
                    ' The raw picker value is passed as both the first and the second-to-last
                    ' argument, and only the start date comes from the normalized end date. The
                    ' caption and heading start empty and are filled in by the builder.
                    Success = AccrualReports.AccrualComparers.BuildExceptionReport(Me, EndingOn, PrintData, lvwSites, ReportTitle, FromStartDate, EndingOn, FormCaption, FormHeading)
                End Using

                ' When building fails no dialog is shown, and the message, if any, is left to the
                ' builder.
                If Not Success Then Exit Sub

                Dim PrintForm As New DepartmentPrinting.PrintOptionsForm(FormCaption, FormHeading, ReportTitle, PrintData, New ObsaTo.Core.CustomisedAward(), True, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
                PrintForm.ShowDialog()

            Case StringTable.StringTable.GetMessageText(907078)

                If lvwSites.CheckedItems().Count = 0 Then MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(364812), MsgBoxStyle.OkOnly, Nothing) : Exit Sub

                Dim PrintData As New clPrintData()
                Dim ReportTitle As String = ""
                ' Starts as portrait. It is passed to the builder and then to the dialog, so the
                ' builder's value sets the page orientation.
                Dim Landscape As Boolean = False
                Dim SiteNames As New List(Of String)
                Dim SiteIndices As New List(Of Integer)

                For i As Integer = 0 To lvwSites.CheckedItems().Count - 1
                    SiteNames.Add(lvwSites.CheckedItems()(i).Text)
                    SiteIndices.Add(CInt(lvwSites.CheckedItems()(i).Tag))
                    ' A ticked site whose row is red stops the whole report at that site. Its name
                    ' is shown in the message, and everything collected so far is discarded.
                    If lvwSites.CheckedItems()(i).BackColor = Color.Red Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(364952) & lvwSites.CheckedItems()(i).Text & StringTable.StringTable.GetMessageText(363568), MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If
                Next

                Dim ToEndDate As Date = CDate(Format(Me.dtpEndingOn.Value, StringTable.StringTable.GetMessageText(17108)))
                Dim FromStartDate As Date = ToEndDate.AddDays(-13)
                Dim Success As Boolean

                Using Waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
                    ' Gets the raw picker value as the end date, while the start date comes from
                    ' the normalized value.
                    Success = AccrualReports.AccrualComparers.BuildTimesheetReport(Me, ReportTitle, Landscape, PrintData, SiteNames, SiteIndices, Me.dtpEndingOn.Value, FromStartDate)
                End Using

                If Success Then
                    Dim PrintForm As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(365034), StringTable.StringTable.GetMessageText(365072), ReportTitle, PrintData, New ObsaTo.Core.CustomisedAward(), True, Landscape, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
                    PrintForm.ShowDialog()
                End If

            Case StringTable.StringTable.GetMessageText(907116)

                ' Only the site indices are collected here, and the overlapping-hours method does
                ' the rest.
                If lvwSites.CheckedItems().Count = 0 Then MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(908568), MsgBoxStyle.OkOnly, Nothing) : Exit Sub

                Dim SiteIndices As New List(Of Integer)

                For i As Integer = 0 To lvwSites.CheckedItems().Count - 1
                    SiteIndices.Add(CInt(lvwSites.CheckedItems()(i).Tag))
                Next

                DoPrintOverlappingHours(SiteIndices)

            ' Needs no ticked sites, because the form is opened for a date, not for sites.
            Case StringTable.StringTable.GetMessageText(908360)

                Dim ToEndDate As Date = CDate(Format(Me.dtpEndingOn.Value, StringTable.StringTable.GetMessageText(17108)))
                ' Seven-day window unless timesheets are fortnightly: an end date of the 14th
                ' gives the 8th when weekly, or the 1st when fortnightly.
                Dim FromStartDate As Date = ToEndDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, -13, -6))

                Using Waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
                    ShowFormForDate(Me, FromStartDate)
                End Using

            Case StringTable.StringTable.GetMessageText(908392)

                If lvwSites.CheckedItems().Count = 0 Then MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(908818), MsgBoxStyle.OkOnly, Nothing) : Exit Sub

                Dim ToEndDate As Date = CDate(Format(Me.dtpEndingOn.Value, StringTable.StringTable.GetMessageText(17108)))
                Dim FromStartDate As Date = ToEndDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, -13, -6))
                ' These three print-data objects are shared by every site in the loop, so all
                ' sites add to one combined report and one dialog.
                Dim PrintData As New clPrintData()
                Dim SecondPrintData As New clPrintData()
                Dim ThirdPrintData As New clPrintData()

                Using Waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
                    ' Each pass declares fresh locals, so nothing read for one site carries over
                    ' to the next.
                    For i As Integer = 0 To lvwSites.CheckedItems().Count - 1
                        Dim SiteNames As New List(Of String)
                        Dim Submitted As clSubmitted = Nothing
                        Dim Staff As clStaff = Nothing
                        Dim SiteName As String = ""
                        Dim SiteCode As String = ""
                        Dim SiteIndex As Integer = CInt(lvwSites.CheckedItems()(i).Tag)
                        ' Fills the locals for this site. The next line reads Submitted.PayGroups,
                        ' so this call must leave Submitted set.
                        ReadSiteTimesheets(FromStartDate, SiteIndex, SiteNames, Submitted, Staff, SiteName, SiteCode)
                        ' The start date is passed twice, and the last argument follows the
                        ' location setting for printing by payroll code.
                        TimesheetHelpers.TimesheetPrinter.PrintDetailShifts(Me, PrintData, SecondPrintData, ThirdPrintData, SiteNames, Submitted, FromStartDate, FromStartDate, True, Staff, SiteName, SiteCode, Nothing, False, New List(Of Date), Submitted.PayGroups, False, SiteIndex, _comodFiles.LocOpts.Control.PrintByPayrollCode)
                    Next
                End Using

                ' Title is a looked-up prefix followed by the start date in a looked-up format.
                Dim ReportTitle As String = StringTable.StringTable.GetMessageText(238322) & Format(FromStartDate, StringTable.StringTable.GetMessageText(12760))
                ' The string "True" is passed where the other branches pass an empty string, and
                ' the second and third print data fill the extra slots.
                Dim PrintForm As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(238348), StringTable.StringTable.GetMessageText(238348), ReportTitle, PrintData, New ObsaTo.Core.CustomisedAward(), True, False, "", Nothing, SecondPrintData, False, CStr(True), False, False, False, ThirdPrintData, "", False)
                ' The dialog's option checkbox is unticked and hidden before the dialog is shown,
                ' so the user cannot change it for this report.
                SetCheckBoxChecked(GetOptionCheckBox(PrintForm), False)
                SetControlVisible18(GetOptionCheckBox(PrintForm), False)
                ' Shown with the parent form as owner, unlike the earlier branches, which pass no
                ' owner.
                PrintForm.ShowDialog(Me.ParentForm)

            Case StringTable.StringTable.GetMessageText(908416)

                If lvwSites.CheckedItems().Count = 0 Then MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(908936), MsgBoxStyle.OkOnly, Nothing) : Exit Sub

                Dim ToEndDate As Date = CDate(Format(Me.dtpEndingOn.Value, StringTable.StringTable.GetMessageText(17108)))
                Dim FromStartDate As Date = ToEndDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, -13, -6))
                Dim PrintData As New clPrintData()
                Dim SecondPrintData As New clPrintData()
                Dim ThirdPrintData As New clPrintData()

                Using Waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
                    For i As Integer = 0 To lvwSites.CheckedItems().Count - 1
                        Dim SiteNames As New List(Of String)
                        Dim Submitted As clSubmitted = Nothing
                        Dim Staff As clStaff = Nothing
                        Dim SiteName As String = ""
                        Dim SiteCode As String = ""
                        Dim SiteIndex As Integer = CInt(lvwSites.CheckedItems()(i).Tag)
                        ' Reads the same site data as the detail-shifts branch, but the summary
                        ' printer takes the site index and code instead of the name list.
                        ReadSiteTimesheets(FromStartDate, SiteIndex, SiteNames, Submitted, Staff, SiteName, SiteCode)
                        TimesheetHelpers.TimesheetPrinter.PrintTimesheetSummary(Me, PrintData, SecondPrintData, ThirdPrintData, SiteIndex, SiteCode, FromStartDate, False, Submitted, Staff)
                    Next
                End Using

                ' Wide summaries get smaller, centred, fully bordered cells. Both branches then
                ' open the same dialog, switching to landscape above 35 columns: 20 columns means
                ' restyled and portrait, 40 means restyled and landscape, 12 means neither.
                If GetMaxColumnsPerSection(PrintData) > 15 Then
                    For SectionIndex As Integer = 0 To PrintData.Sections.Count - 1
                        ' Starts at column 1, so the first column keeps its own style. The count
                        ' comes from each section, not from the maximum across sections.
                        For ColumnIndex As Integer = 1 To GetSectionColumns(PrintData.Sections(SectionIndex), False) - 1
                            PrintData.Sections(SectionIndex).ApplyColumnStyle(ColumnIndex, modPrint.enumTextAlignment.MiddleCentre, 8, FontStyle.Regular, clPrintData.enumBorders.All)
                        Next
                        ' Only heading row 0 of each section is made bold and centred.
                        PrintData.Sections(SectionIndex).ApplyHeadingRowStyle(0, modPrint.enumTextAlignment.MiddleCentre, 8, FontStyle.Bold, clPrintData.enumBorders.All)
                    Next

                    Dim ReportTitle As String = StringTable.StringTable.GetMessageText(238550) & Format(FromStartDate, StringTable.StringTable.GetMessageText(12760))
                    ' This dialog call matches the one in the Else branch; only the restyling
                    ' above differs.
                    Dim PrintForm As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(238570), StringTable.StringTable.GetMessageText(238588), ReportTitle, PrintData, New ObsaTo.Core.CustomisedAward(), True, GetMaxColumnsPerSection(PrintData) > 35, StringTable.StringTable.GetMessageText(238606), SecondPrintData, Nothing, False, "", False, False, False, ThirdPrintData, StringTable.StringTable.GetMessageText(238648), False)
                    PrintForm.ShowDialog(Me.ParentForm)
                Else
                    Dim ReportTitle As String = StringTable.StringTable.GetMessageText(238550) & Format(FromStartDate, StringTable.StringTable.GetMessageText(12760))
                    Dim PrintForm As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(238570), StringTable.StringTable.GetMessageText(238588), ReportTitle, PrintData, New ObsaTo.Core.CustomisedAward(), True, GetMaxColumnsPerSection(PrintData) > 35, StringTable.StringTable.GetMessageText(238606), SecondPrintData, Nothing, False, "", False, False, False, ThirdPrintData, StringTable.StringTable.GetMessageText(238648), False)
                    PrintForm.ShowDialog(Me.ParentForm)
                End If

            Case StringTable.StringTable.GetMessageText(882810)

                If lvwSites.CheckedItems().Count = 0 Then MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(908700), MsgBoxStyle.OkOnly, Nothing) : Exit Sub

                ' Detail timesheets use one print data, so every ticked site's pages go into a
                ' single report.
                Dim ToEndDate As Date = CDate(Format(Me.dtpEndingOn.Value, StringTable.StringTable.GetMessageText(17108)))
                Dim FromStartDate As Date = ToEndDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, -13, -6))
                Dim PrintData As New clPrintData()

                Using Waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
                    For i As Integer = 0 To lvwSites.CheckedItems().Count - 1
                        Dim SiteNames As New List(Of String)
                        Dim Submitted As clSubmitted = Nothing
                        Dim Staff As clStaff = Nothing
                        Dim SiteName As String = ""
                        Dim SiteCode As String = ""
                        Dim SiteIndex As Integer = CInt(lvwSites.CheckedItems()(i).Tag)
                        ReadSiteTimesheets(FromStartDate, SiteIndex, SiteNames, Submitted, Staff, SiteName, SiteCode)
                        ' Called once per site with the same start date for both date arguments
                        ' and an empty list of dates.
                        TimesheetHelpers.TimesheetPrinter.PrintDetailTimesheets(Me, PrintData, SiteNames, Submitted, FromStartDate, FromStartDate, False, New List(Of Date), True, Staff, SiteName, SiteCode, False, Nothing, SiteIndex, _comodFiles.LocOpts.Control.PrintByPayrollCode)
                    Next
                End Using

                ' Title is a looked-up prefix followed by the start date, formatted as in the
                ' other timesheet branches.
                Dim ReportTitle As String = StringTable.StringTable.GetMessageText(238500) & Format(FromStartDate, StringTable.StringTable.GetMessageText(12760))
                Dim PrintForm As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(238526), StringTable.StringTable.GetMessageText(176192), ReportTitle, PrintData, New ObsaTo.Core.CustomisedAward(), True, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
                PrintForm.ShowDialog(Me.ParentForm)

            Case StringTable.StringTable.GetMessageText(880584)

                If lvwSites.CheckedItems().Count = 0 Then MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(908438), MsgBoxStyle.OkOnly, Nothing) : Exit Sub

                ' The payroll report needs only site indices. Names and dates are left to the
                ' called method.
                Dim SiteIndices As New List(Of Integer)

                For i As Integer = 0 To lvwSites.CheckedItems().Count - 1
                    SiteIndices.Add(CInt(lvwSites.CheckedItems()(i).Tag))
                Next

                Using Waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
                    ' Runs inside the overlay, so the overlay stays up for the whole payroll
                    ' report call.
                    PrintPayrollReport(SiteIndices)
                End Using

        End Select

    End Sub

End Class
End Namespace
