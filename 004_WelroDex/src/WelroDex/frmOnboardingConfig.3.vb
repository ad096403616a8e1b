' Holds the onboarding configuration form's lookup, validation, load/save and control handlers.
' Loading asks SportalHelpers for the site's stored config, or uses a new default one if none is
' stored, then fills the inputs through MapInputsFromToConfig. Saving runs ValidInput first. It
' then builds a fresh config, stamps it with the site code, fills it from the inputs with the same
' mapper, and hands it to ApplyConfigUpdate. SaveIsValid records the validation outcome of the
' last save click.
Imports WelroDex.Staff_OnBoarding
Imports WelroDex.Core
Imports OnBoardingSupport
Imports MessageDialogs

Namespace WelroDex
Partial Public Class frmOnboardingConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Linear scan of _superFundList by exact FundRef match; with duplicate refs the first entry
    ''' wins, and Nothing comes back when no fund matches.
    ''' </summary>
    Public Function FindSuperFund(ByVal FundRef As String) As clSuperFundInfo
        For i = 0 To _superFundList.Count - 1
            If _superFundList(i).FundRef = FundRef Then
                Return _superFundList(i)
            End If
        Next

        Return Nothing
    End Function

    Private Sub OnInputTextChanged(sender As Object, e As EventArgs)
        ' Removes ampersands, markup tags and non-breaking spaces (Chr(160)) so only the bare
        ' address is launched; text that ends up empty launches nothing.
        Dim EmailTag = txtSuggestedSuperFundUrl.Text.Replace("&", "")
        Dim MyUtils = New Utils
        EmailTag = modSportal.StripTags(EmailTag)
        EmailTag = EmailTag.Replace(Chr(160), "")
        If EmailTag <> "" Then
            Try
                ' Lets the shell open the address with its default handler; if that throws, the
                ' literal executable name below is started with the address as its argument.
                Process.Start(EmailTag)
            Catch except As Exception
                Process.Start("BROWSER_EXECUTABLE", EmailTag)
            End Try
        End If
    End Sub

    Private Sub OnSuperInfoCheckedChanged(sender As Object, e As EventArgs)
        ' The super panel is usable only while collection of super info is ticked.
        Me.pnlSuper.Enabled = chkCollectSuperInfo.Checked
    End Sub

    Private Sub OnTaxDetailsCheckedChanged(sender As Object, e As EventArgs) Handles chkCollectTaxDetails.CheckedChanged
        ' Mirrors the tax checkbox onto its panel in the same way.
        Me.pnlTaxDetails.Enabled = chkCollectTaxDetails.Checked
    End Sub

    Private Sub StartRefreshTimer(sender As Object, e As EventArgs)
        _refreshTimer.Start()
    End Sub

    Public Sub LoadSiteConfig()
        Dim config As OnBoardingConfig

        config = SportalHelpers.LoadOnBoardingConfig(GetSiteCode())

        ' Falls back to a default config so the mapper always receives an object.
        If config Is Nothing Then
            config = New OnBoardingConfig
        End If

        ' False selects the load direction; SaveSiteConfig passes True.
        MapInputsFromToConfig(config, False)

        AddEmailTags()
    End Sub

    Public Sub SaveSiteConfig()
        Dim config As OnBoardingConfig

        config = New OnBoardingConfig

        ' The site code is set before mapping so the saved object always carries it.
        SetOnBoardingSiteCode(config, modSportal.SiteCodeForSportal())

        MapInputsFromToConfig(config, True)

        ' On a failed update the success message is skipped.
        If Not SportalHelpers.ApplyConfigUpdate(config, OnBoardingConfig.eUpdateactions.Save) Then Exit Sub

        MessageBoxCompat.ShowMessage(Me, RM.GetString("save_config_succeeded"), MsgBoxStyle.OkOnly, Nothing)
    End Sub

    Public Function ValidInput() As Boolean

        ' Every failure is collected first so the user sees one dialog listing all problems rather
        ' than one at a time.
        Dim ErrorMessages As New List(Of String)

        If Not chkContact1(False) AndAlso Not chkContact2(False) Then ErrorMessages.Add(RM.GetString("validator_label_EmpContact"))

        If chkContact1(False) Then

            If txtEmpContact1Name.Text = String.Empty Then ErrorMessages.Add(RM.GetString("validator_label_txtEmpContact1Name"))
            ' A contact needs a name and at least one of email, mobile or phone; e.g. contact 1
            ' enabled with all four blank adds two messages.
            If txtEmpContact1Email.Text = String.Empty AndAlso txtEmpContact1Mobile.Text = String.Empty AndAlso txtEmpContact1PhNumber.Text = String.Empty Then ErrorMessages.Add(RM.GetString("validator_label_empContact1Email"))
            ' Mobile and phone are format-checked only when filled in.
            If txtEmpContact1Mobile.Text <> String.Empty AndAlso Not IsValidInput(txtEmpContact1Mobile.Text) Then ErrorMessages.Add(RM.GetString("validator_label_txtEmpContact1Mobile"))
            If txtEmpContact1PhNumber.Text <> String.Empty AndAlso Not IsValidInput(txtEmpContact1PhNumber.Text) Then ErrorMessages.Add(RM.GetString("validator_label_txtEmpContact1PhNumber"))

        End If

        If chkContact2(False) Then

            If txtEmpContact2Name.Text = String.Empty Then ErrorMessages.Add(RM.GetString("validator_label_txtEmpContact2Name"))
            If txtEmpContact2Email.Text = String.Empty AndAlso txtEmpContact2Mobile.Text = String.Empty AndAlso txtEmpContact2PhNumber.Text = String.Empty Then ErrorMessages.Add(RM.GetString("validator_label_empContact2Email"))
            If txtEmpContact2Mobile.Text <> String.Empty AndAlso Not IsValidInput(txtEmpContact2Mobile.Text) Then ErrorMessages.Add(RM.GetString("validator_label_txtEmpContact2Mobile"))
            If txtEmpContact2PhNumber.Text <> String.Empty AndAlso Not IsValidInput(txtEmpContact2PhNumber.Text) Then ErrorMessages.Add(RM.GetString("validator_label_txtEmpContact2PhNumber"))

        End If

        If chkSendPayrollOnoboardedInformation.Checked Then

            ' The payroll contact requires an email once sending onboarded information is ticked.
            If Me.txtPayrollContact_Email.Text = String.Empty Then ErrorMessages.Add(RM.GetString("validator_label_txtPayrollContact_Email"))
            If txtPayrollContact_Mobile.Text <> String.Empty AndAlso Not IsValidInput(txtPayrollContact_Mobile.Text) Then ErrorMessages.Add(RM.GetString("validator_label_txtPayrollContact_Mobile"))
            If txtPayrollContact_PhNumber.Text <> String.Empty AndAlso Not IsValidInput(txtPayrollContact_PhNumber.Text) Then ErrorMessages.Add(RM.GetString("validator_label_txtPayrollContact_PhNumber"))

        End If
        If Me.txtReplyTo.Text = String.Empty Then ErrorMessages.Add(RM.GetString("validator_label_txtEmailReceipt"))

        If ErrorMessages.Count > 0 Then
            Dim errormessage = RM.GetString("validator_requirements_regarding_this_page")
            For Each s In ErrorMessages
                ' Each message is followed by a newline and three spaces, indenting the next line
                ' under the header.
                errormessage += s + vbNewLine + "   "
            Next

            MessageBoxCompat.ShowMessage(Me, errormessage, MsgBoxStyle.OkOnly, Nothing)
            Return False

        End If

        Return True
    End Function

    Public Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' SaveIsValid is cleared only on validation failure; a save refused by ApplyConfigUpdate
        ' leaves it True.
        SaveIsValid = True

        If Not ValidInput() Then
            SaveIsValid = False
            Exit Sub
        End If

        Call SaveSiteConfig()
        SaveIsValid = True
    End Sub

    Public Sub OutPutControls(ByVal FromObject)
        Try
            ' FromObject is untyped, so Controls is late-bound; the walk recurses depth-first and
            ' any exception, such as an item without Controls, is swallowed.
            For Each item In FromObject.Controls
                OutPutControls(item)
            Next

        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnCloseClick(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Public Sub Enabledfields()

    End Sub

    Public Sub LoadClientPromptsFromGrid()

    End Sub
End Class
End Namespace
