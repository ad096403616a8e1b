' Imports rows ticked in the import grid into either the site's allowance list or its department
' list, then saves the updated settings. OkButtonClick drives the work: it checks that at least
' one row is ticked and reads the user settings first. It then calls ImportAllowanceRows or
' ImportDepartmentRows, converts the changed list into the central settings object, and writes
' both settings objects back. InitialiseRowChecks and CheckAllChanged keep the check-all box and
' the per-row ticks in step. The many shared one-line helpers cast an Object argument to a
' concrete form, control, grid or settings type, or pass the call to another module.
Imports SolriNia.clSettingsClasses
Imports SolriNia
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmNewLookImportDepartmentsAndRoles
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared reference read by IsInstanceNull and GetInstance; those helpers only report what is
    ''' stored here.
    ''' </summary>
    Friend Shared Instance As frmNewLookImportDepartmentsAndRoles



    Private Sub OkButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)

        'import the new departments etc

        Dim blnDeptRatesConfirm As Boolean

        ' An empty grid closes the form straight away, without reading or writing any settings.
        If uctGridImport.usrRows.Count <= 0 Then
            Me.Close()
            Exit Sub
        End If

        ' Column 0 holds each row's tick box, and one ticked row is enough to go on. Every row is
        ' still visited; the loop only sets the flag.
        blnDeptRatesConfirm = False
        For intRow = 0 To uctGridImport.usrRows.Count - 1

            If uctGridImport(0, intRow).Value = True Then
                blnDeptRatesConfirm = True
            End If

        Next

        If blnDeptRatesConfirm = True Then
            ' Settings must be read before any list is changed, because the later convert and
            ' write steps work on _userSettings and _centralUserSettings. The last argument is
            ' True only when the bureau is centralised and this location is the payroll bureau. If
            ' the read fails, the sub leaves with nothing imported and the form stays open.
            If Not (_comodSerialise.ReadUserSettingsAPI2_0(Me, _selectedSiteName, _userSettings, _centralUserSettings, True, AppSettings.CentralisedPayrollBureau AndAlso AppSettings.ThisLocationIsPayrollBureau)) Then
                Exit Sub
            End If
        Else
            ' Shown when no row is ticked; the form stays open so the user can tick rows and try
            ' again.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetLocalisedString(871660)), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If


        ' A False IncludeRoles imports into the site's allowances, and a True one imports into
        ' departments. Only the list that was changed is converted into the central settings.
        If IncludeRoles = False Then
            ImportAllowanceRows()
            UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclSiteSettings(_centralUserSettings, _comodFiles.SiteSettings)
        Else
            ImportDepartmentRows()
            UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclDepartments(_centralUserSettings, _comodFiles.Depts)
        End If

        ' Runs even when an import sub stopped early at a duplicate row, so any rows added before
        ' that point are still saved.
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Me, _selectedSiteName, _userSettings, _centralUserSettings, True)

        ' Only this path returns OK to the caller; the early exits above either leave the form
        ' open or close it without setting OK.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    ''' <summary>
    ''' Walks the grid in row order, adding each ticked row as a department. Column 1 gives the name
    ''' and column 2 gives the job code.
    ''' </summary>
    Private Sub ImportDepartmentRows()
        For intRow = 0 To uctGridImport.usrRows.Count - 1
            If CBool(uctGridImport(0, intRow).Value) Then
                ' A late-bound Get on the department items, using a member name taken from the
                ' string table and the row's name as its argument. A result of -1 is taken to mean
                ' that no department of that name exists yet.
                If CInt(CallByName(_comodFiles.Depts.Items, CStr(GetLocalisedString(16690)), CallType.Get, uctGridImport(1, intRow).Value)) = -1 Then
                    ' Column 2 goes into only one of the two job slots. For example, with
                    ' OverwriteExisting False and "J100" in column 2, the job is "J100" and the
                    ' parallel job is ""; with OverwriteExisting True the two are swapped. The
                    ' ratio is always 0.
                    AddDepartment(_comodFiles.Depts.Items, CStr(uctGridImport(1, intRow).Value), CStr(If(OverwriteExisting = False, uctGridImport(2, intRow).Value, "")), CStr(If(OverwriteExisting = True, uctGridImport(2, intRow).Value, "")), 0)
                Else
                    ' On the first name that already exists, the user is told and the loop ends.
                    ' Rows after it are skipped, and departments added before it stay in the list.
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, uctGridImport(1, intRow).Value & GetLocalisedString(871740) & GetLocalisedString(4824) & GetLocalisedString(4824) & GetLocalisedString(871794), MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Same flow as ImportDepartmentRows, but rows are added to the site settings' allowance list
    ''' instead.
    ''' </summary>
    Private Sub ImportAllowanceRows()

        'add the new allowances


        'just update the list, DO NOT REDISPLAY!

        For intRow = 0 To uctGridImport.usrRows.Count - 1

            If CBool(uctGridImport(0, intRow).Value) Then
                ' Same late-bound name lookup as for departments, here against the allowance list;
                ' -1 means the name is not yet present.
                If CInt(CallByName(_comodFiles.SiteSettings.Allowances, CStr(GetLocalisedString(16690)), CallType.Get, uctGridImport(1, intRow).Value)) = -1 Then
                    ' Allowances are added with the second flag False, both GPS values empty and
                    ' inactive False. Column 2 fills the job or the parallel job, depending on
                    ' OverwriteExisting.
                    AddAllowance(_comodFiles.SiteSettings.Allowances, CStr(uctGridImport(1, intRow).Value), False, CStr(If(OverwriteExisting = False, uctGridImport(2, intRow).Value, "")), CStr(If(OverwriteExisting = True, uctGridImport(2, intRow).Value, "")), "", "", False)
                Else
                    ' A duplicate name ends the loop here too; allowances already added stay, and
                    ' OkButtonClick still converts and writes them.
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, uctGridImport(1, intRow).Value & GetLocalisedString(871740) & GetLocalisedString(4824) & GetLocalisedString(4824) & GetLocalisedString(871794), MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies the check-all box state onto every row's tick in column 0. InitialiseRowChecks
    ''' detaches this handler while it sets the box, so this runs only on a user change.
    ''' </summary>
    Private Sub CheckAllChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For intRow = 0 To uctGridImport.usrRows.Count - 1
            uctGridImport(0, intRow).Value = nlchkCheckUncheckAll.Checked
        Next
    End Sub

    ''' <summary>
    ''' Makes the check-all box show ticked only when every grid row is ticked. It does nothing for
    ''' an empty grid or when intOutlet is not 0. Of its parameters, only intOutlet is read.
    ''' </summary>
    Private Sub InitialiseRowChecks(ByVal intOutlet As Integer, ByVal intItem As Integer, ByVal strDepartment As String, ByVal strRole As String, ByRef blnItemSelected As Boolean)

        Dim blnCheck As Boolean

        If uctGridImport.usrRows.Count <= 0 Then Exit Sub

        If intOutlet <> 0 Then Exit Sub

        'set to true if we have not found any items not selected'
        blnCheck = True

        ' For example, with three rows of which one is unticked, blnCheck ends False and the
        ' check-all box is cleared.
        For intRow = 0 To uctGridImport.usrRows.Count - 1
            If uctGridImport(0, intRow).Value = False Then blnCheck = False
        Next

        ' Without detaching the handler, setting Checked would raise CheckAllChanged and overwrite
        ' every row's tick with the summary value.
        RemoveHandler nlchkCheckUncheckAll.CheckedChanged, AddressOf CheckAllChanged
        nlchkCheckUncheckAll.Checked = blnCheck
        AddHandler nlchkCheckUncheckAll.CheckedChanged, AddressOf CheckAllChanged
    End Sub

    Private Sub SortByNameChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nlchkSortByName.CheckedChanged
        If uctGridImport.usrRows.Count <= 0 Then Exit Sub
        ' Ticked sorts by column 1 (the name); unticked sorts by column 2. Both sorts are
        ' ascending.
        uctGridImport.usrSort(If(nlchkSortByName.Checked = True, 1, 2), SortOrder.Ascending, -1)

    End Sub

    ''' <summary>
    ''' The shared helpers below take Object arguments and cast them. A value of the wrong type
    ''' raises InvalidCastException at the cast, and Nothing fails on the member access that
    ''' follows.
    ''' </summary>
    Friend Shared Sub DisposeObject(ByVal target As Object)
        CType(target, IDisposable).Dispose()
    End Sub
    ''' <summary>
    ''' Calls the form's Dispose(Boolean) overload with the given flag.
    ''' </summary>
    Friend Shared Sub DisposeForm(ByVal target As Object, ByVal disposing As Boolean)
        CType(target, frmNewLookImportDepartmentsAndRoles).Dispose(disposing)
    End Sub
    Friend Shared Function IsInstanceNull() As Boolean
        Return Instance Is Nothing
    End Function
    Friend Shared Function GetInstance() As frmNewLookImportDepartmentsAndRoles
        Return Instance
    End Function
    ''' <summary>
    ''' Resolves a runtime type handle to its Type.
    ''' </summary>
    Friend Shared Function GetTypeOf(ByVal handle As RuntimeTypeHandle) As Type
        Return Type.GetTypeFromHandle(handle)
    End Function
    Friend Shared Sub SetImportGrid(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookImportDepartmentsAndRoles).uctGridImport = CType(value, NewuctGrid)
    End Sub
    Friend Shared Sub SetImportButton(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookImportDepartmentsAndRoles).nbtImport = CType(value, NewButton)
    End Sub
    Friend Shared Sub SetTitleBar(ByVal target As Object, ByVal value As Object)
        CType(target, frmNewLookImportDepartmentsAndRoles).NewTitleBar1 = CType(value, NewTitleBar)
    End Sub
    Friend Shared Sub SuspendControlLayout(ByVal target As Object)
        CType(target, Control).SuspendLayout()
    End Sub
    Friend Shared Function GetSortByNameCheckBox(ByVal target As Object) As Object
        Return CType(target, frmNewLookImportDepartmentsAndRoles).nlchkSortByName
    End Function
    Friend Shared Function TransparentColour() As Color
        Return System.Drawing.Color.Transparent
    End Function
    Friend Shared Sub SetButtonBackColour(ByVal target As Object, ByVal value As Color)
        CType(target, ButtonBase).BackColor = value
    End Sub
    ''' <summary>
    ''' Returns Object, so callers wrap it in CStr before use as text.
    ''' </summary>
    Friend Shared Function GetLocalisedString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function
    Friend Shared Sub SetControlFont(ByVal target As Object, ByVal value As Object)
        CType(target, Control).Font = CType(value, Font)
    End Sub
    Friend Shared Sub SetControlForeColour(ByVal target As Object, ByVal value As Color)
        CType(target, Control).ForeColor = value
    End Sub
    Friend Shared Sub SetCheckBoxHighlight(ByVal target As Object, ByVal value As Boolean)
        CType(target, NewCheckBox).Highlight = value
    End Sub
    Friend Shared Sub SetControlLocation(ByVal target As Object, ByVal value As Point)
        CType(target, Control).Location = value
    End Sub
    Friend Shared Sub SetControlName(ByVal target As Object, ByVal value As Object)
        CType(target, Control).Name = CType(value, String)
    End Sub
    Friend Shared Sub SetControlPadding(ByVal target As Object, ByVal value As Padding)
        CType(target, Control).Padding = value
    End Sub
    Friend Shared Sub SetControlSize(ByVal target As Object, ByVal value As Size)
        CType(target, Control).Size = value
    End Sub
    Friend Shared Sub SetControlTabIndex(ByVal target As Object, ByVal value As Integer)
        CType(target, Control).TabIndex = value
    End Sub
    Friend Shared Sub SetButtonText(ByVal target As Object, ByVal value As Object)
        CType(target, ButtonBase).Text = CType(value, String)
    End Sub
    Friend Shared Sub SetUseVisualStyleBackColour(ByVal target As Object, ByVal value As Boolean)
        CType(target, ButtonBase).UseVisualStyleBackColor = value
    End Sub
    Friend Shared Function GetCheckUncheckAllCheckBox(ByVal target As Object) As Object
        Return CType(target, frmNewLookImportDepartmentsAndRoles).nlchkCheckUncheckAll
    End Function
    Friend Shared Sub SetCheckBoxAutoSize(ByVal target As Object, ByVal value As Boolean)
        CType(target, NewCheckBox).AutoSize = value
    End Sub
    Friend Shared Sub SetCheckState(ByVal target As Object, ByVal value As CheckState)
        CType(target, CheckBox).CheckState = value
    End Sub
    Friend Shared Function GetImportGrid(ByVal target As Object) As Object
        Return CType(target, frmNewLookImportDepartmentsAndRoles).uctGridImport
    End Function
    Friend Shared Sub SetGridAutoResizeColumns(ByVal target As Object, ByVal value As Boolean)
        CType(target, uctGrid).AutoResizeColumns = value
    End Sub
    Friend Shared Function WhiteColour() As Color
        Return System.Drawing.Color.White
    End Function
    Friend Shared Sub SetControlBackColour(ByVal target As Object, ByVal value As Color)
        CType(target, Control).BackColor = value
    End Sub
    Friend Shared Sub SetGridFontForDisplay(ByVal target As Object, ByVal value As Object)
        CType(target, NewuctGrid).FontForDisplay = CType(value, Font)
    End Sub
    Friend Shared Sub SetGridAllowColumnSort(ByVal target As Object, ByVal value As Boolean)
        CType(target, uctGrid).usrAllowColumnSort = value
    End Sub
    Friend Shared Sub SetGridAllowMultiSelect(ByVal target As Object, ByVal value As Boolean)
        CType(target, uctGrid).usrAllowMultiSelect = value
    End Sub
    Friend Shared Sub SetGridRowHeaderWidth(ByVal target As Object, ByVal value As Integer)
        CType(target, uctGrid).usrRowHeaderWidth = value
    End Sub
    Friend Shared Sub SetGridRowHeight(ByVal target As Object, ByVal value As Integer)
        CType(target, uctGrid).usrRowHeight = value
    End Sub
    Friend Shared Sub SetGridScrollBars(ByVal target As Object, ByVal value As ScrollBars)
        CType(target, uctGrid).usrScrollBars = value
    End Sub
    Friend Shared Sub SetGridSelectionMode(ByVal target As Object, ByVal value As DataGridViewSelectionMode)
        CType(target, uctGrid).usrSelectionMode = value
    End Sub
    Friend Shared Function GetImportButton(ByVal target As Object) As Object
        Return CType(target, frmNewLookImportDepartmentsAndRoles).nbtImport
    End Function
    Friend Shared Sub SetControlAnchor(ByVal target As Object, ByVal value As AnchorStyles)
        CType(target, Control).Anchor = value
    End Sub
    ''' <summary>
    ''' Returns the button's FlatAppearance object so that its own properties can be set.
    ''' </summary>
    Friend Shared Function GetFlatAppearance(ByVal target As Object) As Object
        Return CType(target, ButtonBase).FlatAppearance
    End Function
    Friend Shared Sub SetButtonFlatStyle(ByVal target As Object, ByVal value As FlatStyle)
        CType(target, ButtonBase).FlatStyle = value
    End Sub
    Friend Shared Sub SetOverrideButtonColours(ByVal target As Object, ByVal value As Boolean)
        CType(target, NewButton).OverrideButtonColours = value
    End Sub
    Friend Shared Sub SetButtonStyle(ByVal target As Object, ByVal value As NewButton.NewButtonStyle)
        CType(target, NewButton).Style = value
    End Sub

    Friend Shared Sub CloseForm(ByVal form As Object)
        Global.Availability.Dialogs.AvailabilityForm.CloseForm(form)
    End Sub

    Friend Shared Function GetDepartmentCount(ByVal a As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.GetDepartmentCount(a)
    End Function

    ''' <summary>
    ''' Passes the call on to modXero.GetSubstring unchanged.
    ''' </summary>
    Friend Shared Function GetSubstring(ByVal text As Object, ByVal startIndex As Integer, ByVal length As Integer) As Object
        Return Global.WelroDex.Xero.modXero.GetSubstring(text, startIndex, length)
    End Function

    Friend Shared Sub SetTitleBarText(ByVal target As Object, ByVal value As Object)
        Global.PayrollPrinting.PrintOptionsForm.SetTitleBarText(target, value)
    End Sub

    ''' <summary>
    ''' Expects a List of clAllowance; any other allowance collection type fails the DirectCast.
    ''' </summary>
    Friend Shared Function GetAllowanceCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clSiteSettings.clAllowance)).Count
    End Function

    ''' <summary>
    ''' The next helpers each step one level into the hosted Reckon response objects. QBXML gives
    ''' the message set, which gives the class or customer query results.
    ''' </summary>
    Friend Shared Function GetClassQueryRs(ByVal target As Object) As Object
        Return DirectCast(target, clDB_Reckon_Hosted.QBXMLMsgsRs).ClassQueryRs
    End Function

    Friend Shared Function GetCustomerQueryRs(ByVal target As Object) As Object
        Return DirectCast(target, clDB_Reckon_Hosted.QBXMLMsgsRs).CustomerQueryRs
    End Function

    Friend Shared Function GetCustomerRetCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clDB_Reckon_Hosted.CustomerRet)).Count
    End Function

    Friend Shared Function GetQbxmlMsgsRs(ByVal target As Object) As Object
        Return DirectCast(target, clDB_Reckon_Hosted.QBXML).QBXMLMsgsRs
    End Function

    Friend Shared Function GetStringLength(ByVal target As Object) As Integer
        Return DirectCast(target, String).Length
    End Function

    ''' <summary>
    ''' Returns the grid's rows collection as Object; ClearRowAddInfo expects a rowAddInfo instance.
    ''' </summary>
    Friend Shared Function GetGridRows(ByVal target As Object) As Object
        Return DirectCast(target, uctGrid).rows
    End Function

    ''' <summary>
    ''' When caption is Nothing, the short Show overload is used, so any buttons, icon or default
    ''' button passed in are ignored and the dialog's result comes from that overload.
    ''' </summary>
    Friend Shared Function ShowMessageBox(ByVal owner As Object, ByVal text As Object, Optional ByVal caption As Object = Nothing, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        If caption Is Nothing Then Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text))
        Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption), buttons, icon, defaultButton)
    End Function

    ''' <summary>
    ''' Matches departments by name through clDepartments.IndexOf, after turning the name into a
    ''' String.
    ''' </summary>
    Friend Shared Function FindDepartmentIndex(ByVal departments As Object, ByVal name As Object) As Integer
        Return DirectCast(departments, Global.WelroDex.clGarviDexSettings.clDepartments).IndexOf(CStr(name))
    End Function

    Friend Shared Function GetPayrollPassword(ByVal settings As Object) As Object
        Return DirectCast(settings, Global.WelroDex.clGlobalSettings.MyobSettings).Password
    End Function

    ''' <summary>
    ''' Argument order matches clAllowances.Add: name, flow flag, job, parallel job, two GPS values,
    ''' then inactive.
    ''' </summary>
    Friend Shared Sub AddAllowance(ByVal allowances As Object, ByVal name As String, ByVal doesNotFlowToEndOfDay As Boolean, ByVal jobCode As String, ByVal parallelJobCode As String, ByVal gpsX As String, ByVal gpsY As String, ByVal inactive As Boolean)
        DirectCast(allowances, clSiteSettings.clAllowances).Add(name, doesNotFlowToEndOfDay, jobCode, parallelJobCode, gpsX, gpsY, inactive)
    End Sub

    ''' <summary>
    ''' Argument order matches clDepartments.Add: name, job, parallel job, then the ratio.
    ''' </summary>
    Friend Shared Sub AddDepartment(ByVal departments As Object, ByVal name As String, ByVal myobJob As String, ByVal parallelMyobJob As String, ByVal ratio As Integer)
        DirectCast(departments, clGarviDexSettings.clDepartments).Add(name, myobJob, parallelMyobJob, ratio)
    End Sub

    Friend Shared Sub ClearRowAddInfo(ByVal rows As Object)
        DirectCast(rows, uctGrid.rowAddInfo).Clear()
    End Sub

    ''' <summary>
    ''' The next four lookups search by job code or parallel job code rather than by name. Each
    ''' returns the index reported by the collection's own IndexOf method.
    ''' </summary>
    Friend Shared Function FindAllowanceIndexByJob(ByVal allowances As Object, ByVal job As String) As Integer
        Return DirectCast(allowances, clSiteSettings.clAllowances).IndexOfJob(job)
    End Function

    Friend Shared Function FindAllowanceIndexByParallelJob(ByVal allowances As Object, ByVal job As String) As Integer
        Return DirectCast(allowances, clSiteSettings.clAllowances).IndexOfParallelJob(job)
    End Function

    Friend Shared Function FindDepartmentIndexByMyobJob(ByVal departments As Object, ByVal job As String) As Integer
        Return DirectCast(departments, clGarviDexSettings.clDepartments).IndexOfMYOBJob(job)
    End Function

    Friend Shared Function FindDepartmentIndexByParallelMyobJob(ByVal departments As Object, ByVal job As String) As Integer
        Return DirectCast(departments, clGarviDexSettings.clDepartments).IndexOfParallelMYOBJob(job)
    End Function

    ''' <summary>
    ''' These three pass the MYOB settings to _comodMain, which supplies the email, password or user
    ''' id used for the payroll system.
    ''' </summary>
    Friend Shared Function GetMyobEmailForPayroll(ByVal settings As Object) As Object
        Return _comodMain.GetMyMYOBEmailForPayrollSystem(DirectCast(settings, clGlobalSettings.MyobSettings))
    End Function

    Friend Shared Function GetMyobPasswordForPayroll(ByVal settings As Object) As Object
        Return _comodMain.GetMyMYOBPasswordForPayrollSystem(DirectCast(settings, clGlobalSettings.MyobSettings))
    End Function

    Friend Shared Function GetUserIdForPayroll(ByVal settings As Object) As Object
        Return _comodMain.GetUserIdForPayrollSystem(DirectCast(settings, clGlobalSettings.MyobSettings))
    End Function

    Friend Shared Function GetTitleBar(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportDepartmentsAndRoles).NewTitleBar1
    End Function

    ''' <summary>
    ''' Casts the form to IComponent and asks UiHelpers whether it is running inside the designer.
    ''' </summary>
    Friend Shared Function IsInDesignMode(ByVal target As Object) As Boolean
        Return ColorImaging.UiHelpers.IsRunningInDesigner(DirectCast(target, System.ComponentModel.IComponent))
    End Function

    ''' <summary>
    ''' Loads payroll credentials for the given company file into the supplied MYOB settings object
    ''' through ReckonApiBridge.
    ''' </summary>
    Friend Shared Sub SyncMyobSettings(ByVal companyFile As String, ByVal settings As Object)
        Global.Payroll.Integration.ReckonApiBridge.LoadPayrollCredentials(companyFile, DirectCast(settings, clGlobalSettings.MyobSettings))
    End Sub
End Class
End Namespace
