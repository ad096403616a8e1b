' This partial roster control works on the shared mRoster field. It clears departments from every
' split and reports the names it removed. It judges budget overruns from variances of the roster
' converted for printing, and loads the base timesheet for the pay group in effect at roster
' start. It also scrolls the grid by mouse wheel, reconciles overnight overlaps between each shift
' and the same staff's shifts on the adjacent days, and reapplies brand colours. The
' FortnightlyRoster setting fixes the day span at 14 or 7 days from StartDate.
Imports ObsaTo.Core

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits UserControl
    Implements frmStaffSelect_API.iParent, RosterForms.RosterForm.ILeaveView, RosterDayPicker.DayPickerForm.IDayCopyTarget, ReportLibrary.DayRosterForm.IRosterCopier


    ' Repeats TextValueChanged of uctRosterAPIv2_0.vb (line 41), the copy that is built.
#If False Then
    Public Event TextValueChanged As RosterForms.RosterForm.ILeaveView.TextValueChangedHandler Implements RosterForms.RosterForm.ILeaveView.TextValueChanged
#End If


#Region "Additional Functions"

    ''' <summary>
    ''' Walks every split of every shift on every day and blanks any non-empty department. Keying
    ''' the SortedList by name collects each department once and lists them in sorted order, so
    ''' splits holding "B", "A", "B" give the lines A then B. When no split had a department, no
    ''' message is shown.
    ''' </summary>
    Private Sub RemoveSplitDept()
        Dim sDeptsDel As SortedList(Of String, String)

        sDeptsDel = New SortedList(Of String, String)

        With mRoster
            For iDays As Integer = 0 To .Days.Count - 1
                Dim dDate As Date = .Days.Keys(iDays)
                For iShifts As Integer = 0 To .Days(dDate).Shifts.Count - 1
                    For iSplits As Integer = 0 To .Days(dDate).Shifts(iShifts).Splits.Count - 1
                        Dim sOldDept As String = .Days(dDate).Shifts(iShifts).Splits(iSplits).Department
                        If sOldDept <> "" Then
                            ' SortedList.Add throws on a duplicate key, so the Contains check is
                            ' what lets a department repeat across splits.
                            If Not sDeptsDel.Keys.Contains(sOldDept) Then
                                sDeptsDel.Add(sOldDept, sOldDept)
                            End If
                            .Days(dDate).Shifts(iShifts).Splits(iSplits).Department = ""
                        End If
                    Next
                Next
            Next
        End With

        Dim sMsg As String = ""

        For i As Integer = 0 To sDeptsDel.Count - 1
            sMsg &= sDeptsDel.Values(i) & vbCrLf
        Next

        If sMsg <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "The following departments have been revoked from the roster as they are inactive: " & vbCrLf & vbCrLf & sMsg, MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub

#End Region
#Region "TextChanged override to call the event handler."


    ''' <summary>
    ''' Relays the control's TextChanged as TextValueChanged, passing the original sender and
    ''' arguments through.
    ''' </summary>
    Private Sub uctRosterAPIv2_0_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent TextValueChanged(sender, e)
    End Sub


