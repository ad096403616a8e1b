' Loads two department grids on the leave-request restrictions form from site-scoped tables
' fetched through modSportal: one grid for notification emails and one for per-department counts.
' Both loaders first match the department wrapper panels' visibility to _comodFiles.Depts.Use, and
' they return after ShowDeptInfo(False) when departments are off. Each then merges the fetched
' rows with the configured department list. It adds a default row for each department that has no
' fetched row, drops rows whose department FindDepartmentIndex cannot find, and binds the result
' with DataUtils.LoadC1FromDataSource.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
    Partial Public Class frmSportalLeaveRequestRestrictions
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' As a Boolean field it starts False, and while False it both hides and locks one email
        ''' column in grdEmailNotifications.
        ''' </summary>
        Private EditAccess As Boolean

        Public Sub LoadEmailDepts()
            Dim depts_dr As DataTable
            Dim t As DataTable
            Dim item, dept, kind, email As String
            Dim i, ii As Integer
            Dim r, row_template As DataRow
            Dim found() As DataRow

            CType(FetchDeptLimitsWrapper(Me), Control).Visible = _comodFiles.Depts.Use
            pnlDeptEmailsWrapper.Visible = _comodFiles.Depts.Use
            If Not _comodFiles.Depts.Use Then
                ShowDeptInfo(False)
                Exit Sub
            End If
            ShowDeptInfo(True)

            ' The query is built by concatenating fragments, with the site code escaped and
            ' single-quoted so that only this site's rows come back.
            depts_dr = modSportal.Get_SportalTable(CStr(ResolveIndexedObject(800068)) & CStr(ResolveIndexedObject(63856)) & DataUtils.Squote(DataUtils.EscapeSql(modSportal.SiteCodeForSportal())) & CStr(ResolveIndexedObject(800410)) & CStr(ResolveIndexedObject(800500)))

            t = New DataTable
            t.Columns.Add(StringTable.StringTable.GetMessageText(43298))
            t.Columns.Add(StringTable.StringTable.GetMessageText(44968))
            t.Columns.Add(CStr(ResolveIndexedObject(800544)))
            t.Columns.Add(StringTable.StringTable.GetMessageText(800602))

            ' The loop runs backwards so that RemoveAt never shifts a row that has not been
            ' visited yet.
            For ii = depts_dr.Rows.Count - 1 To 0 Step -1
                item = CStr(depts_dr.Rows(ii)(CStr(ResolveIndexedObject(44968))))
                ' Rows for departments not in GarviDex.Departments are dropped here, before any of
                ' them reach t or the grid.
                If FindDepartmentIndex(_comodFiles.GarviDex.Departments, item) < 0 Then
                    depts_dr.Rows.RemoveAt(ii)
                End If
            Next

            ' Every configured department with no fetched row gets a blank row in t, so it still
            ' shows in the grid. For example, with departments A, B and C and fetched rows only
            ' for A, t gets blank rows for B and C here, and A is added by the next loop.
            For i = 0 To _comodFiles.Depts.Items.Count - 1
                dept = _comodFiles.Depts.Items(i).Name
                If depts_dr.Select(StringTable.StringTable.GetMessageText(800674) & DataUtils.Squote(DataUtils.EscapeSql(dept))).Length = 0 Then
                    row_template = t.NewRow
                    row_template(CStr(ResolveIndexedObject(46634))) = modSportal.SiteCodeForSportal()
                    row_template(CStr(ResolveIndexedObject(44968))) = dept
                    row_template(CStr(ResolveIndexedObject(800544))) = ""
                    row_template(StringTable.StringTable.GetMessageText(800602)) = ""
                    t.Rows.Add(row_template)
                End If
            Next

            ' Each fetched row is merged into t by department, reusing an existing row or
            ' appending a new one. The kind, compared case-insensitively, decides which of the two
            ' email columns receives the email, and any other kind leaves both untouched. Two
            ' fetched rows for one department with different kinds therefore fill both columns of
            ' a single t row.
            For ii = 0 To depts_dr.Rows.Count - 1
                dept = depts_dr.Rows(ii)(StringTable.StringTable.GetMessageText(44968)).ToString()
                kind = depts_dr.Rows(ii)(CStr(ResolveIndexedObject(44992))).ToString()
                email = CStr(DataUtils.DBValue(depts_dr.Rows(ii)(CStr(ResolveIndexedObject(45014)))))
                found = t.Select(CStr(ResolveIndexedObject(800674)) & DataUtils.Squote(DataUtils.EscapeSql(dept)))
                If found.Length <> 0 Then
                    r = found(0)
                Else
                    r = t.NewRow
                    t.Rows.Add(r)
                End If
                r(StringTable.StringTable.GetMessageText(44968)) = dept
                r(StringTable.StringTable.GetMessageText(46634)) = depts_dr.Rows(ii)(CStr(ResolveIndexedObject(43298)))
                If kind.ToUpper() = CStr(ResolveIndexedObject(78944)).ToUpper() Then
                    r(CStr(ResolveIndexedObject(800544))) = email
                ElseIf kind.ToUpper() = CStr(ResolveIndexedObject(509984)).ToUpper() Then
                    r(StringTable.StringTable.GetMessageText(800602)) = email
                End If
            Next

            ' CopyToDataTable throws when the selection has no rows, so the empty Catch keeps the
            ' unsorted, empty t in that case.
            Try
                t = t.Select("", CStr(ResolveIndexedObject(44968))).CopyToDataTable()
            Catch ex As Exception
            End Try

            DataUtils.LoadC1FromDataSource(Me, grdEmailNotifications, t, False)
            ' Each email column's visibility follows the same flag that later decides whether it
            ' can be edited.
            grdEmailNotifications.Cols(StringTable.StringTable.GetMessageText(800544)).Visible = SiteUsingLeave
            grdEmailNotifications.Cols(CStr(ResolveIndexedObject(800602))).Visible = EditAccess
            grdEmailNotifications.Cols(CStr(ResolveIndexedObject(528106))).Visible = False

            ' All columns are locked first, and then only the two email columns are reopened.
            ' Swapping these steps would leave those columns locked.
            For ii = 0 To grdEmailNotifications.Cols.Count - 1
                grdEmailNotifications.Cols(ii).AllowEditing = False
            Next

            grdEmailNotifications.Cols(StringTable.StringTable.GetMessageText(800544)).AllowEditing = SiteUsingLeave
            grdEmailNotifications.Cols(StringTable.StringTable.GetMessageText(800602)).AllowEditing = EditAccess

            Me.Cursor = Cursors.Default
            Cursor = Cursors.Default
        End Sub

        ''' <summary>
        ''' Unlike LoadEmailDepts, this method merges placeholders straight into the fetched table
        ''' rs and filters against Depts.Items rather than GarviDex.Departments.
        ''' </summary>
        Public Sub LoadLeaveCountRestrictions()
            Dim rs As DataTable
            Dim item, dept As String
            Dim i, ii As Integer
            Dim row_template As DataRow

            CType(FetchDeptLimitsWrapper(Me), Control).Visible = _comodFiles.Depts.Use
            pnlDeptEmailsWrapper.Visible = _comodFiles.Depts.Use
            If Not _comodFiles.Depts.Use Then
                ShowDeptInfo(False)
                Exit Sub
            End If
            ShowDeptInfo(True)

            rs = modSportal.Get_SportalTable(CStr(ResolveIndexedObject(800704)) & CStr(ResolveIndexedObject(63856)) & DataUtils.Squote(DataUtils.EscapeSql(modSportal.SiteCodeForSportal())))
            ' The checkbox is set from stored rows only, because this happens before any
            ' placeholder rows are added. The toggle handler is then called directly so that
            ' whatever it derives from the checkbox follows the loaded value.
            CType(GetChkUseDeptLimits(Me), uctGroupCheck)(False) = (rs.Rows.Count <> 0)
            OnMaxCountsGroupToggled(Nothing, Nothing)

            ' Missing departments get a placeholder row with the site code and a numeric field set
            ' to 0.
            For i = 0 To _comodFiles.Depts.Items.Count - 1
                dept = _comodFiles.Depts.Items(i).Name
                If rs.Select(StringTable.StringTable.GetMessageText(800674) & DataUtils.Squote(DataUtils.EscapeSql(dept))).Length = 0 Then
                    row_template = rs.NewRow
                    row_template(StringTable.StringTable.GetMessageText(46634)) = modSportal.SiteCodeForSportal()
                    row_template(CStr(ResolveIndexedObject(44968))) = dept
                    row_template(CStr(ResolveIndexedObject(801002))) = 0
                    rs.Rows.Add(row_template)
                End If
            Next

            ' Removal runs after placeholders are added. Those placeholders come from Depts.Items
            ' and always survive, so only stored rows for departments no longer in that list are
            ' dropped.
            For ii = rs.Rows.Count - 1 To 0 Step -1
                item = rs.Rows(ii)(StringTable.StringTable.GetMessageText(44968)).ToString()
                If FindDepartmentIndex(_comodFiles.Depts.Items, item) < 0 Then
                    rs.Rows.RemoveAt(ii)
                End If
            Next

            DataUtils.LoadC1FromDataSource(Me, grdDeptLimits, rs, True)
            CType(FetchDeptLimitsGrid(Me), C1FlexGridBase).Cols(StringTable.StringTable.GetMessageText(46634)).Visible = False
            ' Only the department column is locked, so the remaining visible columns stay
            ' editable.
            grdDeptLimits.Cols(CStr(ResolveIndexedObject(44968))).AllowEditing = False
        End Sub

    End Class
End Namespace
