' Adapts the end-of-day timesheet form to sit inside a frmNewLookTimesheet_API_Faster parent,
' which holds a second set of search, sort, totals, sales, notes and button controls.
' AssignNLControls pairs each of this form's controls with the parent's counterpart through shared
' helpers, and it must run only once the form has that parent. Later steps such as
' CalcWageSalesPcnt and SetNotesReadonly read and write the parent's controls directly. The
' remaining members mostly expose base-class state and handlers to outside callers.
Imports ObsaTo
Imports ObsaTo.Core
Imports ObsaTo.Core.Timesheet
Imports WelroDex

Namespace EndOfDayView
Partial Friend Class EndOfDayTimesheetForm
    Inherits WelroDex.frmEndOfDay_API_Faster

    Public Sub New(ByVal ForDate As Date, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Departments As List(Of String), ByVal SiteList As List(Of String), ByVal readOnly1 As Boolean, Optional ByVal FinalisingAllDays As Boolean = False, Optional ByVal IgnoreSalesWarning As Boolean = False, Optional ByVal Options As enumEndOfDayOpts = enumEndOfDayOpts.SHOW_ALL)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.MaximumSize = Size.Empty

        ' Initialise runs before SetReadOnly, so the read-only state is applied to a form that is
        ' already set up.
        Initialise(ForDate, StartDate, EndDate, Departments, SiteList, FinalisingAllDays, IgnoreSalesWarning, Options)
        If readOnly1 = True Then
            SetReadOnly(True, "Access Denied.")

        End If
    End Sub

    ''' <summary>
    ''' The cast throws unless ParentForm is a frmNewLookTimesheet_API_Faster, so call this only
    ''' after the form has been placed in that parent.
    ''' </summary>
    Public Sub AssignNLControls()
        Dim ctrlTemp As Control = Nothing
        Dim ctrlNewLook As Control = Nothing
        Dim frmParent As frmNewLookTimesheet_API_Faster
        Dim grdTemp As DataGridView
        Dim grdNewLook As NewDataGridView

        ctrlTemp = Me.txtSearch
        frmParent = CType(Me.ParentForm, frmNewLookTimesheet_API_Faster)
        ctrlNewLook = frmParent.nltxtSearch
        ' Despite the variable names, every ReplaceControl call passes this form's control first
        ' and the parent's control second; both variables are then written back, so whatever
        ' references the helper leaves in them replace the fields.
        AppSettings.ControlHelpers.ReplaceControl(ctrlTemp, ctrlNewLook)
        frmParent.nltxtSearch = CType(ctrlNewLook, NewTextBox)
        Me.txtSearch = CType(ctrlTemp, TextBox)

        ctrlNewLook = Me.cboSort
        frmParent = CType(Me.ParentForm, frmNewLookTimesheet_API_Faster)
        ctrlTemp = frmParent.nlcboSort
        AppSettings.ControlHelpers.ReplaceControl(ctrlNewLook, ctrlTemp)
        frmParent.nlcboSort = CType(ctrlTemp, NewCombo)
        Me.cboSort = CType(ctrlNewLook, ComboBox)

        ctrlTemp = Me.lblDailyHours
        frmParent = CType(Me.ParentForm, frmNewLookTimesheet_API_Faster)
        ctrlNewLook = frmParent.nlbTotalHours
        AppSettings.ControlHelpers.ReplaceControl(ctrlTemp, ctrlNewLook)
        frmParent.nlbTotalHours = CType(ctrlNewLook, NewLabel)
        Me.lblDailyHours = CType(ctrlTemp, Label)

        ctrlNewLook = Me.lblDailyCost
        frmParent = CType(Me.ParentForm, frmNewLookTimesheet_API_Faster)
        ctrlTemp = frmParent.nlbTotalCost
        AppSettings.ControlHelpers.ReplaceControl(ctrlNewLook, ctrlTemp)
        frmParent.nlbTotalCost = CType(ctrlTemp, NewLabel)
        Me.lblDailyCost = CType(ctrlNewLook, Label)

        grdTemp = Me.grdSales
        frmParent = CType(Me.ParentForm, frmNewLookTimesheet_API_Faster)
        grdNewLook = CType(frmParent.ndgSales, NewDataGridView)
        ' The grid is passed to a settings-copy helper rather than ReplaceControl; both references
        ' are still written back afterwards.
        AppSettings.ControlHelpers.CopyDataGridViewSettings(grdTemp, grdNewLook, True)
        frmParent.ndgSales = grdNewLook
        Me.grdSales = grdTemp

        ctrlTemp = Me.txtNotes
        frmParent = CType(Me.ParentForm, frmNewLookTimesheet_API_Faster)
        ctrlNewLook = frmParent.ntbNotes
        AppSettings.ControlHelpers.ReplaceControl(ctrlTemp, ctrlNewLook)
        frmParent.ntbNotes = CType(ctrlNewLook, NewTextBox)
        Me.txtNotes = CType(ctrlTemp, TextBox)

        ctrlNewLook = Me.chkCostPerShift
        frmParent = CType(Me.ParentForm, frmNewLookTimesheet_API_Faster)
        ctrlTemp = frmParent.nlchkShowCostPerShift
        AppSettings.ControlHelpers.ReplaceControl(ctrlNewLook, ctrlTemp)
        frmParent.nlchkShowCostPerShift = CType(ctrlTemp, NewCheckBox)
        Me.chkCostPerShift = CType(ctrlNewLook, CheckBox)

        ctrlTemp = Me.lblAccruals
        frmParent = CType(Me.ParentForm, frmNewLookTimesheet_API_Faster)
        ctrlNewLook = frmParent.nllblAccrual
        AppSettings.ControlHelpers.ReplaceControl(ctrlTemp, ctrlNewLook)
        frmParent.nllblAccrual = CType(ctrlNewLook, NewLabel)
        Me.lblAccruals = CType(ctrlTemp, Label)

        ctrlNewLook = Me.btnReloadSales
        frmParent = CType(Me.ParentForm, frmNewLookTimesheet_API_Faster)
        ctrlTemp = frmParent.nlbtnReloadSales
        AppSettings.ControlHelpers.ReplaceControl(ctrlNewLook, ctrlTemp)
        frmParent.nlbtnReloadSales = CType(ctrlTemp, NewButton)
        Me.btnReloadSales = CType(ctrlNewLook, Button)

        ' Brand colours are applied last, once every paired control is in place.
        If WelroDex.modRebrand.ENABLE_REBRAND Then
            SetBrandThemes()
        End If
    End Sub

    Public Overrides Function GetShiftControlParent() As Control
        ' Shift controls and the time strip are both hosted in the same panel.
        Return Me.pnlNewLook
    End Function

    Public Overrides Function GetTimeStripParent() As Control
        Return Me.pnlNewLook
    End Function

    Public Overloads Sub ApplyOption(ByVal option1 As WelroDex.frmEndOfDay_API.enumOptions)
        ' CType between enum types converts by numeric value, so the two enumOptions types must
        ' keep matching values.
        MyBase.SetOption(CType(option1, WelroDex.frmEndOfDay_API_Faster.enumOptions))
    End Sub

    Public Function GetDayConfirmed(ByVal dayIndex As Integer) As Boolean
        Return DayIsConfirmed(dayIndex)
    End Function

    Public Sub SetDayConfirmed(ByVal dayIndex As Integer, ByVal value As Boolean)
        DayIsConfirmed(dayIndex) = value
    End Sub

    Public Function GetDayConfirmedForDepartment(ByVal dayIndex As Integer, ByVal department As String) As Boolean
        Return DayIsConfirmedForDepartment(dayIndex, department)
    End Function

    Public Sub SetDayConfirmedForDepartment(ByVal dayIndex As Integer, ByVal department As String, ByVal value As Boolean)
        DayIsConfirmedForDepartment(dayIndex, department) = value
    End Sub

    Public Function GetTimesheet() As Timesheet
        Return mTimesheetAPIv2_0
    End Function

    Public Function GetDayAt(ByVal index As Integer) As Boolean
        ' Reads the base form's default indexed property by day index.
        Return Me(index)
    End Function

    Public Function GetDepartmentDayFlag(ByVal index As Integer, ByVal type As String) As Boolean
        Return Me(index, type)
    End Function

    Public Function GetDayIndexBase() As Integer
        Return miDayIndexBase14
    End Function

    Public Function IsDayLocked(ByVal dayx As Integer) As Boolean
        ' Adds dayx days to the timesheet start date to find the day; for example, dayx = 2 with a
        ' Monday start checks Wednesday.
        Return mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(dayx)).IsLocked
    End Function

    Public Property Changed() As Boolean
        Get
            ' Reports a change only when mbChanged is set and the day has not already been
            ' processed; the setter writes only mbChanged.
            If Not (mbChanged) Then Return False
            Return Not (AlreadyProcessed)
        End Get
        Set(ByVal value As Boolean)
            mbChanged = value
        End Set
    End Property

    Public Function TryConfirmDay(ByVal bAllOptionAvailable As Boolean, ByVal bRespondToUnlock As Boolean, ByRef mBackup As Timesheet, ByRef mExisting As Timesheet) As Boolean
        ' The ByRef timesheets pass straight through, so the caller gets back whatever ConfirmDay
        ' assigns to them.
        Return ConfirmDay(bAllOptionAvailable, bRespondToUnlock, mBackup, mExisting)
    End Function

    Public Sub OnResetClicked()
        ' Runs the base click handlers directly, with this form as the sender.
        btnReset_Click(Me, New System.EventArgs)
    End Sub

    Public Sub OnLockDayClicked()
        btnLockDay_Click(Me, New System.EventArgs)
    End Sub

    Public Sub ProcessDay(ByVal bFromEndOfDay As Boolean, ByVal checkboxPressed As Date)
        ' Always passes False as the second argument to ProcessShown.
        ProcessShown(bFromEndOfDay, False, checkboxPressed)
    End Sub

    Public Function GetFlipClockTimes() As Boolean
        Return MyBase.FlipClockTimes
    End Function

    Public Sub SetFlipClockTimes(ByVal value As Boolean)
        MyBase.FlipClockTimes = value
    End Sub

    Public Function CanSeeFinancials() As Boolean
        Return WelroDex._comodFiles.Access.Allowed(WelroDex.enumUserPerm.SEE_FINANCIALS)
    End Function

    Public Sub SetCostPerShiftChecked(ByVal value As Boolean)
        ' The box is ticked only if the user also has SEE_FINANCIALS; without it, the box is
        ' cleared even when value is True.
        MyBase.chkCostPerShift.Checked = value AndAlso WelroDex._comodFiles.Access.Allowed(WelroDex.enumUserPerm.SEE_FINANCIALS)
    End Sub

    ''' <summary>
    ''' Divides the parent's total-cost label by the sum of the first row of its sales grid. For
    ''' example, "$250" against cells 400 and 600 gives 250 / 1000 = 0.25, shown as "25.00%".
    ''' </summary>
    Protected Overrides Sub CalcWageSalesPcnt()
        Dim tempFE As frmNewLookTimesheet_API_Faster
        Dim tempTS As frmNewLookTimesheet_API_Faster
        Dim pcnt As Single
        Dim sum As Single
        Dim totalSum As Single
        Dim x As Integer
        Dim iColCount As Integer

        tempFE = CType(Me.ParentForm, frmNewLookTimesheet_API_Faster)
        If tempFE Is Nothing Then Exit Sub
        tempTS = tempFE

        ' An empty cost label counts as zero cost.
        If tempTS.nlbTotalCost.Text = "" Then
            sum = 0
        Else
            sum = CSng(tempTS.nlbTotalCost.Text.Replace("$", ""))
        End If

        totalSum = 0

        iColCount = tempTS.ndgSales.ColumnCount - 1
        x = 0

        Do While x <= iColCount
            If tempTS.ndgSales.Rows(0).Cells(x).Value IsNot Nothing Then
                If tempTS.ndgSales.Rows(0).Cells(x).Value.ToString <> "" OrElse tempTS.ndgSales.Rows(0).Cells(x).Value.ToString <> "%" Then
                    ' Val parses leading numeric text and returns 0 for non-numeric text, so such
                    ' a cell adds nothing.
                    totalSum = totalSum + Val(tempTS.ndgSales.Rows(0).Cells(x).Value)
                End If
            End If

            x = x + 1
        Loop

        pcnt = 0
        ' Zero or negative total sales leaves the percentage at 0 rather than dividing.
        If totalSum > 0 Then
            pcnt = sum / totalSum
        End If

        ' Two decimal places, with no digit grouping.
        tempTS.nlblWageSalesPcnt.Text = FormatPercent(pcnt, 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
        tempTS = Nothing
    End Sub

    Private Sub pnlNewLook_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlNewLook.MouseWheel
        Dim newScrollPos As Integer
        ' mbIgnoreScroll stays True while the scrollbar value changes, and it is cleared on every
        ' exit path.
        mbIgnoreScroll = True
        ' A standard wheel notch has a Delta of 120, so each notch moves one line; scrolling up
        ' gives a positive Delta and lowers the position.
        newScrollPos = vscMain.Value - (e.Delta \ 120)
        If newScrollPos <= -1 Then
            mbIgnoreScroll = False
            Exit Sub
        End If
        ' Rejects positions past the last one that still fills the shift selectors.
        If newScrollPos > vscMain.Maximum - SHIFT_SELECTOR_COUNT + 3 Then
            mbIgnoreScroll = False
            Exit Sub
        End If
        vscMain.Value = newScrollPos
        miTopVisibleLine = newScrollPos
        ' The RefreshMe argument is True only when RosterBridge does not support the current
        ' session user.
        RefreshMe(Not RosterSerialisation.RosterBridge.IsSupported(WelroDex.Cloud.Session.modSession.Username))
        mbIgnoreScroll = False
    End Sub

    Public Sub SetBrandThemes()
        Me.BackColor = WelroDex.NewLook.Colours.modNewLookColours.REBRAND_BG
        UpdateBrandTheme()
    End Sub

    Public Overrides Sub SetNotesReadonly(ByVal _value As Boolean)
        Try
            ' The base notes box is updated first, then both read-only flags on the parent's notes
            ' box. Any exception, such as a missing or differently typed parent, is swallowed, so
            ' a failure leaves the parent box unchanged without raising.
            MyBase.SetNotesReadonly(_value)

            CType(Me.ParentForm, frmNewLookTimesheet_API).ntbNotes.ReadOnlyNewLook = _value
            CType(Me.ParentForm, frmNewLookTimesheet_API).ntbNotes.ReadOnly = _value
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
