' Builds the controls for one row of the roster grid and persists one roster setting through the
' location options. CreateRosterRow creates the row's staff button, qualifications button, roster
' strip, date label, hours label and cost label, and stores each in a parallel array at the row's
' index. It positions each one from a top offset computed from that index. The flag
' mbRosterByEmployee decides which controls show and how the strip is driven. The two small
' functions are handed to each strip as delegates, so the strip reads and writes the last
' insert-into minutes through LocOpts.
Imports ObsaTo.mWageSetups
Imports wc = ObsaTo.WageConstants
Imports ObsaTo.Core
Imports ObsaTo
Imports WelroDex.NewLook
Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl
    Implements frmStaffSelect_API.iParent
    Implements RosterForms.RosterForm.ILeaveView
    Implements RosterDayPicker.DayPickerForm.IDayCopyTarget
    Implements ReportLibrary.DayRosterForm.IRosterCopier

    ' Constants used to size and position other controls in the user control.

#Region "Helper Stuff"
    ''' <summary>
    ''' Fills slot ControlIndex of every row array. InitialiseRolesEtc gates the one-time styling,
    ''' the tooltip resets and the ManualEntry handler. The other handlers are added on every call.
    ''' </summary>
    Private Sub CreateRosterRow(ByVal ControlIndex As Integer, ByVal IsPubHol As Boolean, ByVal LeftCoordForTotals As Integer, ByVal InitialiseRolesEtc As Boolean)
        Dim shiftOdd As Boolean
        Dim top As Integer
        Dim DayOfWeekToUseRightNow As Integer

        Dim bhRightNow As clGarviDexSettings.clBusHours

        ' Alternate rows get alternate styling. For example, index 3 gives shiftOdd True, which
        ' picks the alternate staff-button colour and is also passed to the strip.
        shiftOdd = (ControlIndex Mod 2 = 1)

        bhRightNow = GarviDex.BusinessHours
        ' LocOpts is refreshed here because LocOpts.MinShiftMinutes is read when the strip is
        ' built below.
        ReadLocOpts(Me.ParentForm, "", "")

        Select Case mbRosterByEmployee
            Case True
                DayOfWeekToUseRightNow = ControlIndex
            Case False
                DayOfWeekToUseRightNow = GetCurrentDayIndex()
        End Select


        ' Staff button.
        '--------------
        mbtnStaff(ControlIndex) = New Button

        With mbtnStaff(ControlIndex)

            If InitialiseRolesEtc Then

                ' The staff button's back colour is only set when rebranding is off; otherwise it
                ' keeps whatever colour it already has.
                If Not modRebrand.ENABLE_REBRAND Then
                    If shiftOdd Then

                        .BackColor = Color.FromArgb(_comodFiles.Colours.Standard.NewLookAltBackColor)
                    Else

                        .BackColor = Color.FromArgb(_comodFiles.Colours.Standard.NewLookBackColor)
                    End If
                End If

                .FlatStyle = Windows.Forms.FlatStyle.Flat
                .ForeColor = GetStaffButtonForeColor()
                ' Clearing the tooltip text stops a reused index from showing an earlier staff
                ' member's tip.
                If tipMain IsNot Nothing Then tipMain.SetToolTip(mbtnStaff(ControlIndex), "")     'flush existing tooltips.
            End If

            'Position & size the name button.
            If ControlIndex = 0 Then
                top = Me.FIRST_SHIFT_SELECTOR_TOP

            Else
                ' Rows stack at a fixed pitch. For index 2 the top is FIRST_SHIFT_SELECTOR_TOP + 2
                ' × (SHIFT_SELECTOR_HEIGHT + SHIFT_SELECTOR_PADDING). Index 0 gives the same value
                ' as the formula would.
                top = Me.FIRST_SHIFT_SELECTOR_TOP + (ControlIndex * (Me.SHIFT_SELECTOR_HEIGHT + Me.SHIFT_SELECTOR_PADDING))

            End If
            .Parent = Me
            ' The width fills the gap from STAFF_BUTTON_LEFT to where the shift selectors begin,
            ' less STAFF_BUTTON_PADDING, so the button never overlaps the strip.
            .SetBounds(Me.STAFF_BUTTON_LEFT, top, Me.SHIFT_SELECTORS_LEFT - Me.STAFF_BUTTON_LEFT - Me.STAFF_BUTTON_PADDING, Me.SHIFT_SELECTOR_HEIGHT)

            AddHandler .Click, AddressOf btnStaff_Click

            StaffButtonToolTip.IsBalloon = True

            AddHandler .MouseHover, AddressOf btnStaff_MouseHover

            ' In by-employee mode the staff button is hidden, and the date label placed at the
            ' button's position is shown instead.
            mbtnStaff(ControlIndex).Visible = Not mbRosterByEmployee


        End With

        ' Staff qualifications button.
        '-----------------------------
        mbtnQualifications(ControlIndex) = New Button

        With mbtnQualifications(ControlIndex)
            If InitialiseRolesEtc Then
                .BackColor = Color.FromArgb(87, 16, 119)
                .ForeColor = Color.White

                .FlatAppearance.BorderColor = Color.FromArgb(242, 242, 242)

                .FlatStyle = Windows.Forms.FlatStyle.Flat
                .UseVisualStyleBackColor = False
                .Cursor = Cursors.Hand
                .Name = "btnQualifications" & ControlIndex.ToString
                .Text = "0"
                .Font = New Font(.Font, FontStyle.Bold)
            End If

            AddHandler .Click, AddressOf btnQualifications_Click
            .Parent = Me
            .Visible = Not mbRosterByEmployee
            ' The qualifications button sits at a fixed x of 112 and is inset one pixel at top and
            ' bottom. It reuses the top computed in the staff-button block, so that block must run
            ' first.
            .SetBounds(112, top + 1, QUALIFICATION_BUTTON_WIDTH - 1, Me.SHIFT_SELECTOR_HEIGHT - 2)
        End With

        ' The Roster Strip.
        '------------------
        mroShift(ControlIndex) = New RosterStripAPIv2_0(shiftOdd, GetType(frmStaffSelect_API), GetDateOfRosterColToBeDisplayed(ControlIndex), _
                                                        bhRightNow.Span, 6, bhRightNow.BlockLength, LocOpts.MinShiftMinutes, bhRightNow.BlockLength, _
                                                        AllRoleNamesAPIv2_0(False, mpayUse, False, DayIndexOfRosterCol(ControlIndex)), _
                                                        AllRoleTextColoursAPIv2_0(False, mpayUse, False, DayIndexOfRosterCol(ControlIndex)), AllRoleFillColoursAPIv2_0(False, mpayUse, False, DayIndexOfRosterCol(ControlIndex)), AllDeptNames, AllDeptTextColours(), _
                                                        AllDeptFillColours, IIf(mbRosterByEmployee, RESOURCE_DRIVER_STATUS, RESOURCE_DRIVER_STAFF), _
                                                        LocOpts.MinShiftMinutes, Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftTextColour), Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftFillColour), _
                                                        Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftTextColour), Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftFillColour), GlobalSettings.Roster.AllowRosterUntilCloseOrRequired, _
                                                        Not mbRosterByEmployee, Not mbRosterByEmployee, Not mbRosterByEmployee, New Func(Of Integer)(AddressOf Me.ReadLastInsertIntoMinutes), _
                                                        New Action(Of Integer)(AddressOf Me.SaveLastInsertIntoMinutes), False, "", False, mbRosterByEmployee)

        ' Set control attributes.
        '------------------------
        With mroShift(ControlIndex)

            ' The strip spans from SHIFT_SELECTORS_LEFT with the shared row height. It is anchored
            ' left and right so it stretches with the control, and it is created hidden.
            .SetBounds(SHIFT_SELECTORS_LEFT, top, SHIFT_SELECTOR_WIDTH, SHIFT_SELECTOR_HEIGHT)
            .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            .Name = "utctRosterByEmployee" & ControlIndex.ToString
            .Visible = False
            .Parent = Me

            AddHandler .SelectionChanged, AddressOf RosterStrip_SelectionChanged

            AddHandler .ActionClicked, AddressOf RosterStrip_ActionClicked


            ' ManualEntry is only wired when the row is being initialised, unlike the other strip
            ' events, which are hooked on every call.
            If InitialiseRolesEtc Then
                AddHandler .ManualEntry, AddressOf RosterStrip_ManualEntry
            End If


            AddHandler .InsertRow, AddressOf RosterStrip_InsertRow

            AddHandler .CopyAcrossRosterClicked, AddressOf RosterStrip_CopyAcrossRosterClicked

            AddHandler .BackupRosterStrip, AddressOf RosterStrip_BackupRoster

            AddHandler .GetNewShiftRef, AddressOf ResolveNewShift

        End With

        ' The totals labels.
        '-------------------

        ' Date Label
        mlblDate(ControlIndex) = New Label
        With mlblDate(ControlIndex)
            .Name = c_sDATE_NAME & ControlIndex.ToString
            .Text = c_sDEFAULT_DATE_TEXT
            .TextAlign = ContentAlignment.MiddleRight
            .Parent = Me
            ' The date label takes the staff button's left and a top 9 pixels lower, so it
            ' occupies the button's spot when the button is hidden.
            .SetBounds(Me.mbtnStaff(ControlIndex).Left, Me.mbtnStaff(ControlIndex).Top + 9, 55, 13)
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
            .Visible = mbRosterByEmployee

        End With

        ' End Time label.
        '----------------
        mlblShiftHours(ControlIndex) = New Label

        With mlblShiftHours(ControlIndex)
            .Name = c_sSHIFT_HOURS_NAME & ControlIndex.ToString
            .Text = c_sDEFAULT_SHIFT_HOURS_TEXT
            .TextAlign = ContentAlignment.MiddleRight
            .Font = New Font(.Font.Name, 7, FontStyle.Regular)
            .Parent = Me
            ' When costs are showing, the hours label moves up to top − 1 so it sits above the
            ' cost label at top + 9. Otherwise it drops to top + 5 to sit centred in the row.
            .SetBounds(LeftCoordForTotals, top + If(Me.mbCostsShowing, -1, 5), 55, 13)
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
            .Visible = False
        End With

        ' Total Cost label.
        '--------------------
        mlblShiftCost(ControlIndex) = New Label

        With mlblShiftCost(ControlIndex)
            .Name = c_sSHIFT_COST_NAME & ControlIndex.ToString
            .Text = c_sDEFAULT_TIME_COST_TEXT
            .TextAlign = ContentAlignment.MiddleRight
            .Font = New Font(.Font.Name, 7, FontStyle.Regular)
            .Parent = Me
            .SetBounds(LeftCoordForTotals, top + 9, 55, 13)
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' SendToBack keeps the cost label beneath any overlapping control in the same parent.
            .SendToBack()
            .AutoSize = False
            If InitialiseRolesEtc Then
                tipMain.SetToolTip(mlblShiftCost(ControlIndex), "")
            End If

        End With

        ' This runs last, after every control in the row exists, and is passed an empty list.
        UpdateRosterControlReferences(ControlIndex, New List(Of String))

    End Sub
    ''' <summary>
    ''' LocOpts is reread on every call, so the strip gets the current stored value rather than one
    ''' captured when the row was built.
    ''' </summary>
    Private Function ReadLastInsertIntoMinutes() As Integer

        ReadLocOpts(Me.ParentForm, "", "")
        Return LocOpts.LastInsertIntoShiftMinutes

    End Function
    ''' <summary>
    ''' Rereading before the assignment means the write saves current values for the other options
    ''' together with the new minutes.
    ''' </summary>
    Private Sub SaveLastInsertIntoMinutes(ByVal Minutes As Integer)

        ReadLocOpts(Me.ParentForm, "", "")
        LocOpts.LastInsertIntoShiftMinutes = Minutes
        WriteLocOpts(Me.ParentForm)

    End Sub
#End Region

End Class
End Namespace
