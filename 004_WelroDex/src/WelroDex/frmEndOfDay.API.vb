' Builds the end-of-day form's one-row sales grid for the day found by adding miDayIndexBase14
' days to mtTimesheetStartDate. The layout is a single total column, one column per department or
' one per cost centre, plus an optional lotto column, and each cell is filled from that day's
' DepartmentInfo sales. After filling, the grid may be resized around a horizontal scroll bar.
' When UsingRalderex and this PC's sales processing allow it and no sales show yet, sales are
' reloaded, with a Yes/No prompt unless the day is past. The remaining shared members cast an
' Object argument to a concrete control, list or item type, or pass the call to a helper on
' another form or module.
Option Explicit On


Imports System.Data.SqlClient
Imports ObsaTo.Core.Chart
Imports System.Windows.Forms.MouseEventArgs
Imports ObsaTo.Core
Imports ObsaTo.APIControl
Imports ObsaTo.Core.Timesheet

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Day offset from BaseDate. In this file it is read only by the past-day test that decides
    ''' whether sales reload without a prompt.
    ''' </summary>
    Private _currentDayIndex As Int32

    ''' <summary>
    ''' Offset in days added to mtTimesheetStartDate to pick the timesheet day whose sales fill the
    ''' grid. For example, a start date of the 1st with an offset of 9 reads the day of the 10th.
    ''' </summary>
    Protected miDayIndexBase14 As Int32
    ''' <summary>
    ''' The reload test dates the day as this value plus _currentDayIndex, while the figures come
    ''' from mtTimesheetStartDate plus miDayIndexBase14, so the two pairs are set apart from each
    ''' other.
    ''' </summary>
    Private BaseDate As DateTime
    ''' <summary>
    ''' Start of the loaded timesheet, and the base for every day lookup in BuildSalesGrid.
    ''' </summary>
    Protected mtTimesheetStartDate As DateTime

    ''' <summary>
    ''' Adds the columns and the single row without clearing any, so the fixed index Rows(0) and the
    ''' column-to-cell matching assume the grid starts empty. The layout is chosen by a chain of
    ''' GoTo labels. The single-column path jumps past DeptSales to AddLotto, and both column paths
    ''' meet at AddLotto. Filling then repeats the same tests in If/ElseIf order, so each cell lands
    ''' in the column built for it.
    ''' </summary>
    Private Sub BuildSalesGrid()

        Dim c1c As DataGridViewColumn

        Dim blnScrollVisible As Boolean

        Dim dpts As List(Of String)

        Dim i As Int32

        Dim foreC As Color, backC As Color

        Dim j As Int32, k As Int32

        Dim sngSales As Single, sngDeptSales As Single, sngLottoSales As Single, sngCostCentreSales As Single

        Dim dtNow As DateTime
        Dim sPosName As String
        Dim posType As modEnums.enmSalesType
        Dim vsbMain As VScrollBar

        ' With sales hidden, the grid is still built when cost centres are in use and sales are
        ' forced by cost centre.
        If Not _comodFiles.SiteSettings.ShowSales Then
            If Not _comodFiles.GarviDex.UseCostCentres Then Exit Sub
            If Not _comodFiles.GarviDex.ForceSalesByCostCentre Then Exit Sub
        End If

        ' Detached so that filling the cells below does not raise OnGridCellChanged; every path
        ' past this point ends at HookEvents, which attaches it again. The exits above return
        ' before it is detached.
        RemoveHandler grdSales.CellValueChanged, AddressOf OnGridCellChanged

        ' The grid is hidden here, but the handler is still reattached at HookEvents.
        If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso Not _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
            grdSales.Visible = False
            GoTo HookEvents
        End If

        grdSales.Visible = True

        ' Either source of departments leads to GetDepts. With neither, control still reaches the
        ' forced cost-centre test, so cost-centre columns can appear on a site with no
        ' departments.
        If _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0 Then GoTo GetDepts

        If _comodFiles.GarviDex.SeparateSalesByDepartment AndAlso _comodFiles.GarviDex.Departments.Count > 0 Then GoTo GetDepts

        GoTo GetCostCentreSales

GetDepts:

        ' When department sales are not kept at site level, this falls through to the cost centre
        ' test and then to a single total column.
        If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then GoTo DeptSales

GetCostCentreSales:

        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then GoTo DeptSales

        ' Single-column layout, used when neither per-department nor forced cost-centre columns
        ' apply. Its one cell is filled by the final Else branch below.
        c1c = New DataGridViewColumn

        c1c.HeaderText = CStr(GetObjectByIndex(181262))

        c1c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        ' Cells receive strings already produced by Format, so this numeric format does not
        ' reshape the text shown.
        c1c.DefaultCellStyle.Format = "0.00"

        c1c.CellTemplate = New DataGridViewTextBoxCell

        c1c.CellTemplate.Style.Format = ""

        ' A fixed width of 100 pixels, the same for every column this method adds.
        c1c.Width = 100

        grdSales.Columns.Add(c1c)

        GoTo AddLotto

DeptSales:

        dpts = New List(Of String)

        ' Cost centres take precedence over departments here, matching the order of the fill
        ' branches below, where the cost-centre test also comes first.
        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then
            dpts = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.CostCentres)
        Else
            dpts = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.GetAllDepartmentNames())
        End If

        For i = 0 To dpts.Count - 1

            c1c = New DataGridViewColumn

            c1c.HeaderText = dpts(i)

            c1c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            c1c.DefaultCellStyle.Format = "0.00"

            c1c.CellTemplate = New DataGridViewTextBoxCell

            c1c.CellTemplate.Style.Format = ""

            c1c.Width = 100

            ' Colours are looked up by the column's name, so each department or cost-centre column
            ' carries the colour configured for that name.
            _comodFiles.Colours.GetDeptColours(dpts(i), foreC, backC)

            c1c.DefaultCellStyle.ForeColor = foreC

            c1c.DefaultCellStyle.BackColor = backC

            ' Filtered-out departments are hidden rather than skipped, so column indexes still
            ' match the department list.
            If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso Not msDepartmentFilter.Contains(dpts(i)) Then
                c1c.Visible = False
            End If

            grdSales.Columns.Add(c1c)

        Next i

AddLotto:

        ' Added after every other layout path has run, so the lotto column sits at the far right
        ' whichever branch built the columns before it.
        If _comodFiles.GarviDex.ShowXLottoFigures Then

            c1c = New DataGridViewColumn

            c1c.HeaderText = CStr(GetObjectByIndex(622094))

            c1c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            c1c.DefaultCellStyle.Format = "0.00"

            c1c.CellTemplate = New DataGridViewTextBoxCell

            c1c.CellTemplate.Style.Format = ""

            c1c.Width = 100

            grdSales.Columns.Add(c1c)

        End If

        ' The grid holds exactly one row, and every cell write below uses index 0.
        grdSales.Rows.Add()

        ' The row header joins two string-table texts, and the second one is chosen by UseSales.
        grdSales.Rows(0).HeaderCell.Value = CStr(GetObjectByIndex(237440)) & CStr(If(_comodFiles.SiteSettings.UseSales, GetObjectByIndex(191182), GetObjectByIndex(622112)))

        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then

            ' Cell j is filled from CostCentres(j), matching the column order built from the same
            ' cost centre list above.
            For j = 0 To _comodFiles.GarviDex.CostCentres.Count - 1
                ' The day object is looked up by date, then the cost centre's entry by name.
                ' ActualSales is a Single, so the zero test below is an exact comparison.
                sngCostCentreSales = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(_comodFiles.GarviDex.CostCentres(j)).ActualSales
                ' A zero total shows as a blank cell. Other values get two decimals, e.g. 1234.5
                ' shows as "1234.50".
                If sngCostCentreSales <> 0 Then
                    grdSales.Rows(0).Cells(j).Value = Format(sngCostCentreSales, "0.00")
                Else
                    grdSales.Rows(0).Cells(j).Value = ""
                End If
            Next j

        ElseIf _comodFiles.SiteSettings.SiteLevelSalesByDepartment AndAlso ((_comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0) OrElse (_comodFiles.GarviDex.SeparateSalesByDepartment AndAlso _comodFiles.GarviDex.Departments.Count > 0)) Then

            ' Cell k is filled from Departments(k), so the column at index k must hold the same
            ' department.
            For k = 0 To _comodFiles.GarviDex.Departments.Count - 1
                ' Each department is read by its Name, while the columns were headed from
                ' GetAllDepartmentNames. The counts and order of those two lists decide whether
                ' cells line up.
                sngDeptSales = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(_comodFiles.GarviDex.Departments(k).Name).ActualSales
                If sngDeptSales <> 0 Then
                    grdSales.Rows(0).Cells(k).Value = Format(sngDeptSales, "0.00")
                Else
                    grdSales.Rows(0).Cells(k).Value = ""
                End If
            Next k

        Else

            ' Only cell 0 is written, because this branch matches the single total column.
            sngSales = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo.Item(String.Empty).ActualSales

            If sngSales <> 0 Then
                grdSales.Rows(0).Cells(0).Value = Format(sngSales, "0.00")
            Else
                grdSales.Rows(0).Cells(0).Value = ""
            End If

        End If

        ' The lotto column is always added last, so it is the last cell of the row.
        If _comodFiles.GarviDex.ShowXLottoFigures Then
            ' The lotto figure comes from a DepartmentInfo entry keyed by a string-table text, not
            ' by a department or cost centre from the settings.
            sngLottoSales = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo.Item(CStr(GetObjectByIndex(189624))).ActualSales
            If sngLottoSales <> 0 Then
                ' For example, three department columns plus lotto give four cells, so the lotto
                ' value goes to index 3.
                grdSales.Rows(0).Cells(grdSales.Rows(0).Cells.Count - 1).Value = Format(sngLottoSales, "0.00")
            Else
                grdSales.Rows(0).Cells(grdSales.Rows(0).Cells.Count - 1).Value = String.Empty
            End If
        End If

        ' Reset before the scan, so only a scroll bar visible right now triggers the resize below.
        blnScrollVisible = False

        ' A visible horizontal scroll bar inside the grid would cover the sales row.
        For Each hsb As HScrollBar In grdSales.Controls.OfType(Of HScrollBar)()
            If hsb.Visible Then
                blnScrollVisible = True
                Exit For
            End If
        Next

        ' Top moves up 22 and Height grows 22, so the grid's bottom edge stays put while the panel
        ' above and the main scroll bar shrink.
        If blnScrollVisible Then
            ' The panel shrinks by 24 while the grid moves by 22, leaving a 2-pixel gap between
            ' them.
            _pnlTimes.Height -= 24
            grdSales.Top -= 22
            grdSales.Height += 22
            ' vscMain is returned as Object and cast here. A control of another type would throw
            ' InvalidCastException.
            vsbMain = CType(GetMainScrollBar(Me), VScrollBar)
            vsbMain.Height -= 22
        End If

        ' Both settings must hold for a reload. Otherwise control jumps straight to reattaching
        ' the handler.
        If Not _comodFiles.GarviDex.UsingRalderex Then GoTo HookEvents

        If Not _comodFiles.LocOpts.ProcessSalesOnThisPC Then GoTo HookEvents

        ' Now is read once, so the date test compares against a single moment.
        dtNow = Now

        ' A reload is only offered while the first cell is still blank, meaning no sales are shown
        ' yet.
        If Convert.ToString(grdSales.Rows(0).Cells(0).Value).Trim() <> "" Then GoTo HookEvents

        ' A default point-of-sale name, used in the prompt for any sales type that no Case below
        ' changes.
        sPosName = CStr(GetObjectByIndex(188930))

        posType = _comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType

        Select Case posType
            Case modEnums.enmSalesType.RALDEREX
                ' Reads the same id the default used. GetObjectByIndex forwards to GetMessageText,
                ' so the text matches the default.
                sPosName = StringTable.StringTable.GetMessageText(188930)
            Case modEnums.enmSalesType.Z_SOFTWARE
                sPosName = CStr(GetObjectByIndex(188946))
            Case modEnums.enmSalesType.BRIDATO_API
                sPosName = CStr(GetObjectByIndex(188970))
            Case modEnums.enmSalesType.BLUIZE
                sPosName = CStr(GetObjectByIndex(188998))
            Case modEnums.enmSalesType.MYOB
                sPosName = StringTable.StringTable.GetMessageText(149172)
            Case modEnums.enmSalesType.DOSHII
                sPosName = CStr(GetObjectByIndex(189014))
            ' LOTS keeps the default name set above.
            Case modEnums.enmSalesType.LOTS
            Case modEnums.enmSalesType.HANDL
                sPosName = StringTable.StringTable.GetMessageText(189050)
        End Select

        ' Past days reload without asking. For today or a later day, the user is asked first
        ' because the sales may still change.
        If BaseDate.AddDays(_currentDayIndex).Date < dtNow.Date Then
            ReloadSalesData()
        ElseIf MessageBox.Show(Me, CStr(GetObjectByIndex(622140)) & sPosName & StringTable.StringTable.GetMessageText(4832) & CStr(If(_comodFiles.SiteSettings.UseSales, GetObjectByIndex(522544), GetObjectByIndex(522516))) & CStr(GetObjectByIndex(622190)), StringTable.StringTable.GetMessageText(143256), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
            ReloadSalesData()
        End If

HookEvents:

        ' Reattached last, so neither the fills above nor anything ReloadSalesData writes while
        ' the handler is detached raises OnGridCellChanged.
        AddHandler grdSales.CellValueChanged, AddressOf OnGridCellChanged

    End Sub

    ''' <summary>
    ''' Returns the string-table text for id as Object. Callers apply CStr to turn it into a String.
    ''' </summary>
    Friend Shared Function GetObjectByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Hands the call to frmSMSSend. Like most of the shared members below, it adds no logic and
    ''' only gives this form a local name for a helper kept elsewhere.
    ''' </summary>
    Friend Shared Function AddComboItem(ByVal target As Object, ByVal item As Object) As Integer
        Return Global.WelroDex.frmSMSSend.AddComboItem(target, item)
    End Function

    Friend Shared Sub ClearComboItems(ByVal target As Object)
        Global.WelroDex.frmSMSSend.ClearComboItems(target)
    End Sub

    Friend Shared Sub CloseForm(ByVal form As Object)
        Global.Availability.Dialogs.AvailabilityForm.CloseForm(form)
    End Sub

    ''' <summary>
    ''' The comparison result comes entirely from the AvailabilityForm helper.
    ''' </summary>
    Friend Shared Function CompareDates(ByVal first As Date, ByVal second As Date) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CompareDates(first, second)
    End Function

    Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.ConcatStrings(first, second, third)
    End Function

    ''' <summary>
    ''' IncludeTerminated is passed through unchanged to the AvailabilityForm helper.
    ''' </summary>
    Friend Shared Function FindStaffIndex(ByVal staffList As Object, ByVal staffName As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.FindStaffIndex(staffList, staffName, IncludeTerminated)
    End Function

    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    Friend Shared Function GetComboItems(ByVal target As Object) As Object
        Return Global.WelroDex.frmLorvoNoConfig.GetComboItems(target)
    End Function

    Friend Shared Function GetControlHeight(ByVal control As Object) As Integer
        Return Global.App.RosterHelpers.GetControlHeight(control)
    End Function

    Friend Shared Function GetControlWidth(ByVal control As Object) As Integer
        Return Global.App.RosterHelpers.GetControlWidth(control)
    End Function

    Friend Shared Function GetSplitBreakDifferential(ByVal a As Object) As Integer
        Return Global.WelroDex.RosterStripAPIv1_0.GetSplitBreakDifferential(a)
    End Function

    Friend Shared Function GetStaffEntryCount(ByVal a As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.GetStaffEntryCount(a)
    End Function

    Friend Shared Function GetStringListCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetStringListCount(target)
    End Function

    Friend Shared Function GetTextBoxText(ByVal target As Object) As Object
        Return Global.WelroDex.frmSMSSend.GetTextBoxText(target)
    End Function

    ''' <summary>
    ''' The end date is worked out by clsSiteFiles from the timesheet object given.
    ''' </summary>
    Friend Shared Function GetTimesheetEndDate(ByVal timesheet As Object) As Date
        Return Global.WelroDex.clsSiteFiles.GetTimesheetEndDate(timesheet)
    End Function

    Friend Shared Function GetWhiteColor() As Color
        Return Global.RosterPrinting2.RosterPrintHelper.GetWhiteColor()
    End Function

    Friend Shared Function IsEntryTerminated(ByVal entry As Object) As Boolean
        Return Global.RosterPrinting2.RosterPrintHelper.IsEntryTerminated(entry)
    End Function

    Friend Shared Sub SetButtonText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetButtonText(target, value)
    End Sub

    Friend Shared Sub SetComboSelectedIndex(ByVal comboBox As Object, ByVal index As Integer)
        Global.Availability.Dialogs.AvailabilityForm.SetComboSelectedIndex(comboBox, index)
    End Sub

    Friend Shared Sub SetControlAnchor(ByVal control As Object, ByVal anchor As AnchorStyles)
        Global.WelroDex.Xero.modXero.SetControlAnchor(control, anchor)
    End Sub

    Friend Shared Sub SetControlEnabled(ByVal control As Object, ByVal enabled As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlEnabled(control, enabled)
    End Sub

    Friend Shared Sub SetControlForeColor(ByVal target As Object, ByVal value As Color)
        Global.App.RosterSelection.DayGroupForm.SetControlForeColor(target, value)
    End Sub

    Friend Shared Sub SetControlParent(ByVal control As Object, ByVal parent As Object)
        Global.Availability.Dialogs.AvailabilityForm.SetControlParent(control, parent)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    Friend Shared Sub SetLabelText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetLabelText(target, value)
    End Sub

    Friend Shared Function ShowFormForDate(ByVal form As Object, ByVal periodDate As Date, ByVal flag As Boolean) As Object
        Return Global.App.RosterHelpers.ShowFormForDate(form, periodDate, flag)
    End Function

    Friend Shared Function UseCustomisedAward(ByVal sheet As Object, ByVal award As Object) As Object
        Return Global.CompilerShims.RosterHelpers.UseCustomisedAward(sheet, award)
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException if target is not a list of clClock. A Nothing target
    ''' reaches .Count and throws NullReferenceException.
    ''' </summary>
    Friend Shared Function GetClockCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clClockTimes.clClock)).Count
    End Function

    ''' <summary>
    ''' Forwards to the same helper as GetControlHeight, so both return the same height for a given
    ''' control.
    ''' </summary>
    Friend Shared Function GetControlHeight2(ByVal control As Object) As Integer
        Return Global.App.RosterHelpers.GetControlHeight(control)
    End Function

    ''' <summary>
    ''' Forwards to the same helper as GetControlWidth, so both return the same width.
    ''' </summary>
    Friend Shared Function GetControlWidth2(ByVal control As Object) As Integer
        Return Global.App.RosterHelpers.GetControlWidth(control)
    End Function

    ''' <summary>
    ''' target must be a List(Of Date). Any other type throws on the cast.
    ''' </summary>
    Friend Shared Function GetDateCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of Date)).Count
    End Function

    ''' <summary>
    ''' Like the other control getters below, it casts target to this form type and returns one of
    ''' its fields. Any other object throws InvalidCastException.
    ''' </summary>
    Friend Shared Function GetHeadingsPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).pnlHeadings
    End Function

    Friend Shared Function GetHideLabelsPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).pnlhidelabels
    End Function

    Friend Shared Function GetHidePanelTimer(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).tmrHidePanel
    End Function

    Friend Shared Function GetLockDayButton(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).btnLockDay
    End Function

    ''' <summary>
    ''' Used by BuildSalesGrid with Me to reach the main vertical scroll bar it resizes.
    ''' </summary>
    Friend Shared Function GetMainScrollBar(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).vscMain
    End Function

    Friend Shared Function GetNoDoubleClickPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).pnlNoDoubleClick
    End Function

    Friend Shared Function GetNotesTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).txtNotes
    End Function

    Friend Shared Function GetOkButton(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).btnOK
    End Function

    Friend Shared Function GetPreviousDayButton(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).btnPreviousDay
    End Function

    Friend Shared Function GetReloadSalesButton(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).btnReloadSales
    End Function

    Friend Shared Function GetResetButton(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).btnReset
    End Function

    ''' <summary>
    ''' target must be a List(Of RosterListItem). Otherwise the cast throws.
    ''' </summary>
    Friend Shared Function GetRosterItemCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of RosterListItem)).Count
    End Function

    Friend Shared Function GetSaveAsIncompleteButton(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).btnSaveAsIncomplete
    End Function

    Friend Shared Function GetSearchTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).txtSearch
    End Function

    Friend Shared Function GetShowAllStaffRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).radShowAllStaff
    End Function

    Friend Shared Function GetShowDeptComboBox(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).cmbShowDept
    End Function

    Friend Shared Function GetSortCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).cboSort
    End Function

    ''' <summary>
    ''' target must be a List(Of TimesheetListItem). Otherwise the cast throws.
    ''' </summary>
    Friend Shared Function GetTimesheetItemCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of TimesheetListItem)).Count
    End Function

    ''' <summary>
    ''' Returns the start date of a single TimesheetListItem. Lists are counted by
    ''' GetTimesheetItemCount.
    ''' </summary>
    Friend Shared Function GetTimesheetItemStartDate(ByVal target As Object) As Date
        Return DirectCast(target, TimesheetListItem).StartDate
    End Function

    Friend Shared Function GetTimesPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).pnlTimes
    End Function

    Friend Shared Function IsTimesheetSubmitted(ByVal target As Object) As Boolean
        Return DirectCast(target, TimesheetListItem).Submitted
    End Function

    ''' <summary>
    ''' Casts target to RadioButton before setting Checked, so other control types throw on the
    ''' cast.
    ''' </summary>
    Friend Shared Sub SetRadioChecked(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, RadioButton).Checked = value
    End Sub

    ''' <summary>
    ''' Casts to TextBoxBase, so both TextBox and RichTextBox targets are accepted.
    ''' </summary>
    Friend Shared Sub SetReadOnly2(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, TextBoxBase).ReadOnly = value
    End Sub

    ''' <summary>
    ''' ScrollBar covers both orientations. A value outside Minimum to Maximum makes the Value
    ''' setter throw ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Sub SetScrollValue(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ScrollBar).Value = value
    End Sub

    Friend Shared Sub SetTimerEnabled(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Timer).Enabled = value
    End Sub

    Friend Shared Function GetRosterStartDate(ByVal target As Object) As Date
        Return DirectCast(target, RosterListItem).StartDate
    End Function

    ''' <summary>
    ''' SystemColors.ControlText follows the current Windows colour scheme, not a fixed colour.
    ''' </summary>
    Friend Shared Function GetControlTextColor() As Color
        Return SystemColors.ControlText
    End Function

    ''' <summary>
    ''' Indexes the DayList by date, the same lookup BuildSalesGrid performs on Days.
    ''' </summary>
    Friend Shared Function GetDayFromList(ByVal days As Object, ByVal day As Date) As Object
        Return DirectCast(days, ObsaTo.Core.Timesheet.DayList)(day)
    End Function

    Friend Shared Function GetSportalSiteCode() As String
        Return Global.WelroDex.modSportal.SiteCodeForSportal()
    End Function

    ''' <summary>
    ''' The system metric for a vertical scroll bar's width, which can differ between display
    ''' settings.
    ''' </summary>
    Friend Shared Function GetVerticalScrollBarWidth() As Integer
        Return SystemInformation.VerticalScrollBarWidth
    End Function

    Friend Shared Function IsAdminUser(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsAdmin()
    End Function

    ''' <summary>
    ''' With no caption, the short overload is used, and buttons, icon and defaultButton are
    ''' ignored, so a caption must be given for those options to take effect. owner must implement
    ''' IWin32Window.
    ''' </summary>
    Friend Shared Function ShowMessageBox(ByVal owner As Object, ByVal text As Object, Optional ByVal caption As Object = Nothing, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        If caption Is Nothing Then Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text))
        Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption), buttons, icon, defaultButton)
    End Function

    Friend Shared Function ConvertClockTimesForPrinting(ByVal clockTimes As Object, ByVal fromDate As Date, ByVal toDate As Date) As Object
        ' The clock times are cast to ObsaTo.Core.ClockTimes and converted for the fromDate to
        ' toDate range.
        Return Global.WelroDex.ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(DirectCast(clockTimes, ObsaTo.Core.ClockTimes), fromDate, toDate)
    End Function

    ''' <summary>
    ''' Whether a period counts as fortnightly is decided by _comodMain from these settings and the
    ''' two dates.
    ''' </summary>
    Friend Shared Function IsFortnightlyTimesheet(ByVal garviDex As Object, ByVal startDate As Date, ByVal endDate As Date) As Boolean
        Return Global.WelroDex._comodMain.FortnightlyTimesheetFromDates(DirectCast(garviDex, Global.WelroDex.clGarviDexSettings), startDate, endDate)
    End Function

    ''' <summary>
    ''' Removing a handler that is not attached has no effect. handler must be an EventHandler, or
    ''' the cast throws.
    ''' </summary>
    Friend Shared Sub RemoveSelectedIndexChangedHandler(ByVal combo As Object, ByVal handler As Object)
        RemoveHandler DirectCast(combo, ComboBox).SelectedIndexChanged, DirectCast(handler, EventHandler)
    End Sub

    Friend Shared Function IsLoggedInAsSystemEngineer(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    Friend Shared Sub SetSelectedComboItem(ByVal combo As Object, ByVal item As Object)
        ' The ComboBox decides how an item that is not in its list is handled. This helper only
        ' casts and assigns.
        DirectCast(combo, ComboBox).SelectedItem = item
    End Sub

    ''' <summary>
    ''' The site switch with its access check: the same check the site combo's handler runs under
    ''' App.RosterHelpers.CheckUserSiteAccess when it puts the previous site back.
    ''' </summary>
    Friend Shared Function CanAccessForm(ByVal frm As Form, ByVal SiteName As String, ByVal Access As clAccess) As Boolean
        Return App.RosterHelpers.CheckUserSiteAccess(frm, SiteName, Access)
    End Function

    ' RunPendingUpdate, RefreshRosterView and LoadEndOfDay stand, like
    ' StartupHelpers.StartupTasks.RunStartupTask, for a statement left out, and
    ' do nothing. In the same slots (a failed ConfirmDay check, the clocked-in and submitted
    ' checks, after the site switch) this form and frmEndOfDay_API_Faster call RunStartupTask,
    ' RunPendingUpdate or RunStaticAction, one form the one where the other has the other;
    ' RefreshRosterView follows Close where that form has CompleteDayChange, and that form's name
    ' search handler has no step after RefreshMe, where LoadEndOfDay stands here.
    Private Sub RunPendingUpdate()
    End Sub

    Private Sub RefreshRosterView()
    End Sub

    Private Sub LoadEndOfDay()
    End Sub

    ' The panel the time strip sits on (UpdateBrandTheme colours it with the rows' panel).
    Friend Shared Function ReadTimeStripParent(ByVal target As Object) As Object
        Return DirectCast(target, frmEndOfDay_API).GetTimeStripParent()
    End Function

    Friend Shared Function GetInstructionLabel(ByVal target As Object) As Object
        ' Returns the instruction label, whose back colour is set from GetAlertColor.
        Return DirectCast(target, frmEndOfDay_API).lblInstruct
    End Function

    ' Whether the notes box is read-only (joined notes, or a confirmed day): such notes are not
    ' stored back.
    Friend Shared Function GetTextBoxFlag(ByVal target As Object) As Boolean
        Return DirectCast(target, TextBoxBase).ReadOnly
    End Function

    ' The back colour the instruction label takes when the day holds a public-holiday part.
    Friend Shared Function GetAlertColor() As Color
        Return Color.DarkRed
    End Function
End Class
End Namespace
