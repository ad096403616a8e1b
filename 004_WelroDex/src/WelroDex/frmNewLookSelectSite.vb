' Lets the user pick one site from a list: the constructor sorts the given sites and creates one
' button per site in a panel. Clicking a site button stores that site's index and display text in
' the public fields, clears the cancelled flag and closes the form, which callers read after
' closing.
Namespace WelroDex
Public Class frmNewLookSelectSite
    Public retIndex As Integer
    Public retName As String
    ''' <summary>
    ''' Stays True unless a site button is clicked, so the cancel button or any other close reports
    ''' a cancellation.
    ''' </summary>
    Public retCancelled As Boolean = True
    Private m_Sites As New List(Of frmSelectSite.clSite)
    Public Sub New(ByVal Sites As List(Of frmSelectSite.clSite))



        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        m_Sites = _comodMain.Clone(Of List(Of frmSelectSite.clSite))(Sites)
        m_Sites.Sort(New SiteNameComparer)


        For i As Integer = 0 To m_Sites.Count - 1
            Dim b As New NewButton
            b.Text = m_Sites(i).FullSiteName.Replace(" site", "")
            b.Tag = m_Sites(i).Index
            b.Name = "nSite" & i.ToString
            b.Parent = nlpSites
            ' Buttons stack 39 pixels apart, starting at 39, so the third button (i = 2) gets top
            ' 117.
            b.SetBounds(16, 39 * (i + 1), 390, 33)
            AddHandler b.Click, AddressOf btnClick
        Next
    End Sub
    Private Sub btnClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Tag holds the site's own Index, not its position in the sorted list.
        retIndex = sender.Tag
        retName = sender.Text
        retCancelled = False
        Close()
    End Sub
    Private Class SiteNameComparer
        Implements IComparer(Of frmSelectSite.clSite)
        Public Function Compare(ByVal x As frmSelectSite.clSite, ByVal y As frmSelectSite.clSite) As Integer Implements System.Collections.Generic.IComparer(Of frmSelectSite.clSite).Compare
            ' The main site sorts ahead of every other site, and the rest compare by FullSiteName
            ' with String.CompareTo.
            If x.FullSiteName = _comodFiles.Access.MainSiteName Then
                If y.FullSiteName = x.FullSiteName Then Return 0
                Return -1
            End If
            If y.FullSiteName = _comodFiles.Access.MainSiteName Then Return 1
            Return x.FullSiteName.CompareTo(y.FullSiteName)
        End Function
    End Class
    Private Sub nbtCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles nbtCancel.Click
        Me.Close()
    End Sub
End Class
End Namespace
