' Lays out a roster form's week grid, shows only the department and role menu entries that match
' the clicked row's department, and finds the block of grid rows held by one staff code. On load,
' the form registers both week grids and loads a roster. It stores the roster under RosterKey and
' only then builds the grid, because the column dates come from that roster's pay-week start.
' FindStaff searches the StaffID column that InitGrids names.
Imports System.Web
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core
Namespace WelroDex
Partial Public Class frmManualRoster
    Inherits System.Windows.Forms.Form

    Private RosterKey As String

    Sub InitGrids()
        ' Start date of the first day column; it moves forward one day for each four-column day
        ' group.
        Dim blah As Date = CurrentPayWeekStartDate(ConvertedRoster)
        ' Days shown: 14 for a fortnightly roster, otherwise 7.
        Dim iInc As Integer = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
        SplitContainer1.Panel2Collapsed = True
        ' Only _weekGrids(0) is laid out here.
        For r As Integer = 0 To 0
            With _weekGrids(r)
                .Styles.Alternate.BackColor = .Styles.Normal.BackColor
                .Styles.Fixed.Font = New Font(.Styles("Normal").Font, FontStyle.Bold)
                Dim cs As CellStyle = .Styles.Add(CStr(LookupString(702514)), .Styles("Normal"))
                cs.Font = New Font(_weekGrids(r).Styles("Normal").Font, FontStyle.Bold)
                cs.TextAlign = TextAlignEnum.CenterCenter
                ' Shrinking to one row before growing to three discards earlier rows, so the three
                ' header rows start empty.
                .Rows.Count = 1
                .Rows.Count = 3
                .Rows.Fixed = 3
                .Rows.Frozen = 0
                .Cols.Fixed = 2
                ' Four columns per day plus two fixed and two trailing columns, e.g. weekly gives
                ' 7*4+4 = 32 columns.
                .Cols.Count = iInc * 4 + 4
                .Cols(0).Name = "Day"
                .Cols(0).Caption = "Day"
                .Cols(1).Name = CStr(LookupString(181262))
                .Cols(1).Format = CStr(LookupString(17134))
                .Cols(1).Caption = "Name"
                .Item(1, 0) = StringResources2.StringTable.GetMessageText(246926) & (r + 1).ToString()
                .Item(2, 0) = LookupString(226440)
                ' With 32 columns j runs 0, 4, … 24, seven passes, one per day. The fourth column
                ' of each group gets the date name plus "p" and is hidden.
                For j As Integer = 0 To .Cols.Count - 5 Step 4
                    .Cols(j + .Cols.Fixed).Name = blah.ToString(ConfigValue)
                    .Cols(j + .Cols.Fixed + 3).Name = blah.ToString(ConfigValue) & "p"
                    .Cols(j + .Cols.Fixed).Caption = blah.ToString(ConfigValue)
                    .Cols(j + .Cols.Fixed + 1).Caption = blah.ToString(ConfigValue)
                    .Cols(j + .Cols.Fixed + 2).Caption = blah.ToString(ConfigValue)
                    .Cols(j + .Cols.Fixed + 3).Caption = blah.ToString(ConfigValue) & "p"
                    .Cols(j + .Cols.Fixed + 3).Visible = False
                    blah = blah.AddDays(1)
                Next
                ' Header row 1 labels the four sub-columns of every day group.
                For i As Integer = .Cols.Fixed To .Cols.Count - 5 Step 4
                    .Item(1, i) = LookupString(77944)
                    .Item(1, i + 1) = StringResources2.StringTable.GetMessageText(228914)
                    .Item(1, i + 2) = StringResources2.StringTable.GetMessageText(181262)
                    .Item(1, i + 3) = "p"
                Next
                ' The last two columns are the trailing ones; FindStaff relies on the "StaffID"
                ' name.
                .Cols(.Cols.Count - 2).Name = "StaffID"
                .Cols(CStr(LookupString(537026))).Visible = False
                .Cols(.Cols.Count - 1).Name = StringResources2.StringTable.GetMessageText(702558)
                .Cols(StringResources2.StringTable.GetMessageText(702558)).Visible = False
                .AllowMergingFixed = AllowMergingEnum.Custom
                .AllowMerging = AllowMergingEnum.Free
                .Cols(0).AllowMerging = True
                .Rows(0).AllowMerging = True
                .Rows(0).TextAlign = TextAlignEnum.CenterTop
                .Rows(1).TextAlign = TextAlignEnum.CenterTop
                .Rows(2).TextAlign = TextAlignEnum.CenterTop
                .AutoSizeCols()
            End With
        Next
    End Sub

    Private Sub OnDepartmentClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Whichever grid opened the context menu becomes _gridTemplate for later menu actions.
        _gridTemplate = CType(Me.ContextMenuStrip.SourceControl, C1.Win.C1FlexGrid.C1FlexGrid)
        Dim iDept As Integer = _gridTemplate.Col
        ' Scans right from the current column for the first column whose upper-cased name contains
        ' the looked-up text; if none matches, the current column is used.
        For i As Integer = _gridTemplate.Col To _gridTemplate.Cols.Count - 1
            If _gridTemplate.Cols(i).Name.ToUpper.Contains(CStr(LookupString(702596))) Then
                iDept = i
                Exit For
            End If
        Next
        Dim dept As String = CType(_gridTemplate.Item(_gridTemplate.Row, iDept), String)

        With mnuDepts
            For r As Integer = 0 To .DropDownItems.Count - 1
                ' Each item name must contain "-". The text after it, up to any "~", is compared
                ' with dept.
                If .DropDownItems(r).Name.Split("-"c)(1).Split("~"c)(0) <> dept Then
                    .DropDownItems(r).Visible = False
                Else
                    .DropDownItems(r).Visible = True
                End If
            Next
        End With
        With mnuRoles
            For i As Integer = 0 To .DropDownItems.Count - 1
                If .DropDownItems(i).Name.Split("-"c)(1).Split("~"c)(0) = dept Then
                    .DropDownItems(i).Visible = True
                Else
                    .DropDownItems(i).Visible = False
                End If
            Next
        End With
    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        _weekGrids(0) = grdWeek1
        _weekGrids(1) = grdWeek2
        ' LoadRoster fills ConvertedRoster; if it stays Nothing, the grids are not built.
        LoadRoster(Nothing, "")
        If ConvertedRoster Is Nothing Then Exit Sub
        RostersByName.Add(RosterKey, ConvertedRoster)
        InitGrids()
    End Sub

    Public Function FindStaff(ByVal WhichGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal StaffCode As String, ByRef FirstRow As Integer, ByRef LastRow As Integer) As Boolean

        Dim bResult As Boolean = False

        With WhichGrid
            ' Exact, case-insensitive search of StaffID from row 0 without wrapping. The > 0 test
            ' also treats a hit in header row 0 as not found.
            FirstRow = .FindRow(StaffCode, 0, .Cols("StaffID").Index, False, True, False)
            If FirstRow > 0 Then
                LastRow = FirstRow
                ' Extends LastRow over consecutive rows with the same code, e.g. matches at rows
                ' 5, 6 and 7 with row 8 different give 5..7.
                For i As Integer = FirstRow To .Rows.Count - 1
                    If .Item(i, "StaffID") = StaffCode Then
                        LastRow = i
                    Else
                        Exit For
                    End If
                Next
                bResult = True
            Else
                bResult = False
                ' On a miss both bounds are -1 so callers can tell them from real rows.
                FirstRow = -1
                LastRow = -1
            End If
        End With
        Return bResult
    End Function
End Class
End Namespace
