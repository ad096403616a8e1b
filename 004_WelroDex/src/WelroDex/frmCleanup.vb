' Lets the user pick sites and cleanup tasks, then runs one clCleanup job per chosen site on
' worker threads and shows progress per site in a second grid. On load, LoadSites builds the site
' table, keeps only rows whose site is the app user, a GarviDex site or an Access username, stores
' a key and secret on each row and fills Sitenames. btnGo_Click builds a job per checked row,
' wires its UpdateInfo and DeptCheck events to UpdateGrid and DeptCheck, and waits for the thread
' runner. UpdateGrid looks each site code up in Sitenames, so LoadSites must have run first.
Namespace WelroDex
Public Class frmCleanup

    Public DT As DataTable

    Public Sitenames As New SortedList(Of String, String)

    Private Sub frmCleanup_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        LoadSites()


    End Sub

    Sub LoadSites()

        ' Cuts both grids back to their first row, which clears any data rows from an earlier
        ' load.
        grdSites.Rows.Count = 1
        grdProcessing.Rows.Count = 1

        ' These are only defaults; each kept row gets its own pair in the loop below.
        Dim akey As String = _comodFiles.AppCredentials.APIKey
        Dim bsecret As String = _comodFiles.AppCredentials.APISecret

        Dim i As Integer
        Dim j As Integer

        Dim x As Integer

        Dim strAuth As String

        Dim dr As Object

        Dim NewSites As New List(Of String)

        Dim AccessUsers As New List(Of String)

        Dim usearr As New List(Of String)

        ' Seeding the list with the app username keeps a row whose Site equals that name.
        NewSites.Add(_comodFiles.AppCredentials.Username)

        For i = 0 To _comodFiles.GarviDex.Sites.Count - 1
            If NewSites.Contains(_comodFiles.GarviDex.Sites(i).SiteName) = True Then
            Else
                NewSites.Add(_comodFiles.GarviDex.Sites(i).SiteName)
            End If
        Next

        ' Only the first entry for each username counts, and usearr stays index-aligned with
        ' AccessUsers, holding that user's key and secret joined by "/".
        For j = 0 To _comodFiles.Access.Sites.Count - 1
            If AccessUsers.Contains(_comodFiles.Access.Sites(j).Username) = True Then
            Else
                AccessUsers.Add(_comodFiles.Access.Sites(j).Username)
                usearr.Add(_comodFiles.Access.Sites(j).APIKey & "/" & _comodFiles.Access.Sites(j).APISecret)
            End If
        Next

        Dim Clean As New clCleanup()

        DT = Clean.SitesToProcess

        ' Walks backwards so RemoveAt(j) cannot shift rows that have not been visited yet.
        For j = DT.Rows.Count - 1 To 0 Step -1
            strAuth = DT.Rows(j).Item("Site")

            ' A site found in both lists takes the Access pair, and a site found only in NewSites
            ' keeps the app pair.
            If NewSites.Contains(strAuth) = True OrElse AccessUsers.Contains(strAuth) = True Then
                akey = _comodFiles.AppCredentials.APIKey
                bsecret = _comodFiles.AppCredentials.APISecret
                If AccessUsers.Contains(strAuth) = True Then
                    x = AccessUsers.IndexOf(strAuth)

                    ' Recovers the pair by splitting the joined string on "/" and taking parts 0
                    ' and 1.
                    akey = usearr(x).Split("/")(0)
                    bsecret = usearr(x).Split("/")(1)

                End If
                ' KEY and SECRET are per-site values read later by btnGo_Click, while APIKey and
                ' APISecret always hold the app's own pair.
                DT.Rows(j).Item("KEY") = akey
                DT.Rows(j).Item("SECRET") = bsecret
                DT.Rows(j).Item("APIKey") = _comodFiles.AppCredentials.APIKey
                DT.Rows(j).Item("APISecret") = _comodFiles.AppCredentials.APISecret
            Else
                DT.Rows.RemoveAt(j)
            End If
        Next

        ' Keyed by column 2 with column 1 as the value; SortedList.Add throws if the same key
        ' appears twice.
        For Each dr In DT.Rows
            Sitenames.Add(dr(2), dr(1))
        Next


        With grdSites
            .Cols.Fixed = 0
            .Cols.Frozen = 1

            .DataSource = DT

            .AutoSizeCols()

        End With

        ' Only the four base columns are set here; UpdateGrid adds the rest as results arrive.
        With grdProcessing
            .Cols.Count = 4
            .Cols(0).Name = "Site"
            .Cols(0).Caption = "Site"
            .Cols(1).Name = "SubHead"
            .Cols(1).Caption = "SubHead"
            .Cols(2).Name = "StartTime"
            .Cols(2).Caption = "StartTime"
            .Cols(3).Name = "RowCount"
            .Cols(3).Caption = "RowCount"
        End With

    End Sub


    Private Sub btnGo_Click(sender As Object, e As EventArgs) Handles btnGo.Click

        Dim AselectedSites As List(Of C1.Win.C1FlexGrid.Row)
        Dim r As C1.Win.C1FlexGrid.Row
        Dim x As Integer
        Dim s As List(Of clCleanup.eFixThese)
        Dim th As Integer
        Dim SubName As String
        Dim strSite As String
        Dim SiteDT As String
        Dim ThisCleanup As clCleanup

        Dim DT As Utils.clThreadRunner(Of clCleanup)

        ' Collects the rows whose Sel cell is True; an empty result starts no jobs.
        AselectedSites = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdSites, "Sel", True)

        ' Cuts the progress grid back to its first row so a second run starts with empty lines.
        With grdProcessing
            .Cols.Count = 4
            .Cols(0).Name = "Site"
            .Cols(0).Caption = "Site"
            .Cols(1).Name = "SubHead"
            .Cols(1).Caption = "SubHead"
            .Cols(2).Name = "StartTime"
            .Cols(2).Caption = "StartTime"
            .Cols(3).Name = "RowCount"
            .Cols(3).Caption = "RowCount"
            .Rows.Count = 1
        End With


        DT = New Utils.clThreadRunner(Of clCleanup)
        ' CInt throws if the thread count box does not hold a number.
        th = CInt(txtThreadCount.Text)

        ' The same task list instance is passed to every job created below.
        s = New List(Of clCleanup.eFixThese)

        If chkDeptsMissingInStaff.Checked = True Then
            s.Add(clCleanup.eFixThese.MissingDeptsInStaff)
        End If

        If chkTrimQualifications.Checked = True Then

            s.Add(clCleanup.eFixThese.TrimQualifications)

        End If

        If chkTrimRosters.Checked = True Then
            s.Add(clCleanup.eFixThese.TrimRosters)
        End If

        If chkTrimTimesheets.Checked = True Then
            s.Add(clCleanup.eFixThese.TrimTimeSheets)

        End If


        If chkTrimPayGroups.Checked = True Then
            s.Add(clCleanup.eFixThese.TrimRolesInAward)
        End If

        If chkTrimClockTimes.Checked = True Then
            s.Add(clCleanup.eFixThese.TrimClocktimes)
        End If

        For Each r In AselectedSites
            ' The KEY and SECRET columns filled in LoadSites become the second and third
            ' constructor arguments.
            strSite = r.Item("Site")
            SubName = r.Item("KEY")
            SiteDT = r.Item("SECRET")

            ThisCleanup = New clCleanup(strSite, SubName, SiteDT, chkCheckOnly.Checked, s)
            AddHandler ThisCleanup.UpdateInfo, AddressOf UpdateGrid
            AddHandler ThisCleanup.DeptCheck, AddressOf DeptCheck

            ' Each job is registered under the site code followed by "/", with DoCleanup as its
            ' work method.
            DT.Add(strSite & "/", ThisCleanup,
                  AddressOf ThisCleanup.DoCleanup)
        Next

        DT.Startthreads(th)


        ' Pumps messages while waiting, so the form stays responsive and UpdateGrid calls
        ' marshalled with Invoke can run.
        Do While DT.RunnerState <> Utils.clThreadRunner(Of clCleanup).eRunnerstate.Finished
            x = DT.RunnerState
            Application.DoEvents()
        Loop

        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Complete", MsgBoxStyle.OkOnly, Nothing)

    End Sub

    ''' <summary>
    ''' Handles the DeptCheck event. It writes the staff-to-department map for one site to a JSON
    ''' file with a readable listing appended, then reports the counts to the progress grid.
    ''' </summary>
    Sub DeptCheck(SiteCode As String, Item As SortedList(Of String, String), Staff As ObsaTo.Core.StaffList)

        Dim s As String
        Dim util As New Utils()

        Const cFile As String = "StaffMissingDepts\"

        ' Ensures the directory for the relative path exists before any file is written into it.
        util.EnsureDir(cFile, True)


        Dim js As String

        Dim l, cnt As Integer
        ' Nothing is written or reported when no staff code is listed.
        If Item.Count > 0 Then
            js = JSONUtils.JSON_Serialise(Item)

            s = cFile & SiteCode & "-MissingInStaff.json"

            l = Item.Count
            cnt = 0

            Dim Depts As New List(Of String)

            ' Counts distinct department names across all values; for example, "A,B" and "B,C"
            ' give three.
            For Each i In Item.Values

                Dim Multiples As List(Of String) = i.Split(",").ToList
                For j = 0 To Multiples.Count - 1
                    If Depts.Contains(Multiples(j)) = True Then

                    Else
                        Depts.Add(Multiples(j))
                    End If
                Next

            Next

            Dim Display As String = ""
            For i = 0 To Staff.Items.Count - 1

                Dim stf As ObsaTo.Core.StaffListItem
                stf = Staff.Items(i)

                ' Adds a line for each listed staff member, such as "Jo,Smith,TERMED!A,B", where
                ' the termination mark is empty for staff who have not been terminated.
                If Item.ContainsKey(stf.Code) = True Then
                    Display = Display & stf.FirstName & "," & stf.Surname & "," & If(stf.TerminationDate.Set = True, "TERMED!", "")
                    Display = Display & Item(stf.Code) & vbCrLf

                End If

            Next

            js = js & vbCrLf & Display
            cnt = Depts.Count

            ' Passing False overwrites any earlier file for this site.
            My.Computer.FileSystem.WriteAllText(s, js, False)

            ' Doing is the number of staff codes and Changed is the distinct department count,
            ' shown by UpdateGrid as "Doing/Changed".
            UpdateGrid(SiteCode, clCleanup.cConst.enFiles.Staff, clCleanup.cConst.enFiles.MissingDepts, Now(), Now(), l,
                       0, cnt)

        End If

    End Sub

    Sub UpdateGrid(SiteCode As String, Base As clCleanup.cConst.enFiles, SubA As clCleanup.cConst.enFiles, StartTime As Date, EndTime As Date, Doing As Integer, ToDo As Integer, Changed As Integer)

        ' When called from a worker thread, it re-runs itself on the UI thread with the same
        ' arguments and returns.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String, clCleanup.cConst.enFiles, clCleanup.cConst.enFiles, Date, Date, Integer, Integer, Integer)(AddressOf UpdateGrid),
                      SiteCode, Base, SubA, StartTime, EndTime, Doing, ToDo, Changed)
            Return
        End If

        SyncLock grdProcessing
            Dim g As C1.Win.C1FlexGrid.C1FlexGrid
            g = grdProcessing
            Dim ss As Integer
            Dim Site As String
            Dim r As C1.Win.C1FlexGrid.Row

            g.Redraw = False

            ' SiteName and EndTime are added the first time they are needed.
            For Each cn As String In New String() {"SiteName", "EndTime"}
                If g.Cols.Contains(cn) = False Then
                    Dim InfoCol As C1.Win.C1FlexGrid.Column = g.Cols.Add
                    InfoCol.Name = cn
                    InfoCol.Caption = cn
                End If
            Next

            'Adds the column for this file and sub item if the grid does not have it yet
            If g.Cols.Contains(Base.ToString + "," + SubA.ToString) = False Then
                Dim NewCol As C1.Win.C1FlexGrid.Column = g.Cols.Add
                NewCol.Name = Base.ToString + "," + SubA.ToString
                NewCol.Caption = NewCol.Name
            End If

            'Finds this site's line in the grid, or adds a new line if there is none
            Dim Firstline As Boolean = False

            ' Searches column 0 from row 1 for an exact, case-insensitive match of the site code,
            ' and gives -1 when there is none.
            ss = g.FindRow(SiteCode, 1, 0, False, True, False)
            If ss < 0 Then
                g.AddItem("")
                ss = g.Rows.Count - 1
                Firstline = True
            End If

            Site = Sitenames(SiteCode)
            r = g.Rows(ss)
            r("Site") = SiteCode
            r("SiteName") = Site

            ' StartTime is written only when the line is created, so later updates keep the first
            ' start time.
            If Firstline = True Then
                r("StartTime") = StartTime.ToString("HH:mm:ss")
            End If
            r("EndTime") = EndTime.ToString("HH:mm:ss")

            If SubA = clCleanup.cConst.enFiles.MissingDepts Then
                r(Base.ToString + "," + SubA.ToString) = Doing.ToString + "/" + Changed.ToString
            Else
                r(Base.ToString + "," + SubA.ToString) = Doing.ToString + "/" + ToDo.ToString + "/" + Changed.ToString
            End If

            g.AutoSizeCols()
            g.Redraw = True
            Application.DoEvents()

            g = Nothing
        End SyncLock

    End Sub

    Private Sub chkSelAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelAll.CheckedChanged

        Dim i As Integer

        ' The Sel column only exists if the bound table has one, and the loop starts at 1 to skip
        ' the header row.
        If grdSites.Cols.Contains("Sel") Then
            For i = 1 To grdSites.Rows.Count - 1
                With grdSites
                    .Item(i, "Sel") = chkSelAll.Checked
                End With
            Next
        End If
    End Sub


End Class
End Namespace
