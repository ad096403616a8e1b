' Gives a store-map edit form its combo-based site picker: the constructor swaps designer controls
' for replacement controls, FillStoreCombo loads every site into ncoStore, and the overridden
' queries read the current selection back. Each combo item keeps a short SiteName for matching and
' returning, and a FullSiteName for display.
Namespace WelroDex
Public Class frmNewLookStoreMapEdit

    Public Sub New(ParentForm As frmStoreMap, ForEdit As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AppSettings.ControlHelpers.ReplaceControl(lblMain, nlbMain)
        AppSettings.ControlHelpers.ReplaceControl(txtMeridian, ntbMeridian)
        AppSettings.ControlHelpers.ReplaceControl(lblSub, nlbSub)
        AppSettings.ControlHelpers.ReplaceControl(txtPrefix, ntbPrefix)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)

        ' Keeps the calling map form in the inherited parent field.
        MyBase.mfrmParent = ParentForm
        mbForEdit = ForEdit
    End Sub

    Protected Overrides Sub FillStoreCombo()
        Dim i As Integer

        For i = 0 To _comodFiles.GarviDex.Sites.Count - 1
            ncoStore.Items.Add(New SiteItem(_comodFiles.GarviDex.Sites(i).SiteName, _comodFiles.GarviDex.Sites(i).FullSiteName))
        Next

    End Sub

    Protected Overrides Sub SelectComboItemBySiteName(SiteName As String)
        Dim i As Integer, iMax As Integer

        iMax = ncoStore.Items.Count - 1

        For i = 0 To iMax
            ' The first item whose short name matches is selected. With no match, the previous
            ' selection stays.
            If (CType(ncoStore.Items(i), SiteItem).SiteName = SiteName) Then
                ncoStore.SelectedIndex = i
                Exit For
            End If
        Next

    End Sub

    Protected Overrides Function NoSiteSelected() As Boolean
        Return (ncoStore.SelectedIndex = -1)
    End Function

    Protected Overrides Function SelectedSite() As String

        ' Needs a selection, so check NoSiteSelected first. An index of -1 would fail here.
        Return CType(ncoStore.Items(ncoStore.SelectedIndex), SiteItem).SiteName

    End Function

    Protected Overrides Function SelectedFullSiteName() As String

        ' For a selected item this is its FullSiteName, because ToString supplies the display
        ' text.
        Return ncoStore.Text

    End Function

    Private Class SiteItem
        Public SiteName As String
        Public FullSiteName As String
        Public Sub New(ByVal sSiteName As String, ByVal sFullSiteName As String)
            SiteName = sSiteName
            FullSiteName = sFullSiteName
        End Sub
        Public Overrides Function ToString() As String
            Return Me.FullSiteName
        End Function
    End Class
End Class
End Namespace
