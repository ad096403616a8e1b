' Holds part of a roster user control that serves a leave-view interface: a department filter
' property, a sort entry point and a helper that sizes the shift-selector list. Setting the filter
' and sorting both update shared form state (msNewDepartmentFilter, StaffCodeOrder and the tab
' strips) and then finish with RefreshMe, so the redraw sees the new state. Behaviour splits on
' mbRosterByEmployee. In by-employee mode the tab and roster strips are rebuilt. Otherwise the
' filtered row count is recomputed.
Imports C1.Win.C1FlexGrid
Imports C1.C1Zip
Imports ObsaTo.Core
Imports ObsaTo
Imports ObsaTo.DTO
Imports ObsaTo.API
Imports ObsaTo.API.APILayer
Imports WelroDex.Cloud.Session
Imports WelroDex.RosterUtilsv2_0
Imports WelroDex.BreakManagement
Imports System.Web.Script.Serialization
Imports System.Collections.Concurrent

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl
    Implements frmStaffSelect_API.iParent
    Implements RosterForms.RosterForm.ILeaveView
    Implements RosterDayPicker.DayPickerForm.IDayCopyTarget, ReportLibrary.DayRosterForm.IRosterCopier

#Region "Enhanced viewing options"
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property NewDepartmentFilter As List(Of String) Implements RosterForms.RosterForm.ILeaveView.NewDepartmentFilter
        Get
            Return msNewDepartmentFilter
        End Get
        Set(value As List(Of String))
            ' A null list is ignored entirely, leaving the previous filter, cost checkbox and
            ' display untouched.
            If value Is Nothing Then
                Exit Property
            End If
            ' Without SEE_FINANCIALS the cost checkbox is hidden and cleared and mbCostsShowing is
            ' reset. With it, the box is checked unless location options hide costs, but it is
            ' never unchecked here.
            If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                chkCostPerShift.Visible = False
                chkCostPerShift.Checked = False
                mbCostsShowing = False
            Else
                If Not _comodFiles.LocOpts.Roster.HideCosts Then chkCostPerShift.Checked = True
            End If

            If (value Is Nothing) Then msNewDepartmentFilter = New List(Of String) Else msNewDepartmentFilter = value

            ' Strips are rebuilt before the tab is reselected so the new filter shapes the tabs
            ' that index refers to.
            If mbRosterByEmployee = True Then
                ExtSetupTabAndRosterStrips()
            End If

            ' An index the rebuilt tab control rejects is swallowed, so the current tab simply
            ' stays selected.
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                Try
                    tbcRoster.SelectedIndex = miLastSelectedTabIndex
                Catch
                End Try
            End If

            If Not mbRosterByEmployee Then
                RefreshFilteredRowCount()
            End If

            ' Full refresh runs last so it sees every value set above.
            RefreshMe(False, 0, Nothing)
        End Set
    End Property

#End Region

#Region "Sorting"

    Public ReadOnly Property TextValue As String Implements RosterForms.RosterForm.ILeaveView.TextValue
        Get
            Return Me.Text
        End Get
    End Property

#End Region

    Public Property ChangedForNewLook As Boolean Implements RosterForms.RosterForm.ILeaveView.ChangedForNewLook
        Get
            Return mbChangedForNewLook
        End Get
        Set(value As Boolean)
            mbChangedForNewLook = value
        End Set
    End Property

    Public Sub ExtSort(ByVal SortMethod As modEnums.enmRosterSort) Implements RosterForms.RosterForm.ILeaveView.ExtSort
        Dim TmpRoster As Roster
        ' A throwaway roster starting at RosterDate and spanning 14 days gets one empty shift per
        ' staff item on its first day, so the shared Sort orders every staff member, not only
        ' those already rostered.
        If mbRosterByEmployee Then
            TmpRoster = New Roster(App.RosterHelpers.RosterDate, App.RosterHelpers.RosterDate.AddDays(14))

            For i As Integer = 0 To _comodFiles.StaffAPI.Items.Count - 1
                Dim shift As Roster.Shift = New Roster.Shift
                shift.StaffCode = _comodFiles.StaffAPI.Items(i).Code
                TmpRoster.Days(App.RosterHelpers.RosterDate).Shifts.Add(shift)
            Next

            modAPIRosterv2_0.Sort(TmpRoster, App.RosterHelpers.RosterDate, modSession.Username, _comodFiles.UserSettings.Departments, mFullStaffList, SortMethod, mRoster.StaffCodeOrder, _comodMain.UsingXero(False), _comodMain.IsPayroll, _comodFiles.LocOpts.ShowSurnameLast)

            ' StaffCodeOrder is replaced with the sorted codes in shift order, and the strips are
            ' then rebuilt from it.
            StaffCodeOrder = New List(Of String)
            Dim lastIndex = TmpRoster.Days(App.RosterHelpers.RosterDate).Shifts.Count - 1
            For mediumIndex As Integer = 0 To lastIndex
                StaffCodeOrder.Add(TmpRoster.Days(App.RosterHelpers.RosterDate).Shifts(mediumIndex).StaffCode)
            Next

            ExtSetupTabAndRosterStrips()
        Else
            ' Outside by-employee mode the live roster itself is sorted.
            modAPIRosterv2_0.Sort(mRoster, App.RosterHelpers.RosterDate, modSession.Username, _comodFiles.UserSettings.Departments, mFullStaffList, SortMethod, mRoster.StaffCodeOrder, _comodMain.UsingXero(False), _comodMain.IsPayroll, _comodFiles.LocOpts.ShowSurnameLast)
        End If

        RefreshFilteredRowCount()
        RefreshMe(False, 0, Nothing)
    End Sub

    Private Function GetMaxVisibleShiftSelectorCount(ByVal FormHeight As Integer, ByVal WholeSelectorsOnly As Boolean) As Integer
        Dim iMaxCount As Integer
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' During capture the count is the number of selector slots that fit below the first
            ' one. For room for 2.5 slots, whole-only gives 2 and the partial case gives 3. With
            ' an exact fit, both give the same whole number.
            If WholeSelectorsOnly Then
                iMaxCount = CInt(Math.Floor((FormHeight - FIRST_SHIFT_SELECTOR_TOP) / (SHIFT_SELECTOR_HEIGHT + SHIFT_SELECTOR_PADDING)))
            ElseIf (FormHeight - FIRST_SHIFT_SELECTOR_TOP) Mod (SHIFT_SELECTOR_HEIGHT + SHIFT_SELECTOR_PADDING) > 0 Then
                iMaxCount = CInt(Math.Floor((FormHeight - FIRST_SHIFT_SELECTOR_TOP) / (SHIFT_SELECTOR_HEIGHT + SHIFT_SELECTOR_PADDING)) + 1)
            Else
                iMaxCount = CInt((FormHeight - FIRST_SHIFT_SELECTOR_TOP) / (SHIFT_SELECTOR_HEIGHT + SHIFT_SELECTOR_PADDING))
            End If
        Else
            ' Here the height is reduced by a net 54. CInt rounds the quotient to the nearest
            ' integer, with halves going to even, and one is subtracted when only whole selectors
            ' are wanted.
            iMaxCount = CInt((FormHeight + 35 - 89 - FIRST_SHIFT_SELECTOR_TOP) / (SHIFT_SELECTOR_HEIGHT + SHIFT_SELECTOR_PADDING) - If(WholeSelectorsOnly, 1, 0))
        End If
        Return iMaxCount
    End Function

End Class
End Namespace
