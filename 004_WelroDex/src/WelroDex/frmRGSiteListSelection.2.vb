' Replaces the form's site list table with a fresh empty one holding a Guid id, group name, user
' name, and two columns named through DoTranslation.
Imports SolriNia.WL_1_0

Namespace WelroDex
Partial Public Class frmRGSiteListSelection
    Inherits System.Windows.Forms.Form

    Friend WithEvents LoadTimer As System.Windows.Forms.Timer

#Region "Events"
#End Region

    Public Sub MakeSiteListTable()

        _siteTable = New DataTable
        With _siteTable
            .Columns.Add("id", GetType(Guid))
            .Columns.Add("SiteGroupName")
            .Columns.Add("Username")
            ' These column names are DoTranslation's output, so code must look them up by the
            ' translated text.
            .Columns.Add(DoTranslation("Date Created"))
            .Columns.Add(DoTranslation("State"))
        End With

    End Sub

End Class
End Namespace
