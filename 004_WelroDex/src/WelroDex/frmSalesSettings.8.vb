' Event handlers on the sales settings form that work through the MYOB API. The refresh handler
' takes credentials from the username and password boxes or from a prompt dialog, and resolves the
' company. It then registers login details with modMYOBAPI and fills cbCompanyFiles from
' modMYOBAPI.CompanyFiles. Unlinking only acts for the web-auth-once payroll format.
Imports System.IO.File
Imports System.Threading.Thread
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports System.Math
Imports System.ServiceModel

Imports WelroDex.Cloud
Imports WelroDex.Cloud.Session
Imports WelroDex.MYOB
Imports WelroDex.OAuthUtilsv2_0.modAPIOAuthv2_0

Namespace WelroDex
Partial Public Class frmSalesSettings
    Inherits System.Windows.Forms.Form

    Private Sub RefreshCompanyFiles(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim companyFiles As String = ""
        Dim tmpMYOB As clGlobalSettings.MyobSettings = _comodFiles.GlobalSettings.MYOB
        Dim PromptObject As frmPromptCred

        Dim strUserName As String = txtUsername.Text
        Dim strPassword As String = txtPassword.Text

        ' When PromptCred is set, the dialog's user ID and password replace the text box values,
        ' and cancelling ends the refresh before any API call.
        If tmpMYOB.PromptCred Then
            PromptObject = New frmPromptCred(_comodFiles.GarviDex.PayrollFormat)
            PromptObject.ShowDialog(Me)
            If PromptObject.retCancelled Then
                Exit Sub
            End If
            strUserName = PromptObject.retUserID
            strPassword = PromptObject.retPassword
        End If

        Dim companyName As String = ""
        Dim msg As String = ""
        Dim advancedSettings As clGlobalSettings.MyobSettings.clMYOBAdvanced = Nothing
        ' A False result stops the refresh before any login details are set.
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _comodFiles.GlobalSettings.MYOB, modSession.Username, companyName, msg, False, False, advancedSettings) = False Then
            Exit Sub
        End If

        modMYOBAPI.SetLoginDetails(Me, _comodFiles.GarviDex.PayrollFormat, strUserName, strPassword, True, tmpMYOB.UseManualXeroAuth, tmpMYOB.EnableTimeout, tmpMYOB.RequestTimeoutSeconds, tmpMYOB.RemoteIPAddress)
        tmpMYOB = Nothing

        ' On failure companyFiles holds the text shown to the user, and on success the list comes
        ' from modMYOBAPI.CompanyFiles instead.
        If modMYOBAPI.GetCompanyFileList(Me, _comodFiles.GarviDex.PayrollFormat, companyFiles, True) = False Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, companyFiles, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        Else
            cbCompanyFiles.Items.Clear()
            For records As Integer = 0 To modMYOBAPI.CompanyFiles.Count - 1
                Dim InsertionPoint As Integer = cbCompanyFiles.Items.Add(modMYOBAPI.CompanyFiles(records))

                'Compare company files with the existing name to find and set default ID
                If modMYOBAPI.CompanyFiles(records).Name = _comodFiles.GlobalSettings.POSInterfaceSettings.ServerName Then
                    cbCompanyFiles.SelectedIndex = InsertionPoint
                End If
            Next
        End If

    End Sub

    Private Sub OnUnlinkClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE Then
            ' The confirmation appears only when UnlinkFromMYOB returns True, and other payroll
            ' formats ignore the click.
            If UnlinkFromMYOB(Me, modSession.Username, True, False) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(Global.StringTable.StringTable.GetMessageText(384322)), MsgBoxStyle.OkOnly, Nothing)
            End If
        End If
    End Sub
End Class
End Namespace
