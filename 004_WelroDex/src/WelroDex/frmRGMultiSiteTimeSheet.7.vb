' Builds the title, grid column layout and option controls for a multi-site timesheet report form
' that inherits from a base report form. TitleValuesChanged builds the report title from the base
' name, the chosen date range and the incomplete-timesheets option. SetReportGroupActions
' registers each report column with GridActions. It sets grouping, page breaks, totals, visibility
' and privacy from the view mode, the option checkboxes, the user's financial permission and the
' ColumnCaptions dictionary, then turns on grand totals, groups and the filter setting.
' FixAdjustmentReportHeadings works on an already built grid, renaming or hiding columns by name.
' UpdatePayrollControls shows, hides and presets the option checkboxes by view mode and payroll
' bureau setup.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGMultiSiteTimeSheet
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Has an event-handler signature but ignores sender and e, rebuilding the whole title from the
    ''' current control values each time it runs, so it can be wired to any of the title inputs.
    ''' </summary>
    Public Sub TitleValuesChanged(Sender As Object, e As EventArgs)

        Dim sStart As String, sEnd As String, sReportTitle As String

        sReportTitle = BaseReportName

        ' The "dd MMM yyyy" format gives a two-digit day, an abbreviated month name and a
        ' four-digit year.
        sStart = DateRangeOrPeriodSelection.dtpStart.Value.ToString("dd MMM yyyy")
        sEnd = DateRangeOrPeriodSelection.dtpEnd.Value.ToString("dd MMM yyyy")
        sReportTitle &= " for   " & sStart & " to " & sEnd


        ' When the box is unchecked the empty string leaves the title as it was, so only the date
        ' range is shown.
        sReportTitle &= If(chkIncludeIncompleteTS.Checked, "    (Include incomplete timesheets)", "")
        ReportTitle = sReportTitle
    End Sub


    ''' <summary>
    ''' Must run after the grid is filled, since it reads column names and row 0. Every column,
    ''' including column 0, is checked by name. Both tests are independent, so one column can be
    ''' both renamed and hidden.
    ''' </summary>
    Public Sub FixAdjustmentReportHeadings()
        Dim grid As C1FlexGrid
        Dim thisCol As Integer, lastCol As Integer

        grid = ReportGrid
        lastCol = grid.Cols.Count - 1
        For thisCol = 0 To lastCol
            If grid.Cols(thisCol).Name.Contains(Global.StringTable.StringTable.GetMessageText(572126)) Then
                ' The caption is built from the column Name, not the old caption, and the same
                ' text swap is applied to the header cell in row 0 so both stay in step.
                grid.Cols(thisCol).Caption = grid.Cols(thisCol).Name.Replace(Global.StringTable.StringTable.GetMessageText(572126), Global.StringTable.StringTable.GetMessageText(572142))
                grid.Rows(0)(thisCol) = grid.Rows(0)(thisCol).Replace(Global.StringTable.StringTable.GetMessageText(572126), Global.StringTable.StringTable.GetMessageText(572142))
            End If
            If grid.Cols(thisCol).Name.Contains(Global.StringTable.StringTable.GetMessageText(572158)) Then
                grid.Cols(thisCol).Visible = False
            End If
        Next
        ' Only clears the local reference; the report grid itself is unchanged.
        grid = Nothing
    End Sub

    ''' <summary>
    ''' Columns are registered one after another through GridActions.addColumn, which returns the
    ''' column's properties object, so each setting is applied to that returned object straight
    ''' away.
    ''' </summary>
    Public Sub SetReportGroupActions(DepartmentsBeingUsed As Boolean)
        Dim MainCol As clGRidActions.ClColumnProperties
        Dim X As Integer, LastX As Integer
        Dim ColName As String

        Dim strHead As String
        Dim cst As C1.Win.C1FlexGrid.CellStyle

        ' The guard stops a second Add of the same style name when this runs again; the new style
        ' copies an existing one and only makes its font bold italic.
        If Not ReportGrid.Styles.Contains(Global.StringTable.StringTable.GetMessageText(572178)) Then
            cst = ReportGrid.Styles.Add(Global.StringTable.StringTable.GetMessageText(572178), ReportGrid.Styles(Global.StringTable.StringTable.GetMessageText(32746)))
            cst.Font = New Font(cst.Font, FontStyle.Bold Or FontStyle.Italic)
        End If

        ' IndexOf returns -1 when the column is absent, so the style is assigned only when the
        ' grid already has that column.
        If ReportGrid.Cols.IndexOf(Global.StringTable.StringTable.GetMessageText(186530)) >= 0 Then
            ReportGrid.Cols("rgwork_detail").Style = ReportGrid.Styles(Global.StringTable.StringTable.GetMessageText(572178))
        End If

        ' The first column starts a new page for each group. The second groups within it without a
        ' page break.
        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(46654), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .PageBreak = True
            .GroupBy = True
        End With

        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(571524), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .PageBreak = False
            .GroupBy = True
        End With

        ' The department column is always registered. It groups and shows only when the box is
        ' ticked and the caller says departments are in use; otherwise it is private.
        If chkIncDept.Checked AndAlso DepartmentsBeingUsed Then
            With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(44968), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .PageBreak = False
                .GroupBy = True
                .Visible = True
                .IsPrivate = False
            End With
        Else
            GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(44968), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        End If

        GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(26986), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(523716), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(515180), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            ' In Detailed view this column is visible and not private; in either summary view it
            ' is private.
            .Visible = Viewmode = eViewMode.Detailed
            .IsPrivate = Viewmode = eViewMode.Summary OrElse Viewmode = eViewMode.BudgetSummary
        End With

        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(515198), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .Visible = Viewmode = eViewMode.Detailed
            .IsPrivate = Viewmode = eViewMode.Summary OrElse Viewmode = eViewMode.BudgetSummary
        End With

        ' Grouping on this column happens only in Detailed view, adding a further group level
        ' there.
        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(272234), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .PageBreak = False
            .GroupBy = Viewmode = eViewMode.Detailed
        End With

        GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(441094), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = Not DirectCast(GetShowPayGroupCheck(Me), CheckBox).Checked

        ' Private unless shift or timesheet-note printing is ticked; it wraps text at a width of
        ' 140.
        With GridActions.addColumn("rgwork_detail", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .WordWrap = True
            .WordWrapColWidth = 140
            .IsPrivate = Not (chkPrintTSNotes.Checked Or chkPrintShifts.Checked)
        End With

        ' This column is shown only with the SEE_FINANCIALS permission, and is private in Detailed
        ' view as well. With the permission in Detailed view, Visible ends True but IsPrivate
        ' True. In either summary view it is visible, not private, and has no averaging.
        MainCol = GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(257972), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        MainCol.ColumnFormat = Global.StringTable.StringTable.GetMessageText(552036)
        MainCol.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Average
        If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
            MainCol.Visible = True
            MainCol.IsPrivate = False
        Else
            MainCol.Visible = False
            MainCol.IsPrivate = True
        End If
        MainCol.IsPrivate = MainCol.IsPrivate OrElse Viewmode = eViewMode.Detailed
        If Viewmode = eViewMode.Summary OrElse Viewmode = eViewMode.BudgetSummary Then
            MainCol.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.None
        End If
        MainCol = Nothing

        ' This column is totalled in every view but is private in BudgetSummary.
        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(571560), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .ColumnFormat = Global.StringTable.StringTable.GetMessageText(496520)
            .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            .IsPrivate = Viewmode = eViewMode.BudgetSummary
        End With

        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(571636), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .ColumnFormat = Global.StringTable.StringTable.GetMessageText(496520)
            .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
        End With

        ' These two paid-value columns are private when the paid-values box is unticked. The first
        ' is also private in BudgetSummary.
        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(571600), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .ColumnFormat = Global.StringTable.StringTable.GetMessageText(552036)
            .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            .IsPrivate = Not DirectCast(GetShowPaidValuesCheck(Me), CheckBox).Checked OrElse Viewmode = eViewMode.BudgetSummary
        End With

        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(571672), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .ColumnFormat = Global.StringTable.StringTable.GetMessageText(552036)
            .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            .IsPrivate = Not DirectCast(GetShowPaidValuesCheck(Me), CheckBox).Checked
        End With

        ' Each key in ColumnCaptions adds two totalled columns, named from the key plus one of two
        ' suffix texts; three keys add six columns. An empty dictionary gives LastX = -1 and adds
        ' none.
        LastX = ColumnCaptions.Count - 1
        For X = 0 To LastX
            ColName = ColumnCaptions.Keys(X) & Global.StringTable.StringTable.GetMessageText(571314)
            strHead = ColumnCaptions.Keys(X) & Global.StringTable.StringTable.GetMessageText(571330)

            With GridActions.addColumn(ColName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .ColumnFormat = Global.StringTable.StringTable.GetMessageText(496520)
                .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            End With

            With GridActions.addColumn(strHead, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .ColumnFormat = Global.StringTable.StringTable.GetMessageText(552036)
                .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                ' The second column of each pair is private when paid values are off or when the
                ' key also appears in ColumnHeadings.
                .IsPrivate = Not DirectCast(GetShowPaidValuesCheck(Me), CheckBox).Checked Or ColumnHeadings.ContainsKey(ColumnCaptions.Keys(X))
            End With
        Next

        ' These three columns are registered but always hidden and private.
        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(515264), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .Visible = False
            .IsPrivate = True
        End With

        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .Visible = False
            .IsPrivate = True
        End With

        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(67442), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .Visible = False
            .IsPrivate = True
        End With

        ' Group and filter settings are applied last, after every column has been registered.
        GridActions.ShowGrandTotal = True
        SetShowGroups(_ReportGroup, True)

        SetFilterRow(GetReportGroup(Me), False)

    End Sub

    ''' <summary>
    ''' The event arguments are unused; handlers are turned on first, then each option control is
    ''' set from the current view mode.
    ''' </summary>
    Private Sub UpdatePayrollControls(sender As Object, e As EventArgs)

        EnableHandlers(True)

        ' Shift, clock-time, roster-shift and note options apply only to Detailed view. The
        ' department option applies only to the summary views.
        chkPrintShifts.Visible = Viewmode = eViewMode.Detailed
        DirectCast(GetShowClockTimesCheck(Me), Control).Visible = Viewmode = eViewMode.Detailed
        DirectCast(GetShowRosterShiftsCheck(Me), Control).Visible = Viewmode = eViewMode.Detailed
        chkPrintTSNotes.Visible = Viewmode = eViewMode.Detailed

        chkIncDept.Visible = Viewmode = eViewMode.Summary OrElse Viewmode = eViewMode.BudgetSummary

        DirectCast(GetShowPaidValuesCheck(Me), Control).Enabled = IsEnabledFlag()

        ' At a central payroll bureau location the site-timesheet box is shown and keeps its
        ' value. Elsewhere it is forced ticked and hidden. In both branches the non-payroll box is
        ' cleared each time this runs, and include-payroll-staff is hidden and forced ticked.
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            chkUseSitetimeSheet.Visible = True
            chkNonPayrollStaff.Visible = False
            chkNonPayrollStaff.Checked = False
            chkIncludePayrollStaff.Visible = False
            chkIncludePayrollStaff.Checked = True
        Else
            chkUseSitetimeSheet.Checked = True
            chkUseSitetimeSheet.Visible = False
            chkNonPayrollStaff.Visible = True
            chkNonPayrollStaff.Checked = False
            chkIncludePayrollStaff.Visible = False
            chkIncludePayrollStaff.Checked = True
        End If

    End Sub


End Class
End Namespace
