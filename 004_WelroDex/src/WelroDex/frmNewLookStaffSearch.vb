Namespace WelroDex
Public Class frmNewLookStaffSearch
    ''' <summary>
    ''' Maps each username or site name that the user may see to the name shown in the result's
    ''' sitename column. It is cleared and rebuilt on every search.
    ''' </summary>
    Public UserSiteNames As SortedList(Of String, String) = New SortedList(Of String, String)
    ''' <summary>
    ''' Maps a site name to the value of its SeparatePayrollForMainSite. Rows from such a site can
    ''' then be labelled with that main site's name when this location is not the payroll bureau.
    ''' </summary>
    Public DummySiteNames As SortedList(Of String, String) = New SortedList(Of String, String)

    ''' <summary>
    ''' Unbinds the previous results and cuts the grid down to a single row.
    ''' </summary>
    Public Sub ResetGrid()
        grdStaff.DataSource = Nothing
        grdStaff.Rows.Count = 1
    End Sub

    ''' <summary>
    ''' Any change to the search text or to a name option discards the shown results, so the grid
    ''' never shows rows for criteria that are no longer entered.
    ''' </summary>
    Private Sub txtname_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtname.TextChanged
        ResetGrid()
    End Sub

    Private Sub nlchkFirstname_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles nlchkFirstname.CheckedChanged
        ResetGrid()
    End Sub

    Private Sub nlchkSurname_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles nlchkSurname.CheckedChanged
        ResetGrid()
    End Sub

    Private Sub nlchkSoundex_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles nlchkSoundex.CheckedChanged
        ResetGrid()
    End Sub

    Private Sub nbtSearch_Click(sender As System.Object, e As System.EventArgs) Handles nbtSearch.Click
        ResetGrid()
        DoSearch()
    End Sub


    ''' <summary>
    ''' Collects the usernames and site names the user may see, builds the query from the checked
    ''' options, and fetches rows through modSportal.Get_SportalTable. Each row gets a sitename,
    ''' then the rows are sorted and bound to the grid.
    ''' </summary>
    Public Sub DoSearch()
        Dim util As New Utils()

        Dim sa As New List(Of String)  '-DC000199-

        Dim sql As String

        Dim h As Integer
        Dim row As DataRow
        Dim Username As Object

        Dim i, k As Integer
        Dim sum As String

        Dim gr As NewFlexGrid

        ' The current user's own username goes into the list first. Later entries are added only
        ' if absent, so sa holds no duplicates.
        sa.Add(Cloud.Session.modSession.Username)  '-DC000199-

        UserSiteNames.Clear()
        DummySiteNames.Clear()

        'Get user sites names
        If UserSiteNames.Count = 0 Then
            UserSiteNames.Add(Cloud.Session.modSession.Username, _comodFiles.Access.MainSiteName)
        End If

        'Filter data to sites from access table that we have access to.
        For i = 0 To _comodFiles.Access.Sites.Count - 1
            ' A username already in sa is skipped, so the first entry for it sets its display
            ' name.
            If Not sa.Contains(_comodFiles.Access.Sites(i).Username) Then
                sa.Add(_comodFiles.Access.Sites(i).Username)  '-DC000199-
                UserSiteNames.Add(_comodFiles.Access.Sites(i).Username, _comodFiles.Access.Sites(i).Name)
            End If
        Next

        For k = 0 To _comodFiles.GarviDex.Sites.Count - 1
            ' A GarviDex site whose SiteName is already in sa is skipped here, so a name taken
            ' from the access list wins.
            If Not sa.Contains(_comodFiles.GarviDex.Sites(k).SiteName) Then
                sa.Add(_comodFiles.GarviDex.Sites(k).SiteName)  '-DC000199-
                If _comodFiles.GarviDex.Sites(k).SeparatePayrollForMainSite <> "" Then
                    If Not DummySiteNames.ContainsKey(_comodFiles.GarviDex.Sites(k).SiteName) Then
                        DummySiteNames.Add(_comodFiles.GarviDex.Sites(k).SiteName, _comodFiles.GarviDex.Sites(k).SeparatePayrollForMainSite)
                    End If
                End If
                UserSiteNames.Add(_comodFiles.GarviDex.Sites(k).SiteName, _comodFiles.GarviDex.Sites(k).FullSiteName)
            End If
        Next

        ' selValue is built from every entry in sa and later takes the place of @sites.
        Dim selValue As String = util.MakeSel(sa) '-DC000199-

        ' Trace with only Surname and Soundex checked: the text becomes "select * from sportal
        ' where ((surname like @name + '%' or dbo.fnSoundex(surname) = dbo.fnSoundex(@name)))",
        ' followed by the filters below.
        sql = "select * from sportal where ("

        If nlchkSurname.Checked Then
            sql &= "(surname like @name + '%'"
            If nlchkSoundex.Checked Then sql &= " or dbo.fnSoundex(surname) = dbo.fnSoundex(@name)"
            sql &= ")"
            ' " or " is added only when another name field follows, so the group never ends on a
            ' dangling or.
            If nlchkFirstname.Checked OrElse chkDisplayName.Checked Then sql &= " or "
        End If

        If nlchkFirstname.Checked Then
            sql &= "(givnames like @name + '%'"
            If nlchkSoundex.Checked Then sql &= " or dbo.fnSoundex(givnames) = dbo.fnSoundex(@name)"
            sql &= ")"
            If chkDisplayName.Checked Then sql &= " or "
        End If

        If chkDisplayName.Checked Then
            sql &= "(nominalname like @name + '%'"
            If nlchkSoundex.Checked Then sql &= " or dbo.fnSoundex(nominalname) = dbo.fnSoundex(@name)"
            sql &= ")"
        End If

        ' With no name field selected, nothing is searched, so no rows match.
        If Not (nlchkSurname.Checked OrElse nlchkFirstname.Checked OrElse chkDisplayName.Checked) Then sql &= "1=0"

        ' Closes the group of name conditions, so each following AND applies to the whole OR
        ' group.
        sql &= ")"

        If Not chkTerminated.Checked Then sql &= " AND Termdate IS NULL"

        ' At the payroll bureau of a centralised setup, rows with a non-empty separate_payroll are
        ' left out.
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            sql &= " AND ISNULL(separate_payroll, '') = ''"
        End If

        sql &= " AND username IN @sites"

        sql &= " ORDER BY givnames,surname"

        ' Replace swaps every @name, including those inside the soundex calls.
        sql = sql.Replace("@name", util.Squote(util.EscapeSql(txtname.Text.Trim())))
        sql = sql.Replace("@sites", selValue)

        Dim dt As DataTable
        dt = modSportal.Get_SportalTable(sql)

        If Not dt Is Nothing Then

            For h = 0 To dt.Rows.Count - 1
                row = dt.Rows(h)
                sum = ""

                Username = row("username")

                ' Outside the bureau in a centralised setup, a row from a site listed in
                ' DummySiteNames is looked up under its main site instead.
                If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                    If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                        If DummySiteNames.ContainsKey(CStr(Username)) Then
                            Username = DummySiteNames(CStr(Username))
                        End If
                    End If
                End If

                'Display site name...
                If UserSiteNames.ContainsKey(CStr(Username)) Then
                    sum = UserSiteNames(CStr(Username))
                Else
                    ' A username with no known display name falls back to the row's site_code.
                    sum = CStr(util.DBValue(row("site_code")))
                End If

                row("sitename") = sum  '-DC000199-
            Next

            If dt.Rows.Count > 0 Then
                ' Only reached with at least one row, because CopyToDataTable cannot build a table
                ' from an empty set.
                dt = dt.Select("", "sitename, givnames, surname").CopyToDataTable()
            Else
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No matching staff found.", MsgBoxStyle.OkOnly, Nothing)
            End If

            gr = grdStaff

            'Disable redraw, to speed up
            gr.Redraw = False
            gr.Cols.Fixed = 0
            gr.Cols.Frozen = 0

            ' The captions below look columns up by name, so they rely on these columns coming
            ' back from select *.
            gr.DataSource = dt

            gr.Cols("givnames").Caption = "First name"
            gr.Cols("surname").Caption = "Surname"
            gr.Cols("separate_payroll").Caption = "Separate payroll"
            gr.Cols("nominalname").Caption = "Display name"

            'Format location column
            gr.Cols("location").Caption = "Site"
            gr.Cols("empno").Caption = "Employee no"

            gr.Cols("separate_payroll").Visible = False
            ' The termdate column is visible only when terminated staff were included in the
            ' search.
            gr.Cols("termdate").Visible = chkTerminated.Checked

            If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    ' Outside the bureau in a centralised setup, the separate payroll column is
                    ' shown again.
                    gr.Cols("separate_payroll").Visible = True
                End If
            End If

            'Hide Search columns
            For Each col As C1.Win.C1FlexGrid.Column In gr.Cols
                ' Any column whose name starts with "search" is hidden.
                If col.Name.StartsWith("search") Then
                    col.Visible = False
                End If
            Next

            gr.AutoSizeCols()
            gr.AllowEditing = False
            gr.AutoSizeCols()
            gr.AutoSizeRows()
            ' Redraw is turned back on only after all sizing is done.
            gr.Redraw = True
            gr = Nothing

            ' Runs after binding and turns each stored "Y" or "N" into "Yes" or "No". Any other
            ' value is left as it is.
            For ii As Integer = 0 To grdStaff.Rows.Count - 1
                If grdStaff(ii, "separate_payroll") = "Y" Then
                    grdStaff(ii, "separate_payroll") = "Yes"
                ElseIf grdStaff(ii, "separate_payroll") = "N" Then
                    grdStaff(ii, "separate_payroll") = "No"
                End If
            Next

        Else
            ' When no table comes back, the grid is left unbound.
            grdStaff.DataSource = Nothing
        End If
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
End Namespace
