' Exposes the accessible-site list and fills it through LoadmAccessibleSites on any read that
' finds it empty.
Imports C1.Win.C1Input
Imports System.Security.Cryptography
Imports Renci.SshNet


Namespace WelroDex
Partial Public Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

    Public Property AccessibleSites() As List(Of String)
        Get
            ' Assigning an empty list through the setter makes the next read load the sites again.
            If mAccessibleSites.Count = 0 Then
                LoadmAccessibleSites()
            End If
            Return mAccessibleSites
        End Get
        Set(value As List(Of String))
            mAccessibleSites = value
        End Set
    End Property

End Class
End Namespace
