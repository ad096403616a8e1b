' Shows a dialog that displays one panel at a time, chosen in the constructor and kept in
' pnlCurrentPanel. Load makes that panel visible at (10,10) and sizes the form around it, filling
' the site grid first when the panel is pnlSites. Shown sizes the form again, this time including
' its padding. The site grid lists the GarviDex sites and then each available Access site, and
' each row holds a site object as user data on column 0.
Namespace WelroDex
Public Class ReportGenSampleCollector
    Private pnlCurrentPanel As Windows.Forms.Panel
    Private blnFlag As Boolean

    ''' <summary>
    ''' A step of the report wizard: with no description it collects the report's dates; with one
    ''' it shows the description on its welcome panel.
    ''' </summary>
    Public Sub New(ByVal Description As String)
        InitializeComponent()
        ' All panels start hidden, so only the one that Load makes visible appears.
        pnlDates.Visible = False
        pnlVariance.Visible = False
        pnlSites.Visible = False
        pnlWelcome.Visible = False
        If String.IsNullOrEmpty(Description) Then
            pnlCurrentPanel = pnlDates
        Else
            Me.Text = Description
            lblwelcome.Text = Description
            ' The welcome panel is sized here, before Load reads its size.
            DoWelcome()
            pnlCurrentPanel = pnlWelcome
        End If
    End Sub

    Public Sub DoWelcome()
        pnlWelcome.Size = New Size(400, 200)
        lblwelcome.AutoSize = False
        lblwelcome.Dock = DockStyle.Fill
    End Sub

    Private Sub ReportGenSampleCollector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        pnlCurrentPanel.Visible = True
        pnlCurrentPanel.Location = New Point(10, 10)
        ' This leaves a 10-pixel margin on each side; for example, a 400x200 welcome panel gives a
        ' 420x220 form.
        Me.Size = New Size(pnlCurrentPanel.Width + 20, pnlCurrentPanel.Height + 20)
        If pnlCurrentPanel Is pnlSites Then
            LoadSites()
        End If
    End Sub

    Private Sub ReportGenSampleCollector_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Clearing the minimum lets the form shrink to fit a small panel.
        Me.MinimumSize = Nothing
        ' With a padding of 5, the welcome panel gives 400+20+10 = 430 wide.
        Me.Size = New Size(pnlCurrentPanel.Width + 20 + Me.Padding.Left * 2, pnlCurrentPanel.Height + 20 + Me.Padding.Top * 2)
        Me.Invalidate()
        Me.Refresh()
    End Sub

    Public Sub LoadSites()
        With grdSiteList
            ' Only row 0 is kept, so site rows start at index 1, which is where chkToggle begins.
            .Rows.Count = 1
            .Cols.Count = 2
            .Cols.Fixed = 0
            .Cols(0).DataType = GetType(Boolean)
            .Cols(1).DataType = GetType(String)
            .Cols(0).Caption = ""
            .Cols(1).Caption = ""
            For i = 0 To GarviDex.Sites.Count - 1
                .Rows.Count += 1
                Dim iRow = .Rows.Count - 1
                ' Each row starts ticked.
                .Item(iRow, 0) = True
                .Item(iRow, 1) = GarviDex.Sites(i).FullSiteName
                If GarviDex.Sites(i).SiteName = "SUPERVISOR_CORE_TECH" Then
                    ' A copy is changed so that the shared entry in GarviDex.Sites keeps its own
                    ' SiteName.
                    Dim roBridaToSite = Clone(GarviDex.Sites(i))
                    roBridaToSite.SiteName = Cloud.Session.Username
                    .SetUserData(iRow, 0, roBridaToSite)
                Else
                    .SetUserData(iRow, 0, GarviDex.Sites(i))
                End If
            Next

            For Each site As clAccess.Site In Access.Sites
                ' Sites whose username is not available get no row.
                If Not Access.SiteIsAvailable(site.Username) Then Continue For
                .AddItem("")
                Try
                    With .Rows(.Rows.Count - 1)
                        Dim i = grdSiteList.Rows.Count - 1
                        .Item(0) = True
                        .Item(1) = site.Name
                        ' The Access site is copied into a settings site, with its InstallCode
                        ' stored as the Password.
                        Dim wSiteCloud As New clGarviDexSettings.clSite
                        wSiteCloud.FullSiteName = site.Name
                        wSiteCloud.Password = site.InstallCode
                        wSiteCloud.SiteName = site.Username
                        wSiteCloud.Server = site.Server

                        grdSiteList.SetUserData(i, 0, wSiteCloud)
                    End With
                Catch ex As Exception
                    ' The incomplete row is removed so no row is left without its site.
                    .Rows.Count -= 1
                End Try
            Next

            .AutoSizeCols()
        End With
    End Sub


    Private Sub chkToggle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkToggle.CheckedChanged
        With grdSiteList
            ' Row 0 is skipped because it is not a site row.
            For i = 1 To .Rows.Count - 1
                .Item(i, 0) = Me.chkToggle.Checked
            Next
        End With
    End Sub
End Class
End Namespace
