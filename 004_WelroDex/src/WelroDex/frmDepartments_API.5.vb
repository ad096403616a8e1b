' Saves the departments edited on this form and adds new ones. SyncDepartmentsToSettings rebuilds
' the Depts collection from the lvwDepartments rows, keeps each department's linked roles and
' image by matching its name, and writes the collection into terminalSettings. It then copies each
' staff row's ticked department columns in fgMain back onto DisplayedStaff and serialises the
' staff. OnCreateDepartmentClick appends a list row and an fgMain check column for each new
' department. The sync reads department i's tick from grid column i plus CheckColumnOffset, so
' list rows and grid columns must be added in the same order.
Imports ObsaTo.Core
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmDepartments_API
    Inherits System.Windows.Forms.Form

#Region " Module Level Variables "

    ''' <summary>
    ''' Receives the rebuilt department list through ConvertFromclDepartments in
    ''' SyncDepartmentsToSettings.
    ''' </summary>
    Private terminalSettings As UserSettings    'User settings for this user / terminal.

#End Region

#Region " Save Changes to Depts "

    ''' <summary>
    ''' Rebuilds departments only when they are not centrally controlled. With ALLOW_SETUP_AT_SITE
    ''' the list is rebuilt from the listview; with ROSTER_BY_DEPARTMENT the existing list is
    ''' written to settings unchanged. Staff department ticks are written back and staff serialised
    ''' in every case.
    ''' </summary>
    Private Sub SyncDepartmentsToSettings()
        'Pay Rates / Roles ....
        Dim deptRates As SortedList(Of String, List(Of String))
        Dim deptImages As SortedList(Of String, String)

        Dim ratioColumn As Integer
        Dim maxHoursColumn As Integer
        Dim row As Integer
        Dim col As Integer
        Dim itemIndex As Integer
        Dim item As ListViewItem

        Dim myobJob As String
        Dim parallelMyobJob As String
        Dim ratio As Integer
        Dim maxHours As Single
        Dim tagKey As String
        Dim tagValue As String

        Dim gridRow As Integer
        Dim staffDepts As APIUnorderedUniqueList(Of String)
        Dim staffKey As String
        Dim homeDept As String
        Dim homeDeptChecked As Boolean
        Dim staffIndex As Integer
        Dim deptIndex As Integer

        If Not _comodFiles.Depts.CentralControl Then

            If _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE Then

                'GATHER PAY RATES + IMAGES
                deptRates = New SortedList(Of String, List(Of String))
                deptImages = New SortedList(Of String, String)

                ' Roles and images are saved by name before Items.Clear(), because the listview
                ' rows carry neither; SortedList.Add throws if two departments share a name.
                For row = 0 To _comodFiles.Depts.Items.Count - 1
                    deptRates.Add(_comodFiles.Depts.Items(row).Name, New List(Of String))
                    deptRates.Item(_comodFiles.Depts.Items(row).Name).AddRange(_comodFiles.Depts.Items(row).LinkedRoles)
                    deptImages.Add(_comodFiles.Depts.Items(row).Name, _comodFiles.Depts.Items(row).Image64bit)
                Next

                ' Depts.Add below appends to this emptied list, so the final order follows the
                ' listview rows.
                _comodFiles.Depts.Items.Clear()

                'Find the right columns in the lvwDepartments listview
                ratioColumn = -1
                ' Columns are found by header text; -1 means the header is absent, and the
                ' matching value then stays 0.
                maxHoursColumn = -1
                For col = 0 To Me.lvwDepartments.Columns.Count - 1
                    If Me.lvwDepartments.Columns(col).Text = "UNREADABLE_326802" Then
                        ratioColumn = col
                    ElseIf Me.lvwDepartments.Columns(col).Text = "UNREADABLE_326816" Then
                        maxHoursColumn = col
                    End If
                Next

                'Each Item = one department.
                For itemIndex = 0 To Me.lvwDepartments.Items.Count - 1
                    item = Me.lvwDepartments.Items(itemIndex)

                    myobJob = ""
                    If Me.IncludeMyobJobColumn Then
                        myobJob = item.SubItems(1).Text
                    End If

                    parallelMyobJob = ""
                    If Me.IncludeParallelMyobColumn Then
                        ' SubItems(0) is the department name, so the first optional column is 1;
                        ' with the job column shown, the parallel column is 2.
                        parallelMyobJob = item.SubItems(If(Me.IncludeMyobJobColumn, 2, 1)).Text
                    End If

                    ratio = 0
                    If _comodFiles.GarviDex.ShowRatios AndAlso Not _comodFiles.Depts.CentralControl AndAlso ratioColumn <> -1 Then
                        ' CInt throws on non-numeric text and uses banker's rounding, so "2.5"
                        ' becomes 2.
                        ratio = CInt(item.SubItems(ratioColumn).Text)
                    End If

                    maxHours = 0
                    If _comodFiles.GlobalSettings.Roster.EnableAlertForMaxDeptHours AndAlso Not _comodFiles.Depts.CentralControl AndAlso maxHoursColumn <> -1 Then
                        maxHours = CSng(item.SubItems(maxHoursColumn).Text)
                    End If

                    tagKey = ""
                    tagValue = ""
                    If item.Tag <> "" Then
                        ' Once the marker is present, the tag must contain a comma, because
                        ' tagParts(1) is read.
                        If item.Tag.ToString().Contains("UNREADABLE_21468") Then
                            Dim tagParts() As String = item.Tag.ToString().Split(","c)
                            tagKey = tagParts(0)
                            tagValue = tagParts(1)
                        End If
                    End If

                    _comodFiles.Depts.Add(item.Text, myobJob, parallelMyobJob, tagKey, tagValue, ratio, maxHours)

                    ' Departments created on this form have no saved entry and keep whatever
                    ' Depts.Add gave them.
                    If deptImages.ContainsKey(item.Text) Then
                        ' Count - 1 reaches the department just added by Depts.Add.
                        _comodFiles.Depts.Items(_comodFiles.Depts.Items.Count - 1).Image64bit = deptImages.Item(item.Text)
                    End If

                    If deptRates.ContainsKey(item.Text) Then
                        _comodFiles.Depts.Items(_comodFiles.Depts.Items.Count - 1).LinkedRoles = deptRates.Item(item.Text)
                    End If

                    item = Nothing
                Next

                ' Use is left unchanged while a capture is in progress.
                If Not AppSettings.ControlHelpers.CaptureInProgress Then
                    If _comodFiles.GarviDex.CentralisedPayrollBureau OrElse _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                        _comodFiles.Depts.Use = CType(GetRosterByDeptCheck(Me), uctGroupCheck)(False)
                    Else
                        _comodFiles.Depts.Use = False
                    End If
                End If

                ' Copies the rebuilt collection into terminalSettings.
                UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclDepartments(Me.terminalSettings, _comodFiles.Depts)

            ElseIf _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ROSTER_BY_DEPARTMENT Then
                'If Department Option = rosters by department, there is just one dept.
                UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclDepartments(Me.terminalSettings, _comodFiles.Depts)
            End If

        End If

        'Write the departments ticked for each staff row back to the staff list.
        For gridRow = Me.fgMain.Rows.Fixed To Me.fgMain.Rows.Count - 1
            staffDepts = New APIUnorderedUniqueList(Of String)

            staffKey = Me.fgMain(gridRow, Me.ColumnIndex).ToString()
            ' The staff member's home department is the first department recorded for this user's
            ' site.
            homeDept = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, staffKey)
            homeDeptChecked = False

            For deptIndex = 0 To _comodFiles.Depts.Items.Count - 1
                ' Department deptIndex is read from grid column deptIndex + CheckColumnOffset,
                ' which relies on grid columns following Depts order.
                If Me.fgMain.GetCellCheck(gridRow, deptIndex + Me.CheckColumnOffset) = CheckEnum.Checked Then
                    ' The home department is held back so that it can be placed first below.
                    If _comodFiles.Depts.Items(deptIndex).Name = homeDept Then
                        homeDeptChecked = True
                    Else
                        staffDepts.Add(_comodFiles.Depts.Items(deptIndex).Name)
                    End If
                End If
            Next

            ' For example, ticks on Bar, Kitchen (home) and Floor give Kitchen, Bar, Floor. If the
            ' home department is not ticked, it is dropped.
            If homeDeptChecked AndAlso homeDept <> "" Then
                staffDepts.Insert(0, homeDept)
            End If

            ' Staff rows not found in DisplayedStaff are skipped.
            staffIndex = IndexOfStaff(Me.DisplayedStaff, staffKey, False)
            If staffIndex <> -1 Then
                ' A clone is stored, so the list built for this row is not shared with the staff
                ' entry.
                Me.DisplayedStaff.Items(staffIndex).SiteInfo(Cloud.Session.modSession.Username).Departments = _comodMain.Clone(Of APIUnorderedUniqueList(Of String))(staffDepts)
            End If
        Next

        ' Serialises under the first site's name, whether or not the departments were rebuilt
        ' above.
        _comodSerialise.WriteStaffAPI2_0(Me, _comodFiles.GarviDex.Sites(0).SiteName, False, Me.AllStaff, Me.DisplayedStaff, True, False)

    End Sub

    Protected Overridable Sub WriteSiteSettingsForNewLook()

    End Sub

