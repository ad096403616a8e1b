' Handles F1 help and prints staff roster reports for the staff list form. Each print routine
' fills a fresh clPrintData through a report builder (PrintDocketReports or BuildPayReport). A
' PrintOptionsForm dialog dated today opens only when that builder produced at least one section.
' The store combo, cboStore, and the payroll bureau flags in _comodFiles.GarviDex decide which
' store's username and site name are passed to the builders.
Imports WelroDex
Imports WelroDex._comodFiles
Imports WelroDex._comodMain
Imports WelroDex._comodSerialise
Imports ObsaTo.Core

Namespace StaffRoster
Partial Friend Class StaffListForm
    Inherits System.Windows.Forms.Form

    Implements frmStaffEdit_API.iParent
    Implements ExternalHosting.DepartmentRosterForm.IStaffSelector

    Private Sub OnHelpKeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = System.Windows.Forms.Keys.F1 Then
            ' Marking the key handled stops F1 from reaching other key handlers once the help file
            ' has been opened.
            e.Handled = True
            System.Windows.Forms.Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Bridato.chm", System.Windows.Forms.HelpNavigator.Topic, "")
        End If
    End Sub

#Region "Reports"

    Private Sub PrintSiteReport(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim rptPrintData As New clPrintData
        Dim sSortBy As String = ""
        Dim sSiteName As String = ""

        ' The store username and site name are set only when both bureau flags are true. Otherwise
        ' both stay empty, which the builder receives as no store filter.
        If _comodFiles.GarviDex.CentralisedPayrollBureau = True Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then
                sSortBy = GetUsernameForStore()
                ' The combo's selected index is used directly as the index into Sites, so the
                ' combo items and Sites must stay in the same order and a selection must exist.
                sSiteName = _comodFiles.GarviDex.Sites.Item(cboStore.SelectedIndex).FullSiteName
            End If
        End If

        ' The False argument is the one place this routine differs from PrintReportWithPrompt,
        ' which passes True. A False result from the builder ends the print without showing a
        ' dialog.
        If AccrualReports.AccrualComparers.PrintDocketReports(Me, _comodFiles.AppCredentials.LocationName, Today, False, rptPrintData, sSortBy, chkShowTerm.Checked, sSiteName) = False Then Exit Sub

        If rptPrintData.Sections.Count > 0 Then
            Dim sDateRange As String
            ' The "d-MMM-yyyy" format gives the day without a leading zero, an abbreviated month
            ' name and a four-digit year.
            sDateRange = "Roster from " & Format(Today, "d-MMM-yyyy")

            Dim rptData As New DepartmentPrinting.PrintOptionsForm("Bridato_Cloud_Staff", "Bridato_Cloud_Staff Positions", sDateRange, rptPrintData, New CustomisedAward(), False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
            rptData.ShowDialog()
        End If

    End Sub

    Private Sub PrintReportWithPrompt(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim rptPrintData As clPrintData
        Dim sSortBy As String
        Dim sSiteToPrint As String

        ' When this location is the payroll bureau, the routine only shows a message and stops.
        ' The code below therefore runs only outside bureau mode.
        If _comodFiles.GarviDex.CentralisedPayrollBureau = True Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then
                MessageBox.Show(Me, "Your selected sort combination has resulted in zero staff being shown for your selection.  Please try another option.", My.Application.Info.DirectoryPath & "\Bridato_Cloud.chm", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If

        rptPrintData = New clPrintData
        sSortBy = ""
        sSiteToPrint = ""

        ' Given the earlier exit, only a visible store combo can lead to the selected store being
        ' used here.
        If (_comodFiles.GarviDex.CentralisedPayrollBureau = True AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True) OrElse cboStore.Visible = True Then
            sSortBy = GetUsernameForStore()
            sSiteToPrint = _comodFiles.GarviDex.Sites.Item(cboStore.SelectedIndex).FullSiteName
        End If

        ' If no store username was found, the current session user and the main site are used
        ' instead. This also replaces any site name taken from the combo.
        If sSortBy = "" Then
            sSortBy = WelroDex.Cloud.Session.modSession.Username
            sSiteToPrint = _comodFiles.Access.MainSiteName
        End If

        If AccrualReports.AccrualComparers.PrintDocketReports(Me, _comodFiles.AppCredentials.LocationName, Today, True, rptPrintData, sSortBy, Me.chkShowTerm.Checked, sSiteToPrint) = False Then Exit Sub

        If rptPrintData.Sections.Count <= 0 Then
            Exit Sub
        End If

        Dim sDateRange As String
        sDateRange = "Roster from " & Format(Today, "d-MMM-yyyy")

        Dim rptData As New DepartmentPrinting.PrintOptionsForm("Bridato_Cloud_Staff", "Bridato_Cloud_Staff Positions", sDateRange, rptPrintData, New CustomisedAward(), False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
        rptData.ShowDialog()

    End Sub

    Private Sub PrintDepartmentReports(ByVal bDetailed As Boolean)
        Dim sDateRange As String
        Dim dtpDate As Date
        Dim rptPrintData As clPrintData
        Dim iDeptInd As Integer
        Dim iDeptIndServer As Integer
        Dim sRosterDate As String

        sDateRange = "Roster for "

        If bDetailed = True Then
            sDateRange = sDateRange & "detailed audit "
        End If
        dtpDate = Today
        rptPrintData = New clPrintData

        ' Detailed reports build one section group per department, and every call appends to the
        ' same rptPrintData.
        If bDetailed = True Then
            If gbUsingSiteLevelDepartments = True Then
                ' Site settings are read before Depts.Use is checked and before
                ' _comodFiles.SiteSettings is passed to the builder.
                Call _comodSerialise.ReadSiteSettings(Me, False, True, True)
                If _comodFiles.Depts.Use = True Then
                    For iDeptInd = 0 To _comodFiles.Depts.Items.Count - 1
                        Call BuildPayReport(_comodFiles.Depts.Items.Item(iDeptInd).Name, dtpDate, rptPrintData, _comodFiles.SiteSettings, "")
                    Next
                Else
                    ' With departments turned off, a single report is built with no department
                    ' name and no site settings.
                    Call BuildPayReport("", dtpDate, rptPrintData, Nothing, "")
                End If
            Else
                For iDeptIndServer = 0 To _comodFiles.GarviDex.Departments.Count - 1
                    Call BuildPayReport(_comodFiles.GarviDex.Departments.Item(iDeptIndServer).Name, dtpDate, rptPrintData, Nothing, "")
                Next
            End If
        Else
            ' Filtering by store needs all three conditions: a visible combo, an actual selection
            ' and the bureau location. Otherwise the report covers no particular store.
            If cboStore.Visible = True AndAlso cboStore.SelectedIndex > -1 AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then
                Call BuildPayReport("", dtpDate, rptPrintData, Nothing, GetUsernameForStore())
            Else
                Call BuildPayReport("", dtpDate, rptPrintData, Nothing, "")
            End If
        End If

        If rptPrintData.Sections.Count > 0 Then
            sRosterDate = "Roster from " & Format(dtpDate, "d-MMM-yyyy")

            Dim rptData As New DepartmentPrinting.PrintOptionsForm("Bridato_Cloud_Staff", "Bridato_Cloud_Staff Positions", sRosterDate, rptPrintData, New CustomisedAward(), False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
            ' Unlike the other routines, this dialog is shown with the form as its owner.
            rptData.ShowDialog(Me)
        End If

    End Sub

#End Region

End Class
End Namespace
