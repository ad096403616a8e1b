' Shows the given sites as a column of at most ten buttons, with the main site sorted first and a
' scroll bar added when there are more. The constructor builds the buttons and sizes and centres
' the window. The scroll handler reuses the same ten buttons for another part of the sorted list.
' Clicking a site fills the ret fields and closes the form; callers read those public fields after
' it closes.
Imports System.ComponentModel

Namespace WelroDex
Public Class frmSelectSite

    Public retIndex As Integer
    Public retName As String
    Public retSiteCode As String
    ''' <summary>
    ''' Stays True unless a site button is clicked, so both Cancel and closing the window leave it
    ''' set.
    ''' </summary>
    Public retCancelled As Boolean = True

    Private Sites As New List(Of clSite)

    Public Sub New(ByVal Sites As List(Of clSite))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Sites = clone(Sites)
        Me.Sites.Sort(New SiteComparer)

        For i As Integer = 0 To Me.Sites.Count - 1

            ' Only ten buttons are ever created; at the eleventh site a scroll bar is added
            ' instead. With LargeChange 10, its highest reachable Value is Count - 9. For example,
            ' 15 sites give 6, so the handler then shows sites 5 to 14.
            If i > 9 Then

                Dim scroll As New VScrollBar
                scroll.Left = 265
                Me.Controls.Add(scroll)
                AddHandler scroll.ValueChanged, AddressOf scroll_ValueChanged
                scroll.Top = 30
                scroll.Height = 295
                scroll.Minimum = 1
                scroll.SmallChange = 1
                scroll.LargeChange = 10
                scroll.Maximum = Me.Sites.Count

                Exit For

            End If

            Dim btn As New Button
            ' The main site's name suffix is removed for display, while Tag keeps the site's Index
            ' for the click handler.
            btn.Text = Me.Sites(i).FullSiteName.Replace(" - " & _comodFiles.Access.MainSiteName, "")
            btn.Tag = Me.Sites(i).Index
            ' The scroll handler finds these buttons again by the names btn0 to btn9.
            btn.Name = "btn" & i.ToString
            btn.Parent = Me
            btn.SetBounds(46, 30 * (i + 1), 205, 23)
            AddHandler btn.Click, AddressOf btn_Click

        Next

        Dim ctr As Integer = Me.Sites.Count
        If ctr > 10 Then
            ctr = 10
        End If

        Dim cmd As New Button
        cmd.Parent = Me
        cmd.SetBounds(182, 30 * (ctr + 1), 69, 23)
        cmd.Text = "Cancel"
        AddHandler cmd.Click, AddressOf cmd_Click

        ' For example, 3 sites put Cancel at y 120 and make the window 196 high.
        Dim ht As Integer = 30 * (ctr + 1) + 76

        Me.SetBounds((Screen.PrimaryScreen.WorkingArea.Width - 306) / 2, (Screen.PrimaryScreen.WorkingArea.Height - ht) / 2, 306, ht)

    End Sub

    Private Sub scroll_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim x As Integer = 0
        Dim scroll As VScrollBar = sender
        Dim v As Integer = scroll.Value - 1

        For i As Integer = v To Sites.Count - 1

            If x > 9 Then
                Exit Sub
            End If

            Dim btn As Button = Me.Controls("btn" & x)
            btn.Text = Sites(i).FullSiteName.Replace(" - " & _comodFiles.Access.MainSiteName, "")
            btn.Tag = Sites(i).Index

            x += 1

        Next

    End Sub

    Private Sub btn_Click(sender As Object, e As EventArgs)

        retIndex = sender.Tag
        retName = sender.Text

        Dim i As Integer

        ' retSiteCode is set only when the Index lies within 0 to Count-1 and matches a site.
        ' Otherwise it keeps any earlier value, yet the click still counts as a choice.
        If retIndex > -1 Then

            If retIndex < Sites.Count Then

                For i = 0 To Sites.Count - 1
                    If Sites(i).Index = retIndex Then
                        retSiteCode = Sites(i).SiteCode
                        GoTo jp
                    End If
                Next

            End If

        End If

jp:
        retCancelled = False
        Me.Close()

    End Sub

    Private Sub cmd_Click(sender As Object, e As EventArgs)

        Me.Close()

    End Sub

    Private Sub SelectSiteDlg_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Global.Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

    End Sub

    <Serializable()> Public Class clSite

        Public FullSiteName As String
        Public Index As Integer
        Public SiteCode As String

        Public Sub New(ByVal FullSiteName As String, ByVal Index As Integer, ByVal SiteCode As String)

            Me.FullSiteName = FullSiteName
            Me.Index = Index
            Me.SiteCode = SiteCode

        End Sub

        Public Overrides Function ToString() As String

            Return Me.FullSiteName

        End Function

    End Class

    Private Class SiteComparer
        Implements IComparer(Of clSite)
        Public Function Compare(ByVal a As clSite, ByVal b As clSite) As Integer Implements IComparer(Of clSite).Compare

            Dim ctr As Integer

            ' The main site sorts before every other name and two main entries compare equal; all
            ' other names sort by String.CompareTo.
            If a.FullSiteName = _comodFiles.Access.MainSiteName Then
                If b.FullSiteName <> a.FullSiteName Then
                    ctr = -1
                Else
                    ctr = 0
                End If
            Else
                If b.FullSiteName = _comodFiles.Access.MainSiteName Then
                    ctr = 1
                Else
                    ctr = a.FullSiteName.CompareTo(b.FullSiteName)
                End If
            End If

            Return ctr

        End Function

    End Class

End Class
End Namespace
