' Builds the reallocated hours report form as a two-step wizard on top of frmRGBaseReport. The
' wizard has a Sites step and a Dates step. LoadSteps registers the two selection controls and
' wires the grid events. The period helpers pass the chosen sites to the date control. When the
' report is ready, FormatHeadings turns the unbound grid into two heading rows, and c1GridLoaded
' hides data columns with nothing to show. The long run of shared members at the end are one-line
' forwarders: each casts or passes its arguments to another module, control or library call and
' returns that call's result.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGReallocatedHours
    Inherits WelroDex.frmRGBaseReport

    'Required by the Component Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Copied into the base form's ReportID on load.
    ''' </summary>
    Dim _reportId As String
    ''' <summary>
    ''' Copied into the base form's ReportTitle on load.
    ''' </summary>
    Dim _reportTitle As String
    Dim SqlUtils As Utils
    ''' <summary>
    ''' Control for the Sites step; its selection decides whether period selection is offered.
    ''' </summary>
    Dim _siteListSelection As frmRGSiteListSelection
    ''' <summary>
    ''' Control for the Dates step; it receives the start and end dates, the period switch and the
    ''' site list.
    ''' </summary>
    Dim _dateRangeSelection As frmRGDateRangeOrPeriodSelection
    ''' <summary>
    ''' Staff keyed by a string code, kept in sorted key order.
    ''' </summary>
    Dim _staffByCode As SortedList(Of String, clStaff)
    Dim _reportTable As DataTable
    Dim _suppressDataBinding As Boolean
    ''' <summary>
    ''' Names that follow message 181262 in the heading list FormatHeadings builds.
    ''' </summary>
    Dim _columnNames As List(Of String)
    ''' <summary>
    ''' Site files keyed by a string; ClearSiteFilesCache empties a list of this type.
    ''' </summary>
    Dim _siteFiles As SortedList(Of String, clsSiteFiles)
    Private _primaryColor As Color
    Private _secondaryColor As Color
    Private _tertiaryColor As Color

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer. Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit dispose, not from finalization.
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        ' The base form is always given the chance to release its own resources, whichever branch
        ' ran above.
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Size = New System.Drawing.Size(875, 364)
        Me.C1TabControl.VisualStyle = CType(3, C1.Win.C1Command.VisualStyle)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(875, 340)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(875, 50)
        '
        'frmRGReallocatedHours
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(875, 498)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "frmRGReallocatedHours"
        Me.Text = "Reallocated Hours Report"
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Copies the report identity into the base form, skins the window, then switches the base form
    ''' into its no-databind mode.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Loading stays True only while the form is skinned and fitted, and is cleared straight
        ' after.
        Me.Loading = True

        Me.ReportID = _reportId
        Me.ReportTitle = _reportTitle

        Dim oForm As Form = Me
        ' The form is passed through a Form variable, and True is passed as the second argument.
        Helpers2.SkinModule.SkinFormAndFitScreen(oForm, True)

        Me.Loading = False

        ' Set after Loading is cleared.
        Me.DoNotDatabind = True

        ' The control this hides is the same one CentralTSDateChange tests before it copies dates.
        _siteListSelection.ucbyTS.Visible = False

    End Sub

    ''' <summary>
    ''' Registers the wizard pages in order and attaches the event handlers the report relies on.
    ''' </summary>
    Public Overrides Sub LoadSteps()

        Dim nStep As Integer

        ' Each call adds these handlers again, so this must run only once per form or the handlers
        ' fire more than once.
        AddHandler _siteListSelection.GridSelectionChanged, AddressOf OnPeriodsLoaded

        ' Reset so that nStep only ever holds an index returned by AddStep.
        nStep = -1

        'First Step
        nStep = AddStep("Sites", "", 0, Nothing)

        ' The step index returned just above tells the base form which page receives the site list
        ' control.
        AddCollectorToStep(nStep, _siteListSelection, DockStyle.Fill)

        'Second Step
        nStep = AddStep("Dates", StringTable.StringTable.GetMessageText(553418), 1, Nothing)

        AddCollectorToStep(nStep, _dateRangeSelection, DockStyle.Fill)

        ' Each change of grouping raises OnGridLoadedByName.
        AddHandler _ReportGroup.GroupsChanged, AddressOf OnGridLoadedByName

        'hook up the format headings method
        AddHandler Me.ReportReady, AddressOf FormatHeadings
    End Sub

    ''' <summary>
    ''' Switches period selection on or off from the site selection and, when it is on, hands over
    ''' the selected sites. It gives the same outcome as LoadPeriod.
    ''' </summary>
    Public Sub LoadPeriods()

        ' Period selection is offered only when _siteListSelection(False) is 1, and the site list
        ' is passed on only in that case.
        If _siteListSelection(False) <> 1 Then
            ' The site list is left as it was when period selection is switched off.
            _dateRangeSelection.ShowPeriodSel = False
            Exit Sub
        End If

        _dateRangeSelection.ShowPeriodSel = True
        ' The date control works from the same sites the user picked on the Sites step.
        _dateRangeSelection.SiteList = _siteListSelection.SelectedSitesGarviDexList

    End Sub

    ''' <summary>
    ''' Does nothing until staff groups have been selected, since there are no timeframes before
    ''' that.
    ''' </summary>
    Public Sub CentralTSDateChange(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        'If form is kicked off and no staff groups selected there's no timeframes so no point in coming in

        If Not _siteListSelection.ucbyTS(False) Then
            Exit Sub
        End If
        ' The end date is set first because the start date on the next line is worked out from it.
        _dateRangeSelection.dtpEnd.Value = _siteListSelection.dtTsEndDate.Value
        ' The start is set 13 days before the end date, so the range covers 14 days inclusive: an
        ' end date on the 28th gives a start on the 15th.
        _dateRangeSelection.dtpStart.Value = _dateRangeSelection.dtpEnd.Value.AddDays(-13)

    End Sub

    ''' <summary>
    ''' Same decision as LoadPeriods, written with the test the other way round: ShowPeriodSel is
    ''' set in both branches, and the site list is passed only when the selection is 1.
    ''' </summary>
    Public Sub LoadPeriod()

        ' Only a result of exactly 1 turns period selection on.
        If _siteListSelection(False) = 1 Then
            _dateRangeSelection.ShowPeriodSel = True
        Else
            _dateRangeSelection.ShowPeriodSel = False
            Exit Sub
        End If

        ' Reached only when ShowPeriodSel was just set to True.
        _dateRangeSelection.SiteList = _siteListSelection.SelectedSitesGarviDexList
    End Sub

    ''' <summary>
    ''' Runs on ReportReady and rebuilds the heading area so that each report column has a shared
    ''' top heading and its own sub-heading. Each call inserts another row at index 1, so it expects
    ''' to run once on each freshly built unbound grid.
    ''' </summary>
    Public Sub FormatHeadings()
        Dim i As Integer
        Dim sHeadingsList As List(Of String)
        Dim sFullHeading As String
        Dim sSecondHeading As String
        Dim iCol As Integer
        Dim iSecondCol As Integer

        ' Headings are only reworked on an unbound grid; a bound grid is left as it is.
        If ReportGrid.DataSource IsNot Nothing Then
            Exit Sub
        End If

        ' The filter row and sorting are switched off before the fixed rows are reshaped, and row
        ' 0 keeps the shared headings.
        _ReportGroup.RemoveFilterRow()
        _ReportGroup.AllowSorting = False
        _ReportGroup.AllowDragging = CStr(False)

        ' Merging is limited to fixed rows, so data cells with equal values are never joined.
        ReportGrid.AllowFiltering = False
        ReportGrid.AllowMerging = AllowMergingEnum.FixedOnly
        ReportGrid.Rows(0).AllowMerging = True
        ' The inserted row plus Fixed = 2 gives two heading rows, and merging row 0 joins the
        ' shared top heading over each pair of columns.
        ReportGrid.Rows.Insert(1)
        ReportGrid.Rows.Fixed = 2
        ' Both heading rows are centred, so a merged heading sits over the middle of its pair of
        ' columns.
        ReportGrid.Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter

        'Set up the columns
        sHeadingsList = New List(Of String)
        ' Message 181262 comes first in the list, followed by every name in _columnNames in order.
        sHeadingsList.Add(StringTable.StringTable.GetMessageText(181262))
        sHeadingsList.AddRange(_columnNames)

        'Bring in all the groupings
        For i = 0 To sHeadingsList.Count - 1
            ' Each heading may own two columns, keyed by this suffix and by the one below; a key
            ' not found gives -1 and that column is skipped.
            sFullHeading = sHeadingsList(i) & ";Staff__ID"
            ' The second column key is the heading text with message 576542 appended.
            sSecondHeading = sHeadingsList(i) & StringTable.StringTable.GetMessageText(576542)
            ' Columns are found by key, not by position, so their order in the grid does not
            ' matter.
            iCol = ReportGrid.Cols.IndexOf(sFullHeading)
            iSecondCol = ReportGrid.Cols.IndexOf(sSecondHeading)
            If iCol >= 0 Then
                ReportGrid.Rows(0)(iCol) = sHeadingsList(i)
                ' The first column of a pair gets sub-heading message 217854.
                ReportGrid.Rows(1)(iCol) = StringTable.StringTable.GetMessageText(217854)
                ' The column is sized after its heading text is set, so it fits the new text.
                ReportGrid.AutoSizeCol(iCol)
            End If
            If iSecondCol >= 0 Then
                ReportGrid.Rows(0)(iSecondCol) = sHeadingsList(i)
                ' The second column of a pair gets sub-heading message 523266.
                ReportGrid.Rows(1)(iSecondCol) = StringTable.StringTable.GetMessageText(523266)
                ReportGrid.AutoSizeCol(iSecondCol)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Hides every visible non-grouping column that has no real value in any data row.
    ''' </summary>
    Public Sub c1GridLoaded()

        Dim lRow As Integer
        Dim lCol As Integer
        Dim bColumnEmpty As Boolean
        Dim vText As Object
        Dim sCaption As String
        Dim lFirstCol As Integer
        Dim iLastCol As Integer

        'Skip the grouped columns, then hide each visible column that has nothing to show
        lFirstCol = _ReportGroup.Groups.Split(","c).ToList.Count
        ' The scan runs through the last column inclusive.
        iLastCol = ReportGrid.Cols.Count - 1
        For lCol = lFirstCol To iLastCol
            bColumnEmpty = True
            ' Columns that are already hidden are never checked and stay hidden.
            If ReportGrid.Cols(lCol).Visible Then
                ' Only data rows are scanned, and group node rows are ignored. A column with no
                ' data rows stays empty and is hidden.
                For lRow = ReportGrid.Rows.Fixed To ReportGrid.Rows.Count - 1
                    ' The caption is read here but plays no part in the decision.
                    sCaption = ReportGrid.Cols(lCol).Caption
                    ' Group node rows hold subtotals or captions, not data, so they are never
                    ' counted as values.
                    If Not ReportGrid.Rows(lRow).IsNode Then
                        Try
                            ' DBNull cells are treated the same as missing values.
                            If Not IsDBNull(ReportGrid(lRow, lCol)) Then
                                ' GetData returns the raw cell value; Nothing also leaves the
                                ' column counted empty.
                                vText = ReportGrid.GetData(lRow, lCol)
                                If vText IsNot Nothing Then
                                    ' A value equal to message 5324 counts as blank, the same as
                                    ' null or DBNull.
                                    If vText.ToString <> StringTable.StringTable.GetMessageText(5324) Then
                                        bColumnEmpty = False
                                    ElseIf Not String.IsNullOrEmpty(CStr(ReportGrid.GetData(lRow, lCol))) Then
                                        If vText.ToString <> StringTable.StringTable.GetMessageText(5324) Then
                                            bColumnEmpty = False
                                        End If
                                    End If
                                End If
                            End If
                        Catch

                        End Try

                        ' The scan stops at the first value that counts, so a full column costs
                        ' only as many reads as it takes to reach it.
                        If Not bColumnEmpty Then
                            Exit For
                        End If
                    End If
                Next lRow

                ' Only columns that were visible reach this point, so it either keeps a column
                ' shown or hides it; nothing is unhidden.
                ReportGrid.Cols(lCol).Visible = Not bColumnEmpty
            End If
        Next lCol

    End Sub


    ''' <summary>
    ''' Returns the RuntimeTypeHandle that the module resolver gives for the integer token;
    ''' ResolveType turns such a handle into a Type.
    ''' </summary>
    Friend Shared Function GetTypeHandleFromToken11(ByVal token As Integer) As RuntimeTypeHandle
        Return Global.Generated.ModuleTokenResolver.GetTypeHandleByToken(token)
    End Function

    ''' <summary>
    ''' The message text is returned as Object, so callers convert it themselves.
    ''' </summary>
    Friend Shared Function LookupText(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub ClearStringList(ByVal list As Object)
        Global.WelroDex.frmMultiSiteTimeSheets.ClearStringList(list)
    End Sub

    Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    ''' <summary>
    ''' Forwards both arguments unchanged to the multi-site timesheet form's shared method.
    ''' </summary>
    Friend Shared Function GetSiteCustomisedAward(ByVal siteFiles As Object, ByVal ownerForm As Object) As Object
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.GetSiteCustomisedAward(siteFiles, ownerForm)
    End Function

    Friend Shared Function GetSiteStaffList(ByVal siteFiles As Object) As Object
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.GetSiteStaffList(siteFiles)
    End Function

    Friend Shared Function GetTimesheetStartDate(ByVal timesheet As Object) As Date
        Return Global.WelroDex.clsSiteFiles.GetTimesheetStartDate(timesheet)
    End Function

    Friend Shared Function GetUniqueItem(ByVal items As Object, ByVal index As Integer) As Object
        Return Global.CompilerShims.RosterHelpers.GetUniqueItem(items, index)
    End Function

    Friend Shared Function IsPayrollMode() As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsPayrollMode()
    End Function

    Friend Shared Function ParseDate(ByVal a As Object) As Date
        Return Global.RosterPrinting2.RosterPrintHelper.ParseDate(a)
    End Function

    Friend Shared Sub SetColumnFormat(ByVal columnProperties As Object, ByVal columnFormat As Object)
        Global.WelroDex.frmRGMultiSiteTimeSheet.SetColumnFormat(columnProperties, columnFormat)
    End Sub

    Friend Shared Sub SetShowGroups(ByVal groupControl As Object, ByVal Value As Boolean)
        Global.WelroDex.frmRGMultiSiteTimeSheet.SetShowGroups(groupControl, Value)
    End Sub

    Friend Shared Function ToStringValue(ByVal text As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ToStringValue(text)
    End Function

    Friend Shared Function UseCustomisedAward(ByVal sheet As Object, ByVal award As Object) As Object
        Return Global.CompilerShims.RosterHelpers.UseCustomisedAward(sheet, award)
    End Function

    Friend Shared Function CompareStrings(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    Friend Shared Function CopyObjectValue(ByVal value As Object) As Object
        Return Global.WelroDex._comodMain.CopyObjectValue(value)
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException if the argument is not this dictionary type; the same
    ''' holds for each DirectCast helper below.
    ''' </summary>
    Friend Shared Function GetColumnDictionaryCount(ByVal target As Object) As Integer
        Return DirectCast(target, ObsaTo.Core.APIDictionaryList(Of Integer, ObsaTo.Core.Timesheet.Column)).Count
    End Function

    Friend Shared Function GetEndPicker(ByVal target As Object) As Object
        Return DirectCast(target, frmRGDateRangeOrPeriodSelection).dtpEnd
    End Function

    ''' <summary>
    ''' Reads the picker's Value as a Date; pair it with GetStartPicker or GetEndPicker to read a
    ''' date range.
    ''' </summary>
    Friend Shared Function GetPickerValue(ByVal target As Object) As Date
        Return DirectCast(target, DateTimePicker).Value
    End Function

    Friend Shared Function GetReportGroup(ByVal target As Object) As Object
        ' Reads the ReportGroup property of the given form, not of the form running the call.
        Return DirectCast(target, frmRGReallocatedHours).ReportGroup
    End Function

    Friend Shared Function GetSiteListGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).grdSiteList
    End Function

    Friend Shared Function GetStaffCode(ByVal target As Object) As Object
        Return DirectCast(target, ObsaTo.Core.StaffListItem).OldStaffCode
    End Function

    Friend Shared Function GetStartPicker(ByVal target As Object) As Object
        Return DirectCast(target, frmRGDateRangeOrPeriodSelection).dtpStart
    End Function

    Friend Shared Function GetStringCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of String)).Count
    End Function

    Friend Shared Function IsControlVisible(ByVal target As Object) As Boolean
        Return DirectCast(target, Control).Visible
    End Function

    Friend Shared Function RoundValue(ByVal value As Double) As Double
        Return Global.App.RosterHelpers.RoundValue(value)
    End Function

    Friend Shared Sub SetColumnGroupBy(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, clGRidActions.ClColumnProperties).GroupBy = value
    End Sub

    Friend Shared Sub SetColumnIsPrivate(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, clGRidActions.ClColumnProperties).IsPrivate = value
    End Sub

    Friend Shared Sub SetColumnNumericAction(ByVal target As Object, ByVal value As clGRidActions.ClColumnProperties.ecolNumericActions)
        DirectCast(target, clGRidActions.ClColumnProperties).NumericAction = value
    End Sub

    ''' <summary>
    ''' IncludeTerminated is passed straight through, so whether terminated staff match is decided
    ''' by the called method.
    ''' </summary>
    Friend Shared Function FindStaffIndex(ByVal staffEntries As Object, ByVal code As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindStaffIndex(staffEntries, code, IncludeTerminated)
    End Function

    Friend Shared Function GetRows(ByVal target As Object) As Object
        Return DirectCast(target, C1FlexGrid).Rows
    End Function

    Friend Shared Function GetColumnCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of ObsaTo.Core.PayGroup.Column)).Count
    End Function

    Friend Shared Sub SetFilterRow(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, FlexGroupControl).FilterRow = value
    End Sub

    ''' <summary>
    ''' Indexes the timesheet day list by date, not by position.
    ''' </summary>
    Friend Shared Function GetDayEntry(ByVal days As Object, ByVal day As Date) As Object
        Return DirectCast(days, ObsaTo.Core.Timesheet.DayList)(day)
    End Function

    Friend Shared Function ConvertToPrintingStaff(ByVal staffList As Object) As Object
        Return Global.WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(DirectCast(staffList, ObsaTo.Core.StaffList))
    End Function

    Friend Shared Function FindSiteIndex(ByVal sites As Object, ByVal siteName As Object) As Integer
        ' The site name is converted with CStr before the lookup.
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function

    Friend Shared Function ResolveType(ByVal handle As RuntimeTypeHandle) As Type
        Return Type.GetTypeFromHandle(handle)
    End Function

    Friend Shared Function GetSubmittedRowCount(ByVal list As Object) As Integer
        Return DirectCast(list, ICollection).Count
    End Function

    ''' <summary>
    ''' SetFixedRows and SetRowsFixed do the same thing: they set how many leading rows the grid
    ''' treats as headings.
    ''' </summary>
    Friend Shared Sub SetFixedRows(ByVal rows As Object, ByVal value As Integer)
        DirectCast(rows, C1.Win.C1FlexGrid.RowCollection).Fixed = value
    End Sub

    Friend Shared Sub ClearSiteFilesCache(ByVal target As Object)
        DirectCast(target, SortedList(Of String, clsSiteFiles)).Clear()
    End Sub

    Friend Shared Sub SetRowsFixed(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, C1.Win.C1FlexGrid.RowCollection).Fixed = value
    End Sub

    ''' <summary>
    ''' Count is resolved by late binding at run time, so any object exposing Count works here; the
    ''' same applies to the other Object-typed Count helpers.
    ''' </summary>
    Friend Shared Function GetUniqueItemCount(ByVal items As Object) As Integer
        Return items.Count
    End Function

    ''' <summary>
    ''' CompareString returns 0 for equal strings, so this returns True only when they differ. With
    ''' TextCompare True, "abc" and "ABC" compare equal, giving False. Nothing compares equal to an
    ''' empty string.
    ''' </summary>
    Friend Shared Function IsNotEqual(ByVal first As Object, ByVal second As Object, ByVal TextCompare As Boolean) As Boolean
        Return Microsoft.VisualBasic.CompilerServices.Operators.CompareString(CStr(first), CStr(second), TextCompare) <> 0
    End Function

    Friend Shared Function LateGetValue(ByVal Instance As Object, ByVal Type As Type, ByVal MemberName As String, ByVal Arguments As Object(), ByVal ArgumentNames As String(), ByVal TypeArguments As Type(), ByVal CopyBack As Boolean()) As Object
        ' Finds the named member on the instance at run time and returns its value; CopyBack
        ' receives values for ByRef arguments.
        Return Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(Instance, Type, MemberName, Arguments, ArgumentNames, TypeArguments, CopyBack)
    End Function

    ''' <summary>
    ''' GetColumnRateMultiplier and GetPayRateMultiplier make the same call, so both return the same
    ''' multiplier.
    ''' </summary>
    Friend Shared Function GetColumnRateMultiplier(ByVal column As Object, ByVal award As Object) As Single
        Return AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(DirectCast(column, ObsaTo.Core.PayGroup.Column), DirectCast(award, ObsaTo.Core.CustomisedAward))
    End Function

    Friend Shared Function GetColumnFixedRate(ByVal column As Object, ByVal award As Object) As Single
        Return AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(DirectCast(column, ObsaTo.Core.PayGroup.Column), DirectCast(award, ObsaTo.Core.CustomisedAward))
    End Function

    Friend Shared Function GetPayRateMultiplier(ByVal column As Object, ByVal award As Object) As Single
        Return AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(DirectCast(column, ObsaTo.Core.PayGroup.Column), DirectCast(award, ObsaTo.Core.CustomisedAward))
    End Function

    ''' <summary>
    ''' Gives "True" or "False".
    ''' </summary>
    Friend Shared Function BoolToString(ByVal value As Boolean) As Object
        Return CStr(value)
    End Function

    Friend Shared Function GetSelectionEndDate(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).dtTsEndDate
    End Function

    ' The settings the report works on while it reads the sites.
    Friend Shared Function GetGarviDexSettings() As Object
        ' Returns the shared settings object held by _comodFiles.
        Return _comodFiles.GarviDex
    End Function

    Friend Shared Function GetGroupColumnCount(ByVal columns As Object) As Integer
        Return columns.Count
    End Function

    Friend Shared Function UseSubmittedCustomisedAward(ByVal sheet As Object, ByVal award As Object) As Object
        ' The sheet must be a clSubmitted and the award an ObsaTo.Core.CustomisedAward, or the
        ' cast throws.
        Return _comodMain.UseCustomisedAwardFromTimesheetOrServer(DirectCast(sheet, clSubmitted), DirectCast(award, ObsaTo.Core.CustomisedAward))
    End Function

    Friend Shared Function GetSubmittedColumnCount(ByVal columns As Object) As Integer
        Return columns.Count
    End Function

    ''' <summary>
    ''' The wage is read through a late-bound call, so the item only needs a rawGetWage member.
    ''' </summary>
    Friend Shared Function GetRawWage(ByVal item As Object) As Single
        Return item.rawGetWage()
    End Function

    ''' <summary>
    ''' The value is converted to a string before the Utils instance escapes it for SQL text.
    ''' </summary>
    Friend Shared Function EscapeSqlString(ByVal utilities As Object, ByVal value As Object) As String
        Return DirectCast(utilities, Utils).EscapeSql(CStr(value))
    End Function

    Friend Shared Function HasUserPerm(ByVal target As Object, ByVal permission As enumUserPerm) As Boolean
        Return DirectCast(target, clAccess).Allowed(permission)
    End Function

    ''' <summary>
    ''' Same check as HasUserPerm: it asks the clAccess object whether the permission is allowed.
    ''' </summary>
    Friend Shared Function CheckUserAllowed(ByVal target As Object, ByVal permission As enumUserPerm) As Boolean
        Return DirectCast(target, clAccess).Allowed(permission)
    End Function

    ''' <summary>
    ''' Adds whole hours and a Single amount to the given job code index on an employee allocation.
    ''' </summary>
    Friend Shared Sub ForwardAllocate(ByVal target As Object, ByVal JobCodeIndex As Integer, ByVal HoursToAdd As Integer, ByVal AmountToAdd As Single)
        DirectCast(target, ReallocationContext.EntryGroup.EmployeeAllocation).AddAllocation(JobCodeIndex, HoursToAdd, AmountToAdd)
    End Sub
End Class
End Namespace
