' About dialog that fills its labels from assembly and roster data, opens links from label text,
' starts video help on F1 and skins itself once shown.
Namespace AboutDialogs
Friend Class AboutForm

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "About " & My.Application.Info.AssemblyName
        Me.lblAppTitle.Text = String.Concat(My.Application.Info.AssemblyName, " v", My.Application.Info.Version.Major, ".", My.Application.Info.Version.Minor, ".", My.Application.Info.Version.Build, ".", My.Application.Info.Version.Revision)
        Me.lblRegName.Text = App.RosterHelpers.HeaderTitle.Replace(".", ".")
        Me.lblRegCompany.Text = App.RosterHelpers.HeaderSubtitle.Replace(".", ".")
        ' Errors reading the location name are swallowed, so the label keeps its designer text.
        Try
            Label7.Text = WelroDex._comodFiles.AppCredentials.LocationName
        Catch
        End Try

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub lnkEmail_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkEmail.LinkClicked
        ' The label's own text is the address, and the mailto prefix hands it to the default mail
        ' handler.
        Process.Start("mailto:" & Me.lnkEmail.Text)
    End Sub

    Private Sub WebsiteLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles WebsiteLink.LinkClicked
        Process.Start(Me.WebsiteLink.Text)
    End Sub

    Private Sub AboutBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            ' Marking F1 handled stops further processing of the key.
            e.Handled = True
            WelroDex._comodMain.StartVideoAssist()
        End If
    End Sub

    Private Sub AboutBox_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub

    Private Sub AboutBox_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim frm As Form = Me
        ' Runs on Shown, after the form first appears.
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
    End Sub
End Class
End Namespace
