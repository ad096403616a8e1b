' Fills and manages the two week grids of the manual roster form and switches the application to
' another site. LoadRoster walks a roster day by day, shift by shift and split by split, handing
' each split to AddSplit, then sizes and shades the grids. HideBlankDeptsRoles hides a pair of
' rows whose data cells are all blank. SwitchToSelectedSite loads the chosen site through
' App.RosterHelpers.LoadSite and then closes matching open forms.
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmManualRoster
    Inherits System.Windows.Forms.Form

    Public Sub MergeDeptsandRoles()
    End Sub

    ''' <summary>
    ''' Hides row SplitRow, and separately row SplitRow + 1, when each is blank; SplitRow + 1 must
    ''' therefore be a valid row index.
    ''' </summary>
    Public Sub HideBlankDeptsRoles(ByVal WhichGrid As C1FlexGrid, ByVal SplitRow As Integer)
        Dim ContinueWithDepts As Boolean = True
        ' The header text comes from the SplitRow cell in the column named by LookupString(67442).
        Dim HeaderText As String = WhichGrid(SplitRow, LookupString(67442)).ToString
        WhichGrid.FindRow(HeaderText, 1, WhichGrid.Cols.IndexOf(LookupString(537026)), False)
        Dim NumHeaderRows As Integer = WhichGrid.Rows.Count

        For iRow As Integer = WhichGrid.Rows.Fixed To WhichGrid.Rows.Count - 1
            If WhichGrid(iRow, LookupString(67442)).ToString <> HeaderText Then
                NumHeaderRows = iRow
                Exit For
            End If
        Next
        NumHeaderRows -= 1

        ' Only the cells between the first data column and the column named by
        ' LookupString(537026) are checked, and columns whose upper-cased name contains
        ' LookupString(702596) are ignored; a null or empty cell counts as blank, so one filled
        ' cell keeps the row visible.
        For GridColIndex As Integer = WhichGrid.Cols.Fixed + 1 To WhichGrid.Cols.IndexOf(LookupString(537026)) - 1
            If Not WhichGrid.Cols(GridColIndex).Name.ToUpper.Contains(LookupString(702596)) Then
                If Not String.IsNullOrEmpty(CStr(WhichGrid(SplitRow, GridColIndex))) Then
                    ContinueWithDepts = False
                    Exit For
                End If
            End If
        Next

        ' The flag is reset after this block so the second row is judged on its own cells, not on
        ' the first row's result.
        If ContinueWithDepts Then
            WhichGrid.Rows(SplitRow).Visible = False
        Else
            ContinueWithDepts = True
        End If
        ContinueWithDepts = True

        For GridColIndex As Integer = WhichGrid.Cols.Fixed + 1 To WhichGrid.Cols.IndexOf(LookupString(537026)) - 1
            If Not WhichGrid.Cols(GridColIndex).Name.ToUpper.Contains(LookupString(702596)) Then
                If Not String.IsNullOrEmpty(CStr(WhichGrid(SplitRow + 1, GridColIndex))) Then
                    ContinueWithDepts = False
                    Exit For
                End If
            End If
        Next

        If ContinueWithDepts Then
            WhichGrid.Rows(SplitRow + 1).Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Loads ConvertedRoster, or AlternateRoster when one is given, into the grids through
    ''' AddSplit, passing AltSiteCode along to it.
    ''' </summary>
    Public Sub LoadRoster(Optional ByVal AlternateRoster As Roster = Nothing, Optional ByVal AltSiteCode As String = "")
        ' BeforeEdit handlers are detached while cells are filled and reattached at the end, so
        ' populating the grid does not run OnGridRowColChanged.
        RemoveHandler grdWeek1.BeforeEdit, AddressOf OnGridRowColChanged
        RemoveHandler grdWeek2.BeforeEdit, AddressOf OnGridRowColChanged

        Dim NewGrid As C1FlexGrid = grdWeek1
        ' With a 7-day roster the IIf yields 7 and the second-week panel is collapsed; a
        ' fortnightly roster yields 14 and leaves it as it is.
        If CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7)) = 7 Then
            SplitContainer1.Panel2Collapsed = True
        End If

        Dim tRos As ObsaTo.Core.Roster = ConvertedRoster
        If AlternateRoster IsNot Nothing Then
            tRos = AlternateRoster
        End If

        ' Redraw stays off until every split is added and the grids are sized, so the grids
        ' repaint only once.
        grdWeek1.Redraw = False
        grdWeek2.Redraw = False

        With tRos
            For iD As Integer = 0 To .Days.Count - 1
                Dim ThisDate As Date = .StartDate.AddDays(iD)
                ' Days is indexed by date, so it needs an entry for each consecutive date from
                ' StartDate up to StartDate plus Days.Count minus 1.
                With .Days(ThisDate)
                    For iShift As Integer = 0 To .Shifts.Count - 1
                        With .Shifts(iShift)
                            For iSp As Integer = 0 To .Splits.Count - 1
                                Dim thisSplit As Roster.Split = .Splits(iSp)
                                Dim staffCode As String = .StaffCode
                                ' A shift with no staff code gets a placeholder built from its
                                ' indices; for day 2, shift 1 this is LookupString(702658) & "2" &
                                ' LookupString(25248) & "1" followed by message text 16844.
                                If staffCode = "" Then
                                    staffCode = LookupString(702658) & iD.ToString & LookupString(25248) & iShift.ToString & StringTable.StringTable.GetMessageText(16844)
                                End If
                                AddSplit(NewGrid, ThisDate, staffCode, thisSplit, AltSiteCode)
                            Next
                        End With
                    Next
                End With
            Next
            MergeDeptsandRoles()
        End With

        ' Columns and rows are sized only after all splits are added, so the sizes take every
        ' filled cell into account.
        grdWeek1.AutoSizeCols()
        grdWeek2.AutoSizeCols()
        grdWeek1.AutoSizeRows()
        grdWeek2.AutoSizeRows()
        SetAlternateRows(grdWeek1)

        grdWeek1.Redraw = True
        grdWeek2.Redraw = True

        AddHandler grdWeek1.BeforeEdit, AddressOf OnGridRowColChanged
        AddHandler grdWeek2.BeforeEdit, AddressOf OnGridRowColChanged
    End Sub


    ''' <summary>
    ''' Clicking btnShowWeek2 collapses or restores the first panel of SplitContainer1.
    ''' </summary>
    Private Sub ToggleLeftPanel(ByVal sender As Object, ByVal e As EventArgs) Handles btnShowWeek2.Click
        SplitContainer1.Panel1Collapsed = Not SplitContainer1.Panel1Collapsed
    End Sub

    Private Sub ToggleRightPanel(ByVal sender As Object, ByVal e As EventArgs)
        SplitContainer1.Panel2Collapsed = Not SplitContainer1.Panel2Collapsed
    End Sub

    ''' <summary>
    ''' The grids are re-initialised before loading, so the roster is added into freshly set-up
    ''' grids.
    ''' </summary>
    Private Sub HandleRosterLoad(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        InitGrids()
        LoadRoster()
    End Sub

    Public Function SwitchToSelectedSite(ByVal frm As Form, ByVal SiteName As String, ByVal StoredAccess As clAccess) As Boolean
        ' With no stored access supplied, a clone of _comodFiles.Access is searched instead.
        If StoredAccess Is Nothing Then
            StoredAccess = _comodMain.Clone(_comodFiles.Access)
        End If

        ' ctr stays -1 when no site's Username matches SiteName; only the final branch depends on
        ' it.
        Dim ctr As Integer = -1
        For iSite As Integer = 0 To StoredAccess.Sites.Count - 1
            If StoredAccess.Sites(iSite).Username = SiteName Then
                ctr = iSite
                Exit For
            End If
        Next

        ' For the session user or the application credentials user, LoadSite's result is not
        ' checked, so these branches always go on to return True.
        If SiteName = modSession.Username Then
            If SiteName = _comodFiles.AppCredentials.Username AndAlso My.Application.CommandLineArgs.Count = 0 Then
                StartupHelpers.StartupTasks.ShowNoMainSite(frm, False, True)
                App.RosterHelpers.LoadSite(frm, False, New clAccess.Site(), modSession.OrigUsername, True)
            Else
                App.RosterHelpers.LoadSite(frm, True, New clAccess.Site(), SiteName, True)
            End If
        ElseIf SiteName = _comodFiles.AppCredentials.Username Then
            If My.Application.CommandLineArgs.Count = 0 Then
                StartupHelpers.StartupTasks.ShowNoMainSite(frm, False, True)
                App.RosterHelpers.LoadSite(frm, True, New clAccess.Site(), modSession.OrigUsername, True)
            Else
                App.RosterHelpers.LoadSite(frm, True, New clAccess.Site(), SiteName, True)
            End If
        Else
            ' A different site is loaded from a clone of its stored entry; if no entry matched or
            ' LoadSite returns False, nothing is closed and the function returns False.
            If ctr >= 0 AndAlso App.RosterHelpers.LoadSite(frm, True, _comodMain.Clone(Of clAccess.Site)(StoredAccess.Sites(ctr)), StoredAccess.Sites(ctr).Username, True) Then
                SiteName = StoredAccess.Sites(ctr).Username
            Else
                Return False
            End If
        End If

        ' Forms are visited from last to first because Close removes a form from OpenForms, which
        ' would shift the indices of the forms after it.
        For iForm As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            If Application.OpenForms(iForm).Text = StringTable.StringTable.GetMessageText(702676) Then
                Application.OpenForms(iForm).Close()
            End If
        Next

        Return True
    End Function

End Class
End Namespace
