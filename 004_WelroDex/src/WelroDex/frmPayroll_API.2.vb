Imports C1.Win.C1FlexGrid
Imports WelroDex
Imports System.Xml.XPath
Imports ObsaTo.Service_Contracts_2_1
Imports ObsaTo
Imports System.ServiceModel
Imports System.Math

Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents pnlMessage As System.Windows.Forms.Panel

	''' <summary>
	''' Restores the login identity after an export, preferring the central export prefix as the
	''' user name. The return value is always True.
	''' </summary>
	Private Function UnlockForm(sender As Form, Optional ChangeUserName As Boolean = True, Optional ChangeDBCreds As Boolean = False) As Boolean
		Dim strUser As String = _centralExportPrefix
		'fall back to the login user name
		If strUser = "" Then
			strUser = _comodFiles.AppCredentials.Username
		End If
		' Credentials are forced on every call; only the control re-enable depends on
		' ChangeUserName.
		Cloud.Session.modSession.ForceLoginDetails("", strUser, "", True)
		're-enable the locked controls if requested
		If ChangeUserName = True Then
			_comodLockForm.ForceReEnableControls(Nothing)
		End If
		Return True
	End Function
End Class
End Namespace
