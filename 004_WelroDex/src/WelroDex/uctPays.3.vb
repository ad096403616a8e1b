' Holds the pays control's department filter, roster references and shift selector sizing.
' ExtInitialise is the full setup: it stores the roster objects, sizes the per-row arrays from the
' given dimensions, loads location options and sets mbInitialised. SetDepartmentFilter stores a
' filter and rebuilds the strips at once. The NewDepartmentFilter setter also applies cost
' permissions, rebuilds strips when rostering by employee, restores the tab recorded by SelectTab
' and refreshes.
Imports WLX = ObsaTo

Namespace WelroDex
Partial Class uctPays
    Inherits System.Windows.Forms.UserControl

    Public Overridable Function GetShiftControlParent() As Control
        Return _grpDay
    End Function

    Public Overridable Function GetCurrentDayIndex() As Integer
        Return tbcPays.SelectedIndex
    End Function

    Public Sub SetDepartmentFilter(Departments As List(Of String))
        msDepartmentFilter = Departments
        ' Only rebuilds the strips; cost visibility and the saved tab are handled solely by the
        ' NewDepartmentFilter setter.
        InitialiseRosterAndTimeStrips()
    End Sub

    Public Overridable Function NewLookDayStrip() As ClientControls.ButtonListPanel
        Return Nothing
    End Function


    Public Function GetDepartmentFilter() As List(Of String)
        Return msDepartmentFilter
    End Function

    Public Sub UpdateRosterObjectRef(ByRef Roster As clRoster, ByRef RosterAPIv1_0 As SolriNia.Core.Roster, ByRef RosterAPIv2_0 As WLX.Core.Roster)
        mRoster = Roster
        mRosterAPIv1_0 = RosterAPIv1_0
        mRosterAPIv2_0 = RosterAPIv2_0
        ' mRoster ends up holding the printing conversion of the v2 roster for the helper's roster
        ' date, replacing the Roster just assigned.
        mRoster = CType(ConvertRosterForPrinting(App.RosterHelpers.RosterDate, RosterAPIv2_0), clRoster)
    End Sub

    Public Sub ExtInitialise(ByRef Roster As clRoster, ByRef RosterAPIv1_0 As SolriNia.Core.Roster, ByRef RosterAPIv2_0 As WLX.Core.Roster, NewWidth As Integer, NewHeight As Integer)
        mRoster = Roster
        mRosterAPIv1_0 = RosterAPIv1_0
        mRosterAPIv2_0 = RosterAPIv2_0
        mRoster = CType(ConvertRosterForPrinting(App.RosterHelpers.RosterDate, RosterAPIv2_0), clRoster)

        SHIFT_SELECTOR_WIDTH = NewWidth - SHIFT_SELECTOR_WIDTH_OFFSET
        ' "/" gives a Double and CInt rounds it to the nearest integer; for example, 400 pixels
        ' left after the 89 and top offsets, with 80-pixel rows, gives 400 / 80 - 1 = 4 selectors.
        MAX_SHIFT_SELECTOR_COUNT = CInt((NewHeight - 89 - FIRST_SHIFT_SELECTOR_TOP) / (SHIFT_SELECTOR_HEIGHT + ROSTER_STRIP_HEIGHT + 14) - 1)

        SHIFT_SELECTOR_COUNT = MAX_SHIFT_SELECTOR_COUNT

        ' Each per-row array gets one slot per selector, indexed 0 to SHIFT_SELECTOR_COUNT - 1.
        ReDim mlblStaff(SHIFT_SELECTOR_COUNT - 1)
        ReDim mroShift(SHIFT_SELECTOR_COUNT - 1)
        ReDim mroRoster(SHIFT_SELECTOR_COUNT - 1)
        ReDim lblDate(SHIFT_SELECTOR_COUNT - 1)
        ReDim mlblShiftHours(SHIFT_SELECTOR_COUNT - 1)

        _comodSerialise.ReadLocOpts(CType(GetParentForm(Me), Form), "", "")

        ' The checkbox is the inverse of the option, so it is ticked when non-worked hours are
        ' excluded.
        SetCheckBoxChecked(GetIncludeWorkedHoursOnlyCheckBox(Me), (_comodFiles.LocOpts.Roster.IncludeNonWorkedHoursInPays = False))

        mbIndicateOT = ShowsOvertimeIndicator(_comodFiles.Colours)

        mbInitialised = True
    End Sub

    Private Function GetMaxVisibleShiftSelectorCount(FormHeight As Integer) As Integer
        Dim MaxCount As Integer

        ' While a capture runs, a partly visible row counts as a full one, so the whole area is
        ' covered: 410 pixels with 80-pixel rows leaves 10 over, giving Floor(5.125) + 1 = 6.
        If AppSettings.ControlHelpers.CaptureInProgress = True Then
            ' As more area is required than what is visible, increase by one if it rounds down.
            If (FormHeight - FIRST_SHIFT_SELECTOR_TOP) Mod (SHIFT_SELECTOR_HEIGHT + ROSTER_STRIP_HEIGHT + SHIFT_SELECTOR_PADDING) > 0 Then
                MaxCount = CInt(Math.Floor((FormHeight - FIRST_SHIFT_SELECTOR_TOP) / (SHIFT_SELECTOR_HEIGHT + ROSTER_STRIP_HEIGHT + SHIFT_SELECTOR_PADDING)) + 1)
            Else
                MaxCount = CInt((FormHeight - FIRST_SHIFT_SELECTOR_TOP) / (SHIFT_SELECTOR_HEIGHT + ROSTER_STRIP_HEIGHT + SHIFT_SELECTOR_PADDING))
            End If
        Else
            MaxCount = CInt((FormHeight - 89 - FIRST_SHIFT_SELECTOR_TOP) / (SHIFT_SELECTOR_HEIGHT + ROSTER_STRIP_HEIGHT + SHIFT_SELECTOR_PADDING) - 1)
        End If

        GetMaxVisibleShiftSelectorCount = MaxCount
    End Function

    Public Sub SelectTab(TabIndex As Integer)
        ' Only records the index; it is applied the next time NewDepartmentFilter is set.
        miLastSelectedTabIndex = TabIndex
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property NewDepartmentFilter As List(Of String)
        Get
            ' Callers never get Nothing; an empty list returned here is new and not stored, so
            ' adding to it leaves the filter unset.
            If GetDepartmentFilter() Is Nothing Then
                NewDepartmentFilter = New List(Of String)
            Else
                NewDepartmentFilter = GetDepartmentFilter()
            End If

        End Get
        Set(value As List(Of String))
            ' A Nothing value leaves the filter, costs and tab untouched.
            If value Is Nothing Then
                Exit Property
            End If

            ' Without the financials permission the cost column is hidden; with it, the box is
            ' ticked unless costs are hidden, and never unticked here.
            If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) = False Then
                chkCostPerShift.Visible = False
                mbCostsShowing = False
            Else
                If _comodFiles.LocOpts.Roster.HideCosts = False Then
                    chkCostPerShift.Checked = True
                End If
            End If

            msDepartmentFilter = value


            If mbRosterByEmployee = True Then
                ExtSetupTabAndRosterStrips()
            End If

            ' An index the tab control rejects is ignored, so the refresh below still runs.
            Try
                tbcPays.SelectedIndex = miLastSelectedTabIndex
            Catch

            End Try
            RefreshFiltersFromPays()
            RefreshMe(0)


        End Set
    End Property

End Class
End Namespace
