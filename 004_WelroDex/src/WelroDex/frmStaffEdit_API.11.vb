' Checks that a staff form has at least one of first name or surname filled in, and warns the user
' when both are blank.
Imports System.ServiceModel
Imports WelroDex.SolriNia
Imports WelroDex.ObsaTo
Imports C1.C1Report

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Private Function ValidateRequiredNames() As Boolean

        Dim firstNameOK As Boolean
        Dim surnameOK As Boolean

        'Firstname and Surname
        firstNameOK = IIf(Trim(txtFirstName.Text) <> "", True, False)
        surnameOK = IIf(Trim(txtSurname.Text) <> "", True, False)

        ' Either name alone passes, so a blank first name with surname filled in returns True.
        If Not firstNameOK AndAlso Not surnameOK Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, DoGeneralRes(48), MsgBoxStyle.OkOnly, DoGeneralRes(241))
        Else
            Return True
        End If

        ' Reached only after the warning is shown.
        Return False

    End Function

End Class
End Namespace
