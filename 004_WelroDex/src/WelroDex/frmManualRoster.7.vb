' Works out rostered hours on a C1FlexGrid and shades its rows in alternating groups.
' TotalStaffHours finds one staff member's block of rows with FindStaff, then walks day columns
' four at a time. For each Split it writes hours two columns to the right, a column total into row
' 2 and the staff member's overall total beside their last row. SetAlternateRows is independent
' and only sets row back colours.
Imports ObsaTo

Imports System.Data.SqlClient
Imports System.IO.Compression
Imports WelroDex.clsUserFunctions
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input


Namespace WelroDex
Partial Public Class frmManualRoster
    Inherits Form

    Public Sub TotalStaffHours(WhichGrid As C1FlexGrid, Staffcode As String)

        Dim SearchRowStart As Integer = 0
        Dim SearchRowEnd As Integer = 0
        Dim DayCol As Integer = 0
        Dim Col As Integer = 0
        Dim SplitHold As ObsaTo.Core.Roster.Split
        Dim CurDayTotal As Double
        Dim HoursWorked As Double

        Try

            With WhichGrid

                CurDayTotal = 0

                ' FindStaff fills SearchRowStart and SearchRowEnd by reference; if it returns
                ' False nothing in the grid changes.
                If FindStaff(WhichGrid, Staffcode, SearchRowStart, SearchRowEnd) Then

                    For CurCol As Integer = .Cols.Fixed To .Cols.Count - 2 Step 4

                        ' Only columns whose row-1 header matches this resource text are summed;
                        ' the others are skipped.
                        If .Item(1, CurCol) = StringResources2.StringTable.GetMessageText(77944) Then

                            DayCol = CurCol
                            Col = CurCol + 2

                        End If

                        If DayCol > 0 Then

                            For xrow As Integer = SearchRowStart To SearchRowEnd

                                If .GetUserData(xrow, DayCol) IsNot Nothing AndAlso TypeOf .GetUserData(xrow, DayCol) Is ObsaTo.Core.Roster.Split Then

                                    SplitHold = .GetUserData(xrow, DayCol)

                                    ' Whole minutes divided by 60, so 09:00 to 17:30 gives 510 /
                                    ' 60 = 8.5, shown as "8.50".
                                    HoursWorked = DateDiff(DateInterval.Minute, SplitHold.StartTime, SplitHold.EndTime) / 60

                                    .Item(xrow, Col) = HoursWorked.ToString("n2")

                                    ' The total adds back the two-decimal cell text, so each row
                                    ' is rounded before it is summed.
                                    CurDayTotal = CurDayTotal + .Item(xrow, Col)

                                    .Item(xrow, .Cols.Fixed - 1) = ""

                                Else

                                    .Item(xrow, Col) = ""

                                End If

                            Next

                            ' Sums the whole column below the first data row, across every staff
                            ' member, not just this block.
                            HoursWorked = .Aggregate(AggregateEnum.Sum, .Rows.Fixed + 1, Col, .Rows.Count - 1, Col)

                            .Item(2, Col) = HoursWorked.ToString("n2")

                            ' Resetting to -1 fails the DayCol > 0 test, so the next column must
                            ' match the header again.
                            DayCol = -1

                        End If

                    Next

                    .Item(SearchRowEnd, .Cols.Fixed - 1) = Format(CurDayTotal, "n2")

                End If

            End With

        Catch ex As Exception

        End Try

    End Sub

    Public Sub SetAlternateRows(WhichGrid As C1FlexGrid)

        Dim HoldText As String
        Dim CurRow As Integer
        Dim Normal As CellStyle
        Dim UseAlternate As Boolean = False

        ' The shared styles are created once per grid and reused on later calls.
        If Not WhichGrid.Styles.Contains("Alternate") Then

            WhichGrid.Styles.Add("Alternate", WhichGrid.Styles(StringResources2.StringTable.GetMessageText(32746))).BackColor = Color.AliceBlue

            WhichGrid.Styles.Add(StringResources2.StringTable.GetMessageText(702616), WhichGrid.Styles(StringResources2.StringTable.GetMessageText(32746)))

        End If

        HoldText = ""

        For CurRow = WhichGrid.Rows.Fixed To WhichGrid.Rows.Count - 1

            ' Every row is compared with the "CZ" value of the group before it. Each change of
            ' value starts a new group, and groups take the shades in turn.
            If HoldText = "" Then

                HoldText = WhichGrid.Item(CurRow, "CZ")

            End If

            Normal = WhichGrid.Styles(StringResources2.StringTable.GetMessageText(702616))

            If HoldText <> WhichGrid.Item(CurRow, "CZ") Then

                HoldText = WhichGrid.Item(CurRow, "CZ")
                UseAlternate = Not UseAlternate

            End If

            If UseAlternate Then

                Normal = WhichGrid.Styles("Alternate")

            End If

            ' Only the back colour is copied into each row's own style.
            WhichGrid.Rows(CurRow).StyleNew.BackColor = Normal.BackColor

        Next

    End Sub

End Class
End Namespace
