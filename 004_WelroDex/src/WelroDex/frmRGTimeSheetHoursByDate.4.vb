' Lays out the hours-by-date timesheet grid as a report, and handles the form's load setup,
' department refresh and date column labels. FixHeadings3 turns column names into two-row
' headings, then, when spreadsheet output is chosen, styles each data row by the numeric row type
' in a type column, comparing it with the row above. It then resizes the grid, runs the shared
' grid actions and saves the current control values as the user's last-run settings. OnReportLoad
' copies the report id and title into the base report and skins the form while the Loading flag is
' set.
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports WelroDex.SolriNia
Imports C1.C1Report
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGTimeSheetHoursByDate
    Inherits WelroDex.frmRGBaseReport

    ''' <summary>
    ''' Title text that OnReportLoad copies into the base ReportTitle.
    ''' </summary>
    Private _reportTitleText As String

    ''' <summary>
    ''' ReportGrid is passed ByRef, but the method only changes the grid object's properties. An
    ''' exception anywhere in the outer Try skips the rest of the formatting, but the settings steps
    ''' after it still run.
    ''' </summary>
    Public Sub FixHeadings3(ByRef ReportGrid As C1FlexGrid)

        Dim TimesFlxGrd As C1FlexGrid
        Dim LeftColHead As String
        Dim RightColHead As String
        Dim chd As String
        Dim cl As Integer
        Dim r As Integer
        Dim rw As Object
        Dim mrw As Object
        Dim thisType As Object
        Dim prevType As Object
        Dim rowType As Object
        Dim typeSuffix As String
        Dim prevTypeSuffix As String
        Dim cc As Integer
        Dim prevCol As Integer
        Dim dataCol As Integer
        Dim groupCol As Integer
        Dim totalCol As Integer
        Dim styleName As Object

        Try

            ' Stops repainting while many row and cell styles change one at a time.
            ReportGrid.Redraw = False

            RemoveFlexFilterRow(_ReportGroup)

            TimesFlxGrd = ReportGrid

            If rdSpreadsheet.Checked Then
                TimesFlxGrd.Styles.Alternate.BackColor = Color.White
            End If

            ' Frozen takes a column count, so every column to the left of the named column stays
            ' fixed while scrolling.
            TimesFlxGrd.Cols.Frozen = TimesFlxGrd.Cols.IndexOf(Global.StringTable.StringTable.GetMessageText(588868))

            ' A second fixed row holds the lower heading line. The check stops repeat runs from
            ' inserting a third row.
            If TimesFlxGrd.Rows.Fixed = 1 Then
                TimesFlxGrd.Rows.Insert(1)
                TimesFlxGrd.Rows.Fixed = 2
            End If

            ' Only columns after the named column get split headings; earlier columns keep their
            ' single heading.
            For cl = TimesFlxGrd.Cols.IndexOf(Global.StringTable.StringTable.GetMessageText(441094)) + 1 To TimesFlxGrd.Cols.Count - 1

                chd = TimesFlxGrd.Cols(cl).Name

                If chd.Contains(Global.StringTable.StringTable.GetMessageText(32762)) Then
                    ' For a matching name "A|B", row 0 gets "A" and row 1 gets "B"; any text after
                    ' a second "|" is ignored.
                    LeftColHead = chd.Split(New Char() {"|"c})(0)
                    RightColHead = chd.Split(New Char() {"|"c})(1)
                    TimesFlxGrd.Rows(0)(cl) = LeftColHead
                    TimesFlxGrd.Rows(1)(cl) = RightColHead
                Else
                    ' Columns without the marker get a blank second line, which clears any text
                    ' left from an earlier run.
                    TimesFlxGrd.Rows(1)(cl) = ""
                End If

            Next

            TimesFlxGrd.Styles.Fixed.TextAlign = TextAlignEnum.CenterTop
            TimesFlxGrd.AllowMerging = AllowMergingEnum.FixedOnly

            ' With FixedOnly merging, adjacent heading cells in row 0 with the same left part
            ' merge into one cell across the columns.
            TimesFlxGrd.Rows(0).AllowMerging = True
            TimesFlxGrd.Rows(0).Visible = True
            TimesFlxGrd.Rows(1).Visible = True

            If rdSpreadsheet.Checked Then
                TimesFlxGrd.Rows(0).Style = TimesFlxGrd.Styles(Global.StringTable.StringTable.GetMessageText(588904))
                TimesFlxGrd.Rows(1).Style = TimesFlxGrd.Rows(0).Style
            End If

            If rdSpreadsheet.Checked Then

                TimesFlxGrd.Cols(Global.StringTable.StringTable.GetMessageText(588932)).Style = TimesFlxGrd.Styles(Global.StringTable.StringTable.GetMessageText(588966))
                TimesFlxGrd.Cols(Global.StringTable.StringTable.GetMessageText(588988)).Style = TimesFlxGrd.Styles(Global.StringTable.StringTable.GetMessageText(588966))

                ' Starts at the first non-fixed row. For the first data row, r - 1 is the lower
                ' heading row, so prevType comes from a heading.
                For r = TimesFlxGrd.Rows.Fixed To TimesFlxGrd.Rows.Count - 1

                    ' An error on one row only skips that row's styling; the loop goes on with the
                    ' next row.
                    Try

                        rw = TimesFlxGrd.Rows(r)(Global.StringTable.StringTable.GetMessageText(588868))

                        thisType = TimesFlxGrd.Rows(r)(Global.StringTable.StringTable.GetMessageText(589026))
                        prevType = TimesFlxGrd.Rows(r - 1)(Global.StringTable.StringTable.GetMessageText(589026))

                        ' Rows whose type cell is not numeric keep the grid's default style.
                        If IsNumeric(thisType) Then

                            rowType = thisType

                            If rowType = xlRowType.StaffDetail Then

                                TimesFlxGrd.Rows(r).Style = TimesFlxGrd.Styles(Global.StringTable.StringTable.GetMessageText(589044))

                                If Not String.IsNullOrEmpty(CStr(prevType)) Then
                                    ' When a staff detail row follows a row of another type, every
                                    ' non-fixed cell of the previous row is restyled to mark the
                                    ' boundary.
                                    If prevType.ToString() <> thisType.ToString() Then
                                        mrw = TimesFlxGrd.Rows(r - 1)(Global.StringTable.StringTable.GetMessageText(588868))
                                        For prevCol = TimesFlxGrd.Cols.Fixed To TimesFlxGrd.Cols.Count - 1
                                            SetCellStyle(ReportGrid, r - 1, prevCol, Global.StringTable.StringTable.GetMessageText(589070))
                                        Next
                                    End If
                                End If

                                cc = TimesFlxGrd.Cols.IndexOf(Global.StringTable.StringTable.GetMessageText(588846))
                                ' The style name is a fixed prefix plus this row's value in that
                                ' column, so each distinct value picks its own named style.
                                styleName = Global.StringTable.StringTable.GetMessageText(589104) + TimesFlxGrd(r, cc)
                                SetCellStyle(ReportGrid, r, cc, CStr(styleName))

                            ElseIf rowType = xlRowType.SiteTotal Then

                                TimesFlxGrd.Rows(r).Style = TimesFlxGrd.Styles(Global.StringTable.StringTable.GetMessageText(589118))

                            ElseIf rowType >= 1000 AndAlso rowType <= 99999 Then

                                For dataCol = TimesFlxGrd.Cols.IndexOf(Global.StringTable.StringTable.GetMessageText(588802)) + 1 To TimesFlxGrd.Cols.Count - 1
                                    SetCellStyle(ReportGrid, r, dataCol, Global.StringTable.StringTable.GetMessageText(589140))
                                Next

                                ' Takes the last digit of the type code, so type 1003 gives "3"
                                ' and type 2003 also gives "3".
                                typeSuffix = Strings.Right(thisType.ToString(), 1)
                                prevTypeSuffix = Strings.Right(prevType.ToString(), 1)

                                ' prevType is compared as a number with 10 and also by its last
                                ' digit. Either match restyles the previous row's columns up to
                                ' and including the named column.
                                If prevType = 10 OrElse prevTypeSuffix = Global.StringTable.StringTable.GetMessageText(189856) Then
                                    For groupCol = TimesFlxGrd.Cols.Fixed To TimesFlxGrd.Cols.IndexOf(Global.StringTable.StringTable.GetMessageText(588802))
                                        SetCellStyle(ReportGrid, r - 1, groupCol, Global.StringTable.StringTable.GetMessageText(589162))
                                    Next
                                End If

                                ' Only a previous type of exactly 10 also restyles that row's
                                ' columns after the named column.
                                If prevType = 10 Then
                                    For totalCol = TimesFlxGrd.Cols.IndexOf(Global.StringTable.StringTable.GetMessageText(588802)) + 1 To TimesFlxGrd.Cols.Count - 1
                                        SetCellStyle(ReportGrid, r - 1, totalCol, Global.StringTable.StringTable.GetMessageText(589140))
                                    Next
                                End If

                                ' Suffixes matching the first or last case leave the row style as
                                ' it is. Two suffixes share one row style, and a third gets its
                                ' own style.
                                Select Case typeSuffix
                                    Case Global.StringTable.StringTable.GetMessageText(50742)
                                    Case Global.StringTable.StringTable.GetMessageText(80294), Global.StringTable.StringTable.GetMessageText(189850), Global.StringTable.StringTable.GetMessageText(313758)
                                        If typeSuffix = Global.StringTable.StringTable.GetMessageText(313758) Then
                                            TimesFlxGrd.Rows(r).Style = TimesFlxGrd.Styles(Global.StringTable.StringTable.GetMessageText(589186))
                                        Else
                                            TimesFlxGrd.Rows(r).Style = TimesFlxGrd.Styles(Global.StringTable.StringTable.GetMessageText(589118))
                                        End If
                                    Case Global.StringTable.StringTable.GetMessageText(189856)
                                End Select

                            End If

                        End If

                    Catch ex As Exception
                    End Try

                Next

            End If

            ' Sizing runs after all styles are set, so the column widths and row heights match the
            ' final fonts and two-line headings.
            TimesFlxGrd.AutoSizeCols()
            TimesFlxGrd.AutoSizeRows()

            ' Clears only the local reference; the caller's grid is still in use.
            TimesFlxGrd = Nothing

        Catch ex As Exception
        End Try

        ' These steps run even when formatting failed, so the saved last-run settings always show
        ' the controls as they are now.
        ApplyReportGridActions()
        ControlValues = GetValuesForControls(Me)
        WriteLastRunSettingsForUser(False)

    End Sub

    Public Sub LoadDepts(Sender As Object, e As EventArgs)

        ' Stores whether the department selector reports a change. Only then does it receive the
        ' currently selected sites.
        SrDepts.UpdateNeeded = SrDepts.ucchkSelDept(False)

        If SrDepts.UpdateNeeded Then
            SrDepts.SiteList = SRSites.SelectedSitesGarviDexList
        End If

    End Sub

    Private Sub OnReportLoad(sender As System.Object, e As System.EventArgs)
        Dim frm As Form

        ' Loading stays True only while the report id, title and skinning are applied.
        Loading = True
        ReportID = _reportIdText
        ReportTitle = _reportTitleText
        ' Marks the form so that the base report does not bind data during this setup.
        DoNotDatabind = True
        frm = Me
        Global.Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
        Loading = False

    End Sub

    ''' <summary>
    ''' Drops the time part and formats as two-digit day, month and year. In a custom format, "/"
    ''' becomes the current culture's date separator.
    ''' </summary>
    Public Function MakeDateColStr(ForDate As Date) As String
        Return ForDate.Date.ToString("dd/MM/yy")
    End Function

End Class

End Namespace
