' Prepares the roster control's time strip and shift strips for either a by-employee week or
' fortnight view or a single-day view. The pay group is resolved first, and the role lists passed
' to each strip are drawn from it. Public-holiday parts are worked out per date and stored in
' mtshCost. They are then either handed to each day's strip or turned into shaded periods on the
' time strip. After either branch, the row count, the hours and cost label positions and the
' display are refreshed, so the strips must be initialised before those refreshes run.
Imports App
Imports ObsaTo.Core

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits UserControl
    Implements frmStaffSelect_API.iParent
    Implements RosterForms.RosterForm.ILeaveView
    Implements RosterDayPicker.DayPickerForm.IDayCopyTarget
    Implements ReportLibrary.DayRosterForm.IRosterCopier
#Region " Layout "

#Region " Shift display "

#End Region

#End Region

#Region " Time strip "

#End Region

#Region " Rostering "

#End Region

#Region " Submitting "

#End Region

#Region " Staff Selection "

    ''' <summary>
    ''' Despite its name, DoNotReinitStaffStrip only stops mtiTimes from being re-initialised, and
    ''' only in the by-employee branch. The single-day branch always rebuilds the time strip.
    ''' </summary>
    Private Sub InitialiseRosterAndTimeStrips(ByVal DoNotReinitStaffStrip As Boolean)

        '-------------------------------------------------------------------------------------------------------------------------------------
        'Get the pay group to use
        '-------------------------------------------------------------------------------------------------------------------------------------

        mpayUse = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(CType(If(RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER, _
                                                                                              GetGroupAtPeriodStart(Groups, RosterHelpers.RosterDate), _
                                                                                              Groups.Current), clGroups.clPayGroup))

        'Refresh the daily notes
        Call RefreshDailyNotes()

        ' In by-employee mode, each shift strip stands for one day of the roster period.
        ' Otherwise, every strip shows the same current day.
        If mbRosterByEmployee Then

            'Hide copy forwards button
            btnCopyFrom.Visible = False

            btnClearDay.Text = ""

            ' Span and BlockLength from the business hours are passed to both the time strip and
            ' every shift strip, so their blocks line up.
            With GarviDex.BusinessHours

                '-------------------------------------------------------------------------------------------------------------------------------------
                'Initialise the time strip
                '-------------------------------------------------------------------------------------------------------------------------------------

                If Not DoNotReinitStaffStrip Then
                    ' An empty period list is passed because this view spans several days, so no
                    ' single day's holiday periods can be marked on the shared time strip.
                    mtiTimes.Initialise(TIME_STRIP_OVERHANG, _
                                        SHIFT_SELECTOR_WIDTH, _
                                        TIME_STRIP_HEIGHT, _
                                        .Span, _
                                        .BlockLength, _
                                        New List(Of clPeriod))
                End If

                '-------------------------------------------------------------------------------------------------------------------------------------
                'Get values needed for text/fill colours
                '-------------------------------------------------------------------------------------------------------------------------------------

                Dim colTxtOK As Color = Color.FromArgb(Colours.Standard.StandardShiftTextColour)
                Dim colFilOK As Color = Color.FromArgb(Colours.Standard.StandardShiftFillColour)
                Dim colTxtBad As Color = Color.FromArgb(Colours.Standard.ErrorShiftTextColour)
                Dim colFilBad As Color = Color.FromArgb(Colours.Standard.ErrorShiftFillColour)

                '-------------------------------------------------------------------------------------------------------------------------------------
                'Initialise roster strips
                '-------------------------------------------------------------------------------------------------------------------------------------

                For d As Integer = 0 To CInt(IIf(GarviDex.FortnightlyRoster, 13, 6))

                    'Determine the date of the day this strip represents
                    Dim dte As Date = RosterHelpers.RosterDate.AddDays(d)

                    'Get the PH Parts for this day
                    If RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then
                        ' Only a normal roster looks up public and local holidays. Any other
                        ' roster type gets an empty list, so no holiday parts apply.
                        mtshCost.Days(dte).PHParts = GetPHPartsForDay(dte, PubHols, LocHols, True, Nothing)
                    Else
                        mtshCost.Days(dte).PHParts = New List(Of Timesheet.PHPart)
                    End If

                    ' Days beyond the number of shift selectors still get their holiday parts
                    ' stored in mtshCost, but no strip is set up for them.
                    If d < SHIFT_SELECTOR_COUNT Then

                        If RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then
                            IsPubHol(dte, PubHols, LocHols, True)
                        End If

                        ' The strip is given the same list stored in mtshCost for that date, so
                        ' both work from one set of parts.
                        mroShift(d).DayPHParts = mtshCost.Days(dte).PHParts

                        'Initialise the shift strip
                        mroShift(d).Initialise(dte, _
                                               .Span, _
                                               .BlockLength, _
                                               LocOpts.MinShiftMinutes, _
                                               0, _
                                               colTxtOK, _
                                               colFilOK, _
                                               colTxtBad, _
                                               colFilBad, _
                                               AllRoleNamesAPIv2_0(False, mpayUse, False, d, False), _
                                               AllRoleTextColoursAPIv2_0(False, mpayUse, False, d, False), _
                                               AllRoleFillColoursAPIv2_0(False, mpayUse, False, d, False), _
                                               AllDeptNames(), _
                                               AllDeptTextColours(), _
                                               AllDeptFillColours(), _
                                               False)
                    End If

                Next d

            End With

        Else

            'Show copy forwards button
            btnCopyFrom.Visible = True

            btnClearDay.Text = ""

            'Restrict the copy and clear buttons on a finalised or submitted roster
            If RosterIsFinalised() OrElse mSubmitted.IsSubmitted Then
                ' These two lines only ever switch the buttons to match the logged-in role. When
                ' the roster is neither finalised nor submitted, their Enabled state is left as it
                ' was.
                btnCopyFrom.Enabled = Access.LoggedInAsSystemEngineer()
                btnClearDay.Enabled = Access.LoggedInAsDataOperator
            End If

            txtDailyNotes.Refresh()

            If RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then
                ' The holiday check uses the current day index as an offset from RosterDate,
                ' matching the date that the strips below are set to.
                IsPubHol(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), PubHols, LocHols, True)
            End If

            ' Nothing is initialised when the current day index is past the last day of the
            ' period, for example an index of 7 on a weekly roster.
            If GetCurrentDayIndex() <= IIf(GarviDex.FortnightlyRoster, 13, 6) Then

                With GarviDex.BusinessHours

                    '-------------------------------------------------------------------------------------------------------------------------------------
                    'Get values needed for text/fill colours
                    '-------------------------------------------------------------------------------------------------------------------------------------

                    Dim colTxtOK As Color = Color.FromArgb(Colours.Standard.StandardShiftTextColour)
                    Dim colFilOK As Color = Color.FromArgb(Colours.Standard.StandardShiftFillColour)
                    Dim colTxtBad As Color = Color.FromArgb(Colours.Standard.ErrorShiftTextColour)
                    Dim colFilBad As Color = Color.FromArgb(Colours.Standard.ErrorShiftFillColour)

                    Dim dteDay, dteCompare As Date
                    Dim nPart As Integer
                    Dim phpPart As Timesheet.PHPart

                    'Get the PH Parts for each day of the fortnight
                    For d As Integer = 0 To 13

                        dteDay = RosterHelpers.RosterDate.AddDays(d)

                        If RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER Then
                            mtshCost.Days(dteDay).PHParts = GetPHPartsForDay(dteDay, PubHols, LocHols, True, Nothing)
                        Else
                            mtshCost.Days(dteDay).PHParts = New List(Of Timesheet.PHPart)
                        End If

                    Next d

                    ' Each holiday part of the current day becomes one period, so the time strip
                    ' can mark those hours.
                    Dim colTexts As New List(Of clPeriod)

                    'Add the periods to the collection colTexts
                    dteCompare = RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())

                    'Process each part
                    For nPart = 0 To mtshCost.Days(dteCompare).PHParts.Count - 1

                        'Get the PH Part
                        phpPart = mtshCost.Days(dteCompare).PHParts(nPart)

                        ' Start and end are paired with the current day's date. A part from
                        ' StartDate to EndDate becomes one clPeriod on that date.
                        colTexts.Add(New clPeriod(New clTime(dteCompare, phpPart.StartDate), _
                                                  New clTime(dteCompare, phpPart.EndDate)))
                    Next nPart

                    'Initialise the time strip
                    mtiTimes.Initialise(TIME_STRIP_OVERHANG, _
                                        SHIFT_SELECTOR_WIDTH, _
                                        TIME_STRIP_HEIGHT, _
                                        .Span, _
                                        .BlockLength, _
                                        colTexts)

                    'Initialise the shift strips for the current day
                    For nSel As Integer = 0 To SHIFT_SELECTOR_COUNT - 1

                        ' Every selector gets the same date and the same day's role lists, because
                        ' each strip is one staff slot on the current day rather than a separate
                        ' day.
                        mroShift(nSel).Initialise(RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), _
                                                  .Span, _
                                                  .BlockLength, _
                                                  LocOpts.MinShiftMinutes, _
                                                  0, _
                                                  colTxtOK, _
                                                  colFilOK, _
                                                  colTxtBad, _
                                                  colFilBad, _
                                                  AllRoleNamesAPIv2_0(False, mpayUse, False, GetCurrentDayIndex(), False), _
                                                  AllRoleTextColoursAPIv2_0(False, mpayUse, False, GetCurrentDayIndex(), False), _
                                                  AllRoleFillColoursAPIv2_0(False, mpayUse, False, GetCurrentDayIndex(), False), _
                                                  AllDeptNames(), _
                                                  AllDeptTextColours(), _
                                                  AllDeptFillColours(), _
                                                  False)

                    Next nSel

                End With

            End If

        End If

        ' These refreshes run after both branches, once the strips have their dates and role
        ' lists, because the counts and label positions depend on the newly set-up strips.
        RefreshFilteredRowCount()

        RefreshHoursAndCostLabelPositions()

        RefreshMe(False, 0, Nothing)

    End Sub


#End Region

End Class
End Namespace
