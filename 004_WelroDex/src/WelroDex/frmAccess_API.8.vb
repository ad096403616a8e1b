' Wraps an AuthDetails record in a nested UserInfo class that copies its login fields, builds
' display text and finds its sites by name; Name returns that same text.
Imports WelroDex.clAccess
Imports WelroDex.clAccess.File
Imports WelroDex.clCourier
Imports WelroDex.MainModule
Imports WelroDex.clAccess.Person
Imports WelroDex.SecurityUtilsv2_0.modAPISecurityv2_0
Namespace WelroDex
Partial Public Class frmAccess_API
    Inherits System.Windows.Forms.Form

    Partial Public Class UserInfo
        Inherits AuthDetails
        Public Overrides Function ToString() As String
            Dim str As String
            str = Username
            ' An empty Username with a non-null Email shows just the Email, while an empty
            ' Username with a null Email falls through and yields the phrase between two spaces.
            If str = "" Then
                If Email Is Nothing = False Then
                    Return Email
                End If
            End If
            Return str & " " & clAccess.ViewLoginHistoryPhrase & " " & Email
        End Function

        ''' <summary>
        ''' The text the user list shows, which it is sorted by.
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                Return ToString()
            End Get
        End Property

        ''' <summary>
        ''' The index in Items of the site with this name, or -1.
        ''' </summary>
        Public Function findSite(ByVal SiteName As String) As Integer
            ' Scans in order, so with duplicate site names the lowest index wins.
            For i As Integer = 0 To Items.Count - 1
                If Items(i).Name = SiteName Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Takes over six fields from the given details; passing Nothing fails on the first read.
        ''' </summary>
        Public Sub New(ByVal AuthDetails As AuthDetails)
            Username = AuthDetails.Username
            Email = AuthDetails.Email
            ForceMFA = AuthDetails.ForceMFA
            Items = AuthDetails.Items
            LoginSettings = AuthDetails.LoginSettings
            MFAIsSetUp = AuthDetails.MFAIsSetUp
        End Sub
    End Class

End Class
End Namespace
