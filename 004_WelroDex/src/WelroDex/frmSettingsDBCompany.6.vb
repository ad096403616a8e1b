' Handles the single authorisation button for three payroll formats, picked by the form's
' _payrollFormat field; other formats do nothing. In each branch, a button caption equal to that
' format's unlink text means one unlink call and a return; otherwise a token loop runs. A failed
' token request is followed by an unlink and one retry, and the handler leaves if either fails.
' The caption becomes the unlink text only when the loop finishes, so the caption itself records
' the link state.
Option Explicit On
Option Strict On

Imports WelroDex.modEnums
Imports MessageDialogs

Namespace WelroDex
Partial Public Class frmSettingsDBCompany
    Inherits System.Windows.Forms.Form

    Private Sub HandleAuthButtonClick(sender As Object, e As EventArgs)

        Dim blnXeroAuth As Boolean
        Dim strXeroURL As String
        Dim strIPUnlinkText As String
        Dim blnIPAuth As Boolean
        Dim blnIPConfirmed As Boolean
        Dim strMYOBUnlinkText As String
        Dim blnMYOBAuth As Boolean
        Dim strMYOBURL As String
        Dim strIPURL As String
        ' Copied once, so every branch below tests the same value even if the field changes during
        ' the dialogs.
        Dim eProgramFormat As enmPayrollFormat = _payrollFormat

        Select Case eProgramFormat

            Case enmPayrollFormat.XERO_WEB_AUTH_ONCE

                ' Comparing the caption to _xeroUnlinkText is how the handler tells an unlink
                ' click from a link click.
                If btnXeroSingleAuth.Text = _xeroUnlinkText Then
                    If Not OAuthUtilsv2_0.modAPIOAuthv2_0.UnlinkFromXero(Me, _companyUrlValue, True, False) Then Exit Sub
                    btnXeroSingleAuth.Text = _jobNumberValue
                    Exit Sub
                End If

                blnXeroAuth = False
                strXeroURL = ""

                ' The loop repeats while blnXeroAuth is still true after the token call; each pass
                ' opens strXeroURL and waits for OK, and Cancel leaves without changing the
                ' caption.
                Do
                    ' A successful call is also treated as failed when DefaultFileName is empty
                    ' and blnXeroAuth is false, which forces the unlink-and-retry path.
                    If Not OAuthUtilsv2_0.modAPIOAuthv2_0.GetXeroToken(Me, _companyUrlValue, blnXeroAuth, strXeroURL, "", "", DefaultFileName, "", True, False) OrElse (DefaultFileName = "" AndAlso Not blnXeroAuth) Then
                        If Not OAuthUtilsv2_0.modAPIOAuthv2_0.UnlinkFromXero(Me, _companyUrlValue, True, False) Then Exit Sub
                        If Not OAuthUtilsv2_0.modAPIOAuthv2_0.GetXeroToken(Me, _companyUrlValue, blnXeroAuth, strXeroURL, "", "", DefaultFileName, "", True, False) Then Exit Sub
                    End If

                    If blnXeroAuth Then
                        ' Open the authorisation page and wait for the user
                        StartProcess(strXeroURL)
                        If MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(288528), MsgBoxStyle.OkCancel, Nothing) = DialogResult.Cancel Then Exit Sub
                    End If
                Loop While blnXeroAuth

                btnXeroSingleAuth.Text = _xeroUnlinkText

            Case enmPayrollFormat.IPAYROLL

                ' The unlink caption is built from a string-table prefix plus DefaultFileName, so
                ' a change to DefaultFileName stops the caption from matching.
                strIPUnlinkText = StringTable.StringTable.GetMessageText(398884) & DefaultFileName

                If btnXeroSingleAuth.Text = strIPUnlinkText Then
                    If Not OAuthUtilsv2_0.modAPIOAuthv2_0.UnlinkFromIPayroll(Me, _companyUrlValue, True, False) Then Exit Sub
                    btnXeroSingleAuth.Text = StringTable.StringTable.GetMessageText(398912) & DefaultFileName
                    Exit Sub
                End If

                blnIPAuth = False
                strIPURL = ""

                Do
                    ' Reset on every pass so that a Yes from an earlier pass is not reused without
                    ' asking again.
                    blnIPConfirmed = False

                    ' The Yes/No prompt appears only when _companyUrlValue contains either of the
                    ' first two string-table values or equals either of the last two.
                    If _companyUrlValue.Contains(StringTable.StringTable.GetMessageText(178244)) OrElse _companyUrlValue.Contains(StringTable.StringTable.GetMessageText(178256)) OrElse _companyUrlValue = StringTable.StringTable.GetMessageText(178268) OrElse _companyUrlValue = StringTable.StringTable.GetMessageText(178288) Then
                        If MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(250298), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                            blnIPConfirmed = True
                        End If
                    End If

                    ' Passes the current confirmation and the DB setting AllocTSToStartOfPeriod on
                    ' both the first try and the retry.
                    If Not OAuthUtilsv2_0.modAPIOAuthv2_0.GetIPayrollToken(Me, _companyUrlValue, blnIPConfirmed, _comodFiles.UserSettings.DB.AllocTSToStartOfPeriod, blnIPAuth, strIPURL, "", True, False) Then
                        If Not OAuthUtilsv2_0.modAPIOAuthv2_0.UnlinkFromIPayroll(Me, _companyUrlValue, True, False) Then Exit Sub
                        If Not OAuthUtilsv2_0.modAPIOAuthv2_0.GetIPayrollToken(Me, _companyUrlValue, blnIPConfirmed, _comodFiles.UserSettings.DB.AllocTSToStartOfPeriod, blnIPAuth, strIPURL, "", True, False) Then Exit Sub
                    End If

                    If blnIPAuth Then
                        StartProcess(strIPURL)
                        If MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(250572), MsgBoxStyle.OkCancel, Nothing) = DialogResult.Cancel Then Exit Sub
                    End If
                Loop While blnIPAuth

                btnXeroSingleAuth.Text = StringTable.StringTable.GetMessageText(398884) & DefaultFileName

            Case enmPayrollFormat.MYOB_ADVANCED_API

                ' All three text boxes must be filled before either unlinking or linking, because
                ' both MYOB calls take their values.
                If txtCompanyURL.Text = "" OrElse txtAuthStoreID.Text = "" OrElse txtAuthSecret.Text = "" Then
                    MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(400004), MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If

                strMYOBUnlinkText = StringTable.StringTable.GetMessageText(382636)

                ' Unlike the other branches, the caption changes here only when the unlink
                ' succeeds, and the handler returns either way.
                If btnXeroSingleAuth.Text = strMYOBUnlinkText Then
                    If OAuthUtilsv2_0.modAPIOAuthv2_0.UnlinkFromMYOBAdvanced(Me, _companyUrlValue, txtCompanyURL.Text, txtAuthStoreID.Text, True, False) Then
                        btnXeroSingleAuth.Text = StringTable.StringTable.GetMessageText(398932)
                    End If
                    Exit Sub
                End If

                blnMYOBAuth = False
                strMYOBURL = ""

                ' Same pattern as the loops above: URL from the call, browser opened, and an
                ' OK/Cancel prompt that either repeats the request or abandons it.
                Do
                    If Not OAuthUtilsv2_0.modAPIOAuthv2_0.GetMYOBAdvancedToken(Me, _companyUrlValue, txtCompanyURL.Text, txtAuthStoreID.Text, txtAuthSecret.Text, blnMYOBAuth, strMYOBURL, "", True, False) Then
                        If Not OAuthUtilsv2_0.modAPIOAuthv2_0.UnlinkFromMYOBAdvanced(Me, _companyUrlValue, txtCompanyURL.Text, txtAuthStoreID.Text, True, False) Then Exit Sub
                        If Not OAuthUtilsv2_0.modAPIOAuthv2_0.GetMYOBAdvancedToken(Me, _companyUrlValue, txtCompanyURL.Text, txtAuthStoreID.Text, txtAuthSecret.Text, blnMYOBAuth, strMYOBURL, "", True, False) Then Exit Sub
                    End If

                    If blnMYOBAuth Then
                        StartProcess(strMYOBURL)
                        If MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(260528), MsgBoxStyle.OkCancel, Nothing) = DialogResult.Cancel Then Exit Sub
                    End If
                Loop While blnMYOBAuth

                ' Reached only after a pass ends with blnMYOBAuth false, so the next click takes
                ' the unlink path above.
                btnXeroSingleAuth.Text = StringTable.StringTable.GetMessageText(382636)

        End Select

    End Sub
End Class
End Namespace
