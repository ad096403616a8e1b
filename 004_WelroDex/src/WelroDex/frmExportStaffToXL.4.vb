' Fills the grdSites grid with the sites the user can pick for export, each row holding a check
' box, a display name and a server-username key. The user's own site is added first, then each
' available site from the access list, then the bureau's site list when this location is the
' centralised payroll bureau. The lsSites list holds the usernames already added, so those entries
' are skipped later. Last, the grid is sorted by name and the splitter is moved to fit it.
Imports SolriNia.clSolriNia
Imports ObsaTo
Namespace WelroDex
Partial Public Class frmExportStaffToXL
    Inherits System.Windows.Forms.Form

    Public Sub LoadSites()
        ' load the sites that this user has access to
        Dim lsSites As New List(Of String)
        Dim f1grd As C1.Win.C1FlexGrid.C1FlexGrid = Me.grdSites

        ' Three columns: check box, site name, and the key column, which is hidden once filling
        ' ends.
        f1grd.Cols.Count = 3
        f1grd.Cols.Fixed = 0
        f1grd.Cols(0).Caption = "fBmp"
        Dim gbc As C1.Win.C1FlexGrid.Column = f1grd.Cols(0)
        gbc.DataType = GetType(System.Boolean)
        f1grd.Cols(1).Caption = "F1"
        f1grd.Cols(2).Caption = "fUsername"
        f1grd.Cols(0).Name = "fBmp"
        f1grd.Cols(1).Name = "F1"
        f1grd.Cols(2).Name = "fUsername"
        f1grd.Cols(2).Visible = True
        ' Keeps only the header row, so each AddItem row below is the last row.
        f1grd.Rows.Count = 1

        ' add the user's site first
        f1grd.AddItem("")
        Dim itm As C1.Win.C1FlexGrid.Row

        Dim server As String = AppCredentials.Server
        Dim UserName As String = AppCredentials.Username
        ' Arguments are read only when at least five are given, because indexes 3 and 4 are
        ' read.
        If My.Application.CommandLineArgs.Count > 4 Then
            server = My.Application.CommandLineArgs(0)
            UserName = My.Application.CommandLineArgs(3)
            Dim dbs As String = My.Application.CommandLineArgs(4)
        End If

        ' lsSites is still empty here, so the user's own site is always added.
        If lsSites.Contains(UserName) Then

        Else
            itm = f1grd.Rows(f1grd.Rows.Count - 1)
            itm.Item("fBmp") = C1.Win.C1FlexGrid.CheckEnum.Checked
            itm.Item("F1") = _comodFiles.Access.MainSiteName
            ' For server SRV1 and user ABC, the key is "SRV1-ABC".
            itm("fUsername") = server & "-" & UserName
            lsSites.Add(UserName)
        End If

        ' now record the sites that this user has access to
        For Each Site As clAccess.Site In _comodFiles.Access.Sites
            If _comodFiles.Access.SiteIsAvailable(Site.Username) Then
                ' The user's own username is already in the list, so their site is not repeated
                ' here.
                If lsSites.Contains(Site.Username) Then

                Else
                    f1grd.AddItem("")
                    Try
                        itm = f1grd.Rows(f1grd.Rows.Count - 1)
                        itm.Item("fBmp") = C1.Win.C1FlexGrid.CheckEnum.Checked
                        itm.Item("F1") = Site.Name
                        itm("fUsername") = Site.Server & "-" & Site.Username
                        lsSites.Add(Site.Username)
                    Catch ex As Exception

                    End Try
                End If
            End If
        Next

        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            ' user shouldnt have a record at the payroll bureau
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                For x As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1

                    Dim site As clGarviDexSettings.clSite = _comodFiles.GarviDex.Sites(x)
                    ' Bureau sites are checked by SiteName against the usernames collected so far.
                    If lsSites.Contains(site.SiteName) Then
                    Else
                        f1grd.AddItem("")
                        Try
                            itm = f1grd.Rows(f1grd.Rows.Count - 1)
                            itm.Item("fBmp") = C1.Win.C1FlexGrid.CheckEnum.Checked
                            itm.Item("F1") = site.FullSiteName
                            itm("fUsername") = site.Server & "-" & site.SiteName
                        Catch ex As Exception

                        End Try

                    End If
                Next
            End If
        End If

        f1grd.Cols("fUsername").Visible = False
        f1grd.AutoSizeCols()
        ' Sorts only on column 1, so rows end up in ascending order of site name.
        f1grd.Cols(1).Sort = C1.Win.C1FlexGrid.SortFlags.Ascending
        f1grd.Sort(C1.Win.C1FlexGrid.SortFlags.UseColSort, 1, 1)

        ' Sizes the left pane to the check and name columns plus a 10 pixel margin.
        Me.SplitContainer1.SplitterDistance = f1grd.Cols(0).Width + f1grd.Cols(1).Width + 10

        f1grd = Nothing
        Me.grdStaff.Cols.Fixed = 0
    End Sub

End Class
End Namespace
