' Shows a grid where the user enters hour adjustments for one timesheet, with one row per staff
' member and one column per timesheet pay column. Initialise collates the timesheet rows and adds
' a blank row for each staff member not terminated before the timesheet start. It then builds the
' columns, followed by the rows. Each editable cell keeps the collated hours in its Tag and the
' current adjustment in its Value. CellFormatting and CellValidating keep entries numeric and stop
' any total going below zero. OK writes the cells back into the timesheet's adjustments and clears
' retCancelled, while Cancel only closes.
Imports WelroDex.clGroups
Imports ObsaTo.Core
Imports WelroDex.clModuleLevel


Imports WelroDex.TimesheetUtilsv2_0._Adjustment.modAPIAdjustment
Imports WelroDex.AwardUtilsv2_0.modAPIAward
Imports WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem
Imports WelroDex.PayGroupUtilsv2_0.modAPIPayGroup
Namespace WelroDex
Public Class frmAdjustments_API
    ''' <summary>
    ''' Timesheet whose Adjustments collection btnOK_Click edits in place.
    ''' </summary>
    Private gTimesheetToChange As Timesheet
    ''' <summary>
    ''' Pay group in force at the start date given to Initialise; its columns decide which cells can
    ''' be edited.
    ''' </summary>
    Private pgrp As clGroups.clPayGroup

    ''' <summary>
    ''' Collated rows keyed by staff code, including the blank rows added by FillInActualStaff.
    ''' </summary>
    Public retCollatedTimesheetRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
    ''' <summary>
    ''' Starts True, so closing by any route other than OK reports a cancel.
    ''' </summary>
    Public retCancelled As Boolean = True


    ''' <summary>
    ''' An empty list means FillInAdjustRows does no department filtering.
    ''' </summary>
    Private pDepartmentFilter As List(Of String) = New List(Of String) ' Department Filter

    ''' <summary>
    ''' Initialise is skipped in the designer so no timesheet data is read there.
    ''' </summary>
    Public Sub New(ByRef TimesheetToChange As Timesheet, StartDate As Date)

        ' This call is required by the designer.
        Call InitializeComponent()
        ' Add any initialization after the call to InitializeComponent().
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Call Initialise(TimesheetToChange, StartDate)
        End If
    End Sub

    ''' <summary>
    ''' Lets a derived form build its controls and then call Initialise itself, for example with a
    ''' department filter.
    ''' </summary>
    Protected Sub New()
        Call InitializeComponent()
    End Sub

    Protected Sub Initialise(ByRef TimesheetToChange As Timesheet, StartDate As Date, Optional ByVal DepartmentFilter As List(Of String) = Nothing)
        pgrp = _comodFiles.Groups.GetPayGroupAt(StartDate)

        gTimesheetToChange = TimesheetToChange

        pDepartmentFilter = DepartmentFilter ' Department Filter
        ' A passed filter is kept only while a debugger is attached; in other runs it is replaced
        ' by an empty list, so no department filtering happens.
        If pDepartmentFilter Is Nothing OrElse Not Debugger.IsAttached Then
            pDepartmentFilter = New List(Of String)
        End If

        ' Order matters: rows are collated, then padded with staff, then the columns are built,
        ' then the rows; FillInAdjustRows adds cells by position and relies on the columns already
        ' existing.
        retCollatedTimesheetRows = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(gTimesheetToChange)

        Call FillInActualStaff(retCollatedTimesheetRows)
        With grdAdjust
            .Rows.Clear()
            .Columns.Clear()
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightBlue
            .TopLeftHeaderCell.Value = "Donor"
            .TopLeftHeaderCell.Style = .ColumnHeadersDefaultCellStyle

            ' Grid columns follow the timesheet's pay column order, so grid column index j matches
            ' timesheet column j in FillInAdjustRows.
            For i As Integer = 0 To gTimesheetToChange.PayGroups.Columns.Count - 1
                Call addColumn(PayGroupUtilsv2_0.modAPIPayGroupv2_0.NameOrAlias(gTimesheetToChange.PayGroups.Columns.Item(i)), gTimesheetToChange.PayGroups.Columns.Item(i).Name)
            Next
            Call FillInAdjustRows()
        End With
    End Sub

    Private Sub addColumn(ByVal ColHeading As String, ByVal ColName As String)
        Dim col As New DataGridViewColumn
        With col
            .HeaderText = ColHeading
            .Name = ColName
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.Format = ""
            .ReadOnly = False
            .CellTemplate = New DataGridViewTextBoxCell
            .CellTemplate.Style.Format = ""
            .Width = 60
            ' The column name is kept in Tag so btnOK_Click can find the matching timesheet column
            ' by name.
            .Tag = ColName
        End With

        grdAdjust.Columns.Add(col)

    End Sub

    ''' <summary>
    ''' Returns True as soon as the lower-cased strName equals the Value of any element of objItem,
    ''' read late-bound through Count and an indexer; an empty collection gives False.
    ''' </summary>
    Private Function StaffFilter(ByVal strName As String, ByVal objItem As Object) As Boolean
        Dim blnRet As Boolean = False

        Dim intColCount As Integer = objItem.Count - 1
        For i As Integer = 0 To intColCount
            If strName.ToLower = objItem(i).Value Then
                blnRet = True
                Exit For
            End If
        Next

        Return blnRet
    End Function

    Private Sub FillInAdjustRows()
        Dim ListSortedCollatedTimesheetRow As New List(Of AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)

        ' Copies the dictionary values into a list so they can be sorted.
        For x = 0 To retCollatedTimesheetRows.Keys.Count - 1
            ListSortedCollatedTimesheetRow.Add(retCollatedTimesheetRows(retCollatedTimesheetRows.Keys(x)))

        Next

        ' Sorts by the same display name used for the row header, so rows appear in header order.
        ListSortedCollatedTimesheetRow.Sort(Function(row1, row2) _comodMain.StaffName(App.RosterHelpers.CurrentStaff, False, _comodFiles.LocOpts.ShowSurnameLast, row1.StaffCode, False, False, "", False).CompareTo(_comodMain.StaffName(App.RosterHelpers.CurrentStaff, False, _comodFiles.LocOpts.ShowSurnameLast, row2.StaffCode, False, False, "", False)))

        Dim StaffIncluded As Boolean
        For i As Integer = 0 To ListSortedCollatedTimesheetRow.Count - 1
            Dim collatesTimeSheetRow As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = ListSortedCollatedTimesheetRow.Item(i)

            If _comodMain.ShowOnTimesheet(App.RosterHelpers.CurrentStaff, collatesTimeSheetRow.StaffCode, True) Then
                StaffIncluded = RosterRules2.StaffRosterHelpers.StaffMatchesDepartments(Cloud.Session.modSession.Username,
                                                   collatesTimeSheetRow.StaffCode, pDepartmentFilter)

                ' StaffIncluded is computed even with no filter, but an empty filter lets every
                ' staff member shown on the timesheet through.
                If pDepartmentFilter.Count = 0 OrElse StaffIncluded Then
                    Dim row As New DataGridViewRow

                    row.HeaderCell.Value = _comodMain.StaffName(App.RosterHelpers.CurrentStaff, False, _comodFiles.LocOpts.ShowSurnameLast, collatesTimeSheetRow.StaffCode, False, False, "", False)
                    row.HeaderCell.Tag = collatesTimeSheetRow.StaffCode
                    Dim payGroup = _comodMain.GetPayGroup(App.RosterHelpers.CurrentStaff, collatesTimeSheetRow.StaffCode, pgrp)
                    Dim collatedTimesheetRowPayGroup As Boolean
                    For j As Integer = 0 To gTimesheetToChange.PayGroups.Columns.Count - 1
                        ' One cell is added per timesheet column, so the cell index equals both j
                        ' and the grid column index.
                        Dim ColumnCell As Integer = row.Cells.Add(New DataGridViewTextBoxCell)
                        ' Gives -1 when the pay group has no column with this name.
                        Dim FoundColumn As Integer = pgrp.IndexOfColumn(gTimesheetToChange.PayGroups.Columns(j).Name)
                        ' True here means the cell is locked: this happens when the staff member
                        ' has no pay group, or when their group does not use this column.
                        collatedTimesheetRowPayGroup = True
                        If Not payGroup Is Nothing Then
                            collatedTimesheetRowPayGroup = Not pgrp.GroupUsesColumn(payGroup.Name, gTimesheetToChange.PayGroups.Columns(j).Name, False)
                        End If

                        Dim _customisedAward As CustomisedAward
                        _customisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(gTimesheetToChange, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

                        ' A cell is editable only when all four conditions hold; otherwise it
                        ' falls through to the locked branch.
                        If Not payGroup Is Nothing AndAlso FoundColumn <> -1 AndAlso
                            AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(pgrp.Columns(FoundColumn), _customisedAward) <> 0 AndAlso
                            Not pgrp.Columns(FoundColumn).IsManual AndAlso
                            Not collatedTimesheetRowPayGroup Then
                            Dim splitMinutes As Integer = CInt(collatesTimeSheetRow.GetSplitColumnMinutes(j))
                            ' The collated hours, rounded to two places, become the floor used by
                            ' CellValidating; for example, 135 split minutes gives a Tag of 2.25.
                            row.Cells(ColumnCell).Tag = Math.Round(splitMinutes / 60, 2)
                            ' Shows the existing adjustment for this staff member and column,
                            ' blank when zero; for example, 1.5 is shown as "1.50".
                            Dim adjustedHours As Single = CSng(Math.Round(TimesheetUtilsv2_0._Adjustment.modAPIAdjustment.Hours(gTimesheetToChange.Adjustments(collatesTimeSheetRow.StaffCode), j), 2))
                            row.Cells(ColumnCell).Value = If(adjustedHours = 0, "", Format(adjustedHours, "###0.00"))
                        Else
                            'manual column, unknown column, zero multiplier or group doesnt use column
                            row.Cells(ColumnCell).Tag = 0
                            ' Locked cells get a Tag of 0, cannot be edited, and take the form's
                            ' background colour so they look disabled.
                            row.Cells(ColumnCell).Value = ""
                            row.Cells(ColumnCell).ReadOnly = True
                            row.Cells(ColumnCell).Style.BackColor = Me.BackColor
                        End If
                    Next
                    grdAdjust.Rows.Add(row)
                End If
            End If
            collatesTimeSheetRow = Nothing
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim strColName As String
        Dim blnKeep As Boolean
        Dim intColNum As Integer
        Dim intColCount As Integer
        Dim strVal As String
        Dim sngVal As Single

        For iRow As Integer = 0 To grdAdjust.Rows.Count - 1
            ' Despite its name, this holds the staff code stored in the row header Tag.
            strColName = CStr(grdAdjust.Rows(iRow).HeaderCell.Tag)

            blnKeep = False
            intColCount = grdAdjust.Columns.Count - 1

            For iCol As Integer = 0 To intColCount
                ' Maps the grid column back to a timesheet column by the name in its Tag; columns
                ' that cannot be found are skipped.
                intColNum = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(gTimesheetToChange.PayGroups, CStr(grdAdjust.Columns(iCol).Tag))
                If intColNum = -1 Then
                    Continue For
                End If

                ' FormattedValue turns blank cells, including locked ones, into "", which is
                ' stored as 0.
                strVal = CStr(grdAdjust.Rows(iRow).Cells(iCol).FormattedValue)
                sngVal = If(strVal = "", 0, CSng(strVal))

                ' Every known column is written for every row, zeros included, so an earlier
                ' adjustment can be overwritten with 0.
                TimesheetUtilsv2_0._Adjustment.modAPIAdjustment.Hours(gTimesheetToChange.Adjustments.Item(strColName), intColNum) = sngVal
                If sngVal <> 0 Then
                    blnKeep = True
                End If
            Next

            ' A staff member whose values are all zero has their adjustment entry removed instead
            ' of keeping an empty one.
            If Not blnKeep Then
                Call gTimesheetToChange.Adjustments.Remove(strColName)
            End If
        Next
        ' This is the only place that marks the dialog as accepted.
        retCancelled = False
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub

    'IMPORTANT - if you change this, make sure you also change the other sub below
    Private Sub grdAdjust_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles grdAdjust.CellFormatting
        ' Text is parsed and shown to two places, with zero shown blank; for example, "2.5"
        ' becomes "2.50" and "0" becomes "". Any conversion failure leaves the cell showing blank.
        Dim sngVal As Single
        Try
            If TypeOf e.Value Is String Then
                If e.Value <> "" Then
                    sngVal = CSng(e.Value)
                    If sngVal = 0 Then
                        e.Value = ""
                    Else
                        e.Value = Format(sngVal, "###0.00")
                    End If
                End If
            Else
                If e.Value = 0 Then
                    e.Value = ""
                Else
                    sngVal = CSng(e.Value)
                    e.Value = Format(sngVal, "###0.00")
                End If
            End If
        Catch ex As Exception
            'if formatting fails, make the cell blank
            e.Value = ""
        End Try

    End Sub
    'IMPORTANT - if you change this, make sure you also change the other sub above
    Private Sub grdAdjust_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles grdAdjust.CellValidating
        Dim sngOldVal As Single
        ' The old value is the collated hours stored in Tag by FillInAdjustRows.
        sngOldVal = CSng(grdAdjust.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag)
        ' An empty entry is accepted without checks and is later saved as 0.
        If e.FormattedValue <> "" Then
            Try
                ' The adjustment may reduce the hours but not below zero. With a Tag of 2.25, an
                ' entry of -3 gives -0.75 and is rejected, while -2.25 gives 0 and is allowed.
                ' Text that is not a number makes CSng throw, which leads to the prompt in the
                ' Catch block.
                If Not (CSng(e.FormattedValue) + sngOldVal >= 0) Then
                    'the adjustment would take the time below zero
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You cannot reduce the amount of time listed in the grid by" & Format(sngOldVal, "###0.00") & StringTable.StringTable.GetMessageText(614476), MsgBoxStyle.OkOnly, Nothing)
                    e.Cancel = True
                End If
            Catch
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please enter a number.", MsgBoxStyle.OkOnly, Nothing)
                e.Cancel = True
            End Try
        End If
    End Sub

    Private Sub frmAdjustments_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skinning is skipped in the designer.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If

        Dim f As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(f, True)
    End Sub

    ''' <summary>
    ''' Adds an empty collated row, built with Nothing, for each staff member not terminated before
    ''' the timesheet start who has no row yet, so staff with no recorded time can still receive
    ''' adjustments. Existing rows are left untouched.
    ''' </summary>
    Private Sub FillInActualStaff(ByRef Collated As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow))
        For i As Integer = 0 To _comodFiles.StaffAPI.Items.Count - 1
            Dim staffitem As StaffListItem = _comodFiles.StaffAPI.Items(i)
            If staffitem.WasTerminatedBefore(gTimesheetToChange.StartDate) Then
                Continue For
            End If

            Dim staffcode As String = CStr(staffitem.Code)
            If Collated.ContainsKey(staffcode) Then
                Continue For

            End If

            Dim newcollatedrow As New AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow(Nothing)
            newcollatedrow.StaffCode = staffcode
            Collated(staffcode) = newcollatedrow
        Next
    End Sub
End Class
End Namespace