#End Region

    ''' <summary>
    ''' Returns True only when the budget dollar check is enabled and a variance is positive. In the
    ''' by-department branch the message is assigned even when nothing is over budget. In the
    ''' overall branch it is assigned only when the roster is over.
    ''' </summary>
    Public Overridable Function OverBudget(ByRef outOverBudgetMessage As String) As Boolean Implements RosterForms.RosterForm.ILeaveView.OverBudget

        Dim bOut As Boolean
        Dim lBudget As List(Of RosterCalculations.RosterHelpers.DepartmentBudgetVariance)
        Dim lClRoster As clRoster
        If GlobalSettings.Roster.EnableBudgetDollarCheck = True Then
            If GlobalSettings.Roster.EnableBudgetDollarCheckByDepartment = True Then
                lClRoster = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(mRoster.StartDate, mRoster)
                lBudget = RosterCalculations.RosterHelpers.CalculateBudgetVariances(Me.ParentForm, lClRoster, msNewDepartmentFilter, msAllAccessibleDepartments)
                outOverBudgetMessage = "WARNING: Your roster is over budget!"
                Dim bOverAll As Boolean
                bOverAll = False
                ' Each positive variance appends one line. Users without SEE_FINANCIALS get just
                ' the department name; others also get the amount formatted as currency with two
                ' decimals.
                For i As Integer = 0 To lBudget.Count - 1
                    If lBudget(i).Variance > 0 Then
                        outOverBudgetMessage &= If(Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), lBudget(i).DepartmentName & vbCrLf, lBudget(i).DepartmentName & " is " & Format(lBudget(i).Variance, "C2") & vbCrLf)
                        bOverAll = True
                    End If
                Next
                bOut = bOverAll
            Else
                lClRoster = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(mRoster.StartDate, mRoster)
                lBudget = RosterCalculations.RosterHelpers.CalculateBudgetVariances(Me.ParentForm, lClRoster, msNewDepartmentFilter, msAllAccessibleDepartments)
                ' Only the first entry of the variance list is tested here, and an empty list
                ' counts as not over budget.
                If lBudget.Count > 0 Then
                    bOut = lBudget(0).Variance > 0
                    If bOut Then
                        outOverBudgetMessage = "WARNING: Your roster is over budget!" & If(_comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), " Over by: " & Format(lBudget(0).Variance, "C2"), "")
                    End If
                Else
                    bOut = False
                End If
            End If
        Else
            bOut = False
        End If
        Return bOut


    End Function

#Region "Get EightOrFourWeekBaseTS"


    ''' <summary>
    ''' The end date is StartDate plus 13 days when fortnightly, else plus 6, so a roster starting
    ''' on the 1st spans to the 14th or the 7th inclusive.
    ''' </summary>
    Protected Sub LoadEightOrFourWeekBaseTS() Implements RosterForms.RosterForm.ILeaveView.LoadEightOrFourWeekBaseTS
        Dim def As PayGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(_comodFiles.Groups.GetPayGroupAt(mRoster.StartDate))
        mEightOrFourWeekBaseTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, mRoster.StartDate,
            mRoster.StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), True, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, Cloud.Session.modSession.Username, Not _comodFiles.GarviDex.FortnightlyRoster, def, "", "")
    End Sub

#End Region


    ''' <summary>
    ''' Each wheel notch reports a Delta of 120, so integer division yields notches, and wheeling up
    ''' (positive Delta) lowers the value. For example, Value 10 with Delta -240 gives iPos 12.
    ''' Positions below zero or above Maximum - SHIFT_SELECTOR_COUNT + 3 are dropped, leaving the
    ''' view as it was.
    ''' </summary>
    Private Sub uctRoster_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim iPos As Integer

        ' The flag is raised before any change and cleared on every exit path, including both
        ' early returns.
        mbIgnoreScroll = True

        iPos = vscRoster.Value - (e.Delta \ 120)

        If iPos < 0 Then
            mbIgnoreScroll = False
            Exit Sub
        End If

        If iPos > vscRoster.Maximum - SHIFT_SELECTOR_COUNT + 3 Then
            mbIgnoreScroll = False
            Exit Sub
        End If

        vscRoster.Value = iPos
        ' miTopVisibleLine is kept equal to the scroll bar value before the redraw uses it.
        miTopVisibleLine = iPos

        RefreshMe(True, 0, Nothing)

        mbIgnoreScroll = False

    End Sub

    ''' <summary>
    ''' Does nothing if the business-hours span check fails or no roster is loaded. Each shift's
    ''' splits are passed with the same staff's previous-day shift, then with its next-day shift, to
    ''' UseOverlapSplitsToFixOverNightShift.
    ''' </summary>
    Public Sub FixOverLapSplitsInRoster() Implements RosterForms.RosterForm.ILeaveView.FixOverLapSplitsInRoster

        Dim iCount As Integer

        If Not CheckBusinessHoursSpan(_comodFiles.GarviDex) Then
            Exit Sub
        End If

        If mRoster Is Nothing Then
            Exit Sub
        End If

        If Not _comodFiles.GarviDex.FortnightlyRoster Then
            iCount = 6
        Else
            iCount = 13
        End If

        With mRoster
            ' iCount is an inclusive bound, so 6 covers 7 days and 13 covers 14. Each resulting
            ' date must be a key of Days.
            For iWeek As Integer = 0 To iCount
                Dim dDate As Date = .StartDate.AddDays(iWeek)
                For iShifts As Integer = 0 To .Days(dDate).Shifts.Count - 1
                    Dim tS As Roster.Shift = .Days(dDate).Shifts(iShifts)
                    Dim tSB As Roster.Shift = Nothing
                    Dim tSA As Roster.Shift = Nothing

                    tSB = Me.GetPrevDayInfo(tS.StaffCode, iWeek)
                    PayGroupUtilsv2_0.modAPIPayGroupv2_0.UseOverlapSplitsToFixOverNightShift(tS.Splits, tSB.Splits)

                    tSA = Me.GetNextDayInfo(tS.StaffCode, iWeek)
                    PayGroupUtilsv2_0.modAPIPayGroupv2_0.UseOverlapSplitsToFixOverNightShift(tS.Splits, tSA.Splits)
                Next
            Next
        End With


    End Sub

    ''' <summary>
    ''' Reparents the staff count panel directly onto this control when it loads.
    ''' </summary>
    Private Sub uctRosterAPIv2_0_Load(sender As Object, e As EventArgs)
        pnlStaffCount.Parent = Me
    End Sub

    ''' <summary>
    ''' Applies the current brand colour to the staff count panel, each non-null shift search panel,
    ''' and both header labels, then restyles the row buttons.
    ''' </summary>
    Public Sub UpdateBrandTheme() Implements RosterForms.RosterForm.ILeaveView.UpdateBrandTheme

        ' --- which controls will be affected by branding
        '   roster itself is not affected

        pnlStaffCount.BackColor = Colours.Right.mainColour

        For i As Integer = 0 To mroShift.Count - 1
            If mroShift(i) IsNot Nothing Then
                mroShift(i).mpnlSearchStaff.BackColor = Colours.Right.mainColour
            End If
        Next

        lblStaff.BackColor = Colours.Right.mainColour
        _totalHoursLabel.BackColor = Colours.Right.mainColour

        ' The button arrays are checked for Nothing, since they may not exist yet when branding is
        ' applied.
        If mbtnStaff IsNot Nothing Then

            For i As Integer = 0 To mbtnStaff.Count - 1
                ' Staff rows alternate their back colour: odd indexes take NewLookAltBackColor and
                ' even indexes the main brand colour. Text colour changes only in the flat look.
                Dim imod As Boolean = ((i Mod 2) = 1)

                mbtnStaff(i).FlatAppearance.BorderColor = Color.FromArgb(255, 242, 242, 242)
                mbtnStaff(i).BackColor = If(imod, Colours.Standard.NewLookAltBackColor, Colours.Right.mainColour)

                If UCTFlatLook Then
                    mbtnStaff(i).ForeColor = GetStaffButtonForeColor()
                End If

            Next

        End If

        If mbtnQualifications IsNot Nothing Then

            For i As Integer = 0 To mbtnQualifications.Count - 1
                Dim imod As Boolean = ((i Mod 2) = 1)

                mbtnQualifications(i).FlatAppearance.BorderColor = Color.FromArgb(255, 242, 242, 242)

                If UCTFlatLook Then
                    mbtnQualifications(i).ForeColor = Color.White
                Else
                    mbtnQualifications(i).ForeColor = Color.Black
                End If

                mbtnQualifications(i).UseVisualStyleBackColor = False

                ' Only odd qualification rows get the tinted brand colour. Even rows keep whatever
                ' BackColor they already had, now without visual styles.
                If imod Then

                    mbtnQualifications(i).BackColor = Colours.Standard.GetmainColourInRGB(60)

                End If
            Next
        End If

    End Sub

End Class
End Namespace
