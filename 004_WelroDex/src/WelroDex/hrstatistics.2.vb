' Builds a checkable grid of the main site and every available site, keeps the report date range
' pinned to month ends, runs each ticked statistics report and looks up a site by name.
' LoadSiteList fills grdSites with a check column, the site name and its server and user joined by
' "(", then sorts by name. Clicking start loads the staff list and validates the dates. It then
' clears the report tabs and calls one Show routine per ticked row of grdReports, with chart
' painting off until the reports are built.
Imports C1.Win.C1FlexGrid
Imports clAccess
Imports MessageDialogs

Namespace WelroDex
Partial Public Class hrstatistics
    Inherits System.Windows.Forms.Form

    Sub LoadSiteList()
        Dim eFlex As C1.Win.C1FlexGrid.C1FlexGrid, s As clAccess.Site, MainServer, MainUser As String
        Dim InstallCode As String
        Dim row As Row
        eFlex = grdSites
        eFlex.Cols.Count = 3
        eFlex.Cols.Fixed = 0
        eFlex.Cols(0).Caption = "chk"
        eFlex.Cols(0).DataType = GetType(Boolean)
        eFlex.Cols(1).Caption = "Site"
        eFlex.Cols(2).Caption = "DBase"
        eFlex.Cols(0).Name = "chk"
        eFlex.Cols(1).Name = "Site"
        eFlex.Cols(2).Name = "DBase"
        eFlex.Cols(2).Visible = True
        ' Cutting to one row keeps only the header, so the next AddItem becomes the main site row
        ' and a reload does not duplicate sites.
        eFlex.Rows.Count = 1
        eFlex.AddItem("")

        MainServer = _comodFiles.AppCredentials.Server ' Access Server
        MainUser = _comodFiles.AppCredentials.Username ' Access Username
        InstallCode = _comodFiles.AppCredentials.InstallCode
        Dim softwareName = _comodFiles.GarviDex
        ' When at least five arguments are given, positions 0, 3 and 4 replace the stored
        ' server, user and install code.
        If My.Application.CommandLineArgs.Count > 4 Then
            MainServer = My.Application.CommandLineArgs(0)
            MainUser = My.Application.CommandLineArgs(3)
            InstallCode = My.Application.CommandLineArgs(4)
        End If

        ' Main site row
        row = eFlex.Rows(eFlex.Rows.Count - 1)
        row("chk") = "False"
        row("Site") = _comodFiles.Access.MainSiteName
        row("DBase") = MainServer & "(" & MainUser

        ' Loop Through Sites in BridaTo Access and Add to Site list
        '-----------------------------------------------------------
        For Each s In _comodFiles.Access.Sites
            ' Sites whose username fails SiteIsAvailable are left out of the grid entirely.
            If _comodFiles.Access.SiteIsAvailable(s.Username) Then
                eFlex.AddItem("")
                ' If filling a row throws, the blank row added just above stays in the grid.
                Try
                    row = eFlex.Rows(eFlex.Rows.Count - 1)
                    row("chk") = "False"
                    row("Site") = CStr(s.Name)
                    row("DBase") = CStr(s.Server + "(" + s.Username) ' Store Server and Username of site
                Catch ex As Exception
                End Try
            End If
        Next
        eFlex.AutoSizeCols()
        ' Sorting on the Site column alone mixes the main site row in with the rest by name, so it
        ' is not guaranteed to stay first.
        eFlex.Cols(1).Sort = SortFlags.Ascending
        eFlex.Sort(SortFlags.UseColSort, 1, 1)
        ' The left pane is sized to the check and Site columns plus 10 pixels.
        SplitContainer1.SplitterDistance = eFlex.Cols(0).Width + eFlex.Cols(1).Width + 10
        eFlex = Nothing

    End Sub

    Private Sub OnEndDateChanged(sender As Object, e As EventArgs)
        Control.CheckForIllegalCrossThreadCalls = False
        Me.MaximizedBounds = Screen.GetWorkingArea(Me)
        Me.Top = Me.Top - 10000
        ' The end date is passed through EOMDate, and the start is set to one day after EOMDate of
        ' the date twelve months earlier; for example, an end of 31 Mar gives a start of 1 Apr of
        ' the year before.
        dtpEndDate.Value = _utils.EOMDate(dtpEndDate.Value)
        dtpStartDate.Value = _utils.EOMDate(DateAdd(DateInterval.Month, -12, dtpEndDate.Value)).AddDays(1)
    End Sub

    Private Sub btnStartReport_Click(sender As Object, e As EventArgs)

        Dim x, z, y As Integer

        LoadStaffList()
        EnableChartPaint(False)

        ' ======= Check that selected start date is not after end date
        ' ==========================================================
        Dim startdt As Date = dtpStartDate.Value
        Dim enddt As Date = dtpEndDate.Value
        If startdt > enddt Then
            MessageBoxCompat.ShowMessage(Me, "The start date cannot be after the end date.", MsgBoxStyle.OkOnly, Nothing)
        Else
            'Statistics Reports
            '---------------------------------
            Dim RptList() As String = {"Gender Counts", "Ages", "Employment Basis", "Locations", _
                                      "Tenure", "Pay Frequency", "Bank Branches"}
            tcReports.TabPages.Clear()
            ' Row 0 is the header, so the loop starts at 1; column 0 holds the tick and column 1
            ' the report name.
            For x = 1 To grdReports.Rows.Count - 1
                If (grdReports.GetData(x, 0)) Then
                    Dim a As String = grdReports.GetData(x, 1)
                    ' Each report runs in its own Try, so a failing report is skipped and the
                    ' remaining ticked reports still run.
                    Try
                        Select Case a
                            Case "Employment Basis"
                                ShowEmploymentBasis()


                            Case "Tenure"
                                ShowTenure()

                            Case "Ages"
                                ShowAges()

                            Case "Entry and Exit"
                                ShowEntryExit()
                            Case "Gender Counts"
                                ShowGenderCounts()
                            Case "Locations"
                                ShowLocationCounts()
                        End Select
                    Catch ex As Exception
                    End Try
                End If
            Next
            ' Selects the first tab only when a report created at least one.
            If tcReports.TabCount >= 1 Then
                tcReports.SelectedTab = tcReports.TabPages(0)
            End If
            EnableChartPaint(True)

        End If
    End Sub


    ''' <summary>
    ''' Returns the site whose Name equals Sitename, or Nothing. With sites A, B, C, "B" stops at
    ''' index 1 and returns B. "Z" leaves the index at 2, where C does not match, so Nothing is
    ''' returned.
    ''' </summary>
    Public Function SiteInfo(Sitename As String) As clAccess.Site
        Dim cnt, x As Integer
        cnt = -1
        For Each s As clAccess.Site In _comodFiles.Access.Sites
            cnt = cnt + 1
            If s.Name = Sitename Then
                Exit For
            End If
        Next
        ' cnt stays -1 when there are no sites, and ends at the last site when none matches.
        If cnt < 0 OrElse _comodFiles.Access.Sites(cnt).Name <> Sitename Then
            Return Nothing
        End If
        Return _comodFiles.Access.Sites(cnt)
    End Function
    Public Sub SetRealDataValues()

    End Sub

End Class
End Namespace
