' Shows a list of sites and opens the award tester for the one picked. The constructor fills the
' list and preselects the site remembered from the last run. Double-clicking, or pressing OK with
' one row selected, writes a temporary timesheet with one blank row, saves the chosen site name to
' the local options and calls LoadAwardTester with the app's credentials and that site's details.
' The form then closes.
Namespace WelroDex
Public Class frmAwardTest


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        With lvwMain

            ' Each site becomes a row showing its full name, and the row whose SiteName matches
            ' the remembered name starts selected.
            For i As Integer = 0 To GarviDex.Sites.Count - 1
                Dim item As ListViewItem

                item = .Items.Add(GarviDex.Sites(i).FullSiteName)

                If GarviDex.Sites(i).SiteName = LocOpts.Control.LastAwardTesterSiteName Then item.Selected = True

                ' The Tag holds the site object that dealWithDoubleClick reads back when the row
                ' is chosen.
                item.Tag = Clone(GarviDex.Sites(i))
            Next i
        End With

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwMain.DoubleClick
        dealWithDoubleClick()
    End Sub

    Private Sub dealWithDoubleClick()

        Dim siteToAdd As clGarviDexSettings.clSite

        ' The tester runs only when exactly one row is selected, and the form closes either way.
        If lvwMain.SelectedItems.Count = 1 Then

            Dim submitted As New clSubmitted
            Dim staff As New clStaff
            Dim staffEntry As New clStaff.Entry
            staffEntry.Surname = ""
            staff.Add(staffEntry, True, Nothing, False)
            submitted.Rows.Add("", False)
            WriteTempTimesheet(submitted)

            siteToAdd = lvwMain.SelectedItems(0).Tag

            ' The options are read just before this site name is set and written straight after,
            ' so the next opening preselects this site.
            ReadLocOpts(Me, "", "")

            LocOpts.Control.LastAwardTesterSiteName = siteToAdd.SiteName

            WriteLocOpts(Me)

            ' The start date is passed as Now, but includeStartDate is False.
            LoadAwardTester(New AwardTesterParams With
                                {.APIKey = AppCredentials.APIKey,
                                .APISecret = AppCredentials.APISecret,
                                .locationName = AppCredentials.LocationName,
                                .form = Me, .fullSiteName = siteToAdd.FullSiteName,
                                .server = siteToAdd.Server,
                                .username = siteToAdd.SiteName,
                                .password = siteToAdd.Password,
                                .title = "Award Tester - " & siteToAdd.FullSiteName,
                                .includeStartDate = False,
                                .startDate = Now,
                                .bridaToUsername = AppCredentials.Username,
                                .bridaToPassword = AppCredentials.InstallCode,
                                .usingTestingServer = gbTestingMode},
                                "", "")

        End If

        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' OK checks the selection itself so it can prompt the user, because a double-click with
        ' nothing selected just closes the form.
        If lvwMain.SelectedItems.Count = 1 Then
            dealWithDoubleClick()
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select a site from the list", MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub

    Private Sub frmAwardTest_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
End Class
End Namespace
