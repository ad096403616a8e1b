' Handles a roster strip's request to insert a row by adding an empty shift to the current day's
' roster, binding it to that strip, recounting and redrawing the visible rows, then raising
' Changed.
Imports C1.Win.C1FlexGrid
Imports C1.C1Report
Imports ObsaTo
Imports ObsaTo.Core


Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits UserControl

#Region "Common Local Variables"

    ' Repeats Changed of uctRosterAPIv2_0.vb (line 36), the copy that is built.
#If False Then
    Public Event Changed As RosterForms.RosterForm.ILeaveView.ChangedHandler Implements RosterForms.RosterForm.ILeaveView.Changed
#End If

#End Region

#Region "Properties"

#End Region

#Region "Root Class"
#End Region

#Region "User Interaction Code"

#Region "Insert / Delete Rows"


    Private Sub RosterStrip_InsertRow(ByVal Sender As Object)
        Dim lRosterStripAPIv2_0 As RosterStripAPIv2_0
        lRosterStripAPIv2_0 = CType(Sender, RosterStripAPIv2_0)
        Dim lShift As New Roster.Shift
        ' The strip's row number is the text after the underscore in its name, so a strip named
        ' "x_3" gives row 3.
        Dim liRow As Integer = CInt(lRosterStripAPIv2_0.Name.Split(CChar("_"))(1))
        ' When the top visible line plus this row equals the filtered count, the strip sits past
        ' the last shift, so the shift is appended; with top 10, row 3 and count 13 it appends,
        ' and otherwise it is inserted at the index held in the strip's Tag.
        If miTopVisibleLine + liRow = miFilteredRowCount Then
            mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts.Add(lShift)
        Else
            mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).Shifts.Insert(CInt(lRosterStripAPIv2_0.Tag), lShift)
        End If
        lRosterStripAPIv2_0.ShiftRef = lShift
        ' The count is refreshed before redrawing so the new shift is included.
        RefreshFilteredRowCount()
        RefreshMe(False, liRow, Nothing)
        ResetRSTags(liRow)

        RaiseEvent Changed()
    End Sub

#End Region

#End Region
End Class


End Namespace
