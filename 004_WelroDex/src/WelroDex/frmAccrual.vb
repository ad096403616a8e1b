' Lets a user view and edit the dated adjustments of one named accrual for one staff member, and
' shows the balance those adjustments produce at a chosen as-at date. When the form is shown, it
' loads the employee's accruals, sorts this accrual's adjustments and puts each one in a grid row
' as date, type, value and comment, with a clone of the adjustment kept as the row's tag. Cell
' edits, deletions and changes to the as-at date rebuild an adjustment list from the grid and
' recompute the balance label. OK rebuilds this accrual's list inside AccrualList from the grid
' and writes it back before closing. Every method relies on the same column order (0 date, 1 type,
' 2 value, 3 comment), and the unit of the value column depends on CurrentAccrual.Basis.
Namespace WelroDex
Public Class frmAccrual

    ''' <summary>
    ''' Username holds the site name given to the constructor, or the session user name when that
    ''' was empty, and is passed to the read, write and balance calls.
    ''' </summary>
    Private ThisStaffCode As String, Username As String, AccrualName As String
    Private StartDate As String, EndDate As String
    Private Accruals As clAccruals = New clAccruals
    ''' <summary>
    ''' Its Basis decides the value column's header and how typed values are converted to stored
    ''' minutes.
    ''' </summary>
    Private CurrentAccrual As clGroups.clAccrual = New clGroups.clAccrual
    Private stf As ObsaTo.Core.StaffList
    ''' <summary>
    ''' Info and AccrualList are passed to the read call on Shown and later handed to the write call
    ''' by OK; AccrualList.Items is keyed by accrual name.
    ''' </summary>
    Private Info As ObsaTo.Core.AccrualsListItem
    Private AccrualList As ObsaTo.Core.AccrualsListItem
    Private PayGroup As clGroups.clPayGroup

    ''' <summary>
    ''' These three labels are the combo choices in column 1 and are matched by exact text when rows
    ''' are read back, so changing a label changes which rows match.
    ''' </summary>
    Public Const ADD_HOURS As String = "Add hours"
    Public Const SUBTRACT_HOURS As String = "Subtract hours"
    Public Const SET_TO_VALUE As String = "Set to value"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Public Sub New(stfUse As ObsaTo.Core.StaffList, payUse As clGroups.clPayGroup, StaffCode As String, SiteName As String, AccrualName As String, StartDate As String, Accrual As clGroups.clAccrual, AsAtDate As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ThisStaffCode = StaffCode
        If SiteName = vbNullString Then SiteName = Cloud.Session.modSession.Username
        Me.Username = SiteName
        Me.AccrualName = AccrualName
        Me.StartDate = StartDate

        CurrentAccrual = Accrual
        Text = "Accrue for " & Me.AccrualName
        stf = stfUse
        Me.PayGroup = payUse
        _grdMain.usrColumns(1).ComboList.Populate(New String() {ADD_HOURS, SUBTRACT_HOURS, SET_TO_VALUE})
        ' EndDate becomes the as-at date shown in the picker once the form is shown.
        Me.EndDate = AsAtDate

    End Sub

    Private Sub frmAccrual_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim lCurrGrp As clGroups.clPayGroup, TotalMinutes As Single, lAdj As Integer, ThisAdj As ObsaTo.Core.AccrualAdjustment
        Dim frmssss As Form

        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        ' If loading fails, the form closes before the grid is filled.
        If Not _comodSerialise.ReadAccrualsForEmployeeAPI2_0(Me, Username, CLng(ThisStaffCode), False, stf, PayGroup, Info, AccrualList, True) Then
            Close()
            Exit Sub
        End If

        ' The pay group in force now supplies the number of decimal places used to round displayed
        ' values.
        lCurrGrp = _comodFiles.Groups.GetPayGroupAt(Now)
        TotalMinutes = 0
        AccrualUtilsv2_0._Accrual.modAPIAccrual.SortAdjustments(AccrualList.Items(AccrualName))
        SetHoursColumnHeader(CurrentAccrual.Basis)

        ' Each stored value is converted for display on the list item itself. For the hours basis,
        ' 450 minutes becomes 7.5 (divided by 60) before rounding. TotalMinutes keeps a running
        ' total that restarts at each set-to entry.
        For lAdj = 0 To AccrualList.Items(AccrualName).Count - 1
            ThisAdj = AccrualList.Items(AccrualName)(lAdj)
            SetAdjustmentValue(AccrualList.Items(AccrualName)(lAdj), CStr(ThisAdj.Minutes), False)
            ThisAdj.Minutes = _comodMain.RoundAccrual(lCurrGrp.RoundAccrualsToDP, ThisAdj.Minutes)
            If ThisAdj.IsSetTo Then
                TotalMinutes = ThisAdj.Minutes
                ' The row tag is a clone taken after conversion and rounding, and it keeps the
                ' effective date-time and timesheet end date that are read back later.
                _grdMain.usrRows.Add(_comodMain.Clone(Of ObsaTo.Core.AccrualAdjustment)(AccrualList.Items(AccrualName)(lAdj)), ThisAdj.Effective.ToString("d/M/yyyy"), SET_TO_VALUE, ThisAdj.Minutes, ThisAdj.Comment)
            Else
                TotalMinutes += ThisAdj.Minutes
                ' A negative non-set-to value is shown as a subtraction and keeps its minus sign
                ' in the value column.
                If ThisAdj.Minutes < 0 Then
                    _grdMain.usrRows.Add(_comodMain.Clone(Of ObsaTo.Core.AccrualAdjustment)(AccrualList.Items(AccrualName)(lAdj)), ThisAdj.Effective.ToString("d/M/yyyy"), SUBTRACT_HOURS, ThisAdj.Minutes, ThisAdj.Comment)
                Else
                    _grdMain.usrRows.Add(_comodMain.Clone(Of ObsaTo.Core.AccrualAdjustment)(AccrualList.Items(AccrualName)(lAdj)), ThisAdj.Effective.ToString("d/M/yyyy"), ADD_HOURS, ThisAdj.Minutes, ThisAdj.Comment)
                End If
            End If
            ThisAdj = Nothing
        Next lAdj

        frmssss = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(frmssss, True)
        dteAccrueAsAt.Value = EndDate
        RefreshBalance()
    End Sub

    ''' <summary>
    ''' Uses the same three-way split on Basis as SetAdjustmentValue, so the header names the unit
    ''' that the value column is read in.
    ''' </summary>
    Private Sub SetHoursColumnHeader(Basis As modEnums.enmAccrualBasis)

        Select Case Basis
            Case modEnums.enmAccrualBasis.uk_accrue_by_site_hours_worked, modEnums.enmAccrualBasis.uk_accrue_by_staff_hours_worked

                _grdMain.usrColumns(2).HeaderText = "Days"

            Case modEnums.enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked

                _grdMain.usrColumns(2).HeaderText = "Weeks"

            Case Else
                _grdMain.usrColumns(2).HeaderText = "Hours"

        End Select

    End Sub

    ''' <summary>
    ''' Builds a new list of adjustments from the grid, in stored units, without touching
    ''' AccrualList. It then asks GetHoursAtEndOfDay for the balance using the staff start date, the
    ''' pay group's definition of this accrual and the as-at date. Any failed lookup leaves the
    ''' label blank.
    ''' </summary>
    Private Sub RefreshBalance()

        Dim lLastAdjust As Integer, x As Integer, ThisAdj As ObsaTo.Core.AccrualAdjustment, adj_date As DateTime, lStaffIndex As Integer, lPayGroupIndex As Integer, lPayGroupAccrualNum As Integer, lLastAdjusts As List(Of ObsaTo.Core.AccrualAdjustment)

        lStaffIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(stf, ThisStaffCode, True)

        ' A blank start date or as-at date leaves no balance to compute.
        If StartDate = "" OrElse dteAccrueAsAt.Value = "" Then
            lblBal.Text = ""
            Exit Sub
        End If

        lLastAdjusts = New List(Of ObsaTo.Core.AccrualAdjustment)
        SetHoursColumnHeader(CurrentAccrual.Basis)

        lLastAdjust = _grdMain.usrRows.Count - 1
        For x = 0 To lLastAdjust
            ' Rows whose date cell is empty are skipped rather than rejected here.
            ' ReadAdjustmentsFromGrid rejects them instead.
            If _grdMain(0, x).Value <> "" Then
                ThisAdj = New ObsaTo.Core.AccrualAdjustment
                ' The tag is read through late binding, so every row must carry a tag with a
                ' TSEndDate; both Shown and btnCreate add one.
                ThisAdj.TSEndDate.Set = CBool(_grdMain.usrRows(x).Tag.TSEndDate.Set)
                ThisAdj.TSEndDate.Value = CDate(_grdMain.usrRows(x).Tag.TSEndDate.Value)
                ' For the hours basis, a typed 7.5 becomes 450 minutes.
                SetAdjustmentValue(ThisAdj, CStr(_grdMain(2, x).Value), True)
                ThisAdj.IsSetTo = (CStr(_grdMain(1, x).Value) = SET_TO_VALUE)
                ' Subtract forces the value negative whatever sign was typed: "2" or "-2" both
                ' become -120 minutes on the hours basis.
                If CStr(_grdMain(1, x).Value) = SUBTRACT_HOURS Then ThisAdj.Minutes = Math.Abs(ThisAdj.Minutes) * -1
                adj_date = CDate(_grdMain(0, x).Value)

                ' A row's tag supplies the effective date and time while its date matches the typed
                ' date. The branches below apply to all other rows.
                If Not _grdMain.usrRows(x).Tag Is Nothing AndAlso TypeOf _grdMain.usrRows(x).Tag Is ObsaTo.Core.AccrualAdjustment AndAlso CType(_grdMain.usrRows(x).Tag, ObsaTo.Core.AccrualAdjustment).Effective.Date = adj_date.Date Then
                    Try
                        adj_date = CType(_grdMain.usrRows(x).Tag, ObsaTo.Core.AccrualAdjustment).Effective
                    Catch ex As Exception
                    End Try
                    ThisAdj.Effective = adj_date
                ElseIf ThisAdj.IsSetTo Then
                    ' Set-to entries dated by the user are placed at 23:59:59 so they sort after
                    ' other adjustments at midnight on the same day.
                    ThisAdj.Effective = New DateTime(adj_date.Year, adj_date.Month, adj_date.Day, 23, 59, 59)
                Else
                    ThisAdj.Effective = New DateTime(adj_date.Year, adj_date.Month, adj_date.Day)
                End If

                lLastAdjusts.Add(ThisAdj)
            End If
        Next x

        ' Checked after the loop, so the grid is still walked when the staff member is not found.
        If CurrentAccrual Is Nothing OrElse lStaffIndex = -1 Then
            lblBal.Text = ""
            Exit Sub
        End If

        lPayGroupIndex = PayGroup.IndexOfGroup(stf.Items(lStaffIndex).PayGroup)
        If lPayGroupIndex = -1 Then
            lblBal.Text = ""
            Exit Sub
        End If

        lPayGroupAccrualNum = PayGroup.Groups(lPayGroupIndex).IndexOfAccrual(AccrualName)
        If lPayGroupAccrualNum = -1 Then
            lblBal.Text = ""
        Else
            ' Format with an empty format string gives the number's general text form.
            lblBal.Text = Format(AccrualUtilsv2_0.modAPIAccrualv2_0.GetHoursAtEndOfDay(stf.Items(lStaffIndex).StartDate.Set, stf.Items(lStaffIndex).StartDate.Value, PayGroup.Groups(lPayGroupIndex).Accruals(lPayGroupAccrualNum), PayGroup, CDate(dteAccrueAsAt.Value), lLastAdjusts), "")
        End If

    End Sub

    Private Sub btnCreate_Click(sender As Object, e As EventArgs) Handles btnCreate.Click

        Dim adjust_date As Date

        ' At a payroll bureau, the end date of the last processed timesheet comes from the accrual
        ' API. Elsewhere it comes from the user settings when set.
        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            Dim balance As ObsaTo.Core.SiteAccrualBalances = Nothing
            AccrualUtilsv2_0.modAPIAccrualv2_0.GetAccrualBalancesAtEndDateOfLastTSProcessed(Me, Username, _
                                                            balance, adjust_date, _
                                                            True, False)
        Else
            If _comodFiles.UserSettings.EndDateOfLastTSProcessedForAccruals.Set = True Then adjust_date = _comodFiles.UserSettings.EndDateOfLastTSProcessedForAccruals.Value.Date
        End If
        ' An unset Date equals Nothing, so a new row falls back to today when no timesheet end
        ' date was found.
        If adjust_date = Nothing Then adjust_date = Now.Date

        ' New rows start as set-to with an empty value. Their fresh tag has no timesheet end date,
        ' so they can be deleted.
        _grdMain.usrRows.Add(New ObsaTo.Core.AccrualAdjustment, adjust_date, SET_TO_VALUE, String.Empty, "Add here")
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        Dim CanDelete As Boolean

        If _grdMain.usrCurrentRowIndex = -1 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select accrual to delete.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub

        End If

        CanDelete = _comodFiles.Access.IsSystemEngineer AndAlso Not Cloud.Session.modSession.DisableChangesToDataOnServer

        ' Rows tied to a timesheet, shown by FromTimesheet or a set TSEndDate on the tag, cannot
        ' be deleted here.
        If TypeOf _grdMain.usrCurrentRow.Tag Is clAccruals.clAdjust AndAlso CType(_grdMain.usrCurrentRow.Tag, clAccruals.clAdjust).FromTimesheet Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Cannot delete an hourly accrual entry", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub

        ElseIf TypeOf _grdMain.usrCurrentRow.Tag Is ObsaTo.Core.AccrualAdjustment AndAlso CType(_grdMain.usrCurrentRow.Tag, ObsaTo.Core.AccrualAdjustment).TSEndDate.Set Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Cannot delete an hourly accrual entry", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub

        End If


        ' DefaultButton2 makes Cancel the default, so pressing Enter keeps the row.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Delete the adjustment.", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.OkCancel, Nothing) = DialogResult.OK Then
            _grdMain.usrCurrentRow.Remove()
            RefreshBalance()
        End If


    End Sub


    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' If validation fails the form stays open and nothing is written.
        If Not ReadAdjustmentsFromGrid() Then Exit Sub
        _comodSerialise.WriteAccrualsForEmployeeAPI2_0(Me, Username, CLng(ThisStaffCode), Info, AccrualList, True)
        Close()

    End Sub

    ''' <summary>
    ''' Replaces this accrual's adjustment list with one built from the grid rows. Returns False at
    ''' the first row with a blank date or an unknown type, after showing a message.
    ''' </summary>
    Private Function ReadAdjustmentsFromGrid() As Boolean

        Dim counter As Integer, lbl As String, AdjType As Object, SetTo As Boolean, Subtract As Boolean
        Dim ThisAdj As ObsaTo.Core.AccrualAdjustment, RowAdj As ObsaTo.Core.AccrualAdjustment, PG As clGroups.clPayGroup

        ' An empty grid removes the accrual's entry from AccrualList entirely instead of storing
        ' an empty list.
        If _grdMain.usrRows.Count = 0 Then
            AccrualList.Items.Remove(AccrualName)
            Return True
        End If

        AccrualList.Items(AccrualName) = New List(Of ObsaTo.Core.AccrualAdjustment)

        For counter = 0 To _grdMain.usrRows.Count - 1
            lbl = CStr(_grdMain(0, counter).Value)
            If lbl = "" Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "All accruals must have a date to be accrued... check line ", MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If

            SetTo = False
            Subtract = False
            AdjType = _grdMain(1, counter).Value
            Select Case AdjType
                Case ADD_HOURS
                Case SUBTRACT_HOURS
                    Subtract = True
                Case SET_TO_VALUE
                    SetTo = True
                Case Else
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select a valid adjustment type.", MsgBoxStyle.OkOnly, Nothing)
                    Return False
            End Select

            ' Every row's tag is an AccrualAdjustment, from Shown or from btnCreate.
            RowAdj = CType(_grdMain.usrRows(counter).Tag, ObsaTo.Core.AccrualAdjustment)
            ThisAdj = New ObsaTo.Core.AccrualAdjustment
            SetAdjustmentValue(ThisAdj, CStr(_grdMain(2, counter).Value), True)
            If Subtract Then ThisAdj.Minutes = Math.Abs(ThisAdj.Minutes) * -1

            PG = _comodFiles.Groups.GetPayGroupAt(Now)
            ' When the parsed value equals the tag's value after rounding, the tag's value is kept
            ' instead of the parsed one.
            If ThisAdj.Minutes = _comodMain.RoundAccrual(PG.RoundAccrualsToDP, RowAdj.Minutes) Then ThisAdj.Minutes = RowAdj.Minutes

            ThisAdj.IsSetTo = SetTo
            ' A date without a time gives midnight for add and subtract rows. Set-to rows get
            ' 23:59:59, as in RefreshBalance.
            ThisAdj.Effective = If(SetTo, New DateTime(CDate(lbl).Year, CDate(lbl).Month, CDate(lbl).Day, 23, 59, 59), CDate(lbl))
            ThisAdj.Comment = CStr(_grdMain(3, counter).Value)
            ' The timesheet end date is carried over from the tag, which keeps the link that
            ' btnDelete checks.
            ThisAdj.TSEndDate.Set = RowAdj.TSEndDate.Set
            ThisAdj.TSEndDate.Value = RowAdj.TSEndDate.Value
            AccrualList.Items(AccrualName).Add(ThisAdj)
        Next counter

        AccrualUtilsv2_0._Accrual.modAPIAccrual.SortAdjustments(AccrualList.Items(AccrualName))

        Return True

    End Function

    ''' <summary>
    ''' Non-numeric or empty text counts as 0. Day and week bases store the number unchanged with
    ''' the matching flag. Otherwise AsHours True multiplies by 60 (hours to minutes) and False
    ''' divides by 60 (minutes to hours), so 2 becomes 120 or 0.0333.
    ''' </summary>
    Private Sub SetAdjustmentValue(ByRef Adjust As ObsaTo.Core.AccrualAdjustment, lbl As String, AsHours As Boolean)

        If Not IsNumeric(lbl) OrElse lbl = String.Empty Then lbl = "0"

        Select Case CurrentAccrual.Basis
            Case modEnums.enmAccrualBasis.uk_accrue_by_site_hours_worked, modEnums.enmAccrualBasis.uk_accrue_by_staff_hours_worked

                Adjust.IsDay = True
                Adjust.IsWeek = False

                Adjust.Minutes = CSng(lbl)

            Case modEnums.enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked

                Adjust.IsDay = False

                Adjust.IsWeek = True
                Adjust.Minutes = CSng(lbl)

            Case Else
                Adjust.IsDay = False
                Adjust.IsWeek = False

                With Adjust
                    .Minutes = If(AsHours, CSng(lbl) * 60, CSng(lbl) / 60)
                End With

        End Select

    End Sub


    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Close()

    End Sub

    Private Sub dteAccrueAsAt_ValueChanged(sender As Object, e As EventArgs) Handles dteAccrueAsAt.ValueChanged

        RefreshBalance()

    End Sub

    ''' <summary>
    ''' Valid dates in column 0 are rewritten as d/M/yyyy, the same format Shown uses. Invalid or
    ''' blank dates restore the old value. Any cell change recomputes the balance.
    ''' </summary>
    Private Sub _grdMain_usrCellValueChanged(ColIndex As Integer, RowIndex As Integer, OldValue As String, NewValue As String, ByRef lReformatDateToUniversal As Boolean) Handles _grdMain.usrCellValueChanged

        If ColIndex = 0 Then

            If Not IsDate(CStr(_grdMain(ColIndex, RowIndex).Value)) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Date must be entered and cannot be left blank.", MsgBoxStyle.OkOnly, Nothing)
                _grdMain(ColIndex, RowIndex).Value = OldValue
            Else
                Dim LocalDate As Date
                LocalDate = CDate(_grdMain(ColIndex, RowIndex).Value)
                _grdMain(ColIndex, RowIndex).Value = LocalDate.ToString("d/M/yyyy")
            End If
        End If
        RefreshBalance()

    End Sub

    ''' <summary>
    ''' Builds a one-section report for this staff member and accrual, covering the period from
    ''' their start date to the as-at date, and shows it in a print options dialog.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Dim PrintData As clPrintData, StaffName As String, SiteUser As String, PayGp As String, tdDate As DateTime, lAccrualDate As DateTime, ReportTitle As String, Frm As DepartmentPrinting.PrintOptionsForm

        PrintData = New clPrintData
        SiteUser = ""

        ' The site name is passed to the report only in centralised payroll bureau mode.
        If _comodFiles.GarviDex.CentralisedPayrollBureau = True Then
            SiteUser = Username
        End If
        StaffName = ""

        tdDate = Now
        ' Used as the report's start date when the staff member has no start date set or is not
        ' found.
        lAccrualDate = tdDate.AddDays(-14)
        PayGp = ""
        For Each Person As ObsaTo.Core.StaffListItem In stf.Items
            If Person.Code = ThisStaffCode Then
                ' ShowSurnameLast decides whether the name reads first name then surname, or
                ' surname then first name.
                StaffName = If(_comodFiles.LocOpts.ShowSurnameLast, Person.FirstName, Person.Surname) & " " & If(Not _comodFiles.LocOpts.ShowSurnameLast, Person.FirstName, Person.Surname)
                If Person.StartDate.Set Then lAccrualDate = Person.StartDate.Value
                PayGp = Person.PayGroup
                Exit For
            End If
        Next Person

        Dim lAccrual As New clAccruals.clEntry

        PrintData.Sections.Add(AccrualReports.AccrualComparers.BuildEmployeeSection(Me, StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(stf), lAccrualDate, CDate(dteAccrueAsAt.Value), "", SiteUser, PayGp, ThisStaffCode, StaffName, AccrualName))

        If PrintData.Sections(0) Is Nothing OrElse PrintData.Sections.Count <= 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No entitlements found.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ReportTitle = "Accruals as at " & Format(dteAccrueAsAt.Value, "dd/MM/yyyy")

        ' The capture setting decides which print options form class shows the report.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Frm = New DataLibrary.PrintOptionsForm("Accruals", "Accruals", ReportTitle, PrintData, New ObsaTo.Core.CustomisedAward, False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
        Else
            Frm = New DepartmentPrinting.PrintOptionsForm("Accruals", "Accruals", ReportTitle, PrintData, New ObsaTo.Core.CustomisedAward, False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
        End If

        Frm.ShowDialog(Me)
    End Sub

End Class

End Namespace
