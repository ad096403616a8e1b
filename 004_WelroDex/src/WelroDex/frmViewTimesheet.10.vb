' Partial form code that tracks week checks, sets the window caption, lays out the day rows on
' resize, centres the form, saves its position and prints a summary of timesheet totals.
' PrintTimesheet moves the chosen dates to week starts and asks for confirmation. It then calls
' PreparePrintData once per week or fortnight, or once for the selected list item, filling shared
' lists of rates and weekly groups. BuildTimesheetSection turns those lists into one table with a
' column per rate and a row per staff member. That table is placed first in the print data shown
' by a print options dialog.
Imports ObsaTo.Core
Imports System.Windows.Forms
Imports WelroDex.frmLoadBase.Enums

Namespace WelroDex
Partial Public Class frmViewTimesheet
    Inherits System.Windows.Forms.Form

    Private Sub OnWeekItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)
        ' The count label follows every check change. The checked index is only recorded while a
        ' capture is in progress and the item is becoming checked, so unchecking leaves the last
        ' recorded index in place.
        Me.lblCount.Text = CStr(Me.lvwWeeks.CheckedItems.Count)
        If AppSettings.ControlHelpers.CaptureInProgress AndAlso e.Item.Checked Then
            Me._checkedWeekIndex = e.Item.Index
        End If
    End Sub
    
    Private Sub RefreshWeekCaption(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only the multi-staff date-range case asks for a first date. In single-staff mode the
        ' caption is the same whichever option is selected. mbViewingAtCentral switches the
        ' wording between fortnights and weeks.
        If Me.optDateRange.Checked Then
            If mbForSingleStaffMember Then
                Me.Text = "Insert submitted " & IIf(mbViewingAtCentral, "fortnight(s) - select fortnight(s)", "week(s) - select week(s)")
            Else
                Me.Text = "View submitted " & IIf(mbViewingAtCentral, "fortnight(s) from - select first date of week(s)/fortnight(s) required", "week(s) from - select first date of week(s) required")
            End If
        ElseIf mbForSingleStaffMember Then
            Me.Text = "Insert submitted " & IIf(mbViewingAtCentral, "fortnight(s) - select fortnight(s)", "week(s) - select week(s)")
        Else
            Me.Text = "View submitted " & IIf(mbViewingAtCentral, "fortnight(s) - select fortnight(s)", "week(s) - select week(s)")
        End If
    End Sub

    Private Sub OnResizeRequest(sender As Object, e As System.EventArgs)
        ResizeControls()
    End Sub

    Private Sub CenterFormOnScreen(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As Form
        ' Skinning is skipped during a capture. Centring still runs, using integer division: a
        ' working area 1000 high and a form 600 high give a Top of 200.
        If Me.DesignMode Then Exit Sub
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            frm = Me
            Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
        End If
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        ' The size is recorded after skinning, which may have resized the form.
        frmBounds = Me.Size
    End Sub
    
    ''' <summary>
    ''' Layout widths are offsets from a base form width of 749. At width 749 the shift box is 540
    ''' wide and the paid label sits at x 660. A form 100 pixels wider gives 640 and 760.
    ''' </summary>
    Protected Overridable Sub ResizeControls()

        Dim Tab As TabControl, FontLabel As Control
        If mbInitialized Then

            Tab = Me.OneWeekTabs
            ' Fortnightly timesheets use the two-week tab control instead of the one-week tabs.
            If _comodFiles.GarviDex.FortnightlyTimesheet Then _
                    Tab = Me._tbc2Weeks

            ' The two caption labels on the selected tab are replaced by CreateCaption, so their
            ' sizes or positions follow the current form width.
            For Each FontLabel In Tab.SelectedTab.Controls
                If FontLabel.Name = "lblCaption_1" Then
                    Tab.SelectedTab.Controls.Remove(FontLabel)
                    CreateCaption(1, "100: Normal;Mon", ContentAlignment.MiddleCenter, 100, 540 + Me.Width - 749, True, _
                                  "lblCaption_1", Tab.SelectedTab)
                ElseIf FontLabel.Name = "lblCaption_2" Then
                    Tab.SelectedTab.Controls.Remove(FontLabel)
                    CreateCaption(2, "Rate: PaidH - Tot", ContentAlignment.MiddleRight, 655 + Me.Width - 749, 40, False, _
                                  "lblCaption_2", Tab.SelectedTab)
                End If
            Next

            Dim iTop As Integer
            For iDay As Integer = 0 To 6
                ' Rows are 36 pixels apart starting at 40, so Monday's row is at 40 and the
                ' seventh row is at 256. This needs mlblDay, mroShift and mlblPaid to hold at
                ' least seven entries.
                iTop = 40 + (iDay * 36)
                Me.mlblDay(iDay).SetBounds(4, iTop, 86, 22)
                Me.mroShift(iDay).SetBounds(100, iTop, 540 + Me.Width - 749, 22)
                Me.mlblPaid(iDay).SetBounds(660 + Me.Width - 749, iTop, 40, 22)
            Next
            Tab.SelectedTab.Invalidate()
            Tab.SelectedTab.Update()
        End If
        ' The form is redrawn even when mbInitialized is false and no layout was done.
        Me.Invalidate()
        Me.Refresh()
    End Sub

    Private Sub SaveWindowLocation(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Saves only at step 3, and only while the right edge is past screen x 0, so a window
        ' dragged fully off to the left is not stored.
        If Me.miCurrentStep = 3 AndAlso Me.Left + Me.Width > 0 Then
            _comodFiles.LocOpts.viewTimesheetPoint = New Rectangle(Left, Top, Width, Height)
            _comodSerialise.WriteLocOpts(Me)
        End If
    End Sub
    
    Private Sub PrintTimesheet(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lsRate As String

        Dim dtWeekStart As Date, dtEnd As Date

        Dim tplDetail As clPrintData

        Dim lotWeekly As List(Of StaffRowGroup)

        Dim allFoundRates As List(Of String)
        Dim allFoundChargeRates As List(Of String)

        Dim CustomisedAward As ObsaTo.Core.CustomisedAward

        dtWeekStart = CDate(Me.dtpFrom.Value)
        dtEnd = CDate(Me.dtpTo.Value)

        If Me.optDateRange.Checked Then
            ' Weekday counted from Monday minus 1 gives 0 for Monday through 6 for Sunday. The
            ' loop walks back to the day before the configured week start, and the later
            ' AddDays(1) lands on the start. With StartingWeekDayIndex 2 the target is 1, so a
            ' Friday steps back to Tuesday and then becomes Wednesday. A date already on the start
            ' day steps back once and returns to itself.
            Do While Weekday(dtWeekStart, FirstDayOfWeek.Monday) - 1 <> (_comodFiles.GarviDex.StartingWeekDayIndex + 6) Mod 7
                dtWeekStart = dtWeekStart.AddDays(-1)
            Loop
            Do While Weekday(dtEnd, FirstDayOfWeek.Monday) - 1 <> (_comodFiles.GarviDex.StartingWeekDayIndex + 6) Mod 7
                dtEnd = dtEnd.AddDays(-1)
            Loop
            dtWeekStart = dtWeekStart.AddDays(1)
            dtEnd = dtEnd.AddDays(1)
        End If

        ' Cancel is the default button, and any result other than OK abandons printing before any
        ' data is gathered.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & If(Me.optDateRange.Checked, "" & dtWeekStart.ToString("") & "" & dtEnd.AddDays(6).ToString(""), "") & "", _
                                                      MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.OK Then Exit Sub

        tplDetail = New clPrintData
        lotWeekly = New List(Of StaffRowGroup)
        allFoundRates = New List(Of String)
        allFoundChargeRates = New List(Of String)
        ' The award is resolved once and passed to every PreparePrintData call, so all weeks use
        ' the same award.
        CustomisedAward = UseCustomisedAwardFromTimesheetOrServer(msubUse, _
                                                                 _comodFiles.CustomisedAwardBatches.Items(""). _
                                                                     CustomisedAward)

        If Me.optDateRange.Checked Then
            ' The loop includes dtEnd. Weekly starts on the 1st and 15th give three passes (1st,
            ' 8th, 15th), and the step is 14 days in fortnightly mode.
            While dtWeekStart <= dtEnd
                PreparePrintData(allFoundRates, allFoundChargeRates, lotWeekly, tplDetail, dtWeekStart, CustomisedAward)
                dtWeekStart = dtWeekStart.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet = True, 14, 7))
            End While
        ElseIf Me.lvwWeeks.SelectedItems IsNot Nothing AndAlso Me.lvwWeeks.SelectedItems.Count > 0 Then
            ' Only the first selected item is printed, and its Tag is read as that week's start
            ' date.
            PreparePrintData(allFoundRates, allFoundChargeRates, lotWeekly, tplDetail, CDate(Me.lvwWeeks.SelectedItems(0).Tag), CustomisedAward)
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Must check Checkbox for items to be viewed.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If mbViewingAtCentral Then StartupHelpers.StartupTasks.ShowNoMainSite(Me, True, False)

        lsRate = "Browse Roster and Timesheets"

        ' Inserted at index 0 so the summary precedes whatever sections PreparePrintData added.
        tplDetail.Sections.Insert(0, BuildTimesheetSection(lotWeekly, allFoundRates, allFoundChargeRates))

        ' Both branches pass identical arguments. Only the print options form class differs,
        ' chosen by whether a capture is in progress.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Using frmPrint As New DataLibrary.PrintOptionsForm("Roster and Timesheets for Dates", "Browse Roster and Timesheets", lsRate, tplDetail, _
                                                  CustomisedAward, True, False, "", Nothing, Nothing, False, "", False, False, False, _
                                                  Nothing, "", False)
                frmPrint.ShowDialog(Me)
            End Using
        Else
            Using frmPrint As New DepartmentPrinting.PrintOptionsForm("Roster and Timesheets for Dates", "Browse Roster and Timesheets", lsRate, tplDetail, _
                                                         CustomisedAward, True, False, "", Nothing, Nothing, False, "", False, False, False, _
                                                         Nothing, "", False)
                frmPrint.ShowDialog(Me)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Columns are the pay rates followed by any charge rates not already listed. The list is then
    ''' pruned to names that appear in at least one weekly group, so rates with no entries get no
    ''' column.
    ''' </summary>
    Private Function BuildTimesheetSection(ByVal lotWeekly As List(Of StaffRowGroup), ByVal allFoundRates As List(Of String), _
                                           ByVal allFoundChargeRates As List(Of String)) As clPrintData.SectionDetail
        Dim lsRates As New List(Of String)
        lsRates.AddRange(allFoundRates)
        Dim lsUsedRates As List(Of String)
        Dim secDetail As clPrintData.SectionDetail
        Dim rowHeading As clPrintData.HeadingRowDetail
        Dim staffSet As StaffTimesheetSet

        For iRate As Integer = 0 To allFoundChargeRates.Count - 1
            If Not lsRates.Contains(allFoundChargeRates(iRate)) Then
                lsRates.Add(allFoundChargeRates(iRate))
            End If
        Next

        lsUsedRates = New List(Of String)
        For iWeek As Integer = 0 To lotWeekly.Count - 1
            Dim lsNames As List(Of String) = lotWeekly(iWeek).GetDistinctNames()
            For iName As Integer = 0 To lsNames.Count - 1
                If Not lsUsedRates.Contains(lsNames(iName)) Then
                    lsUsedRates.Add(lsNames(iName))
                End If
            Next
        Next

        ' Walking backwards keeps RemoveAt from shifting indices that have not yet been visited.
        For iRate As Integer = lsRates.Count - 1 To 0 Step -1
            If Not lsUsedRates.Contains(lsRates(iRate)) Then
                lsRates.RemoveAt(iRate)
            End If
        Next

        secDetail = New clPrintData.SectionDetail("", 15, 28, 100, False)
        rowHeading = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Bold, False)
        ' The blank first heading cell sits above the staff name column, so the table has
        ' lsRates.Count plus one columns.
        rowHeading.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
        For iRate As Integer = 0 To lsRates.Count - 1
            rowHeading.Cells.AddText(lsRates(iRate), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
        Next
        secDetail.HeadingRows.Add(rowHeading)

        staffSet = New StaffTimesheetSet(lotWeekly)
        ' Rows are ordered by RowSorter, which is given the set's Staff collection.
        staffSet.Rows.Sort(New RowSorter(staffSet.Staff))
        For iRow As Integer = 0 To staffSet.Rows.Count - 1
            Dim rowDetail As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 10, FontStyle.Regular)
            rowDetail.Cells.AddText(staffSet.Rows(iRow).DisplayName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            Dim totals As ColumnTotals = staffSet.Rows(iRow).BuildEntryTotals()
            For iRate As Integer = 0 To lsRates.Count - 1
                Dim iIndex As Integer = totals.IndexOf(lsRates(iRate))
                ' A rate absent from this row's totals, or a zero difference, leaves an empty cell
                ' so every row keeps the same column count.
                If iIndex = -1 Then
                    rowDetail.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                Else
                    Dim lnDifference As Long = CLng(totals.Entries(iIndex).GetDifference())
                    If lnDifference = 0 Then
                        rowDetail.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                    Else
                        ' The difference is divided by 1000 and then by 60, so 5,400,000 prints as
                        ' 90.
                        rowDetail.Cells.AddText(Format(lnDifference / 1000 / 60, ""), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                    End If
                End If
            Next
            secDetail.Rows.Add(rowDetail)
        Next

        secDetail.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 10, FontStyle.Regular, clPrintData.enumBorders.NotSet)
        ' Column 0 holds names and is left-aligned. Columns 1 to lsRates.Count match the rate
        ' cells and are centred.
        For iColumn As Integer = 1 To lsRates.Count
            secDetail.ApplyColumnStyle(iColumn, modPrint.enumTextAlignment.MiddleCentre, 10, FontStyle.Regular, clPrintData.enumBorders.NotSet)
        Next
        Return secDetail
    End Function

End Class

End Namespace
