' Sets up and finishes the staff-list report on a form derived from the base report form.
' SetReportGridactions rebuilds the grid's column definitions: a common set of columns, then extra
' columns chosen by ReportType, with visibility and privacy taken from the form's check boxes.
' UpdateCheckStates keeps the termination-date check box tied to the show-terminated box.
' ReportFinished acts only on the qualifications report and reads node rows already in ReportGrid
' to set merging, the title and column widths. The methods share ReportType, the check boxes,
' ReportGrid and GridActions.
Imports C1.Win.C1FlexGrid
Imports WelroDex.clGRidActions
Imports C1.C1Pdf


Namespace WelroDex
Partial Public Class frmRGStaffList
    Inherits WelroDex.frmRGBaseReport

#Region " Windows Form Designer generated code "

#End Region

#Region "Report Settings"

    ''' <summary>
    ''' Check box states are read once, at call time, so a change to chkShowBaseRate or
    ''' chkShowTerminated only reaches the columns when this method runs again.
    ''' </summary>
    Public Sub SetReportGridactions()
        ' ResetCols comes before any addColumn, so the column list is built for the current
        ' ReportType instead of being added to one built earlier.
        GridActions.ResetCols()

        ' The qualification-expiry label and check box appear only for the Qualifications report;
        ' ReportFinished reads that check box for the same report type.
        If ReportType = eReportType.Qualifications Then
            lblQualExp.Visible = True
            _chkQualExpDate.Visible = True
        Else
            lblQualExp.Visible = False
            _chkQualExpDate.Visible = False
        End If

        ' Every addColumn call here passes the same arguments, so columns differ only in the
        ' properties set afterwards. This first column both groups rows and breaks pages on each
        ' new group.
        With GridActions.addColumn(StringResources2.StringTable.GetMessageText(319492), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .PageBreak = True
            .GroupBy = True
        End With

        ' Set explicitly to no grouping and no page break, so only the first column splits the
        ' report at this point.
        With GridActions.addColumn(StringResources2.StringTable.GetMessageText(272256), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .PageBreak = False
            .GroupBy = False
        End With

        ' The first column is marked private, and the next two are added but hidden.
        GridActions.addColumn(StringResources2.StringTable.GetMessageText(67442), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        GridActions.addColumn(StringResources2.StringTable.GetMessageText(25410), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing).Visible = False
        GridActions.addColumn(StringResources2.StringTable.GetMessageText(25432), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing).Visible = False

        ' The base-rate column stays private unless the user ticks chkShowBaseRate.
        With GridActions.addColumn(StringResources2.StringTable.GetMessageText(321076), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .IsPrivate = Not chkShowBaseRate.Checked
            .ColumnFormat = StringResources2.StringTable.GetMessageText(34468)
        End With

        GridActions.addColumn(StringResources2.StringTable.GetMessageText(585922), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = StringResources2.StringTable.GetMessageText(17134)

        With GridActions.addColumn(StringResources2.StringTable.GetMessageText(320686), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
            ' This column is shown only when terminated staff are included.
            .Visible = chkShowTerminated.Checked
            .ColumnFormat = StringResources2.StringTable.GetMessageText(17108)
        End With

        With GridActions.addColumn(StringResources2.StringTable.GetMessageText(513696), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .Visible = True
            .ColumnFormat = StringResources2.StringTable.GetMessageText(17108)
        End With

        With GridActions.addColumn(StringResources2.StringTable.GetMessageText(320662), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .Visible = True
            .ColumnFormat = StringResources2.StringTable.GetMessageText(17108)
        End With

        With GridActions.addColumn(StringResources2.StringTable.GetMessageText(354816), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .Visible = True
            .ColumnFormat = StringResources2.StringTable.GetMessageText(80660)
        End With

        ' ClockOnPwd, WithLeaveTemplate and Qualifications add extra columns after the common set.
        ' Any other report type keeps only the columns added above.
        Select Case ReportType
            Case eReportType.ClockOnPwd, eReportType.WithLeaveTemplate

                ' For these two types, each extra column except the base-rate one is added both
                ' hidden and private.
                With GridActions.addColumn(StringResources2.StringTable.GetMessageText(101256), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .Visible = False
                    .IsPrivate = True
                End With

                With GridActions.addColumn(StringResources2.StringTable.GetMessageText(319360), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .Visible = False
                    .IsPrivate = True
                End With

                With GridActions.addColumn(StringResources2.StringTable.GetMessageText(320756), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .Visible = False
                    .IsPrivate = True
                End With

                ' Unlike the other columns in this branch, this one follows chkShowBaseRate for
                ' both visibility and privacy: visible and not private when ticked, hidden and
                ' private when not.
                With GridActions.addColumn(StringResources2.StringTable.GetMessageText(321076), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .Visible = chkShowBaseRate.Checked
                    .IsPrivate = Not chkShowBaseRate.Checked
                End With

                With GridActions.addColumn(StringResources2.StringTable.GetMessageText(513696), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .Visible = False
                    .IsPrivate = True
                End With

                With GridActions.addColumn(StringResources2.StringTable.GetMessageText(354816), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .Visible = False
                    .IsPrivate = True
                End With

                With GridActions.addColumn(StringResources2.StringTable.GetMessageText(320686), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .Visible = False
                    .IsPrivate = True
                End With

                ' Only WithLeaveTemplate adds two more private columns and a wrapped text column
                ' fixed at a width of 500.
                If ReportType = eReportType.WithLeaveTemplate Then
                    GridActions.addColumn(StringResources2.StringTable.GetMessageText(586116), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
                    GridActions.addColumn(StringResources2.StringTable.GetMessageText(586156), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

                    With GridActions.addColumn(StringResources2.StringTable.GetMessageText(417336), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
                        .WordWrap = True
                        .WordWrapColWidth = 500
                    End With
                End If

            Case eReportType.Qualifications

                ' This is a second grouping column without a page break, so its groups sit inside
                ' the page-broken groups of the first column.
                With GridActions.addColumn(StringResources2.StringTable.GetMessageText(272256), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .PageBreak = False
                    .GroupBy = True
                End With

                GridActions.addColumn(StringResources2.StringTable.GetMessageText(586116), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
                GridActions.addColumn(StringResources2.StringTable.GetMessageText(586156), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

                With GridActions.addColumn(StringResources2.StringTable.GetMessageText(321076), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .Visible = chkShowBaseRate.Checked
                    .IsPrivate = Not chkShowBaseRate.Checked
                End With

                ' These two columns use the same format text as the other formatted columns above
                ' and are set explicitly as not private.
                With GridActions.addColumn(StringResources2.StringTable.GetMessageText(420342), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .ColumnFormat = StringResources2.StringTable.GetMessageText(17108)
                    .IsPrivate = False
                End With

                With GridActions.addColumn(StringResources2.StringTable.GetMessageText(586366), True, -1, False, False, ClColumnProperties.ecolNumericActions.None, False, Nothing)
                    .ColumnFormat = StringResources2.StringTable.GetMessageText(17108)
                    .IsPrivate = False
                End With

        End Select

        ' Set after the Select, so group counts and the grand total are turned on for every report
        ' type.
        ReportGroup.ShowCount = True
        GridActions.ShowGrandTotal = True
    End Sub

#End Region

#Region "Report Specific"

    ''' <summary>
    ''' Event handler. The termination-date box is enabled only while show-terminated is ticked, and
    ''' it is cleared when disabled so a choice the user can no longer see does not stay on.
    ''' </summary>
    Private Sub UpdateCheckStates(ByVal sender As Object, ByVal e As System.EventArgs)
        _chktermdate.Enabled = chkShowTerminated.Checked
        If _chktermdate.Enabled = False Then
            _chktermdate(False) = False
        End If
    End Sub

    ''' <summary>
    ''' For any report type other than Qualifications, the method leaves the grid and title
    ''' unchanged.
    ''' </summary>
    Public Sub ReportFinished()

        If Me.ReportType = eReportType.Qualifications Then

            ' With the expiry filter on, merging is turned off and the title gets dtExpStart and
            ' dtExpEnd appended, both formatted with the same format text.
            If _chkQualExpDate(False) Then
                ReportGrid.AllowMerging = AllowMergingEnum.None
                ReportTitle = BaseReportName & StringResources2.StringTable.GetMessageText(586786) & dtExpStart.Value.ToString(StringResources2.StringTable.GetMessageText(67538)) & StringResources2.StringTable.GetMessageText(63582) & dtExpEnd.Value.ToString(StringResources2.StringTable.GetMessageText(67538))
            Else
                ' Without the filter, free merging is enabled and the alternate row colour is
                ' removed, so merged cells are not broken up by striped rows.
                ReportGrid.AllowMerging = AllowMergingEnum.Free
                ReportGrid.Styles.Alternate.BackColor = Nothing

                With ReportGrid
                    ' The loop starts at 1 and skips column 0. Columns before one named column,
                    ' and from another named column onward, may merge; those in between never do.
                    ' Example: with the named columns at indexes 4 and 7, columns 1–3 and 7 onward
                    ' merge, while 4–6 do not.
                    For mc1 As Integer = 1 To .Cols.Count - 1
                        .Cols(mc1).AllowMerging = False
                        If mc1 >= .Cols(StringResources2.StringTable.GetMessageText(320662)).Index Or mc1 < .Cols(StringResources2.StringTable.GetMessageText(303272)).Index Then
                            .Cols(mc1).AllowMerging = True
                        End If
                    Next
                End With

                ReportTitle = BaseReportName
            End If

            ' levelWidths holds the widest measured node text for each outline level, mWidth holds
            ' the widest across all levels, and maxLevel holds the deepest level seen.
            Dim levelWidths As New SortedList(Of Integer, Single)
            Dim mWidth As Single = 0
            Dim maxLevel As Integer = 0

            With ReportGrid
                ' Only node (group header) rows are measured, using the text in each row's
                ' UserData.
                For r As Integer = .Rows.Fixed To .Rows.Count - 1
                    If .Rows(r).IsNode Then
                        Dim level As Integer = .Rows(r).Node.Level
                        If Not levelWidths.ContainsKey(level) Then
                            levelWidths.Add(level, 0)
                        End If

                        Dim userData As Object = .Rows(r).UserData
                        Dim sizes As System.Drawing.Size = _reportUtils.Textwidth(ReportGrid, CStr(userData))

                        ' Example: level-0 nodes measuring 80 and 120 and one level-1 node
                        ' measuring 90 give levelWidths {0:120, 1:90}, mWidth 120 and maxLevel 1.
                        levelWidths(level) = Math.Max(CSng(sizes.Width), levelWidths(level))
                        mWidth = Math.Max(levelWidths(level), mWidth)
                        maxLevel = Math.Max(level, maxLevel)
                    End If
                Next

                ' The widest node text sets the width of the column just after the deepest level
                ' if that column exists, and otherwise the column at that level. Example: with
                ' maxLevel 1 and ten columns, column 2 becomes 120 wide. With only level-0 nodes,
                ' or none, every column is auto-sized instead.
                If maxLevel > 0 AndAlso maxLevel + 1 < .Cols.Count Then
                    .Cols(maxLevel + 1).Width = CInt(mWidth)
                ElseIf maxLevel > 0 Then
                    .Cols(maxLevel).Width = CInt(mWidth)
                ElseIf maxLevel = 0 Then
                    .AutoSizeCols()
                End If

                ' Column 0 is auto-sized in every case, after any width set above.
                .AutoSizeCol(0)
            End With

        End If

    End Sub


#End Region

End Class
End Namespace
