' Exposes the form's selected user view and refreshes its menu wording on each assignment.
Option Explicit On

Namespace WelroDex
Partial Public Class DepRoleLinkOnly
    Inherits System.Windows.Forms.Form

    Public Property UserView() As tUserView
        Get
            Return _selectedUserView
        End Get
        Set(ByVal value As tUserView)
            _selectedUserView = value
            ' Runs on every set, even when the new value equals the old.
            SetMenuWording()
        End Set
    End Property
End Class
End Namespace