#End Region

#Region " Create Department Methods "

    ''' <summary>
    ''' Uses the frmNewLookCreateDepartment variant during a capture and frmCreateDepartment
    ''' otherwise, with the same arguments.
    ''' </summary>
    Private Sub OnCreateDepartmentClick(ByVal sender As Object, ByVal e As EventArgs)

        Dim dlgNewDept As frmCreateDepartment
        If AppSettings.ControlHelpers.CaptureInProgress Then
            dlgNewDept = New frmNewLookCreateDepartment(Me.lvwDepartments, _
                                             False, _
                                             True, _
                                             Me.GetTrackCatNames(), _
                                             Me.GetParallelTrackCatNames(), _
                                             Me.IncludeMyobJobColumn, _
                                             Me.IncludeParallelMyobColumn)
        Else
            dlgNewDept = New frmCreateDepartment(Me.lvwDepartments, _
                                             False, _
                                             True, _
                                             Me.GetTrackCatNames(), _
                                             Me.GetParallelTrackCatNames(), _
                                             Me.IncludeMyobJobColumn, _
                                             Me.IncludeParallelMyobColumn)
        End If


        Try
        With dlgNewDept
            .ShowDialog(Me)
            ' Exit Sub still runs the Finally block, so the dialog is disposed on cancel too.
            If .Cancelled Then Exit Sub

            Dim item As ListViewItem
            item = Me.lvwDepartments.Items.Add(.DepartmentName)

            ' Subitems are added in the order SyncDepartmentsToSettings reads them: job, parallel
            ' job, ratio, max hours.
            If Me.IncludeMyobJobColumn Then
                item.SubItems.Add(.MYOBJob)
            End If

            If Me.IncludeParallelMyobColumn Then
                item.SubItems.Add(.ParallelMYOBJob)
            End If

            ' The ratio and max-hours cells exist only under the same settings that make the sync
            ' look for those headers.
            If _comodFiles.GarviDex.ShowRatios Then
                If Not _comodFiles.Depts.CentralControl Then
                    item.SubItems.Add(CStr(.Ratio))
                End If
            End If

            If _comodFiles.GlobalSettings.Roster.EnableAlertForMaxDeptHours Then
                If Not _comodFiles.Depts.CentralControl Then
                    item.SubItems.Add(CStr(.MaxHours))
                End If
            End If

            item.BackColor = .BackColour
            item.ForeColor = .ForeColour

            ' The new department's check column goes last, in line with the listview row just
            ' appended at the end.
            Me.fgMain.Cols.Count = Me.fgMain.Cols.Count + 1
            With Me.fgMain
                Dim newColumn As Integer = .Cols.Count - 1

                ' Only the cell in CheckRowIndex is set, and it starts unchecked.
                .SetCellCheck(Me.CheckRowIndex, newColumn, CheckEnum.Unchecked)

                ' The column is named and captioned with the department name, the same text the
                ' sync later reads from the listview row.
                .Cols(newColumn).Name = dlgNewDept.DepartmentName
                .Cols(newColumn).Caption = dlgNewDept.DepartmentName

                .Cols(newColumn).DataType = GetType(String)
            End With


        End With
        Finally
            ' Disposes the dialog whether it was cancelled or accepted.
            dlgNewDept.Dispose()
        End Try
    End Sub

#End Region

End Class
End Namespace
