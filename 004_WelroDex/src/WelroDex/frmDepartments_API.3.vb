' Shows a grid with one row per non-terminated staff member and one checkbox column per
' department, where each box shows whether the department is in that member's site department
' list. CallShown does the full load: it reads user settings and staff, builds the header, fills
' the rows, sorts them, and ticks a department's header box when none of its staff boxes are
' unchecked. IsDirty is cleared on each load, and ConfirmAndCloseForm reads it. When the form is
' hosted inside another control rather than top-level, closing is cancelled and its maximum size
' is capped to the screen's working area.
Imports WelroDex.StaffUtilsv2_0._StaffListItem

Namespace WelroDex
Partial Public Class frmDepartments_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reset to False by every CallShown; when True, ConfirmAndCloseForm asks before closing.
    ''' </summary>
    Friend IsDirty As Boolean

    ''' <summary>
    ''' Passed to ReadUserSettingsAPI2_0 together with SessionUserSettings at the start of each
    ''' load.
    ''' </summary>
    Private GridUserSettings As ObsaTo.Core.UserSettings

    Private Sub HandleFormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs)

        ' An embedded form can't be closed this way, so a close request is cancelled instead.
        If (Not Me.TopLevel) Then
            e.Cancel = True
        End If

    End Sub

    Private Sub FitToScreenSize(sender As Object, e As System.EventArgs)

        If (Not Me.TopLevel) Then
            Me.MaximumSize() = New System.Drawing.Point(Screen.FromControl(Me).WorkingArea.Width, Screen.FromControl(Me).WorkingArea.Height)
        End If

    End Sub

    ''' <summary>
    ''' The designer path is skipped, so CallShown's settings and staff reads only run at run time.
    ''' </summary>
    Friend Sub ReloadDepartmentRows(sender As Object, e As System.EventArgs)

        If (Not Me.DesignMode) Then
            Me.CallShown()
        End If

    End Sub

    Protected Overridable Sub CallShown()

        Dim j As Integer
        Dim i As Integer
        Dim iCol As Integer

        Dim bDoRowCheck As Boolean
        Dim bLocIsPayrollBureau As Boolean

        Dim st As clStaff = Nothing
        Dim bDeptFound As Boolean
        Dim sts As clStaffExt = Nothing

        If (Not Me.TopLevel) Then
            Me.MaximumSize() = New System.Drawing.Point(Screen.FromControl(Me).WorkingArea.Width, Screen.FromControl(Me).WorkingArea.Height)
        End If

        Me.IsDirty = False

        bLocIsPayrollBureau = (_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau)

        ' If either read fails, the form closes and the load stops before any grid setup.
        If (Not _comodSerialise.ReadUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, SessionUserSettings, GridUserSettings, True, bLocIsPayrollBureau)) Then
            Me.Close()
            Return
        End If

        Me.PopulateDepartmentList()

        st = Nothing
        bDeptFound = False
        sts = Nothing
        If (_comodSerialise.ReadStaff(Me, gbUsingSiteLevelDepartments, False, _comodFiles.GarviDex.Sites(0).SiteName,
            st,
            AllStaff,
            DisplayedStaff,
            False,
            False,
            bDeptFound,
            True,
            True,
            False,
            True,
            sts,
            False
            ) = False) Then
            Me.Close()
            Return
        End If

        ' Column 0 holds the hidden staff code. The name and pay group follow the fixed column
        ' count, so with one fixed column they land in columns 1 and 2.
        Me.ColumnIndex = 0
        Me.SortColumnIndex = Me.fgMain.Cols.Fixed
        Me.PayGroupColumnIndex = Me.fgMain.Cols.Fixed + 1

        Me.BuildGridHeader()

        ' Terminated staff get no row, so they never affect the header tick test below.
        For i = 0 To DisplayedStaff.Items.Count - 1
            If (modAPIStaffListItem.IsTerminated(DisplayedStaff.Items(i))) Then
                Continue For
            End If

            Call Me.FillStaffRow(DisplayedStaff.Items(i))
        Next

        Me.fgMain.AutoSizeCols()
        Me.fgMain.Sort(C1.Win.C1FlexGrid.SortFlags.UseColSort, Me.SortColumnIndex)

        '// Tick a department's header when every staff row is ticked
        For iCol = Me.CheckColumnOffset To Me.fgMain.Cols.Count - 1

            bDoRowCheck = True

            For j = Me.fgMain.Rows.Fixed To Me.fgMain.Rows.Count - 1
                If (Me.fgMain.GetCellCheck(j, iCol) = C1.Win.C1FlexGrid.CheckEnum.Unchecked) Then
                    bDoRowCheck = False
                    Exit For
                End If
            Next

            If (bDoRowCheck) Then
                Me.fgMain.SetCellCheck(Me.CheckRowIndex, iCol, C1.Win.C1FlexGrid.CheckEnum.Checked)
            End If
        Next

        If (_comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ROSTER_BY_DEPARTMENT) Then
            Me.fgMain.Enabled = True
        Else
            ' Outside roster-by-department mode, whether the grid is enabled follows
            ' chkRosterByDept(False).
            Me.fgMain.Enabled = Me.chkRosterByDept(False)
        End If

        If (AppSettings.ControlHelpers.CaptureInProgress) Then
            FontApplier.GridStyler.ApplyGridStyle(Me, Me.fgMain, Me.Font, 12.0F)
        End If

        ' Editing is allowed for admins, or for users who lack the DENY_ASSIGN_STAFF_DEPT
        ' restriction.
        Me.fgMain.AllowEditing = (_comodFiles.Access.IsAdmin() OrElse Not _comodFiles.Access.Allowed(enumUserPerm.DENY_ASSIGN_STAFF_DEPT))

        ' The image panel shows only when department images are on and staff are prompted for a
        ' department at clock-on. Every other combination hides it.
        If (Not _comodFiles.GarviDex.Custom.UseDeptImages) Then
            Me.pnlImage.Visible = False
            Return
        End If

        If (_comodFiles.SiteSettings.PromptForDeptAtClockon = True) Then
            Me.pnlImage.Visible = True
            Return
        End If

        Me.pnlImage.Visible = False

    End Sub

    Private Sub FillStaffRow(ByVal st As ObsaTo.Core.StaffListItem)

        Dim j As Integer
        Dim colnum As Integer
        Dim rw As C1.Win.C1FlexGrid.Row

        rw = Me.fgMain.AddItem("")

        ' AddItem appends at the end; the order is fixed later by the sort on the name column.
        rw(Me.ColumnIndex) = st.Code

        rw(Me.SortColumnIndex) = modAPIStaffListItem.FullName(Cloud.Session.modSession.Username, st, Not _comodFiles.LocOpts.ShowSurnameLast, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)

        '// Download staff's paygroup to grid.
        rw(Me.PayGroupColumnIndex) = st.PayGroup

        ' Department j goes to column j + CheckColumnOffset, matching BuildGridHeader. With an
        ' offset of 3, department 0 is column 3. Membership is matched by department name.
        For j = 0 To _comodFiles.Depts.Items.Count - 1
            colnum = j + Me.CheckColumnOffset
            rw(colnum) = st.SiteInfo(Cloud.Session.modSession.Username).Departments.Contains(_comodFiles.Depts.Items(j).Name)
        Next

    End Sub

    Private Sub BuildGridHeader()

        Dim j As Integer
        Dim colnum As Integer
        Dim strStKey As String
        Dim col As C1.Win.C1FlexGrid.Column
        Dim rw As C1.Win.C1FlexGrid.Row

        With Me.fgMain
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Spill
            ' This gives exactly one column per department after the leading columns, so 4
            ' departments with an offset of 3 make 7 columns.
            .Cols.Count = _comodFiles.Depts.Items.Count + Me.CheckColumnOffset
            .Cols.Frozen = 2
            .Cols.Fixed = 1
            .Rows.Count = 2
            ' Two fixed rows: CheckRowIndex holds the department tick boxes, which start Unchecked
            ' until CallShown ticks them.
            .Rows.Fixed = 2

            col = .Cols(Me.ColumnIndex)
            col.DataType = GetType(String)
            col.Name = ("")
            col.Caption = ("")
            col.AllowEditing = False
            col.Visible = False

            col = .Cols(Me.SortColumnIndex)
            col.DataType = GetType(String)
            col.Name = ("")
            col.Caption = ("")
            col.AllowEditing = False
            col.Sort = C1.Win.C1FlexGrid.SortFlags.Ascending

            col = .Cols(Me.PayGroupColumnIndex)
            col.DataType = GetType(String)
            col.Name = ("")
            col.Caption = ("")
            col.AllowEditing = False
            col.Sort = C1.Win.C1FlexGrid.SortFlags.Ascending

            rw = .Rows(Me.CheckRowIndex)
            rw(Me.SortColumnIndex) = ("")
            rw(Me.PayGroupColumnIndex) = ("")
            rw.AllowMerging = True

            For j = 0 To _comodFiles.Depts.Items.Count - 1
                colnum = j + Me.CheckColumnOffset
                .Cols(colnum).Name = _comodFiles.Depts.Items(j).Name
                .Cols(colnum).Caption = _comodFiles.Depts.Items(j).Name
                .Cols(colnum).DataType = GetType(Boolean)
                .SetCellCheck(Me.CheckRowIndex, colnum, C1.Win.C1FlexGrid.CheckEnum.Unchecked)
            Next

            strStKey = ("")
            ' The new style is based on the Frozen style, made bold and centred, and applied only
            ' to the check row.
            With .Styles.Add(strStKey, .Styles.Frozen)
                .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                .ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
                .Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
            End With

            .Rows(Me.CheckRowIndex).Style = .Styles(strStKey)
        End With

    End Sub

    Friend Sub ConfirmAndCloseForm(sender As Object, e As System.EventArgs) Handles btnCancel.Click

        If (Me.IsDirty) Then
            ' The No button is the default, and anything but Yes leaves the form open with its
            ' unsaved state.
            If (MessageDialogs.MessageBoxCompat.ShowMessage(Me, (""), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.Yes) Then
                Return
            End If
        End If

        Me.Close()

    End Sub

End Class
End Namespace
