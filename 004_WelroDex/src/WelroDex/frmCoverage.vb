' Shows, for a one- or two-week roster period, a grid with one row per department and one column
' per day. The constructor fixes the period, takes a clone of the roster, builds the columns and
' then fills the rows through LoadCoverage. Each cell holds either the hours rostered to that
' department, or, when chkShowRatio(False) is true, a count of roster rows scaled by the
' department's Ratio. Printing copies the grid as it stands into a print section for preview.
' RatioChanged_Click saves the mode and rebuilds the grid, but only once construction has
' finished.
Namespace WelroDex
Public Class frmCoverage

    Private mTs As DateTime
    Private mPeriodEnd As DateTime
    Private mFortnightly As Boolean
    ' Copy of the roster shown by this form
    Private mRoster As clRoster
    ''' <summary>
    ''' Stays False until the constructor has loaded the grid, so RatioChanged_Click ignores events
    ''' raised during setup.
    ''' </summary>
    Private mOnLoadComplete As Boolean
    ' The hours format stays empty, which Format reads as the general format (450 minutes
    ' give 7.5).
    Private ReadOnly HoursFormat As String = String.Empty

    Public Sub New(ByVal periodStartDate As DateTime, ByVal fortnightly As Boolean, ByVal newRoster As clRoster)

        mOnLoadComplete = False

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mTs = periodStartDate
        ' The end is inclusive: a weekly period starting on a Monday ends on the following Sunday,
        ' six days later.
        mPeriodEnd = periodStartDate.AddDays(If(fortnightly, 13, 6))
        mFortnightly = fortnightly

        ' The form reads only this clone, never newRoster itself.
        mRoster = _comodMain.Clone(Of clRoster)(newRoster)

        grdCoverage.usrColumns.Add(40, "Department", uctGrid.enumType.TEXT, True, "", Nothing)

        Dim i As Integer
        ' Adds 7 or 14 day columns after the Department column. LoadCoverage uses the same bound,
        ' so every row has exactly one value per column.
        For i = 0 To If(fortnightly, 13, 6)
            grdCoverage.usrColumns.Add(25, (periodStartDate.AddDays(i).ToString("ddd dd-MMM-yyyy")), uctGrid.enumType.TEXT, True, "", Nothing)
        Next

        LoadCoverage()

        mOnLoadComplete = True

    End Sub

    Private Sub LoadCoverage()

        Dim leaveRoles As List(Of String)
        Dim list_hTime As List(Of String)
        Dim hTime As Short
        Dim dayIndex As Integer
        Dim deptIndex As Integer

        ' Clearing first lets LoadCoverage run again without duplicating rows.
        grdCoverage.usrRows.Clear()

        leaveRoles = New List(Of String)
        ' The leave role names are gathered once per load and passed to every minutes lookup
        ' below.
        For Each tRole As clGroups.clRole In _comodFiles.Groups.Current.Roles
            If tRole.IsLeave Then leaveRoles.Add(tRole.Name)
        Next

        For deptIndex = 0 To _comodFiles.Depts.Items.Count - 1

            list_hTime = New List(Of String)
            list_hTime.Add(_comodFiles.Depts.Items(deptIndex).Name)

            For dayIndex = 0 To If(mFortnightly, 13, 6)
                If chkShowRatio(False) Then
                    Dim ttlRows As Integer = 0
                    Dim rowIndex As Integer
                    ' A row counts once if any of its splits belongs to the department.
                    For rowIndex = 0 To mRoster.rawDays(dayIndex).Rows.Count - 1
                        Dim splitIndex As Integer
                        For splitIndex = 0 To mRoster.rawDays(dayIndex).Rows(rowIndex).Splits.Count - 1
                            If _
                                mRoster.rawDays(dayIndex).Rows(rowIndex).Splits(splitIndex).Department = _comodFiles.Depts.Items(deptIndex).Name Then
                                ttlRows = ttlRows + 1
                                ' Exit For stops at the first matching split, so a row with
                                ' several splits in the department still adds only 1.
                                Exit For
                            End If
                        Next
                    Next
                    ' For example, 3 matching rows with a Ratio of 2 give "6".
                    list_hTime.Add(CStr(ttlRows * _comodFiles.Depts.Items(deptIndex).Ratio))
                Else
                    hTime = CShort(mRoster.Days(dayIndex).MinutesRosteredForDepartment(_comodFiles.Depts.Items(deptIndex).Name, leaveRoles))

                    ' Zero minutes leave the cell blank rather than showing 0.
                    If hTime = 0 Then
                        list_hTime.Add("")
                    Else
                        ' The division gives fractional hours, so 480 minutes become 8.
                        list_hTime.Add(Format((hTime / 60), HoursFormat))
                    End If
                End If
            Next dayIndex

            grdCoverage.usrRows.Add("", list_hTime.ToArray)

        Next deptIndex
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click

        Dim d As clPrintData = New clPrintData

        'Add department coverage
        Dim s As clPrintData.SectionDetail = New clPrintData.SectionDetail( _
            "Department Coverage (" & mTs.ToString("dd-MMM-yyyy") & ")", _
            20, 28, 100, False)

        'HEADING COLUMNS
        Dim r As clPrintData.HeadingRowDetail = New clPrintData.HeadingRowDetail( _
            40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        Dim c As Integer
        For c = 0 To grdCoverage.usrColumns.Count - 1
            r.Cells.AddText(grdCoverage.usrColumns(c).HeaderText)
        Next
        s.HeadingRows.Add(r)

        'ROWS
        Dim roRow As Integer
        For roRow = 0 To grdCoverage.usrRows.Count - 1
            'ROW
            Dim rr As clPrintData.RowDetail = New clPrintData.RowDetail( _
                30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            Dim roCol As Integer
            For roCol = 0 To grdCoverage.usrColumns.Count - 1
                ' The grid indexer takes the column first, then the row.
                rr.Cells.AddText(CType(grdCoverage(roCol, roRow).Value, String))
            Next
            s.Rows.Add(rr)
        Next

        d.Sections.Add(s)

        ' The fortnightly flag goes to the preview together with the data.
        Call Global.App.RosterHelpers.ShowPrintPreview(d, mFortnightly)

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click

        Me.Close()

    End Sub

    Private Sub frmCoverage_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        Dim frm As Form = Me
        Global.Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)

    End Sub

    Private Sub RatioChanged_Click(ByVal sender As Object, ByVal e As EventArgs)

        If Not mOnLoadComplete Then Exit Sub

        ' Loads the stored options before changing SetRatio, so the write below saves them
        ' together with the new ratio choice.
        _comodSerialise.ReadLocOpts(Me, "", "")

        _comodFiles.LocOpts.Roster.SetRatio = chkShowRatio(False)

        _comodSerialise.WriteLocOpts(Me)

        ' Rebuilds every row so the grid switches between hours and ratio values.
        LoadCoverage()

    End Sub

End Class
End Namespace
