' Lets a user edit the list of store roles (allowances), each with a name, a job code, a parallel
' job code and an inactive flag. CallShown reads user settings for the site, fills grdRoles from
' _comodFiles.SiteSettings.Allowances, and uses ConfigureJobColumns to decide which job-code
' columns show and whether they become tracking-category combos. The create and delete buttons and
' cell edits change the grid and set mblnEditted. SaveRoles copies the grid back into
' ThisCentralSystemToken and writes both tokens; OK, or answering No to the closing prompt,
' reaches it. Grid columns are 0 name, 1 job code, 2 parallel job code, 3 inactive.
Namespace WelroDex
Public Class frmStoreRoles
    Private mSite As clGarviDexSettings.clSite
    ''' <summary>
    ''' Set by cell edits, role creation and deletion; cleared after loading and after saving, so
    ''' FormClosing only prompts for changes made since then.
    ''' </summary>
    Private mblnEditted As Boolean = False 'If someone has edited the grid
    ''' <summary>
    ''' Both tokens are passed to the read call in CallShown and to the write call in SaveRoles;
    ''' SaveRoles sets properties on ThisCentralSystemToken directly, so it has to hold a value by
    ''' then.
    ''' </summary>
    Private ThisStoreToken As ObsaTo.Core.UserSettings
    Private ThisCentralSystemToken As ObsaTo.Core.UserSettings

    ''' <summary>
    ''' Filled by GetTrackingCategoriesIfRequired; their names feed the combo lists and the
    ''' create-role dialog, and stay empty when tracking categories are not used.
    ''' </summary>
    Public mTrackCats As New List(Of Xero.modXero.clsPayCat)
    Public mParallelTrackCats As New List(Of Xero.modXero.clsPayCat)

    ''' <summary>
    ''' Decide whether the create-role dialog offers the job and parallel job fields; set in
    ''' ConfigureJobColumns according to the payroll formats.
    ''' </summary>
    Public mbShowMYOBJob As Boolean = False
    Public mbShowParallelMYOBJob As Boolean = False

    Protected Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Public Sub New(ByVal Site As clGarviDexSettings.clSite)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Initialise is skipped when the form is opened in the designer, which leaves mSite as
        ' Nothing.
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Initialise(Site)
        End If

    End Sub
    Protected Sub Initialise(ByVal Site As clGarviDexSettings.clSite)
        ' The form works on the value returned by Clone rather than on the Site passed in; only
        ' SiteName is read from it later.
        mSite = _comodMain.Clone(Of clGarviDexSettings.clSite)(Site)
    End Sub
    Private Sub frmStoreRoles_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Skinning and fitting run after CallShown, once the grid has been filled and its columns
        ' set up.
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            CallShown()
            Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        End If
    End Sub
    Protected Sub CallShown()

        Dim StartupIsCentralSystem As Boolean

        ' True only when payroll is centralised and this location is the bureau; SaveRoles passes
        ' the same expression to the write call, so reading and writing use the same mode.
        StartupIsCentralSystem = _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau

        ' If the settings cannot be read, the form closes before the grid is filled; mblnEditted
        ' is still False, so FormClosing shows no prompt.
        If Not _comodSerialise.ReadUserSettingsAPI2_0(Me, mSite.SiteName, ThisStoreToken, ThisCentralSystemToken, True, StartupIsCentralSystem) Then
            Close()
            Exit Sub
        End If

        chkControl.Checked = _comodFiles.SiteSettings.CentralRoleControl

        With grdRoles
            .usrRows.Clear()
            Dim myAllow As clSiteSettings.clAllowance
            For KeyCounter As Integer = 0 To _comodFiles.SiteSettings.Allowances.Count - 1
                myAllow = _comodFiles.SiteSettings.Allowances(KeyCounter)

                ' GPSx and GPSy are joined with a backslash, the separator SaveRoles splits a row
                ' Tag on to recover them.
                .usrRows.Add(myAllow.GPSx + "\" + myAllow.GPSy, New Object() {myAllow.Name, myAllow.JobCode, myAllow.ParallelJobCode, myAllow.Inactive})

                ' An inactive role is hidden unless Show Inactive is ticked; active rows always
                ' stay visible.
                If myAllow.Inactive Then
                    If Not chkShowInactive.Checked Then
                        grdRoles.usrRows(grdRoles.usrRows.Count - 1).Visible = False
                    End If
                End If

                myAllow = Nothing
            Next

        End With

        ' This runs before the header logic below, so a column that ConfigureJobColumns turns into
        ' a combo can still be hidden afterwards.
        ConfigureJobColumns()

        ' Job-code columns matter only when job costing is by role; otherwise columns 1 and 2 are
        ' both hidden.
        If _comodFiles.GlobalSettings.JobCostByRole OrElse _comodFiles.GlobalSettings.MYOB.ByRole Then
            Dim PayrollDB As PayrollExporter.IAppInfo
            PayrollDB = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, _comodFiles.GarviDex.PayrollFormat)
            If PayrollDB IsNot Nothing Then
                grdRoles.usrColumns(1).HeaderText = PayrollDB.DepartmentCodeTitle(True)
            End If

            ' Column 2 holds the parallel payroll's job code, so it is hidden when parallel
            ' payrolls are not running.
            If _comodFiles.GarviDex.RunningParallelPayrolls Then
                Dim ParallelPayrollDB As PayrollExporter.IAppInfo
                ParallelPayrollDB = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, _comodFiles.GarviDex.ParallelPayrollFormat)
                If ParallelPayrollDB IsNot Nothing Then
                    grdRoles.usrColumns(2).HeaderText = ParallelPayrollDB.DepartmentCodeTitle(True)
                End If
            Else
                grdRoles.usrColumns(2).Visible = False
            End If
        Else
            grdRoles.usrColumns(1).Visible = False
            grdRoles.usrColumns(2).Visible = False
        End If

        ' Sorts on column 3, the inactive flag.
        grdRoles.usrSort(3, SortOrder.Ascending, 0)
        ' Clears the flag after loading, so filling the grid does not count as a user edit.
        mblnEditted = False

    End Sub
    Private Sub ConfigureJobColumns()

        Dim PayrollFormat As enmPayrollFormat
        Dim ParallelPayrollFormat As enmPayrollFormat

        ' Nothing is configured unless job costing is by role, leaving both show flags False and
        ' both columns as plain text.
        If Not _comodFiles.GlobalSettings.JobCostByRole AndAlso Not _comodFiles.GlobalSettings.MYOB.ByRole Then
            Exit Sub
        End If

        mbShowMYOBJob = False
        PayrollFormat = _comodFiles.GarviDex.PayrollFormat

        ' Formats in the first group always show the job field; the second group shows it only
        ' when payroll is not centralised or this location is the bureau; the third group and any
        ' unlisted format leave it False.
        Select Case PayrollFormat
            Case enmPayrollFormat.ADP,
                enmPayrollFormat.WAGELINK,
                enmPayrollFormat.MYOB,
                enmPayrollFormat.TABS,
                enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS,
                enmPayrollFormat.MICROPAY_MERIDIAN,
                enmPayrollFormat.XERO_API,
                enmPayrollFormat.WAGEEASY,
                enmPayrollFormat.MYOB_CLOUD,
                enmPayrollFormat.SYBIZ,
                enmPayrollFormat.ADP_PAYFORCE,
                enmPayrollFormat.MYOB_TEXT_FILE,
                enmPayrollFormat.MYOB_EXO,
                enmPayrollFormat.E_PAYDAY_CSV,
                enmPayrollFormat.EMPLOYMENT_INNOVATIONS,
                enmPayrollFormat.XML,
                enmPayrollFormat.XML_DEPARTMENTS,
                enmPayrollFormat.PRECEDA,
                enmPayrollFormat.MICROSOFT_NAV,
                enmPayrollFormat.XERO_WEB_AUTH_ONCE,
                enmPayrollFormat.MYOB_WEB_AUTH_ONCE,
                enmPayrollFormat.MICROPAY_DRALATOR,
                enmPayrollFormat.E_PAYROLL_CSV,
                enmPayrollFormat.CRYSTAL_PAYROLL_CSV,
                enmPayrollFormat.MYOB_ADVANCED_API

                mbShowMYOBJob = True

            Case enmPayrollFormat.QUICKBOOKS,
                enmPayrollFormat.RECKON_IIF_FILE,
                enmPayrollFormat.RECKON_HOSTED,
                enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE

                If Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    mbShowMYOBJob = True
                End If

            Case enmPayrollFormat.CSV_FILES,
                enmPayrollFormat.LANDMARK,
                enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS,
                enmPayrollFormat.PAYPAC,
                enmPayrollFormat.ATTACHE,
                enmPayrollFormat.ADP Or enmPayrollFormat.MYOB Or enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS,
                enmPayrollFormat.ATTACHE_SINGLE_FILE,
                enmPayrollFormat.RECKON,
                enmPayrollFormat.TALDETEC,
                enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES,
                enmPayrollFormat.TALDETEC_CROSS_CHARGING,
                enmPayrollFormat.ROCKFAST,
                enmPayrollFormat.PAYS_ONLINE,
                enmPayrollFormat.DATAPAY,
                enmPayrollFormat.ATTACHE_BI,
                enmPayrollFormat.ACCRIVIA,
                enmPayrollFormat.KEYPAY,
                enmPayrollFormat.SYMPAC,
                enmPayrollFormat.PAYTEK,
                enmPayrollFormat.FLAREHR,
                enmPayrollFormat.SAPPHIRE_ONE,
                enmPayrollFormat.RECKON_ONE,
                enmPayrollFormat.SMOOTHPAY

        End Select

        If _comodMain.UsingXero(False) Then
            ' If the categories cannot be fetched, the method exits here and the parallel setup
            ' below is skipped, so mbShowParallelMYOBJob keeps the value it had before this call.
            If Not Xero.modXero.GetTrackingCategoriesIfRequired(Me, False, _comodFiles.GarviDex.PayrollFormat, _comodFiles.GlobalSettings.MYOB, "", mTrackCats) Then
                Exit Sub
            End If
            ' With categories loaded, the job-code column becomes a combo whose choices are the
            ' category names.
            grdRoles.usrColumns(1).Type = uctGrid.enumType.COMBO
            grdRoles.usrColumns(1).ComboList.Populate(GetTrackingCategoryNames())
        End If

        mbShowParallelMYOBJob = False

        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            ParallelPayrollFormat = _comodFiles.GarviDex.ParallelPayrollFormat

            ' Uses the same three groups as the main format, applied to the parallel format.
            Select Case ParallelPayrollFormat
                Case enmPayrollFormat.ADP,
                    enmPayrollFormat.WAGELINK,
                    enmPayrollFormat.MYOB,
                    enmPayrollFormat.TABS,
                    enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS,
                    enmPayrollFormat.MICROPAY_MERIDIAN,
                    enmPayrollFormat.XERO_API,
                    enmPayrollFormat.WAGEEASY,
                    enmPayrollFormat.MYOB_CLOUD,
                    enmPayrollFormat.SYBIZ,
                    enmPayrollFormat.ADP_PAYFORCE,
                    enmPayrollFormat.MYOB_TEXT_FILE,
                    enmPayrollFormat.MYOB_EXO,
                    enmPayrollFormat.E_PAYDAY_CSV,
                    enmPayrollFormat.EMPLOYMENT_INNOVATIONS,
                    enmPayrollFormat.XML,
                    enmPayrollFormat.XML_DEPARTMENTS,
                    enmPayrollFormat.PRECEDA,
                    enmPayrollFormat.MICROSOFT_NAV,
                    enmPayrollFormat.XERO_WEB_AUTH_ONCE,
                    enmPayrollFormat.MYOB_WEB_AUTH_ONCE,
                    enmPayrollFormat.MICROPAY_DRALATOR,
                    enmPayrollFormat.E_PAYROLL_CSV,
                    enmPayrollFormat.CRYSTAL_PAYROLL_CSV,
                    enmPayrollFormat.MYOB_ADVANCED_API

                    mbShowParallelMYOBJob = True

                Case enmPayrollFormat.QUICKBOOKS,
                    enmPayrollFormat.RECKON_IIF_FILE,
                    enmPayrollFormat.RECKON_HOSTED,
                    enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE

                    If Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                        mbShowParallelMYOBJob = True
                    End If

                Case enmPayrollFormat.CSV_FILES,
                    enmPayrollFormat.LANDMARK,
                    enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS,
                    enmPayrollFormat.PAYPAC,
                    enmPayrollFormat.ATTACHE,
                    enmPayrollFormat.ADP Or enmPayrollFormat.MYOB Or enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS,
                    enmPayrollFormat.ATTACHE_SINGLE_FILE,
                    enmPayrollFormat.RECKON,
                    enmPayrollFormat.TALDETEC,
                    enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES,
                    enmPayrollFormat.TALDETEC_CROSS_CHARGING,
                    enmPayrollFormat.ROCKFAST,
                    enmPayrollFormat.PAYS_ONLINE,
                    enmPayrollFormat.DATAPAY,
                    enmPayrollFormat.ATTACHE_BI,
                    enmPayrollFormat.ACCRIVIA,
                    enmPayrollFormat.KEYPAY,
                    enmPayrollFormat.SYMPAC,
                    enmPayrollFormat.PAYTEK,
                    enmPayrollFormat.FLAREHR,
                    enmPayrollFormat.SAPPHIRE_ONE,
                    enmPayrollFormat.RECKON_ONE,
                    enmPayrollFormat.SMOOTHPAY

            End Select

            If _comodMain.UsingXero(True) Then
                ' A failed parallel fetch only leaves column 2 as plain text; it does not stop the
                ' method.
                If Xero.modXero.GetTrackingCategoriesIfRequired(Me, True, _comodFiles.GarviDex.ParallelPayrollFormat, _comodFiles.GlobalSettings.Parallel, "", mParallelTrackCats) Then
                    grdRoles.usrColumns(2).Type = uctGrid.enumType.COMBO
                    grdRoles.usrColumns(2).ComboList.Populate(GetParallelTrackingCategoryNames())
                End If
            End If
        End If

    End Sub

    Private Sub frmStoreRoles_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Runs on every close path, including the early close from CallShown when the settings
        ' cannot be read.
        StartupHelpers.StartupTasks.ShowNoMainSite(Me, False, False)
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' With central role control ticked, an empty grid is refused and the form stays open; when
        ' it is unticked, the grid is saved even if it is empty.
        If chkControl.Checked Then 'If Adding Something New Check That There Are Partial Settings
            If grdRoles.usrRows.Count = 0 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "There are no roles defined." & vbCrLf & "All roles must be defined.", MsgBoxStyle.OkOnly, Nothing)
            Else
                SaveRoles()
                ' Closing runs FormClosing, but SaveRoles has already cleared mblnEditted, so no
                ' prompt appears.
                Me.Close()
            End If
        Else 'If Updating All Settings Then
            SaveRoles()
            Me.Close()
        End If
    End Sub
    Private Sub SaveRoles()

        Dim myRet As ObsaTo.Core.Allowance

        ' Central role control can only be on for a centralised payroll bureau; otherwise it is
        ' forced off whatever the checkbox shows.
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            ThisCentralSystemToken.CentralRoleControl = chkControl.Checked
        Else
            ThisCentralSystemToken.CentralRoleControl = False
        End If

        ' Roles are written into the central token only under central role control; otherwise its
        ' Allowances are left as read and only the control flag changes.
        If ThisCentralSystemToken.CentralRoleControl Then
            ' The list is rebuilt from scratch, so roles deleted from the grid are not kept; each
            ' entry is looked up by the role name in column 0.
            ThisCentralSystemToken.Allowances = New ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance)

            For iCount As Integer = 0 To grdRoles.usrRows.Count - 1

                myRet = ThisCentralSystemToken.Allowances.Item(CStr(grdRoles(0, iCount).Value))

                myRet.Inactive = CBool(grdRoles(3, iCount).Value)

                myRet.JobCode = CStr(grdRoles(1, iCount).Value)
                myRet.ParallelJobCode = CStr(grdRoles(2, iCount).Value)

                ' Every saved role has NoFlowToEndOfDay set to False, whatever it was before.
                myRet.NoFlowToEndOfDay = False

                ' Only rows whose Tag holds a backslash update GPS values; for a Tag of "a\b",
                ' GPSx becomes "a" and GPSy "b", and any parts after a second backslash are
                ' ignored.
                If grdRoles.usrRows(iCount).Tag IsNot Nothing AndAlso grdRoles.usrRows(iCount).Tag.ToString <> "" Then
                    If grdRoles.usrRows(iCount).Tag.ToString.Contains("\") Then
                        Dim GPS As String() = grdRoles.usrRows(iCount).Tag.ToString.Split("\"c)

                        myRet.GPSx = GPS(0)
                        myRet.GPSy = GPS(1)
                    End If
                End If

                myRet = Nothing
            Next
        End If

        ' Both tokens are written even when only the control flag changed.
        _comodSerialise.WriteUserSettingsAPI2_0(Me, mSite.SiteName, ThisStoreToken, ThisCentralSystemToken, True, _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau)

        mblnEditted = False

    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub
    Private Sub frmStoreRoles_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Prompts only when something has changed; No runs SaveRoles before the form closes.
        If mblnEditted AndAlso MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Are you sure you want to cancel?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing) = DialogResult.No Then
            SaveRoles()
        End If
    End Sub
    Private Sub grdRoles_usrCellValueChanged(ByVal ColIndex As Integer, ByVal RowIndex As Integer, ByVal PrevValue As String, ByVal NewValue As String, ByRef Cancel As Boolean) Handles grdRoles.usrCellValueChanged
        mblnEditted = True
    End Sub
    Private Sub btnRoleCreate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRoleCreate.Click

        Dim myFrm As frmCreateRole

        ' Both dialog variants are handled through frmCreateRole's Cancelled, RoleName, MYOBJob
        ' and ParallelMYOBJob members and receive the same grid, category names and show flags.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            myFrm = New frmNewLookCreateRole(grdRoles, False, GetTrackingCategoryNames(), GetParallelTrackingCategoryNames(), mbShowMYOBJob, mbShowParallelMYOBJob)
        Else
            myFrm = New frmCreateRole(grdRoles, False, GetTrackingCategoryNames(), GetParallelTrackingCategoryNames(), mbShowMYOBJob, mbShowParallelMYOBJob)
        End If
        myFrm.ShowDialog(Me)

        If myFrm.Cancelled = False Then
            ' The new row gets Nothing as its first argument, so SaveRoles does not set GPS values
            ' for it, and it starts active (False in column 3).
            grdRoles.usrRows.Add(Nothing, New Object() {myFrm.RoleName, myFrm.MYOBJob, myFrm.ParallelMYOBJob, False})
            mblnEditted = True
        End If

    End Sub
    Private Function GetTrackingCategoryNames() As List(Of String)
        Dim myCats As New List(Of String)
        ' Returns an empty list when no categories were loaded, so the create dialog then gets no
        ' choices.
        For iCount As Integer = 0 To mTrackCats.Count - 1
            myCats.Add(mTrackCats(iCount).Name)
        Next
        Return myCats
    End Function
    Private Function GetParallelTrackingCategoryNames() As List(Of String)
        Dim myCats As New List(Of String)
        For iCount As Integer = 0 To mParallelTrackCats.Count - 1
            myCats.Add(mParallelTrackCats(iCount).Name)
        Next
        Return myCats
    End Function
    Private Sub btnRoleDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRoleDelete.Click
        Dim sComp As String

        ' A current row index of -1 means no row is selected, and a message is shown instead.
        If grdRoles.usrCurrentRowIndex <> -1 Then
            sComp = CStr(grdRoles(0, grdRoles.usrCurrentRowIndex).Value)

            ' Cancel, which is also the default button, leaves the grid unchanged.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Are you sure you want to delete Role " & sComp & " ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            grdRoles.usrRows(grdRoles.usrCurrentRowIndex).Remove()
            mblnEditted = True
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select a row to delete", MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub
    Private Sub chkShowInactive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowInactive.CheckedChanged
        Dim i As Integer
        Dim iLastRow As Integer

        Dim bChecked As Boolean

        iLastRow = grdRoles.usrRows.Count - 1
        ' Visibility comes only from column 3: with the box unticked an inactive row is hidden,
        ' with it ticked the row shows, and active rows are always made visible.
        For i = 0 To iLastRow
            bChecked = CBool(grdRoles(3, i).Value)
            If bChecked Then
                grdRoles.usrRows(i).Visible = chkShowInactive.Checked
            Else
                grdRoles.usrRows(i).Visible = True
            End If
        Next
    End Sub
End Class
End Namespace
