' Lets the user maintain one site's department list in a list view and save it through the
' user-settings API. When the form is shown, LoadDepartments titles the job-code columns from the
' main and parallel payroll formats, reads the site's settings, fetches Xero tracking categories
' where needed, and fills one row per entry in Depts, keeping GPS coordinates in each row's Tag.
' The create, edit, delete and move buttons change only the rows. Depts is rebuilt from the rows
' only on OK, and only when the control box is ticked; OK then writes both settings objects and
' rereads departments. The settings objects written on OK are the ones LoadDepartments read, so
' loading must happen first.
Imports ObsaTo.Core
Imports WelroDex
Imports WelroDex.PayrollExporter
Imports WelroDex.Xero.modXero
Imports WelroDex.UserSettingsUtilsv2_0

Namespace DepartmentSetup2
Friend Partial Class DepartmentSetupForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds what _comodMain.Clone returns for the site given to the constructor; its SiteName keys
    ''' both the settings read in LoadDepartments and the write in the OK handler.
    ''' </summary>
    Private _Site As clGarviDexSettings.clSite
    ''' <summary>
    ''' Filled by GetTrackingCategoriesIfRequired for the main payroll when Xero is in use; its
    ''' names feed the create and edit dialogs, and it stays empty otherwise.
    ''' </summary>
    Public PayCategories As List(Of clsPayCat) = New List(Of clsPayCat)
    ''' <summary>
    ''' Parallel-payroll counterpart of PayCategories, filled only when parallel payrolls run and
    ''' the parallel side uses Xero.
    ''' </summary>
    Public CategoriesParallelMYOB As List(Of clsPayCat) = New List(Of clsPayCat)

    ''' <summary>
    ''' Both settings objects are set by ReadUserSettingsAPI2_0 in LoadDepartments and written back
    ''' unchanged in shape by WriteUserSettingsAPI2_0 on OK; only the parallel one receives the
    ''' edited departments.
    ''' </summary>
    Private _APIUserSettings As UserSettings
    Private _APIUserSettingsParallel As UserSettings

#Region "Constructors"

    ''' <summary>
    ''' Parameterless constructor that only builds the controls, leaving _Site unset, so
    ''' LoadDepartments must not run on an instance made this way.
    ''' </summary>
    Protected Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal _Site As clGarviDexSettings.clSite)

        ' This call is required by the designer.
        InitializeComponent()

        ' Under the designer there is no real site to store, so the copy is skipped.
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            StoreSiteCopy(_Site)
        End If

    End Sub


    Protected Sub StoreSiteCopy(ByVal pSite As clGarviDexSettings.clSite)

        _Site = _comodMain.Clone(pSite)

    End Sub

#End Region

#Region "Form Code"

    ''' <summary>
    ''' Loads the rows once the form is visible and then skins and fits it; under the designer
    ''' nothing is loaded.
    ''' </summary>
    Private Sub HasShown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Dim m_Form As Form

        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        LoadDepartments()

        m_Form = Me

        Helpers2.SkinModule.SkinFormAndFitScreen(m_Form, True)

    End Sub

    ''' <summary>
    ''' Builds the list view from Depts: column titles first, then settings and tracking categories,
    ''' then rows, then column widths and removal of columns for features that are switched off.
    ''' </summary>
    Protected Sub LoadDepartments()

        Dim dbPayroll As IAppInfo
        Dim dbParallel As IAppInfo
        Dim blnUseParallelDB As Boolean
        Dim intIndex, intDeptCounter As Integer
        Dim intRatioColumn, intRatioCounter, intRatioIndex As Integer
        Dim intMaxHoursColumn, intMaxHoursCounter, intMaxHoursIndex As Integer
        Dim itmA As ListViewItem

        dbPayroll = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, GarviDex.PayrollFormat)

        If dbPayroll IsNot Nothing Then
            lvwDepartments.Columns(1).Text = dbPayroll.DepartmentCodeTitle(True)
        End If

        ' The database's own title is overridden for these formats; because this assignment comes
        ' after the one above, the string-table title wins even when dbPayroll exists.
        If GarviDex.PayrollFormat = enmPayrollFormat.QUICKBOOKS _
        OrElse GarviDex.PayrollFormat = enmPayrollFormat.RECKON_HOSTED _
        OrElse GarviDex.PayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE _
        OrElse GarviDex.PayrollFormat = enmPayrollFormat.RECKON_IIF_FILE Then
            lvwDepartments.Columns(1).Text = StringTable.StringTable.GetMessageText(440116)
        End If

        If GarviDex.PayrollFormat = enmPayrollFormat.TABS _
        OrElse GarviDex.PayrollFormat = enmPayrollFormat.WAGELINK _
        OrElse GarviDex.PayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS _
        OrElse GarviDex.PayrollFormat = enmPayrollFormat.XML _
        OrElse GarviDex.PayrollFormat = enmPayrollFormat.XML_DEPARTMENTS Then
            lvwDepartments.Columns(1).Text = StringTable.StringTable.GetMessageText(440148)
        End If

        ' Column 2 holds the parallel payroll's job code and gets the same title rules, driven by
        ' ParallelPayrollFormat.
        If GarviDex.RunningParallelPayrolls Then

            dbParallel = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, GarviDex.ParallelPayrollFormat)

            If dbParallel IsNot Nothing Then
                lvwDepartments.Columns(2).Text = dbParallel.DepartmentCodeTitle(True)
            End If

            If GarviDex.ParallelPayrollFormat = enmPayrollFormat.QUICKBOOKS _
            OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.RECKON_HOSTED _
            OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE _
            OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.RECKON_IIF_FILE Then
                lvwDepartments.Columns(2).Text = StringTable.StringTable.GetMessageText(440116)
            End If

            If GarviDex.ParallelPayrollFormat = enmPayrollFormat.TABS _
            OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.WAGELINK _
            OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS _
            OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.XML _
            OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.XML_DEPARTMENTS Then
                lvwDepartments.Columns(2).Text = StringTable.StringTable.GetMessageText(440148)
            End If

        End If

        ' The same expression is computed again on OK so the settings are written to the same
        ' store they were read from.
        blnUseParallelDB = GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau

        ReadUserSettingsAPI2_0(Nothing, _Site.SiteName, _APIUserSettings, _APIUserSettingsParallel, True, blnUseParallelDB)

        ' If fetching tracking categories fails, the form closes before any rows are added, so the
        ' user never edits a partial list.
        If UsingXero(False) Then

            If Not GetTrackingCategoriesIfRequired(Me, False, GarviDex.PayrollFormat, GlobalSettings.MYOB, _Site.SiteName, PayCategories) Then
                Me.Close()
                Exit Sub
            End If

        End If

        If GarviDex.RunningParallelPayrolls AndAlso UsingXero(True) Then

            If Not GetTrackingCategoriesIfRequired(Me, False, GarviDex.ParallelPayrollFormat, GlobalSettings.Parallel, _Site.SiteName, CategoriesParallelMYOB) Then
                Me.Close()
                Exit Sub
            End If

        End If

        ' The box is ticked only when departments are both centrally controlled and in use; either
        ' flag off leaves it clear.
        chkControl(False) = (Depts.CentralControl AndAlso Depts.Use)

        lvwDepartments.Items.Clear()

        intDeptCounter = Depts.Items.Count - 1

        ' Each row's subitems are name, main job, parallel job, then ratio and max hours only when
        ' those features are on; with an empty Depts the loop does nothing.
        For intIndex = 0 To intDeptCounter
            itmA = lvwDepartments.Items.Add(Depts.Items(intIndex).Name)

            itmA.SubItems.Add(Depts.Items(intIndex).MYOBJob)
            itmA.SubItems.Add(Depts.Items(intIndex).ParallelMYOBJob)

            If GarviDex.ShowRatios Then
                itmA.SubItems.Add(CStr(Depts.Items(intIndex).Ratio))
            End If

            If GlobalSettings.Roster.EnableAlertForMaxDeptHours Then
                itmA.SubItems.Add(CStr(Depts.Items(intIndex).MaxHours))
            End If

            ' GPS is stored as "x,y" in the Tag, e.g. GPSx "-33.86" and GPSy "151.2" give
            ' "-33.86,151.2", which the OK handler splits back apart.
            itmA.Tag = Depts.Items(intIndex).GPSx & "," & Depts.Items(intIndex).GPSy
        Next

        lvwDepartments.Columns(0).Width = 135
        lvwDepartments.Columns(1).Width = 100

        If GarviDex.RunningParallelPayrolls Then
            lvwDepartments.Columns(2).Width = 100
        End If

        ' The ratio column is found by its header text rather than a fixed index, then removed;
        ' the remaining columns are widened to use the freed space.
        If Not GarviDex.ShowRatios Then

            intRatioColumn = -1
            intRatioCounter = lvwDepartments.Columns.Count - 1

            For intRatioIndex = 0 To intRatioCounter
                If lvwDepartments.Columns(intRatioIndex).Text = "Ratio" Then
                    intRatioColumn = intRatioIndex
                End If
            Next

            lvwDepartments.Columns(0).Width = 160
            lvwDepartments.Columns(1).Width = 131

            If GarviDex.RunningParallelPayrolls Then
                lvwDepartments.Columns(2).Width = 131
            End If

            If intRatioColumn <> -1 Then
                lvwDepartments.Columns.RemoveAt(intRatioColumn)
            End If

        End If

        ' The max-hours column is located by comparing headers with the string-table title and
        ' removed when the alert is off.
        If Not GlobalSettings.Roster.EnableAlertForMaxDeptHours Then

            intMaxHoursColumn = -1
            intMaxHoursCounter = lvwDepartments.Columns.Count - 1

            For intMaxHoursIndex = 0 To intMaxHoursCounter
                If lvwDepartments.Columns(intMaxHoursIndex).Text = StringTable.StringTable.GetMessageText(326816) Then
                    intMaxHoursColumn = intMaxHoursIndex
                End If
            Next

            If intMaxHoursColumn <> -1 Then
                lvwDepartments.Columns.RemoveAt(intMaxHoursColumn)
            End If

        End If

        ' Column 2 is hidden by zero width rather than removed, so SubItems(2) still exists and
        ' the OK and edit handlers can read and write the parallel job at index 2 in every case.
        If Not GarviDex.RunningParallelPayrolls Then
            lvwDepartments.Columns(2).Text = ""
            lvwDepartments.Columns(2).Width = 0
        End If

        If AppSettings.ControlHelpers.CaptureInProgress Then
            lvwDepartments.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
            lvwDepartments.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.ColumnContent)
        End If

    End Sub

    ''' <summary>
    ''' Runs on every close, whether by OK, Cancel, a failed category fetch or the window's close
    ''' box.
    ''' </summary>
    Private Sub HasClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        StartupHelpers.StartupTasks.ShowNoMainSite(Me, False, False)

    End Sub

    ''' <summary>
    ''' Saves the edited list. An empty list is refused when central control is ticked, and central
    ''' control can only be set at a centralised payroll bureau.
    ''' </summary>
    Private Sub btnDepartmentsOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click

        Dim intIndex As Integer, intDeptCounter As Integer
        Dim intColumn As Integer, intColumnCounter As Integer
        Dim intRatioColumn As Integer, intMaxHoursColumn As Integer
        Dim intDeptRatio As Integer, sngMaxHours As Single
        Dim strGPSx As String, strGPSy As String, arrGPS As String()
        Dim blnUseParallelDB As Boolean

        If chkControl(False) Then
            If lvwDepartments.Items.Count = 0 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(440184), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        End If

        If GarviDex.CentralisedPayrollBureau Then
            Depts.CentralControl = chkControl(False)
        Else
            Depts.CentralControl = False
        End If

        ' With the box ticked, Depts.Items is replaced and refilled from the rows in display
        ' order; with it clear, row edits are discarded and Use is cleared only if Depts holds no
        ' departments.
        If chkControl(False) Then

            Depts.Use = True
            Depts.Items = New clGarviDexSettings.clDepartments

            intRatioColumn = -1
            intMaxHoursColumn = -1

            intColumnCounter = lvwDepartments.Columns.Count - 1

            ' Ratio and max-hours columns are located by header text because LoadDepartments may
            ' have removed either, shifting the indexes.
            For intColumn = 0 To intColumnCounter
                If lvwDepartments.Columns(intColumn).Text = "Ratio" Then
                    intRatioColumn = intColumn
                ElseIf lvwDepartments.Columns(intColumn).Text = StringTable.StringTable.GetMessageText(326816) Then
                    intMaxHoursColumn = intColumn
                End If
            Next

            intDeptCounter = lvwDepartments.Items.Count - 1

            For intIndex = 0 To intDeptCounter

                intDeptRatio = 0

                If GarviDex.ShowRatios Then
                    If intRatioColumn <> -1 Then
                        ' CInt is applied to the cell text directly, so a ratio cell that is not
                        ' numeric raises an error here, before anything is saved.
                        intDeptRatio = CInt(lvwDepartments.Items(intIndex).SubItems(intRatioColumn).Text)
                    End If
                End If

                strGPSx = ""
                strGPSy = ""

                ' Rows added through the create dialog carry no Tag, so their coordinates stay
                ' empty; a Tag like "10,20" gives x "10" and y "20", and any parts after the
                ' second are ignored.
                If lvwDepartments.Items(intIndex).Tag <> "" Then
                    If lvwDepartments.Items(intIndex).Tag.ToString().Contains(",") Then
                        arrGPS = lvwDepartments.Items(intIndex).Tag.ToString().Split(","c)
                        strGPSx = arrGPS(0)
                        strGPSy = arrGPS(1)
                    End If
                End If

                sngMaxHours = 0

                If GlobalSettings.Roster.EnableAlertForMaxDeptHours Then
                    If intMaxHoursColumn <> -1 Then
                        sngMaxHours = CSng(lvwDepartments.Items(intIndex).SubItems(intMaxHoursColumn).Text)
                    End If
                End If

                ' Subitems 1 and 2 are the main and parallel job codes; index 2 exists even
                ' without parallel payrolls because LoadDepartments only hides that column.
                Depts.Add(lvwDepartments.Items(intIndex).Text, lvwDepartments.Items(intIndex).SubItems(1).Text, _
                    lvwDepartments.Items(intIndex).SubItems(2).Text, _
                    strGPSx, strGPSy, intDeptRatio, sngMaxHours)
            Next

        Else

            If Depts.Items.Count = 0 Then
                Depts.Use = False
            End If

        End If

        ' Departments reach storage only through the parallel settings object; when central
        ' control is off, the site is marked as controlling them.
        ConvertFromclDepartments(_APIUserSettingsParallel, Depts)

        If Not Depts.CentralControl Then
            _APIUserSettingsParallel.Departments.ControlledBy = DeptsControlledBy.SITE
        End If

        blnUseParallelDB = GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau

        WriteUserSettingsAPI2_0(Me, _Site.SiteName, _APIUserSettings, _APIUserSettingsParallel, True, blnUseParallelDB)

        ' Reread after writing so Depts reflects what was stored before the form closes.
        ReadDepartments(Me, False, True, True)

        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

#Region "*** Departments ***"
    ''' <summary>
    ''' Edit and delete need a selected row, and the delete handler relies on this: it reads
    ''' SelectedItems(0) without checking the count.
    ''' </summary>
    Private Sub ListViewDepartments_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvwDepartments.SelectedIndexChanged

        btnDepartmentDelete.Enabled = (lvwDepartments.SelectedItems.Count > 0)

        btnDepartmentEdit.Enabled = (lvwDepartments.SelectedItems.Count > 0)

    End Sub

    ''' <summary>
    ''' Opens the create dialog, the new-look one when a capture is in progress, with the category
    ''' names for both payrolls; a cancelled dialog adds nothing, and the Finally block disposes it
    ''' on every path, including that early exit.
    ''' </summary>
    Private Sub btnDepartmentCreate_Click(sender As System.Object, e As System.EventArgs) Handles btnDepartmentCreate.Click

        Dim frmCreate As frmCreateDepartment
        Dim itmA As ListViewItem

        If AppSettings.ControlHelpers.CaptureInProgress Then
            frmCreate = New frmNewLookCreateDepartment(lvwDepartments, False, False, GetCategoryNames(), GetParallelCategoryNames(), True, GarviDex.RunningParallelPayrolls)
        Else
            frmCreate = New frmCreateDepartment(Me.lvwDepartments, False, False, GetCategoryNames(), GetParallelCategoryNames(), True, GarviDex.RunningParallelPayrolls)
        End If

        Try
        frmCreate.ShowDialog(Me)

        If frmCreate.Cancelled Then Exit Sub

        ' Subitems are appended in the same order LoadDepartments uses, and ratio and max hours
        ' are added only when their columns were kept.
        itmA = lvwDepartments.Items.Add(frmCreate.DepartmentName)
        itmA.SubItems.Add(frmCreate.MYOBJob)

        itmA.SubItems.Add(frmCreate.ParallelMYOBJob)

        If GarviDex.ShowRatios Then itmA.SubItems.Add(CStr(frmCreate.Ratio))

        If GlobalSettings.Roster.EnableAlertForMaxDeptHours Then

            itmA.SubItems.Add(CStr(frmCreate.MaxHours))

        End If

        Finally
            frmCreate.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the names in PayCategories order; the list is empty when no categories were fetched.
    ''' </summary>
    Private Function GetCategoryNames() As List(Of String)

        Dim lstNames As New List(Of String)

        For intIndex As Integer = 0 To PayCategories.Count - 1
            lstNames.Add(PayCategories(intIndex).Name)
        Next

        Return lstNames

    End Function

    Private Function GetParallelCategoryNames() As List(Of String)

        Dim lstNames As New List(Of String)

        For intIndex As Integer = 0 To CategoriesParallelMYOB.Count - 1
            lstNames.Add(CategoriesParallelMYOB(intIndex).Name)
        Next

        Return lstNames

    End Function

    ''' <summary>
    ''' Updates the selected row's job codes, ratio and max hours from the edit dialog; the name
    ''' cell is not changed here.
    ''' </summary>
    Private Sub btnDepartmentEdit_Click(sender As System.Object, e As System.EventArgs) Handles btnDepartmentEdit.Click

        Dim frmEdit As frmCreateDepartment
        Dim lngcolRatios As Integer, lngcolMaxHours As Integer
        Dim intCounter As Integer, intColumnCounter As Integer

        If lvwDepartments.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(440352), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If AppSettings.ControlHelpers.CaptureInProgress Then
            frmEdit = New frmNewLookCreateDepartment(lvwDepartments, True, False, GetCategoryNames(), GetParallelCategoryNames(), True, GarviDex.RunningParallelPayrolls)
        Else
            frmEdit = New frmCreateDepartment(Me.lvwDepartments, True, False, GetCategoryNames(), GetParallelCategoryNames(), True, GarviDex.RunningParallelPayrolls)
        End If

        Try
        frmEdit.ShowDialog(Me)

        If frmEdit.Cancelled Then Exit Sub

        lvwDepartments.SelectedItems(0).SubItems(1).Text = frmEdit.MYOBJob
        lvwDepartments.SelectedItems(0).SubItems(2).Text = frmEdit.ParallelMYOBJob

        lngcolRatios = -1
        lngcolMaxHours = -1

        intColumnCounter = lvwDepartments.Columns.Count - 1

        ' Ratio and max-hours columns are found by header text, as in LoadDepartments, since
        ' either may have been removed.
        For intCounter = 0 To intColumnCounter
            If Me.lvwDepartments.Columns(intCounter).Text = "Ratio" Then
                lngcolRatios = intCounter
            ElseIf Me.lvwDepartments.Columns(intCounter).Text = StringTable.StringTable.GetMessageText(326816) Then
                lngcolMaxHours = intCounter
            End If
        Next

        If GarviDex.ShowRatios Then
            If lngcolRatios <> -1 Then
                lvwDepartments.SelectedItems(0).SubItems(lngcolRatios).Text = CStr(frmEdit.Ratio)
            End If
        End If

        If GlobalSettings.Roster.EnableAlertForMaxDeptHours Then
            If lngcolMaxHours <> -1 Then
                lvwDepartments.SelectedItems(0).SubItems(lngcolMaxHours).Text = CStr(frmEdit.MaxHours)
            End If
        End If
        Finally
            frmEdit.Dispose()
        End Try

    End Sub
    Private Sub btnDepartmentDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDepartmentDelete.Click

        ' Shows the department name in quotes and asks for confirmation, with Cancel as the
        ' default button; only Cancel stops the delete.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, ControlChars.Quote & Me.lvwDepartments.SelectedItems(0).Text & ControlChars.Quote & vbNewLine & _
            vbNewLine & "Delete this department?", _
            MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub

        lvwDepartments.SelectedItems(0).Remove()

    End Sub

    ''' <summary>
    ''' Moves the selected row down one place by removing it and reinserting it; from the last row
    ''' it wraps to the top, e.g. with 3 rows the row at index 2 gives intRow 3, which is out of
    ''' range, so it goes to index 0.
    ''' </summary>
    Private Sub btnMoveDeptDown_Click(sender As System.Object, e As System.EventArgs) Handles btnMoveDeptDown.Click

        Dim itmItem As Object
        Dim intRow As Integer

        If lvwDepartments.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(330346), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        itmItem = Me.lvwDepartments.SelectedItems(0)
        intRow = Me.lvwDepartments.Items.IndexOf(itmItem) + 1

        If intRow >= 0 And intRow < lvwDepartments.Items.Count Then
            ' Removing first leaves intRow pointing just past the old next row, e.g. index 1 of 3
            ' becomes intRow 2 and lands last, swapping with its neighbour.
            lvwDepartments.Items.Remove(lvwDepartments.SelectedItems(0))
            lvwDepartments.Items.Insert(intRow, itmItem)
        Else
            lvwDepartments.Items.Remove(lvwDepartments.SelectedItems(0))
            lvwDepartments.Items.Insert(0, itmItem)
        End If

    End Sub
    ''' <summary>
    ''' Moves the selected row up one place; from the top row intRow is -1, so the row is removed
    ''' and appended after the remaining rows, wrapping to the bottom.
    ''' </summary>
    Private Sub btnMoveDeptUp_Click(sender As System.Object, e As System.EventArgs) Handles btnMoveDeptUp.Click

        Dim intRow As Integer
        Dim itmItem As Object

        If lvwDepartments.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(330346), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        itmItem = Me.lvwDepartments.SelectedItems(0)
        intRow = Me.lvwDepartments.Items.IndexOf(itmItem) - 1

        If intRow >= 0 And intRow < lvwDepartments.Items.Count Then
            lvwDepartments.Items.Remove(lvwDepartments.SelectedItems(0))
            lvwDepartments.Items.Insert(intRow, itmItem)
        Else
            lvwDepartments.Items.Remove(lvwDepartments.SelectedItems(0))
            lvwDepartments.Items.Insert(lvwDepartments.Items.Count, itmItem)
        End If

    End Sub
#End Region

#End Region

End Class
End Namespace
