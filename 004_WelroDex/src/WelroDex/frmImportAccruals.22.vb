' Sets up an accruals import wizard according to the configured payroll format, builds a
' statistics grid, and shows or hides rows of the converted-data grid by their tick.
' InitializeWizard reads the pay group in force now into mpayUse, sets ImportMode and the stage
' fields, and fills controls per format. It then calls SetGridInfo last, so the statistics grid is
' rebuilt after any branch has run. CheckUncheckAllRows reads the tick column of
' UctGridConvertedData and the chkHideUnticked box. Most of the remaining members are shared
' helpers that take Object, cast it with DirectCast, and either read or assign a form field or
' control property, or forward to a shared member on another type.
Namespace WelroDex
Partial Class frmImportAccruals
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stage numbers are assigned only for the NONE and ASCENDER formats. Any other format keeps
    ''' whatever values the stage fields already hold.
    ''' </summary>
    Private Sub InitializeWizard(sender As Object, e As EventArgs)
        ' Returns before the pay-group lookup and grid setup so the form can open in the designer
        ' without runtime data.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Return
        End If

        ' CType throws InvalidCastException if the group current at this moment is not a
        ' clPayGroup.
        mpayUse = CType(GetGroupAtDate(_comodFiles.Groups, GetCurrentDateTime()), clGroups.clPayGroup)

        ' PayrollFormat is compared at most twice. Any other format falls through to the
        ' MultiSiteImport test at the end, which picks a loader the same way the NONE branch does.
        If _garviDexSettings.PayrollFormat = modEnums.enmPayrollFormat.NONE Then
            ' When a capture is in progress, the NONE branch skips this column insert. The
            ' ASCENDER branch below inserts the same column unconditionally.
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                ' Inserted at index 1 so column 0 stays the tick column that CheckUncheckAllRows
                ' reads.
                UctGridConvertedData.usrColumns.Insert(1, 40, CStr(GetResourceString(320590)), uctGrid.enumType.TEXT, True, GetResourceString(320590), Nothing)
            End If
            ' ImportMode 2 with stages 3 to 6 is the same numbering the ASCENDER branch uses. Keep
            ' the two branches in step.
            ImportMode = 2
            ImportStage = 3
            ValidationStage = 4
            ButtonStage = 5
            LoadStage = 6
            ' In this branch the NONE format still lets the user pick either multi-site combos or
            ' a payroll format.
            If MultiSiteImport Then
                ' LoadMultiSiteCombos and LoadPayrollFormats are alternatives: exactly one of them
                ' runs, chosen by MultiSiteImport.
                LoadMultiSiteCombos()
            Else
                LoadPayrollFormats()
            End If
        ElseIf _garviDexSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then
            ' ASCENDER shows only the first wizard panel and offers no custom import format.
            pnlWizardOne.Visible = True
            ' pnlWizardOne is shown by setting Visible directly, while pnlWizardTwo is hidden
            ' through SetControlVisible, which forwards to a shared member on AvailabilityForm.
            SetControlVisible(pnlWizardTwo, False)
            btnDefineImportFormat.Visible = False
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                ' The data format combo gets a single item, which index 0 then selects.
                AddComboItem(GetComboItems(cboDataFormat), GetResourceString(133298))
            End If
            ' This needs the combo to hold at least one item, or the assignment throws
            ' ArgumentOutOfRangeException. It runs even when a capture is in progress and the item
            ' above is not added.
            cboDataFormat.SelectedIndex = 0
            ' Uses the same arguments as the NONE branch: index 1, width 40, TEXT type, and
            ' resource 320590 both as the caption and as the later text argument.
            UctGridConvertedData.usrColumns.Insert(1, 40, CStr(GetResourceString(320590)), uctGrid.enumType.TEXT, True, GetResourceString(320590), Nothing)
            ImportMode = 2
            ImportStage = 3
            ValidationStage = 4
            ButtonStage = 5
            LoadStage = 6
        ElseIf MultiSiteImport Then
            ' Reached for every format other than NONE and ASCENDER. It makes the same loader
            ' choice as the NONE branch but inserts no column and sets no stage numbers.
            LoadMultiSiteCombos()
        Else
            LoadPayrollFormats()
        End If

        ' Runs in every branch, so the statistics grid is rebuilt each time the wizard
        ' initialises.
        SetGridInfo()
    End Sub

    ''' <summary>
    ''' Builds grdstats as 3 rows by 7 columns. Row 0 holds the column captions, and rows 1 and 2
    ''' hold labels in column 0. It is Public and resets its rows first, so calling it again
    ''' rebuilds the same layout rather than adding to it.
    ''' </summary>
    Public Sub SetGridInfo()
        Dim lastColumn As Integer
        ' GetStatsGrid returns Object. DirectCast throws InvalidCastException if grdstats is not a
        ' C1FlexGrid.
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = DirectCast(GetStatsGrid(Me), C1.Win.C1FlexGrid.C1FlexGrid)

        ' Cutting the rows back to one first drops rows from an earlier run, so only the header
        ' row plus the two label rows remain.
        DirectCast(GetGridRows(grid), C1.Win.C1FlexGrid.RowCollection).Count = 1
        ' Example: a grid left with 5 rows from an earlier run goes to 1 row and then to 3, so
        ' rows 1 and 2 are new rows and none of the earlier labels carry over.
        SetRowCount(GetGridRows(grid), 3)
        ' Seven columns, indices 0 to 6. Each one is named below, and the caption loop relies on
        ' every index having a name.
        SetColumnCount(GetGridColumns(grid), 7)
        ' Rows 1 and 2 carry their labels in column 0. Row 0 is left for the captions.
        SetGridCell(grid, 1, 0, GetResourceString(319562))
        ' The row 2 label calls GetMessageText directly, which GetResourceString wraps, so both
        ' labels come from the same string table.
        SetGridCell(grid, 2, 0, StringTable.StringTable.GetMessageText(319548))
        ' Columns 0 to 6 are reached through GetGridColumns, grid.Cols or a direct
        ' ColumnCollection indexer. Where Name is assigned directly, CStr is needed because
        ' GetResourceString returns Object.
        SetColumnName(GetColumnAt(GetGridColumns(grid), 0), GetResourceString(334162))
        DirectCast(GetColumnAt(grid.Cols, 1), C1.Win.C1FlexGrid.Column).Name = CStr(GetResourceString(334174))
        SetColumnName(GetColumnAt(GetGridColumns(grid), 2), StringTable.StringTable.GetMessageText(334190))
        SetColumnName(GetColumnAt(GetGridColumns(grid), 3), GetResourceString(334236))
        ' Column 4 is set through the ColumnCollection default indexer rather than GetColumnAt.
        ' Both index the same cast collection type.
        DirectCast(GetGridColumns(grid), C1.Win.C1FlexGrid.ColumnCollection)(4).Name = CStr(GetResourceString(334274))
        SetColumnName(GetColumnAt(GetGridColumns(grid), 5), GetResourceString(334322))
        DirectCast(GetGridColumns(grid), C1.Win.C1FlexGrid.ColumnCollection)(6).Name = CStr(GetResourceString(334354))

        ' Copies each column name into its caption, so the visible headers are the resource texts
        ' set above.
        lastColumn = GetColumnCount(grid.Cols) - 1
        ' If GetColumnCount reports the 7 columns set above, lastColumn is 6 and the loop runs 7
        ' times, indices 0 to 6.
        For columnIndex As Integer = 0 To lastColumn
            ' For each index, the name is read through GetGridColumns and the caption is written
            ' through grid.Cols.
            SetColumnCaption(GetColumnAt(grid.Cols, columnIndex), GetColumnName(GetColumnAt(GetGridColumns(grid), columnIndex)))
        Next

        ' Sized after the captions are set so the widths fit the header text.
        grid.AutoSizeCols()
        ' This clears only the local reference. The form's grdstats field still holds the grid.
        grid = Nothing
    End Sub

    ''' <summary>
    ''' Only changes row visibility and never changes a tick. Ticked rows are always shown. Unticked
    ''' rows are hidden while the hide-unticked box is checked.
    ''' </summary>
    Private Sub CheckUncheckAllRows(sender As Object, e As EventArgs)
        ' With no rows, lastRow is -1 and the loop does not run.
        Dim lastRow As Integer = GetRowAddInfoCount(GetUsrRows(UctGridConvertedData)) - 1

        ' Rows are read by index from both the grid indexer, with column first and row second, and
        ' usrRows. The loop bound comes from GetRowAddInfoCount on usrRows, so all three must
        ' describe the same rows.
        For rowIndex As Integer = 0 To lastRow
            ' Column 0 holds the tick. Any value that does not compare equal to True counts as
            ' unticked.
            If Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectEqual(UctGridConvertedData(0, rowIndex).Value, True, False) Then
                SetRowVisible(UctGridConvertedData.usrRows(rowIndex), True)
            Else
                ' The checkbox is read again for each unticked row. Example: with chkHideUnticked
                ' checked, an unticked row gets Visible = False. With it unchecked, the same row
                ' gets Visible = True.
                SetRowVisible(UctGridConvertedData.usrRows(rowIndex), Not IsCheckBoxChecked(GetHideUntickedCheckBox(Me)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Throws InvalidCastException if target does not implement IDisposable, and
    ''' NullReferenceException if it is Nothing.
    ''' </summary>
    Friend Shared Sub DisposeObject(target As Object)
        DirectCast(target, IDisposable).Dispose()
    End Sub

    ''' <summary>
    ''' Returns the My.Forms default instance, which VB creates on first access if none exists. That
    ''' can be a different object from a frmImportAccruals created with New.
    ''' </summary>
    Friend Shared Function GetInstance() As frmImportAccruals
        Return My.Forms.frmImportAccruals
    End Function

    ''' <summary>
    ''' Pairs with ResolveTypeHandle further down: that function turns an integer token into the
    ''' handle this one accepts, and this one turns the handle into a Type.
    ''' </summary>
    Friend Shared Function GetTypeFromHandle(handle As RuntimeTypeHandle) As Type
        Return Type.GetTypeFromHandle(handle)
    End Function

    ''' <summary>
    ''' These shared accessors take Object and cast with DirectCast. Passing anything other than a
    ''' frmImportAccruals, or a value of another control type, throws InvalidCastException.
    ''' </summary>
    Friend Shared Sub SetUctGridConvertedData(form As Object, value As Object)
        ' Each SetXxx helper only assigns the control to the named form field. None of them adds
        ' the control to a Controls collection or changes its properties.
        DirectCast(form, frmImportAccruals).UctGridConvertedData = DirectCast(value, uctGrid)
    End Sub

    Friend Shared Sub SetGrpFileDetails(form As Object, value As Object)
        ' A value that is not a GroupBox throws InvalidCastException. Nothing passes DirectCast
        ' and clears the field.
        DirectCast(form, frmImportAccruals).grpFileDetails = DirectCast(value, GroupBox)
    End Sub

    Friend Shared Sub SetTxtFileToImport(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).txtFileToImport = DirectCast(value, TextBox)
    End Sub

    Friend Shared Sub SetGrpDelim(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).grpDelim = DirectCast(value, GroupBox)
    End Sub

    Friend Shared Sub SetRdoOtherDelimitation(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).rdoOtherDelimitation = DirectCast(value, RadioButton)
    End Sub

    Friend Shared Sub SetRdoSemicolonDelimitation(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).rdoSemicolonDelimitation = DirectCast(value, RadioButton)
    End Sub

    Friend Shared Sub SetTxtOtherDelimitation(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).txtOtherDelimitation = DirectCast(value, TextBox)
    End Sub

    Friend Shared Sub SetRdoTabDelimitation(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).rdoTabDelimitation = DirectCast(value, RadioButton)
    End Sub

    Friend Shared Sub SetLblFileToImport(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).lblFileToImport = DirectCast(value, Label)
    End Sub

    Friend Shared Sub SetLblDataFormat(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).lblDataFormat = DirectCast(value, Label)
    End Sub

    ''' <summary>
    ''' Replacing cboDataFormat here changes which combo InitializeWizard fills and selects, because
    ''' it reads the field each time it runs.
    ''' </summary>
    Friend Shared Sub SetCboDataFormat(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).cboDataFormat = DirectCast(value, ComboBox)
    End Sub

    Friend Shared Sub SetPnlBottom(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).pnlBottom = DirectCast(value, Panel)
    End Sub

    Friend Shared Sub SetBtnCancelWizard(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).btnCancelWizard = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetBtnPreviousStep(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).btnPreviousStep = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetBtnNextStep(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).btnNextStep = DirectCast(value, Button)
    End Sub

    Friend Shared Sub SetPnlDiags(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).pnlDiags = DirectCast(value, Panel)
    End Sub

    ''' <summary>
    ''' SetGridInfo reaches this field through GetStatsGrid, so a grid assigned here is the one that
    ''' SetGridInfo rebuilds.
    ''' </summary>
    Friend Shared Sub SetGrdstats(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).grdstats = DirectCast(value, C1.Win.C1FlexGrid.C1FlexGrid)
    End Sub

    Friend Shared Sub SetPanel1(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).Panel1 = DirectCast(value, Panel)
    End Sub

    ''' <summary>
    ''' CheckUncheckAllRows reads this field through GetHideUntickedCheckBox on every unticked row,
    ''' so a replacement checkbox takes effect on the next pass.
    ''' </summary>
    Friend Shared Sub SetChkHideUnticked(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).chkHideUnticked = DirectCast(value, CheckBox)
    End Sub

    Friend Shared Sub SetChkCheckUncheckAll(form As Object, value As Object)
        DirectCast(form, frmImportAccruals).chkCheckUncheckAll = DirectCast(value, CheckBox)
    End Sub

    ''' <summary>
    ''' The getters return the field typed as Object, so callers cast again before use, as
    ''' SetGridInfo does with GetStatsGrid.
    ''' </summary>
    Friend Shared Function GetPnlWizardOne(form As Object) As Object
        Return DirectCast(form, frmImportAccruals).pnlWizardOne
    End Function

    Friend Shared Function GetGrpFileDetails(form As Object) As Object
        Return DirectCast(form, frmImportAccruals).grpFileDetails
    End Function

    ''' <summary>
    ''' Same behaviour as SuspendPanelLayout. The call is not matched by a ResumeLayout here.
    ''' </summary>
    Friend Shared Sub SuspendControlLayout(control As Object)
        DirectCast(control, Control).SuspendLayout()
    End Sub

    Friend Shared Function GetGrpDelim(form As Object) As Object
        Return DirectCast(form, frmImportAccruals).grpDelim
    End Function

    Friend Shared Function GetPnlBottom(form As Object) As Object
        Return DirectCast(form, frmImportAccruals).pnlBottom
    End Function

    Friend Shared Function GetPnlWizardTwo(form As Object) As Object
        Return DirectCast(form, frmImportAccruals).pnlWizardTwo
    End Function

    Friend Shared Function GetPanel1(form As Object) As Object
        Return DirectCast(form, frmImportAccruals).Panel1
    End Function

    ''' <summary>
    ''' Each SuspendLayout call raises the control's suspend count. Layout stays suspended until a
    ''' matching ResumeLayout brings that count back to zero.
    ''' </summary>
    Friend Shared Sub SuspendPanelLayout(control As Object)
        DirectCast(control, Control).SuspendLayout()
    End Sub

    Friend Shared Function GetUctGridConvertedData(form As Object) As Object
        Return DirectCast(form, frmImportAccruals).UctGridConvertedData
    End Function

    ''' <summary>
    ''' SystemColors is read on each call, so the result follows the current Windows colour scheme
    ''' rather than a value fixed at startup.
    ''' </summary>
    Friend Shared Function GetWindowColor() As Color
        Return SystemColors.Window
    End Function

    Friend Shared Function GetWindowTextColor() As Color
        Return SystemColors.WindowText
    End Function

    Friend Shared Sub SetForeColor(control As Object, value As Color)
        DirectCast(control, Control).ForeColor = value
    End Sub

    Friend Shared Sub SetControlName(control As Object, value As Object)
        ' value must be a String or Nothing. Any other type throws InvalidCastException rather
        ' than being converted.
        DirectCast(control, Control).Name = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetControlSize(control As Object, value As Size)
        DirectCast(control, Control).Size = value
    End Sub

    ''' <summary>
    ''' Returns Object, so callers wrap it in CStr where a String is required.
    ''' </summary>
    Friend Shared Function GetResourceString(id As Integer) As Object
        Return StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub SetUsrAdvanced(grid As Object, value As Object)
        ' Same rule as SetControlName: a non-String value throws InvalidCastException instead of
        ' being converted with CStr.
        DirectCast(grid, uctGrid).usrAdvanced = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetUsrAllowColumnSort(grid As Object, value As Boolean)
        DirectCast(grid, uctGrid).usrAllowColumnSort = value
    End Sub

    Friend Shared Sub SetUsrAllowRowDrag(grid As Object, value As Boolean)
        DirectCast(grid, uctGrid).usrAllowRowDrag = value
    End Sub

    Friend Shared Sub SetUsrRowHeight(grid As Object, value As Integer)
        DirectCast(grid, uctGrid).usrRowHeight = value
    End Sub

    ''' <summary>
    ''' Takes the WinForms ScrollBars enum and passes it to the uctGrid property unchanged.
    ''' </summary>
    Friend Shared Sub SetUsrScrollBars(grid As Object, value As ScrollBars)
        DirectCast(grid, uctGrid).usrScrollBars = value
    End Sub

    Friend Shared Sub SetUsrSelectionMode(grid As Object, value As DataGridViewSelectionMode)
        DirectCast(grid, uctGrid).usrSelectionMode = value
    End Sub

    ''' <summary>
    ''' GetControls and AddControl are meant to be used together, as in
    ''' AddControl(GetControls(parent), child). AddControl casts the Object back to
    ''' Control.ControlCollection.
    ''' </summary>
    Friend Shared Function GetControls(control As Object) As Object
        Return DirectCast(control, Control).Controls
    End Function

    Friend Shared Sub AddControl(controls As Object, control As Object)
        ' A child that does not derive from Control throws InvalidCastException before Add is
        ' reached.
        DirectCast(controls, Control.ControlCollection).Add(DirectCast(control, Control))
    End Sub

    Friend Shared Function GetBtnDefineImportFormat(form As Object) As Object
        Return DirectCast(form, frmImportAccruals).btnDefineImportFormat
    End Function

    Friend Shared Function GetLblDataFormat(form As Object) As Object
        Return DirectCast(form, frmImportAccruals).lblDataFormat
    End Function

    Friend Shared Function GetCboDataFormat(form As Object) As Object
        Return DirectCast(form, frmImportAccruals).cboDataFormat
    End Function

    Friend Shared Sub SetDock(control As Object, value As DockStyle)
        DirectCast(control, Control).Dock = value
    End Sub

    Friend Shared Sub SetLocation(control As Object, value As Point)
        DirectCast(control, Control).Location = value
    End Sub

    Friend Shared Sub SetTabIndex(control As Object, value As Integer)
        DirectCast(control, Control).TabIndex = value
    End Sub

    Friend Shared Function GetBtnFileToImportBrowse(form As Object) As Object
        Return DirectCast(form, frmImportAccruals).btnFileToImportBrowse
    End Function

    ''' <summary>
    ''' The result feeds GetTypeFromHandle to get a Type from an integer token.
    ''' </summary>
    Friend Shared Function ResolveTypeHandle(ByVal token As Integer) As RuntimeTypeHandle
        Return Global.Generated.ModuleTokenResolver.GetTypeHandleByToken(token)
    End Function

    ''' <summary>
    ''' InitializeWizard passes GetComboItems(cboDataFormat) as target and discards the Integer
    ''' returned.
    ''' </summary>
    Friend Shared Function AddComboItem(ByVal target As Object, ByVal item As Object) As Integer
        Return Global.WelroDex.frmSMSSend.AddComboItem(target, item)
    End Function

    ''' <summary>
    ''' From here down, most helpers pass their arguments unchanged to a shared member on another
    ''' type. Their results and exceptions are those of that member.
    ''' </summary>
    Friend Shared Function CompareStrings(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    Friend Shared Function GetColumnCount(ByVal columns As Object) As Integer
        Return Global.WelroDex.clsGenericAccrImport.GetColumnCount(columns)
    End Function

    Friend Shared Function GetComboItems(ByVal target As Object) As Object
        Return Global.WelroDex.frmLorvoNoConfig.GetComboItems(target)
    End Function

    ''' <summary>
    ''' InitializeWizard passes GetCurrentDateTime(), so it gets the group in force now. Passing a
    ''' period start date returns the group for that date instead.
    ''' </summary>
    Friend Shared Function GetGroupAtDate(ByVal groups As Object, ByVal PeriodStartDate As Date) As Object
        Return Global.WelroDex.clsSiteFiles.GetGroupAtDate(groups, PeriodStartDate)
    End Function

    Friend Shared Function GetXmlNodeName(ByVal node As Object) As Object
        Return Global.WelroDex.Xero.modXero.GetXmlNodeName(node)
    End Function

    Friend Shared Function IntToText(ByVal value As Integer) As Object
        Return Global.CompilerShims.RosterHelpers.IntToText(value)
    End Function

    ''' <summary>
    ''' CheckUncheckAllRows calls this with GetHideUntickedCheckBox(Me) to decide whether unticked
    ''' rows stay visible.
    ''' </summary>
    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    Friend Shared Function LateGetMember(ByVal target As Object, ByVal targetType As Type, ByVal memberName As Object, ByVal arguments As Object, ByVal argumentNames As Object, ByVal typeArguments As Object, ByVal copyBack As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.LateGetMember(target, targetType, memberName, arguments, argumentNames, typeArguments, copyBack)
    End Function

    Friend Shared Sub RunStartupTask()
        Global.Availability.Dialogs.AvailabilityForm.RunStartupTask()
    End Sub

    ''' <summary>
    ''' SetGridInfo calls SetColumnCaption, SetColumnCount and SetColumnName on the statistics grid
    ''' columns.
    ''' </summary>
    Friend Shared Sub SetColumnCaption(ByVal column As Object, ByVal caption As Object)
        Global.Availability.Dialogs.AvailabilityForm.SetColumnCaption(column, caption)
    End Sub

    Friend Shared Sub SetColumnCount(ByVal columns As Object, ByVal count As Integer)
        Global.Availability.Dialogs.AvailabilityForm.SetColumnCount(columns, count)
    End Sub

    Friend Shared Sub SetColumnName(ByVal column As Object, ByVal name As Object)
        Global.Availability.Dialogs.AvailabilityForm.SetColumnName(column, name)
    End Sub

    Friend Shared Sub SetControlEnabled(ByVal control As Object, ByVal enabled As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlEnabled(control, enabled)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    ''' <summary>
    ''' col is Object while row is Integer. SetGridInfo passes 0 for col to write the row labels.
    ''' </summary>
    Friend Shared Sub SetGridCell(ByVal grid As Object, ByVal row As Integer, ByVal col As Object, ByVal value As Object)
        Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.SetGridCell(grid, row, col, value)
    End Sub

    ''' <summary>
    ''' SetGridInfo uses this with GetGridRows(grid) after first forcing the row count to 1.
    ''' </summary>
    Friend Shared Sub SetRowCount(ByVal rows As Object, ByVal count As Integer)
        Global.Availability.Dialogs.AvailabilityForm.SetRowCount(rows, count)
    End Sub

    Friend Shared Function SplitString(ByVal a As Object, ByVal b As Object) As Object
        Return Global.WelroDex.RosterStripAPIv1_0.SplitString(a, b)
    End Function

    ''' <summary>
    ''' List(Of T) is invariant, so a List(Of BasicAccrualData) passed here throws
    ''' InvalidCastException. Use GetBasicAccrualDataCount for that list.
    ''' </summary>
    Friend Shared Function GetBasicAccrualCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of XeroJSON.modXero.BasicAccrual)).Count
    End Function

    Friend Shared Function GetBasicAccrualDataCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of XeroJSON.modXero.BasicAccrualData)).Count
    End Function

    Friend Shared Function GetDiagsPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmImportAccruals).pnlDiags
    End Function

    ''' <summary>
    ''' These employee, hours and settings getters return the property as Object. The caller must
    ''' convert the result to the type it needs.
    ''' </summary>
    Friend Shared Function GetEmployeeFirstName(ByVal target As Object) As Object
        Return DirectCast(target, clDB_Reckon_Hosted.EmployeeRet).FirstName
    End Function

    Friend Shared Function GetEmployeeIsActive(ByVal target As Object) As Object
        Return DirectCast(target, clDB_Reckon_Hosted.EmployeeRet).IsActive
    End Function

    Friend Shared Function GetEmployeeName(ByVal target As Object) As Object
        Return DirectCast(target, clDB_Reckon_Hosted.EmployeeRet).Name
    End Function

    Friend Shared Function GetFileToImportTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmImportAccruals).txtFileToImport
    End Function

    Friend Shared Function GetGridColumns(ByVal grid As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.GetGridColumns(grid)
    End Function

    Friend Shared Function GetHideUntickedCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmImportAccruals).chkHideUnticked
    End Function

    Friend Shared Function GetInstructLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmImportAccruals).lblInstruct
    End Function

    Friend Shared Function GetMyobUserId(ByVal target As Object) As Object
        Return DirectCast(target, clGlobalSettings.MyobSettings).UserID
    End Function

    Friend Shared Function GetOtherDelimitationTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmImportAccruals).txtOtherDelimitation
    End Function

    Friend Shared Function GetPremierConnectType(ByVal target As Object) As Object
        Return DirectCast(target, clGlobalSettings.MyobSettings).PremierConnectType
    End Function

    Friend Shared Function GetSickHoursAvailable(ByVal target As Object) As Object
        Return DirectCast(target, clDB_Reckon_Hosted.SickHours).HoursAvailable
    End Function

    Friend Shared Function GetStatsGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmImportAccruals).grdstats
    End Function

    Friend Shared Function GetVacationHours(ByVal target As Object) As Object
        Return DirectCast(target, clDB_Reckon_Hosted.EmployeePayrollInfo).VacationHours
    End Function

    Friend Shared Function GetVacationHoursAvailable(ByVal target As Object) As Object
        Return DirectCast(target, clDB_Reckon_Hosted.VacationHours).HoursAvailable
    End Function

    ''' <summary>
    ''' GetXmlNodeCount and GetXmlNodeAt go together. An index from 0 to Count - 1 returns a node,
    ''' and XmlNodeList returns Nothing for an index at or beyond Count.
    ''' </summary>
    Friend Shared Function GetXmlNodeCount(ByVal target As Object) As Integer
        Return DirectCast(target, Xml.XmlNodeList).Count
    End Function

    ''' <summary>
    ''' UseWaitCursor set on a control also applies to its child controls. Setting it on the form
    ''' therefore covers every control on it.
    ''' </summary>
    Friend Shared Sub SetControlWaitCursor(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Control).UseWaitCursor = value
    End Sub

    ''' <summary>
    ''' CheckUncheckAllRows passes usrRows(rowIndex), which must be a uctGrid.rowInfo, or this cast
    ''' throws InvalidCastException.
    ''' </summary>
    Friend Shared Sub SetRowVisible(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, uctGrid.rowInfo).Visible = value
    End Sub

    ''' <summary>
    ''' CheckUncheckAllRows subtracts 1 from this count for its loop bound, so a result of 0 means
    ''' the loop does not run.
    ''' </summary>
    Friend Shared Function GetRowAddInfoCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmStaffEdit_API.GetRowAddInfoCount(target)
    End Function

    Friend Shared Function FindStaffIndex(ByVal staffEntries As Object, ByVal code As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindStaffIndex(staffEntries, code, IncludeTerminated)
    End Function

    Friend Shared Function GetGridRows(ByVal grid As Object) As Object
        Return Global.WelroDex.clsGenericAccrImport.GetGridRows(grid)
    End Function

    Friend Shared Function GetUsrRows(ByVal target As Object) As Object
        Return DirectCast(target, uctGrid).usrRows
    End Function

    ''' <summary>
    ''' The target must be a uctGrid.rowAddInfo. Anything else throws InvalidCastException before
    ''' Clear is called.
    ''' </summary>
    Friend Shared Sub ClearRowAddInfo(ByVal rows As Object)
        DirectCast(rows, Global.WelroDex.uctGrid.rowAddInfo).Clear()
    End Sub

    ''' <summary>
    ''' SetGridInfo passes indices 0 to 6, which fall within the 7 columns it sets.
    ''' </summary>
    Friend Shared Function GetColumnAt(ByVal columns As Object, ByVal index As Integer) As Object
        Return DirectCast(columns, C1.Win.C1FlexGrid.ColumnCollection)(index)
    End Function

    ''' <summary>
    ''' InitializeWizard uses this time to choose the pay group, so the pay group in force can
    ''' change with the moment the wizard opens.
    ''' </summary>
    Friend Shared Function GetCurrentDateTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Function GetXmlNodeAt(ByVal nodes As Object, ByVal index As Integer) As Object
        Return DirectCast(nodes, Xml.XmlNodeList)(index)
    End Function

    Friend Shared Function ShowMessageBox(ByVal owner As Object, ByVal text As Object, Optional ByVal caption As Object = Nothing, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        ' With no caption, the short Show overload is used and buttons, icon and defaultButton are
        ' ignored. Example: ShowMessageBox(Me, text, Nothing, MessageBoxButtons.YesNo) shows no
        ' Yes/No choice, so pass a caption whenever those options matter.
        If caption Is Nothing Then Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text))
        Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption), buttons, icon, defaultButton)
    End Function

    ''' <summary>
    ''' staffList must be an ObsaTo.Core.StaffList. Any other type throws InvalidCastException
    ''' before the conversion runs.
    ''' </summary>
    Friend Shared Function ConvertStaffListForPrinting(ByVal staffList As Object) As Object
        Return Global.WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(DirectCast(staffList, ObsaTo.Core.StaffList))
    End Function

    ''' <summary>
    ''' The result is the node's XmlNodeList, which can be passed to GetXmlNodeCount and
    ''' GetXmlNodeAt.
    ''' </summary>
    Friend Shared Function GetChildNodes(ByVal target As Object) As Object
        Return DirectCast(target, Xml.XmlNode).ChildNodes
    End Function

    Friend Shared Function GetPayrollPassword(ByVal settings As Object) As Object
        Return DirectCast(settings, Global.WelroDex.clGlobalSettings.MyobSettings).Password
    End Function

    Friend Shared Function GetSiteIndex(ByVal sites As Object, ByVal siteName As Object) As Integer
        ' siteName goes through CStr first, so a number such as 12 is looked up as the text "12".
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function

    Friend Shared Function GetColumnName(ByVal target As Object) As Object
        Return DirectCast(target, C1.Win.C1FlexGrid.Column).Name
    End Function

    ''' <summary>
    ''' Two-part and three-part joins forward to different types. Choose the helper by the number of
    ''' parts.
    ''' </summary>
    Friend Shared Function ConcatenateTwoStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Shared Function ConcatenateThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    ''' <summary>
    ''' Stands, like RunStartupTask, for a statement left out, and does nothing:
    ''' the form's other routines end in RunStartupTask in the same place, after their last step.
    ''' </summary>
    Private Sub RefreshImportState()
    End Sub
End Class
End Namespace
