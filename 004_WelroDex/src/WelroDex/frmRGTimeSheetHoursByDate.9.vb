' Builds the grid for the timesheet hours-by-date report in one of two layouts, chosen by the
' rdSpreadsheet radio button. SetReportGroupActions picks the layout, and both layout routines
' start by calling SetFlexGridStyles3. That method clears the named cell styles and, in
' spreadsheet mode only, recreates them through AddStyle and RemoveStyle, adding one colour style
' per entry in _departmentList. Each layout then registers columns with GridActions: hidden
' identifying columns around a run of hours columns taken from _reportTable after the RGDaySilver
' column. TitleValuesChanged rebuilds the report title from the period selector's start and end
' dates.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGTimeSheetHoursByDate
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Department colours keyed by the same strings held in _departmentList; SetFlexGridStyles3
    ''' reads Backcolor and Forecolor from here for each department style.
    ''' </summary>
    Private DepartmentsList As SortedList(Of String, DeptColor)

    ''' <summary>
    ''' Removal runs in both modes, so switching back to the standard layout leaves none of the
    ''' custom styles behind and the built-in Office2010Blue look applies alone.
    ''' </summary>
    Public Sub SetFlexGridStyles3(ByRef UseGrid As C1FlexGrid, ByVal DepartmentsBeingUsed As Boolean)
        Dim TheStyle As CellStyle
        Dim DeptIndex As Integer

        RemoveStyle(UseGrid, clReportGridActions.HeaderStyle)
        RemoveStyle(UseGrid, clReportGridActions.GreyIBStyle)
        RemoveStyle(UseGrid, clReportGridActions.GreenBLStyleSameAsUnchanged)
        RemoveStyle(UseGrid, clReportGridActions.NormalStyle)
        RemoveStyle(UseGrid, clReportGridActions.UnchangedStyle)
        RemoveStyle(UseGrid, clReportGridActions.RedStyle)
        RemoveStyle(UseGrid, clReportGridActions.FlatBorderStyle)
        RemoveStyle(UseGrid, clReportGridActions.GreenBLStyle)

        ' Department styles are named by prefixing DeptHeaderString to each department, so they
        ' are removed by the same composed name used when they are added further down.
        For DeptIndex = 0 To _departmentList.Count - 1
            RemoveStyle(UseGrid, clReportGridActions.DeptHeaderString & _departmentList(DeptIndex))
        Next

        ' This reads the same radio button as SetReportGroupActions, so the styles follow the same
        ' choice as the column layout.
        If rdSpreadsheet.Checked Then
            ' Custom lets the named styles defined below control the appearance instead of a
            ' preset theme.
            UseGrid.VisualStyle = VisualStyle.Custom

            ' AddStyle deletes any existing style of that name first, so running this method again
            ' replaces styles rather than duplicating them.
            TheStyle = AddStyle(UseGrid, clReportGridActions.HeaderStyle, clGridComponents.NormalStyleName)
            TheStyle.Font = New Font(TheStyle.Font, FontStyle.Bold)
            TheStyle.ForeColor = System.Drawing.Color.White
            TheStyle.BackColor = ColorTranslator.FromHtml(clReportGridActions.StyleHeaderBackColor)
            ' The border colour equals the back colour, so no grid lines show between adjacent
            ' header cells.
            TheStyle.Border.Color = TheStyle.BackColor
            TheStyle.Border.Style = BorderStyleEnum.Flat
            TheStyle.Border.Direction = BorderDirEnum.Both

            TheStyle = AddStyle(UseGrid, clReportGridActions.FlatBorderStyle, clGridComponents.NormalStyleName)
            TheStyle.Border.Style = BorderStyleEnum.Flat
            TheStyle.Border.Direction = BorderDirEnum.Both
            TheStyle.Border.Color = System.Drawing.Color.Black

            TheStyle = AddStyle(UseGrid, clReportGridActions.GreenBLStyle, clGridComponents.NormalStyleName)
            TheStyle.Border.Style = BorderStyleEnum.Flat
            ' The border runs horizontally only, unlike the Both direction used by the other
            ' bordered styles.
            TheStyle.Border.Direction = BorderDirEnum.Horizontal
            TheStyle.Border.Color = System.Drawing.Color.Black

            TheStyle = AddStyle(UseGrid, clReportGridActions.GreyBLStyle, clGridComponents.NormalStyleName)
            TheStyle.BackColor = System.Drawing.Color.White
            TheStyle.Border.Style = BorderStyleEnum.Flat
            TheStyle.Border.Direction = BorderDirEnum.Horizontal
            TheStyle.Border.Color = System.Drawing.Color.Black

            TheStyle = AddStyle(UseGrid, clReportGridActions.UnchangedStyle, clGridComponents.NormalStyleName)
            TheStyle.BackColor = ColorTranslator.FromHtml(clReportGridActions.StyleGreyColourBackColor)
            TheStyle.Border.Style = BorderStyleEnum.Flat
            TheStyle.Border.Direction = BorderDirEnum.Both
            TheStyle.Border.Color = System.Drawing.Color.Black

            TheStyle = AddStyle(UseGrid, clReportGridActions.NormalStyle, clGridComponents.NormalStyleName)
            TheStyle.Font = New Font(TheStyle.Font, FontStyle.Bold)
            TheStyle.Border.Style = BorderStyleEnum.Flat
            TheStyle.Border.Direction = BorderDirEnum.Both
            TheStyle.Border.Color = System.Drawing.Color.Black

            TheStyle = AddStyle(UseGrid, clReportGridActions.GreyIBStyle, clGridComponents.NormalStyleName)
            TheStyle.Font = New Font(TheStyle.Font, FontStyle.Italic)
            TheStyle.Border.Style = BorderStyleEnum.Flat
            TheStyle.Border.Direction = BorderDirEnum.Both
            TheStyle.Border.Color = System.Drawing.Color.Black

            TheStyle = AddStyle(UseGrid, clReportGridActions.RedStyle, clGridComponents.NormalStyleName)
            TheStyle.BackColor = System.Drawing.Color.White

            For DeptIndex = 0 To _departmentList.Count - 1
                Try
                    ' This calls Styles.Add directly instead of AddStyle, so it depends on the
                    ' removal loop above having cleared earlier copies. The Try swallows any
                    ' failure, such as a department with no key in DepartmentsList (the SortedList
                    ' indexer throws for a missing key), and the loop moves on to the next
                    ' department.
                    TheStyle = UseGrid.Styles.Add(clReportGridActions.DeptHeaderString & _departmentList(DeptIndex))
                    TheStyle.BackColor = DepartmentsList(_departmentList(DeptIndex)).Backcolor
                    TheStyle.ForeColor = DepartmentsList(_departmentList(DeptIndex)).Forecolor
                Catch ex As Exception
                End Try
            Next
        Else
            UseGrid.VisualStyle = VisualStyle.Office2010Blue
        End If

    End Sub

    ''' <summary>
    ''' Returns a new style named StyleName, replacing any existing one. If BasedOnStyleName is not
    ''' in the grid, it falls back to NormalStyleName; for example, asking for a base that was never
    ''' added gives a style based on the normal style.
    ''' </summary>
    Public Function AddStyle(ByRef UseGrid As C1FlexGrid, ByVal StyleName As String, ByVal BasedOnStyleName As String) As C1.Win.C1FlexGrid.CellStyle
        Dim Base As String

        RemoveStyle(UseGrid, StyleName)
        Base = clGridComponents.NormalStyleName
        If UseGrid.Styles.Contains(BasedOnStyleName) Then
            Base = BasedOnStyleName
        End If
        UseGrid.Styles.Add(StyleName, Base)
        ' The style is fetched back by name so the caller receives the instance now stored in the
        ' grid's collection.
        AddStyle = UseGrid.Styles.Item(StyleName)

    End Function

    ''' <summary>
    ''' Any exception is ignored so callers can clear names that may not exist yet, as happens the
    ''' first time SetFlexGridStyles3 runs on a grid.
    ''' </summary>
    Public Sub RemoveStyle(ByRef UseGrid As C1FlexGrid, ByVal StyleName As String)
        Try
            UseGrid.Styles.Remove(StyleName)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Spreadsheet layout: grouping is cleared, the totals panel is hidden, no column is totalled
    ''' and there is no grand total.
    ''' </summary>
    Public Sub SRGSpreadSheet(ByRef UseGrid As C1FlexGrid, ByVal DepartmentsBeingUsed As Boolean)
        Dim TimeCardDataTableCol As Integer
        Dim TimeCardDataTableColFin As Integer
        Dim TimeCardDataTableColCo As Integer
        Dim VariableColumnName As String

        _ReportGroup.Groups = ""
        _ReportGroup.ShowGroups = False

        _pnltotals.Visible = False

        SetFlexGridStyles3(UseGrid, DepartmentsBeingUsed)

        With GridActions
            ' The person name column is registered but hidden and private, so it is present for
            ' the data without being displayed.
            With .addColumn(clReportGridActions.RGPeopleName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .Visible = False
                .IsPrivate = True
            End With

            ' The hours columns are every table column after RGDaySilver up to the last. For
            ' example, if RGDaySilver is at index 4 in an 8-column table, indexes 5, 6 and 7 are
            ' added. If RGDaySilver is absent, IndexOf returns -1, so the loop starts at 0 and
            ' takes every column.
            TimeCardDataTableColFin = _reportTable.Columns.IndexOf(clReportGridActions.RGDaySilver) + 1
            TimeCardDataTableCol = TimeCardDataTableColFin
            TimeCardDataTableColCo = _reportTable.Columns.Count - 1
            While TimeCardDataTableCol <= TimeCardDataTableColCo
                VariableColumnName = _reportTable.Columns(TimeCardDataTableCol).ColumnName
                ' The GoTo jumps straight to the increment, so a column with a blank name is
                ' skipped but the index still advances.
                If Trim(VariableColumnName) = "" Then
                    GoTo NextColNo
                End If
                With .addColumn(VariableColumnName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .ColumnFormat = clReportGridActions.RGTimeSheetHoursFormat
                    ' With NumericAction None, no hours column is summed in this layout, which
                    ' matches ShowGrandTotal being False below.
                    .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.None
                End With
NextColNo:
                TimeCardDataTableCol = TimeCardDataTableCol + 1
            End While

            ' These hidden, private columns are registered after the variable hours columns.
            With .addColumn(clReportGridActions.RGPeopleElementCode, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .Visible = False
                .IsPrivate = True
            End With
            With .addColumn(clReportGridActions.RGPeopleID, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .Visible = False
                .IsPrivate = True
            End With
            With .addColumn(clReportGridActions.RGTimeSheetHoursDifference, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .Visible = False
                .IsPrivate = True
            End With

            .ShowGrandTotal = False
        End With

        ' ShowGroups is set False again after the columns are registered, and the filter row is
        ' turned off.
        _ReportGroup.ShowGroups = False
        _ReportGroup.FilterRow = False
    End Sub

    ''' <summary>
    ''' Standard layout: rows are grouped by person and then by date, with a page break for each
    ''' person. Every hours column is totalled, and the groups and totals panel are shown.
    ''' </summary>
    Public Sub SRGStandard(ByVal DEpartmentsbeingused As Boolean)
        Dim TimeCardDataTableCol As Integer
        Dim TimeCardDataTableColFin As Integer
        Dim TimeCardDataTableColCo As Integer
        Dim VariableColumnName As String
        Dim TheFlexGrid As C1FlexGrid

        ' ReportGrid is copied into a local variable for the ByRef call and written back
        ' afterwards, so ReportGrid picks up any change the call makes to the reference.
        TheFlexGrid = ReportGrid
        SetFlexGridStyles3(TheFlexGrid, DEpartmentsbeingused)
        ReportGrid = TheFlexGrid

        With GridActions
            With .addColumn(clReportGridActions.RGPeopleName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                ' Only the person level breaks the page; the date level groups without breaking.
                .PageBreak = True
                .GroupBy = True
            End With

            With .addColumn(clReportGridActions.RGTimeSheetDate, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .PageBreak = False
                .GroupBy = True
            End With

            TimeCardDataTableColFin = _reportTable.Columns.IndexOf(clReportGridActions.RGDaySilver) + 1
            TimeCardDataTableCol = TimeCardDataTableColFin
            TimeCardDataTableColCo = _reportTable.Columns.Count - 1
            While TimeCardDataTableCol <= TimeCardDataTableColCo
                VariableColumnName = _reportTable.Columns(TimeCardDataTableCol).ColumnName
                If Trim(VariableColumnName) = "" Then
                    GoTo NextColNo
                End If
                With .addColumn(VariableColumnName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .ColumnFormat = clReportGridActions.RGTimeSheetHoursFormat
                    ' Total makes each hours column sum within the groups and feed the grand total
                    ' enabled below.
                    .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
                End With
NextColNo:
                TimeCardDataTableCol = TimeCardDataTableCol + 1
            End While

            With .addColumn(clReportGridActions.RGPeopleElementCode, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .Visible = False
                .IsPrivate = True
            End With
            With .addColumn(clReportGridActions.RGPeopleID, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .Visible = False
                .IsPrivate = True
            End With
            With .addColumn(clReportGridActions.RGTimeSheetHoursDifference, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                .Visible = False
                .IsPrivate = True
            End With

            .ShowGrandTotal = True
        End With

        ' These settings reverse what SRGSpreadSheet sets for the groups and the totals panel.
        _ReportGroup.ShowGroups = True
        _pnltotals.Visible = True
        _ReportGroup.FilterRow = False

    End Sub

    ''' <summary>
    ''' Chooses the layout from rdSpreadsheet. Only the spreadsheet path receives the grid
    ''' explicitly; SRGStandard reads ReportGrid itself.
    ''' </summary>
    Public Sub SetReportGroupActions(ByVal DepartmentsBeingUsed As Boolean)
        Dim TheFlexGrid As C1FlexGrid

        If rdSpreadsheet.Checked Then
            ' A local copy is passed ByRef and assigned back, so ReportGrid reflects any reference
            ' replaced by SRGSpreadSheet.
            TheFlexGrid = ReportGrid
            SRGSpreadSheet(TheFlexGrid, DepartmentsBeingUsed)
            ReportGrid = TheFlexGrid
        Else
            SRGStandard(DepartmentsBeingUsed)
        End If
    End Sub

    ''' <summary>
    ''' Event handler that rebuilds ReportTitle as BaseReportName, then " between ", the start date,
    ''' " and ", the end date, and " for ", with both dates formatted with Utils.MyDateFormat. The
    ''' title ends in " for " and nothing further is appended here.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim UseRepTitle As String
        UseRepTitle = BaseReportName

        Dim PeriodStart As DateTime
        Dim PeriodEnd As DateTime
        Dim UsePeriodStart As String
        Dim UsePeriodEnd As String

        PeriodStart = SrPeriodSel.dtpStart.Value
        UsePeriodStart = PeriodStart.ToString(Utils.MyDateFormat)

        PeriodEnd = SrPeriodSel.dtpEnd.Value
        UsePeriodEnd = PeriodEnd.ToString(Utils.MyDateFormat)

        UseRepTitle = UseRepTitle & " between " & UsePeriodStart & " and " & UsePeriodEnd & " for "
        ReportTitle = UseRepTitle
    End Sub
End Class
End Namespace
